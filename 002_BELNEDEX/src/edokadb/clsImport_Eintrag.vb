' Maps one row of the import entry table to typed fields and moves it to and from SQL Server
' through five stored procedures: insert, update, delete, select by key and select all. Each
' database method follows the same sequence: build a stored-procedure command from the current
' field values, then either open a connection it owns or join the provider's pending transaction.
' It then runs the command, reads the @iErrorCode output, and wraps any non-zero code or other
' failure in an exception. The key field ties the calls together: Insert fills it from an output
' parameter, and Update, Delete and SelectOne send it to pick the row. SelectOne copies a whole
' row back into the fields, while the other methods change only the key (Insert) and the error
' code.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
    ''' <summary>
    ''' The connection, its ownership flag, the connection provider and the error code field are
    ''' inherited and not declared here. This class supplies the procedure names, the parameter
    ''' lists with their sizes, and the column-to-field mapping.
    ''' </summary>
    Public Class clsImport_Eintrag
        Inherits clsDBInteractionBase

        Public Sub New()
            ' No fields are initialised here, so every SqlTypes field starts at its type's default
            ' until a setter or SelectOne assigns it.
            MyBase.new()
        End Sub

#Region "Fields"

        ''' <summary>
        ''' Every field uses a SqlTypes type so a database NULL can be held as the type's Null value
        ''' and passed unchanged as a parameter value. SelectOne maps DBNull columns to these Null
        ''' values.
        ''' </summary>
        Dim m_daTS As SqlTypes.SqlDateTime
        ''' <summary>
        ''' Row key. Insert sets it from the procedure's output, and Update, Delete and SelectOne
        ''' send it as their only row selector. Its property setter rejects Null, but the field
        ''' itself is only defaulted, so set it or call Insert first.
        ''' </summary>
        Dim m_iImport_Eintragnr As SqlTypes.SqlInt32
        Dim m_iImport_JobNr As SqlTypes.SqlInt32
        Dim m_sEDOKA_Dokumentid As SqlTypes.SqlString
        Dim m_sStatustext As SqlTypes.SqlString
        Dim m_sEDOKA_Dokumenttyp As SqlTypes.SqlString
        ''' <summary>
        ''' Sent as VarChar with size 4096, the largest parameter in the lists below.
        ''' </summary>
        Dim m_sIndexdaten As SqlTypes.SqlString
        Dim m_sApplikationsnr As SqlTypes.SqlString
        Dim m_sPartnernr As SqlTypes.SqlString
        Dim m_sRecordNo As SqlTypes.SqlString
        Dim m_sDateityp As SqlTypes.SqlString
        Dim m_sStatus As SqlTypes.SqlString
        Dim m_sDateiname As SqlTypes.SqlString

#End Region

#Region "DB-Access Functions"

        ''' <summary>
        ''' Adds a new row from the current field values and stores the number returned by the
        ''' procedure in the key field. It returns True only when the reported error code is 0; any
        ''' other outcome ends in an exception.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_inport_Import_Eintrag_Insert]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection

            Try
                ' The sizes given to the string parameters cap how many characters are sent. For
                ' example, a 12-character partner number with size 9 reaches the procedure as its
                ' first 9 characters, so the sizes must match the procedure's declared lengths.
                cmdToExecute.Parameters.Add(New SqlParameter("@iImport_JobNr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iImport_JobNr))
                cmdToExecute.Parameters.Add(New SqlParameter("@daTS", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daTS))
                cmdToExecute.Parameters.Add(New SqlParameter("@sRecordNo", SqlDbType.VarChar, 4, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sRecordNo))
                cmdToExecute.Parameters.Add(New SqlParameter("@sPartnernr", SqlDbType.VarChar, 9, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sDateityp", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDateityp))
                cmdToExecute.Parameters.Add(New SqlParameter("@sDateiname", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDateiname))
                cmdToExecute.Parameters.Add(New SqlParameter("@sStatus", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sStatus))
                cmdToExecute.Parameters.Add(New SqlParameter("@sStatustext", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sStatustext))
                cmdToExecute.Parameters.Add(New SqlParameter("@sEDOKA_Dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEDOKA_Dokumentid))
                cmdToExecute.Parameters.Add(New SqlParameter("@sEDOKA_Dokumenttyp", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEDOKA_Dokumenttyp))
                cmdToExecute.Parameters.Add(New SqlParameter("@sApplikationsnr", SqlDbType.VarChar, 4, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sApplikationsnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sIndexdaten", SqlDbType.VarChar, 4096, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sIndexdaten))

                ' The key is an output here, not an input, because the procedure assigns it. The
                ' field's previous value plays no part in choosing the row.
                cmdToExecute.Parameters.Add(New SqlParameter("@iImport_Eintragnr", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iImport_Eintragnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' When this object created the connection itself, it opens it for this one call
                ' and closes it again in Finally. Otherwise the provider owns the connection, this
                ' method neither opens nor closes it, and the command is attached to the
                ' provider's current transaction only if one is pending.
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
                Else
                    If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Execute query.
                cmdToExecute.ExecuteNonQuery()

                ' Reading the outputs must come after ExecuteNonQuery, since the output parameter
                ' values are only filled in once the procedure has run.
                m_iImport_Eintragnr = cmdToExecute.Parameters("@iImport_Eintragnr").Value
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

                ' A zero error code means success. For example, a code of 5 raises "…reported the
                ' ErrorCode: 5", which the Catch below then wraps again.
                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Eintrag_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
                Else
                    Return True
                End If
            Catch es As Exception
                ' Every failure, including the error-code exception thrown just above, reaches
                ' callers as this outer exception, with the original as InnerException.
                Throw New Exception("clsImport_Eintrag::Insert::Error occured.", es)
            Finally
                ' Runs on success and on failure, so a connection this object opened is never left
                ' open after the call.
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If

                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Rewrites every column of the row selected by the key with the current field values,
        ''' including fields that hold Null. It returns True only when the procedure reports error
        ''' code 0.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_inport_Import_Eintrag_Update]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection

            Try
                ' Passed with isNullable False because it identifies the row. The key field is not
                ' changed by this method.
                cmdToExecute.Parameters.Add(New SqlParameter("@iImport_Eintragnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iImport_Eintragnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@iImport_JobNr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iImport_JobNr))
                cmdToExecute.Parameters.Add(New SqlParameter("@daTS", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daTS))
                cmdToExecute.Parameters.Add(New SqlParameter("@sRecordNo", SqlDbType.VarChar, 4, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sRecordNo))
                cmdToExecute.Parameters.Add(New SqlParameter("@sPartnernr", SqlDbType.VarChar, 9, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sPartnernr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sDateityp", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDateityp))
                cmdToExecute.Parameters.Add(New SqlParameter("@sDateiname", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDateiname))
                cmdToExecute.Parameters.Add(New SqlParameter("@sStatus", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sStatus))
                cmdToExecute.Parameters.Add(New SqlParameter("@sStatustext", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sStatustext))
                cmdToExecute.Parameters.Add(New SqlParameter("@sEDOKA_Dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEDOKA_Dokumentid))
                cmdToExecute.Parameters.Add(New SqlParameter("@sEDOKA_Dokumenttyp", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sEDOKA_Dokumenttyp))
                cmdToExecute.Parameters.Add(New SqlParameter("@sApplikationsnr", SqlDbType.VarChar, 4, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sApplikationsnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@sIndexdaten", SqlDbType.VarChar, 4096, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sIndexdaten))

                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Uses the same connection ownership and transaction rule as Insert.
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
                Else
                    If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Execute query.
                cmdToExecute.ExecuteNonQuery()

                ' Only the error code comes back. No other field is refreshed from the database
                ' after the update.
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Eintrag_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
                Else
                    Return True
                End If
            Catch es As Exception
                ' Wraps both the error-code exception and driver errors, matching Insert.
                Throw New Exception("clsImport_Eintrag::Update::Error occured.", es)
            Finally
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If

                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Removes the row selected by the key and returns True when the procedure reports code 0.
        ''' The object's fields keep their values afterwards, so Insert could write them back as a
        ''' new row.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_inport_Import_Eintrag_Delete]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection

            Try
                ' The key is the only input, and no other field affects which row is deleted.
                cmdToExecute.Parameters.Add(New SqlParameter("@iImport_Eintragnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iImport_Eintragnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Uses the same connection ownership and transaction rule as Insert.
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
                Else
                    If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Execute query.
                cmdToExecute.ExecuteNonQuery()

                ' Read after execution; a non-zero value turns into the exception below.
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Eintrag_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
                Else
                    Return True
                End If
            Catch es As Exception
                Throw New Exception("clsImport_Eintrag::Delete::Error occured.", es)
            Finally
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If

                cmdToExecute.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Loads the row for the current key into a DataTable named "Import_Eintrag" and, if a row
        ''' came back, copies its columns into the fields. When no row matches, it returns an empty
        ''' table and leaves every field as it was.
        ''' </summary>
        Public Overrides Function SelectOne() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_inport_Import_Eintrag_SelectOne]"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim ReturnTable As DataTable = New DataTable("Import_Eintrag")
            ' The adapter keeps a reference to the command, so the connection and parameters set
            ' on the command afterwards still apply when Fill runs.
            Dim adptAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = m_scoMainConnection

            Try
                cmdToExecute.Parameters.Add(New SqlParameter("@iImport_Eintragnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iImport_Eintragnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Uses the same connection ownership and transaction rule as Insert.
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
                Else
                    If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Execute query.
                adptAdapter.Fill(ReturnTable)

                ' Checked after Fill, so rows may already be in ReturnTable when a non-zero code
                ' causes the exception and the table is discarded.
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Eintrag_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                ' Only the first row is used; any further rows the procedure returns stay in the
                ' table but are not mapped to fields.
                If (ReturnTable.Rows.Count > 0) Then
                    ' Converted without a DBNull check, unlike the columns below, so this column
                    ' must hold a value for the mapping to succeed.
                    m_iImport_Eintragnr = CType(ReturnTable.Rows(0)("Import_Eintragnr"), Integer)
                    ' Each nullable column follows the same pattern: DBNull becomes the field
                    ' type's Null, and anything else is converted to Integer, Date or String and
                    ' stored. A later Update then sends NULL back for those columns rather than an
                    ' empty value.
                    If (ReturnTable.Rows(0)("Import_JobNr") Is System.DBNull.Value) Then
                        m_iImport_JobNr = System.Data.SqlTypes.SqlInt32.Null
                    Else
                        m_iImport_JobNr = CType(ReturnTable.Rows(0)("Import_JobNr"), Integer)
                    End If
                    If (ReturnTable.Rows(0)("TS") Is System.DBNull.Value) Then
                        m_daTS = System.Data.SqlTypes.SqlDateTime.Null
                    Else
                        m_daTS = CType(ReturnTable.Rows(0)("TS"), Date)
                    End If
                    If (ReturnTable.Rows(0)("RecordNo") Is System.DBNull.Value) Then
                        m_sRecordNo = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sRecordNo = CType(ReturnTable.Rows(0)("RecordNo"), String)
                    End If
                    If (ReturnTable.Rows(0)("Partnernr") Is System.DBNull.Value) Then
                        m_sPartnernr = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sPartnernr = CType(ReturnTable.Rows(0)("Partnernr"), String)
                    End If
                    If (ReturnTable.Rows(0)("Dateityp") Is System.DBNull.Value) Then
                        m_sDateityp = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sDateityp = CType(ReturnTable.Rows(0)("Dateityp"), String)
                    End If
                    If (ReturnTable.Rows(0)("Dateiname") Is System.DBNull.Value) Then
                        m_sDateiname = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sDateiname = CType(ReturnTable.Rows(0)("Dateiname"), String)
                    End If
                    If (ReturnTable.Rows(0)("Status") Is System.DBNull.Value) Then
                        m_sStatus = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sStatus = CType(ReturnTable.Rows(0)("Status"), String)
                    End If
                    If (ReturnTable.Rows(0)("Statustext") Is System.DBNull.Value) Then
                        m_sStatustext = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sStatustext = CType(ReturnTable.Rows(0)("Statustext"), String)
                    End If
                    If (ReturnTable.Rows(0)("EDOKA_Dokumentid") Is System.DBNull.Value) Then
                        m_sEDOKA_Dokumentid = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sEDOKA_Dokumentid = CType(ReturnTable.Rows(0)("EDOKA_Dokumentid"), String)
                    End If
                    If (ReturnTable.Rows(0)("EDOKA_Dokumenttyp") Is System.DBNull.Value) Then
                        m_sEDOKA_Dokumenttyp = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sEDOKA_Dokumenttyp = CType(ReturnTable.Rows(0)("EDOKA_Dokumenttyp"), String)
                    End If
                    If (ReturnTable.Rows(0)("Applikationsnr") Is System.DBNull.Value) Then
                        m_sApplikationsnr = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sApplikationsnr = CType(ReturnTable.Rows(0)("Applikationsnr"), String)
                    End If
                    If (ReturnTable.Rows(0)("Indexdaten") Is System.DBNull.Value) Then
                        m_sIndexdaten = System.Data.SqlTypes.SqlString.Null
                    Else
                        m_sIndexdaten = CType(ReturnTable.Rows(0)("Indexdaten"), String)
                    End If
                End If

                ' Callers get both the populated fields and the raw table, including every column
                ' the procedure returned.
                Return ReturnTable
            Catch es As Exception
                Throw New Exception("clsImport_Eintrag::SelectOne::Error occured.", es)
            Finally
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If

                ' The adapter is disposed here as well because this method created it together
                ' with the command.
                cmdToExecute.Dispose()
                adptAdapter.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Returns every row the procedure yields as a DataTable named "Import_Eintrag". Apart from
        ''' the error code, no fields are read or written, so the current object's state has no
        ''' effect on the result.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand

            cmdToExecute.CommandText = "dbo.[pr_inport_Import_Eintrag_SelectAll]"
            cmdToExecute.CommandType = CommandType.StoredProcedure

            Dim ReturnTable As DataTable = New DataTable("Import_Eintrag")
            Dim adptAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)

            cmdToExecute.Connection = m_scoMainConnection

            Try
                ' The error code is the only parameter, and the procedure takes no filter values
                ' from this object.
                cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Uses the same connection ownership and transaction rule as Insert.
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
                Else
                    If (m_cpMainConnectionProvider.bIsTransactionPending = True) Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Execute query.
                adptAdapter.Fill(ReturnTable)

                ' As in SelectOne, this is read after Fill, and a non-zero code discards the
                ' filled table by throwing.
                m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Eintrag_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
                Else
                    Return ReturnTable
                End If
            Catch es As Exception
                Throw New Exception("clsImport_Eintrag::SelectAll::Error occured.", es)
            Finally
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If

                cmdToExecute.Dispose()
                adptAdapter.Dispose()
            End Try

        End Function

#End Region

#Region "Properties"

        ''' <summary>
        ''' The getter may still return Null if the key was never set through this property, Insert
        ''' or SelectOne.
        ''' </summary>
        Public Property iImport_Eintragnr() As SqlTypes.SqlInt32
            Get
                Return m_iImport_Eintragnr
            End Get
            Set(ByVal Value As SqlTypes.SqlInt32)
                ' Null is refused because Update, Delete and SelectOne send this value as a
                ' non-nullable key. The exception carries the property name as its parameter name.
                If (Value.IsNull = True) Then
                    Throw New ArgumentOutOfRangeException("iImport_Eintragnr", "iImport_Eintragnr can't be NULL")
                Else
                    m_iImport_Eintragnr = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' This and the remaining setters store any value, Null included, without checks. Length
        ''' limits are applied only when the value is sent, through the parameter sizes in the
        ''' database methods.
        ''' </summary>
        Public Property iImport_JobNr() As SqlTypes.SqlInt32
            Get
                Return m_iImport_JobNr
            End Get
            Set(ByVal Value As SqlTypes.SqlInt32)
                m_iImport_JobNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent with precision 23 and scale 3.
        ''' </summary>
        Public Property daTS() As SqlTypes.SqlDateTime
            Get
                Return m_daTS
            End Get
            Set(ByVal Value As SqlTypes.SqlDateTime)
                m_daTS = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent as VarChar with size 4.
        ''' </summary>
        Public Property sRecordNo() As SqlTypes.SqlString
            Get
                Return m_sRecordNo
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sRecordNo = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent as VarChar with size 9, so longer values are cut to 9 characters on Insert and
        ''' Update.
        ''' </summary>
        Public Property sPartnernr() As SqlTypes.SqlString
            Get
                Return m_sPartnernr
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sPartnernr = Value
            End Set
        End Property

        Public Property sDateityp() As SqlTypes.SqlString
            Get
                Return m_sDateityp
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sDateityp = Value
            End Set
        End Property

        Public Property sDateiname() As SqlTypes.SqlString
            Get
                Return m_sDateiname
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sDateiname = Value
            End Set
        End Property

        Public Property sStatus() As SqlTypes.SqlString
            Get
                Return m_sStatus
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sStatus = Value
            End Set
        End Property

        Public Property sStatustext() As SqlTypes.SqlString
            Get
                Return m_sStatustext
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sStatustext = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent as VarChar with size 22.
        ''' </summary>
        Public Property sEDOKA_Dokumentid() As SqlTypes.SqlString
            Get
                Return m_sEDOKA_Dokumentid
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sEDOKA_Dokumentid = Value
            End Set
        End Property

        Public Property sEDOKA_Dokumenttyp() As SqlTypes.SqlString
            Get
                Return m_sEDOKA_Dokumenttyp
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sEDOKA_Dokumenttyp = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent as VarChar with size 4.
        ''' </summary>
        Public Property sApplikationsnr() As SqlTypes.SqlString
            Get
                Return m_sApplikationsnr
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sApplikationsnr = Value
            End Set
        End Property

        ''' <summary>
        ''' Holds up to 4096 characters as sent by Insert and Update.
        ''' </summary>
        Public Property sIndexdaten() As SqlTypes.SqlString
            Get
                Return m_sIndexdaten
            End Get
            Set(ByVal Value As SqlTypes.SqlString)
                m_sIndexdaten = Value
            End Set
        End Property

#End Region

    End Class
End Namespace
