' Maps one row of the FA_APPL table onto an object and moves it to and from SQL Server through
' five stored procedures, one for each operation. The private Sql-typed fields hold the row.
' Callers set them through the properties, then Insert or Update send them as parameters, and
' SelectOne loads them back from the first returned row. Each method takes the same path: build
' the command, add parameters, open the connection if this object owns it or else join the
' provider's pending transaction, run the procedure, check the @iErrorCode output, and wrap any
' failure in an exception named after the method. Update, Delete and SelectOne need iApplNr set
' first, by Insert, SelectOne or the property.
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
''' <summary>
''' The connection fields and m_iErrorCode used below come from clsDBInteractionBase; this class
''' overrides its Insert, Update, Delete, SelectOne and SelectAll and adds one property per column.
''' </summary>
Public Class clsFA_APPL
Inherits clsDBInteractionBase

    ''' <summary>
    ''' Every field uses a System.Data.SqlTypes type so it can hold SQL NULL; these types default to
    ''' their Null value, so a field never assigned is sent as NULL by Insert and Update.
    ''' </summary>
    Private m_bLog_In_DB As SqlBoolean
    Private m_bLog_Per_Mail As SqlBoolean
    Private m_bAktiv As SqlBoolean
    Private m_bLog_Mit_DTO As SqlBoolean
    ''' <summary>
    ''' Creation and change timestamps are only stored and sent; nothing in this class fills them
    ''' from the clock.
    ''' </summary>
    Private m_daMutiert_am As SqlDateTime
    Private m_daErstellt_am As SqlDateTime
    Private m_iVerarbeitungsart As SqlInt32
    Private m_iMail_Periodizitaet As SqlInt32
    Private m_iMandantnr As SqlInt32
    Private m_iMutierer As SqlInt32
    Private m_iApplNr As SqlInt32
    Private m_iEDOKA_Mitarbeiter As SqlInt32
    Private m_sReserve_2 As SqlString
    Private m_sOutputFormat As SqlString
    Private m_sReserve_1 As SqlString
    Private m_sInputverzeichnis As SqlString
    Private m_sMail_Empfaneger As SqlString
    Private m_sBezeichnung As SqlString
    Private m_sDTO_Parameter As SqlString

    ''' <summary>
    ''' Leaves every field at its Null default; the connection setup used by the methods is not done
    ''' here.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Overrides Function Insert() As Boolean

        Dim cmd As New SqlCommand
        cmd.CommandText = "dbo.[pr_edokaimport_FA_APPL_Insert]"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = Me.m_scoMainConnection

        Try

            ' Arguments are name, type, size, direction, nullable flag, precision, scale, source
            ' column, row version and value; source column and row version only matter to a data
            ' adapter. For VarChar the size caps what is sent, so a Bezeichnung of 60 characters
            ' reaches the procedure as its first 50.
            cmd.Parameters.Add(New SqlParameter("@sBezeichnung", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sBezeichnung))
            cmd.Parameters.Add(New SqlParameter("@iEDOKA_Mitarbeiter", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iEDOKA_Mitarbeiter))
            cmd.Parameters.Add(New SqlParameter("@sDTO_Parameter", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sDTO_Parameter))
            cmd.Parameters.Add(New SqlParameter("@sReserve_1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sReserve_1))
            cmd.Parameters.Add(New SqlParameter("@sReserve_2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sReserve_2))
            cmd.Parameters.Add(New SqlParameter("@sInputverzeichnis", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sInputverzeichnis))
            cmd.Parameters.Add(New SqlParameter("@bLog_Per_Mail", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bLog_Per_Mail))
            cmd.Parameters.Add(New SqlParameter("@bLog_In_DB", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bLog_In_DB))
            cmd.Parameters.Add(New SqlParameter("@bLog_Mit_DTO", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bLog_Mit_DTO))
            cmd.Parameters.Add(New SqlParameter("@sMail_Empfaneger", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sMail_Empfaneger))
            cmd.Parameters.Add(New SqlParameter("@iMail_Periodizitaet", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iMail_Periodizitaet))
            cmd.Parameters.Add(New SqlParameter("@iVerarbeitungsart", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iVerarbeitungsart))
            ' Precision 23 and scale 3 describe SQL Server datetime; the SqlDateTime value is
            ' passed as it stands, Null becoming NULL.
            cmd.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daErstellt_am))
            cmd.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daMutiert_am))
            cmd.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iMutierer))
            cmd.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bAktiv))
            cmd.Parameters.Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iMandantnr))
            cmd.Parameters.Add(New SqlParameter("@sOutputFormat", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sOutputFormat))
            ' With Output direction the current m_iApplNr is not sent; the procedure supplies the
            ' value, which is read back after execution.
            cmd.Parameters.Add(New SqlParameter("@iApplNr", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplNr))
            ' All five procedures report failure through this output; as an Output parameter, the
            ' m_iErrorCode passed in is not sent.
            cmd.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            ' When this object owns the connection it opens it here and closes it in Finally.
            ' Otherwise the connection belongs to the provider: it is neither opened nor closed
            ' here, so it must already be open, and a command on a connection with a pending
            ' transaction must be given that transaction or SqlClient refuses to run it.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Open the ConnectionObject
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            'Execute the Command
            cmd.ExecuteNonQuery()

            ' Only valid after ExecuteNonQuery has returned; this is what lets a caller read
            ' iApplNr for the row just created.
            Me.m_iApplNr = CType(cmd.Parameters("@iApplNr").Value, SqlInt32)

            Me.m_iErrorCode = CType(cmd.Parameters("@iErrorCode").Value, SqlInt32)
            ' A nonzero code such as 3 raises "reported the ErrorCode: 3", which the Catch below
            ' wraps at once, so callers see "clsFA_APPL::Insert::Error occured." with this message
            ' as InnerException.
            If Not (Me.m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure 'pr_edokaimport_FA_APPL_Insert' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            'Return result
            Return True

        Catch ex As Exception
            ' Every failure, whether from building parameters, opening, executing or the
            ' error-code check, is rethrown as a new exception naming class and method with the
            ' original kept as InnerException; the method therefore returns True or throws, never
            ' False.
            Throw New System.Exception("clsFA_APPL::Insert::Error occured.", ex)
        Finally
            ' Runs on success and on failure, so a connection this object opened is closed again
            ' even when the procedure fails; a provider's connection is left as it was.
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Close the ConnectionObject
                Me.m_scoMainConnection.Close()
            End If
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Overwrites the row whose key is m_iApplNr with the current value of every field, including
    ''' Null ones, so to change one column load the row with SelectOne first, or the unset fields go
    ''' to the procedure as NULL.
    ''' </summary>
    Public Overrides Function Update() As Boolean

        Dim cmd As New SqlCommand
        cmd.CommandText = "dbo.[pr_edokaimport_FA_APPL_Update]"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = Me.m_scoMainConnection

        Try

            ' Unlike in Insert, the key is an input here and the only parameter marked not
            ' nullable; the property setter refuses Null, but a new object still holds Null until
            ' a key is assigned.
            cmd.Parameters.Add(New SqlParameter("@iApplNr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplNr))
            cmd.Parameters.Add(New SqlParameter("@sBezeichnung", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sBezeichnung))
            cmd.Parameters.Add(New SqlParameter("@iEDOKA_Mitarbeiter", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iEDOKA_Mitarbeiter))
            cmd.Parameters.Add(New SqlParameter("@sDTO_Parameter", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sDTO_Parameter))
            cmd.Parameters.Add(New SqlParameter("@sReserve_1", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sReserve_1))
            cmd.Parameters.Add(New SqlParameter("@sReserve_2", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sReserve_2))
            cmd.Parameters.Add(New SqlParameter("@sInputverzeichnis", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sInputverzeichnis))
            cmd.Parameters.Add(New SqlParameter("@bLog_Per_Mail", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bLog_Per_Mail))
            cmd.Parameters.Add(New SqlParameter("@bLog_In_DB", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bLog_In_DB))
            cmd.Parameters.Add(New SqlParameter("@bLog_Mit_DTO", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bLog_Mit_DTO))
            cmd.Parameters.Add(New SqlParameter("@sMail_Empfaneger", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sMail_Empfaneger))
            cmd.Parameters.Add(New SqlParameter("@iMail_Periodizitaet", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iMail_Periodizitaet))
            cmd.Parameters.Add(New SqlParameter("@iVerarbeitungsart", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iVerarbeitungsart))
            cmd.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daErstellt_am))
            cmd.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, Me.m_daMutiert_am))
            cmd.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iMutierer))
            cmd.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, Me.m_bAktiv))
            cmd.Parameters.Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iMandantnr))
            cmd.Parameters.Add(New SqlParameter("@sOutputFormat", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, Me.m_sOutputFormat))
            ' Update returns no key, only the error code.
            cmd.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Open the ConnectionObject
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            'Execute the Command
            cmd.ExecuteNonQuery()

            ' Same check as Insert: nonzero means failure, reported through the wrapping exception
            ' rather than a False result.
            Me.m_iErrorCode = CType(cmd.Parameters("@iErrorCode").Value, SqlInt32)
            If Not (Me.m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure 'pr_edokaimport_FA_APPL_Update' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If
            ' Reached only when the error code is zero.
            Return True

        Catch ex As Exception
            Throw New System.Exception("clsFA_APPL::Update::Error occured.", ex)
        Finally
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Close the ConnectionObject
                Me.m_scoMainConnection.Close()
            End If
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Removes the row with key m_iApplNr, passing only the key and the error code; the other
    ''' fields keep their values afterwards, so the object still describes the deleted row.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        Dim cmd As New SqlCommand
        cmd.CommandText = "dbo.[pr_edokaimport_FA_APPL_Delete]"
        cmd.CommandType = CommandType.StoredProcedure
        cmd.Connection = Me.m_scoMainConnection

        Try

            ' The key must be set before this call; a fresh object would send NULL here.
            cmd.Parameters.Add(New SqlParameter("@iApplNr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplNr))
            cmd.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Open the ConnectionObject
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            'Execute the Command
            cmd.ExecuteNonQuery()

            ' Read after execution; a nonzero code, e.g. for a key the procedure rejects, ends in
            ' "clsFA_APPL::Delete::Error occured.".
            Me.m_iErrorCode = CType(cmd.Parameters("@iErrorCode").Value, SqlInt32)
            If Not (Me.m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure 'pr_edokaimport_FA_APPL_Delete' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            Return True

        Catch ex As Exception
            Throw New System.Exception("clsFA_APPL::Delete::Error occured.", ex)
        Finally
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Close the ConnectionObject
                Me.m_scoMainConnection.Close()
            End If
            cmd.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Loads the row with key m_iApplNr, copies its first row into the fields and also returns the
    ''' filled table named FA_APPL. With no match the table is empty and every field keeps its
    ''' earlier value, so check Rows.Count of the result, not the fields, to learn whether the key
    ''' was found.
    ''' </summary>
    Public Overrides Function SelectOne() As DataTable

        Dim cmd As New SqlCommand
        cmd.CommandText = "dbo.[pr_edokaimport_FA_APPL_SelectOne]"
        cmd.CommandType = CommandType.StoredProcedure
        Dim dt As New DataTable("FA_APPL")
        ' The adapter wraps cmd, so its Fill runs the procedure and reads the whole result set
        ' into dt.
        Dim da As New SqlDataAdapter(cmd)
        cmd.Connection = Me.m_scoMainConnection

        Try

            ' The key is the only input; all other fields are outputs of this method.
            cmd.Parameters.Add(New SqlParameter("@iApplNr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplNr))
            cmd.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Open the ConnectionObject
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            'Use Adapter to create a SqlDataReader
            da.Fill(dt)

            ' Output parameters are filled only once the result set has been read to the end and
            ' its reader closed, which Fill has done here, so this read must come after Fill.
            Me.m_iErrorCode = CType(cmd.Parameters("@iErrorCode").Value, SqlInt32)
            If Not (Me.m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure 'pr_edokaimport_FA_APPL_SelectOne' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            ' Only the first row is mapped; any further rows are left in the returned table.
            If dt.Rows.Count > 0 Then

                'This is only on row at the moment
                Me.m_iApplNr = CType(dt.Rows(0).Item("ApplNr"), Int32)

                ' Each column follows one rule: DBNull becomes the matching SqlTypes Null,
                ' anything else is converted to the CLR type and widened to the Sql type, e.g. a
                ' Log_Per_Mail bit of 1 becomes True and then SqlBoolean.True. A column name the
                ' procedure does not return makes Item throw, ending in the wrapped exception.
                If dt.Rows(0).Item("Bezeichnung") Is DBNull.Value Then
                    Me.m_sBezeichnung = SqlString.Null
                Else
                    Me.m_sBezeichnung = CType(dt.Rows(0).Item("Bezeichnung"), String)
                End If
                If dt.Rows(0).Item("EDOKA_Mitarbeiter") Is DBNull.Value Then
                    Me.m_iEDOKA_Mitarbeiter = SqlInt32.Null
                Else
                    Me.m_iEDOKA_Mitarbeiter = CType(dt.Rows(0).Item("EDOKA_Mitarbeiter"), Int32)
                End If
                If dt.Rows(0).Item("DTO_Parameter") Is DBNull.Value Then
                    Me.m_sDTO_Parameter = SqlString.Null
                Else
                    Me.m_sDTO_Parameter = CType(dt.Rows(0).Item("DTO_Parameter"), String)
                End If
                If dt.Rows(0).Item("Reserve_1") Is DBNull.Value Then
                    Me.m_sReserve_1 = SqlString.Null
                Else
                    Me.m_sReserve_1 = CType(dt.Rows(0).Item("Reserve_1"), String)
                End If
                If dt.Rows(0).Item("Reserve_2") Is DBNull.Value Then
                    Me.m_sReserve_2 = SqlString.Null
                Else
                    Me.m_sReserve_2 = CType(dt.Rows(0).Item("Reserve_2"), String)
                End If
                If dt.Rows(0).Item("Inputverzeichnis") Is DBNull.Value Then
                    Me.m_sInputverzeichnis = SqlString.Null
                Else
                    Me.m_sInputverzeichnis = CType(dt.Rows(0).Item("Inputverzeichnis"), String)
                End If
                ' Bit columns arrive as Boolean; Null stays distinct from False so Update can send
                ' NULL back unchanged.
                If dt.Rows(0).Item("Log_Per_Mail") Is DBNull.Value Then
                    Me.m_bLog_Per_Mail = SqlBoolean.Null
                Else
                    Me.m_bLog_Per_Mail = CType(dt.Rows(0).Item("Log_Per_Mail"), Boolean)
                End If
                If dt.Rows(0).Item("Log_In_DB") Is DBNull.Value Then
                    Me.m_bLog_In_DB = SqlBoolean.Null
                Else
                    Me.m_bLog_In_DB = CType(dt.Rows(0).Item("Log_In_DB"), Boolean)
                End If
                If dt.Rows(0).Item("Log_Mit_DTO") Is DBNull.Value Then
                    Me.m_bLog_Mit_DTO = SqlBoolean.Null
                Else
                    Me.m_bLog_Mit_DTO = CType(dt.Rows(0).Item("Log_Mit_DTO"), Boolean)
                End If
                If dt.Rows(0).Item("Mail_Empfaneger") Is DBNull.Value Then
                    Me.m_sMail_Empfaneger = SqlString.Null
                Else
                    Me.m_sMail_Empfaneger = CType(dt.Rows(0).Item("Mail_Empfaneger"), String)
                End If
                If dt.Rows(0).Item("Mail_Periodizitaet") Is DBNull.Value Then
                    Me.m_iMail_Periodizitaet = SqlInt32.Null
                Else
                    Me.m_iMail_Periodizitaet = CType(dt.Rows(0).Item("Mail_Periodizitaet"), Int32)
                End If
                If dt.Rows(0).Item("Verarbeitungsart") Is DBNull.Value Then
                    Me.m_iVerarbeitungsart = SqlInt32.Null
                Else
                    Me.m_iVerarbeitungsart = CType(dt.Rows(0).Item("Verarbeitungsart"), Int32)
                End If
                ' datetime columns arrive as DateTime and are widened to SqlDateTime.
                If dt.Rows(0).Item("erstellt_am") Is DBNull.Value Then
                    Me.m_daErstellt_am = SqlDateTime.Null
                Else
                    Me.m_daErstellt_am = CType(dt.Rows(0).Item("erstellt_am"), DateTime)
                End If
                If dt.Rows(0).Item("mutiert_am") Is DBNull.Value Then
                    Me.m_daMutiert_am = SqlDateTime.Null
                Else
                    Me.m_daMutiert_am = CType(dt.Rows(0).Item("mutiert_am"), DateTime)
                End If
                If dt.Rows(0).Item("mutierer") Is DBNull.Value Then
                    Me.m_iMutierer = SqlInt32.Null
                Else
                    Me.m_iMutierer = CType(dt.Rows(0).Item("mutierer"), Int32)
                End If
                If dt.Rows(0).Item("aktiv") Is DBNull.Value Then
                    Me.m_bAktiv = SqlBoolean.Null
                Else
                    Me.m_bAktiv = CType(dt.Rows(0).Item("aktiv"), Boolean)
                End If
                If dt.Rows(0).Item("mandantnr") Is DBNull.Value Then
                    Me.m_iMandantnr = SqlInt32.Null
                Else
                    Me.m_iMandantnr = CType(dt.Rows(0).Item("mandantnr"), Int32)
                End If
                If dt.Rows(0).Item("OutputFormat") Is DBNull.Value Then
                    Me.m_sOutputFormat = SqlString.Null
                Else
                    Me.m_sOutputFormat = CType(dt.Rows(0).Item("OutputFormat"), String)
                End If
            End If

            ' Returned also when empty, so callers get a table in every successful case.
            Return dt

        Catch ex As Exception
            ' Wraps failures from Fill, the error-code check or the column mapping; fields
            ' assigned before a mapping failure keep their new values.
            Throw New System.Exception("clsFA_APPL::SelectOne::Error occured.", ex)
        Finally
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Close the ConnectionObject
                Me.m_scoMainConnection.Close()
            End If
            cmd.Dispose()
            ' The adapter is disposed as well; the returned DataTable holds its own rows and stays
            ' usable.
            da.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns every row the procedure yields in a table named FA_APPL without reading or changing
    ''' any field, so it needs no key.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable

        Dim cmd As New SqlCommand
        cmd.CommandText = "dbo.[pr_edokaimport_FA_APPL_SelectAll]"
        cmd.CommandType = CommandType.StoredProcedure
        Dim dt As New DataTable("FA_APPL")
        Dim da As New SqlDataAdapter(cmd)
        cmd.Connection = Me.m_scoMainConnection

        Try

            ' The error code is the only parameter; no filter is passed.
            cmd.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))

            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Open the ConnectionObject
                Me.m_scoMainConnection.Open()
            Else
                If Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            'Use Adapter to create a SqlDataReader
            da.Fill(dt)
            ' As in SelectOne, this must follow Fill so the output value is present.
            Me.m_iErrorCode = CType(cmd.Parameters("@iErrorCode").Value, SqlInt32)
            If Not (Me.m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure 'pr_edokaimport_FA_APPL_SelectAll' reported the ErrorCode: " & Me.m_iErrorCode.ToString)
            End If

            Return dt

        Catch ex As Exception
            ' Same wrapping as the other methods, naming SelectAll.
            Throw New System.Exception("clsFA_APPL::SelectAll::Error occured.", ex)
        Finally
            If Me.m_bMainConnectionIsCreatedLocal = True Then
                ' Close the ConnectionObject
                Me.m_scoMainConnection.Close()
            End If
            cmd.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' The only property with a guard: setting Null throws ArgumentOutOfRangeException naming
    ''' iApplNr, since Update, Delete and SelectOne key on this value. Insert replaces whatever is
    ''' set here with the generated key.
    ''' </summary>
    Public Property iApplNr() As SqlInt32
        Get
            Return Me.m_iApplNr
        End Get
        Set(ByVal Value As SqlInt32)
            If Value.IsNull Then
                Throw New System.ArgumentOutOfRangeException("iApplNr", "iApplNr can't be NULL")
            Else
                Me.m_iApplNr = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Insert and Update send at most 50 characters of this value.
    ''' </summary>
    Public Property sBezeichnung() As SqlString
        Get
            Return Me.m_sBezeichnung
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sBezeichnung = Value
        End Set
    End Property

    Public Property iEDOKA_Mitarbeiter() As SqlInt32
        Get
            Return Me.m_iEDOKA_Mitarbeiter
        End Get
        Set(ByVal Value As SqlInt32)
            Me.m_iEDOKA_Mitarbeiter = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert and Update send at most 1024 characters of this value.
    ''' </summary>
    Public Property sDTO_Parameter() As SqlString
        Get
            Return Me.m_sDTO_Parameter
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sDTO_Parameter = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent with a 50-character limit, while sReserve_2 has 255.
    ''' </summary>
    Public Property sReserve_1() As SqlString
        Get
            Return Me.m_sReserve_1
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sReserve_1 = Value
        End Set
    End Property

    Public Property sReserve_2() As SqlString
        Get
            Return Me.m_sReserve_2
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sReserve_2 = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert and Update send at most 255 characters of this value.
    ''' </summary>
    Public Property sInputverzeichnis() As SqlString
        Get
            Return Me.m_sInputverzeichnis
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sInputverzeichnis = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent as a bit; Null is sent as NULL rather than as False.
    ''' </summary>
    Public Property bLog_Per_Mail() As SqlBoolean
        Get
            Return Me.m_bLog_Per_Mail
        End Get
        Set(ByVal Value As SqlBoolean)
            Me.m_bLog_Per_Mail = Value
        End Set
    End Property

    Public Property bLog_In_DB() As SqlBoolean
        Get
            Return Me.m_bLog_In_DB
        End Get
        Set(ByVal Value As SqlBoolean)
            Me.m_bLog_In_DB = Value
        End Set
    End Property

    Public Property bLog_Mit_DTO() As SqlBoolean
        Get
            Return Me.m_bLog_Mit_DTO
        End Get
        Set(ByVal Value As SqlBoolean)
            Me.m_bLog_Mit_DTO = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert and Update send at most 255 characters of this value.
    ''' </summary>
    Public Property sMail_Empfaneger() As SqlString
        Get
            Return Me.m_sMail_Empfaneger
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sMail_Empfaneger = Value
        End Set
    End Property

    ''' <summary>
    ''' Stored and sent as given; no check on its range is made here.
    ''' </summary>
    Public Property iMail_Periodizitaet() As SqlInt32
        Get
            Return Me.m_iMail_Periodizitaet
        End Get
        Set(ByVal Value As SqlInt32)
            Me.m_iMail_Periodizitaet = Value
        End Set
    End Property

    Public Property iVerarbeitungsart() As SqlInt32
        Get
            Return Me.m_iVerarbeitungsart
        End Get
        Set(ByVal Value As SqlInt32)
            Me.m_iVerarbeitungsart = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert and Update pass this as given; SelectOne fills it from the erstellt_am column.
    ''' </summary>
    Public Property daErstellt_am() As SqlDateTime
        Get
            Return Me.m_daErstellt_am
        End Get
        Set(ByVal Value As SqlDateTime)
            Me.m_daErstellt_am = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled by SelectOne from mutiert_am and otherwise only sent as given.
    ''' </summary>
    Public Property daMutiert_am() As SqlDateTime
        Get
            Return Me.m_daMutiert_am
        End Get
        Set(ByVal Value As SqlDateTime)
            Me.m_daMutiert_am = Value
        End Set
    End Property

    Public Property iMutierer() As SqlInt32
        Get
            Return Me.m_iMutierer
        End Get
        Set(ByVal Value As SqlInt32)
            Me.m_iMutierer = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent and loaded like the other bit fields; Null, False and True are kept apart.
    ''' </summary>
    Public Property bAktiv() As SqlBoolean
        Get
            Return Me.m_bAktiv
        End Get
        Set(ByVal Value As SqlBoolean)
            Me.m_bAktiv = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent by Insert and Update and filled by SelectOne from the mandantnr column.
    ''' </summary>
    Public Property iMandantnr() As SqlInt32
        Get
            Return Me.m_iMandantnr
        End Get
        Set(ByVal Value As SqlInt32)
            Me.m_iMandantnr = Value
        End Set
    End Property

    ''' <summary>
    ''' Insert and Update send at most 50 characters of this value.
    ''' </summary>
    Public Property sOutputFormat() As SqlString
        Get
            Return Me.m_sOutputFormat
        End Get
        Set(ByVal Value As SqlString)
            Me.m_sOutputFormat = Value
        End Set
    End Property

End Class
End Namespace
