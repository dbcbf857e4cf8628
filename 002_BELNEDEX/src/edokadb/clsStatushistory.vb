' Maps one row of the statushistory table onto private Sql-typed fields and moves it to and from
' SQL Server through five stored procedures. Callers fill the fields through the properties, then
' call Insert, Update or Delete, or set iStatushistorynr and call SelectOne to load the fields
' from the database. SelectAll returns every row without touching the fields. Each method runs the
' same sequence: build a stored-procedure command from the fields, open the connection if it was
' created locally or else join the provider's pending transaction, execute, read the @iErrorCode
' output, and close the local connection in Finally. The connection, the provider and the error
' code are inherited state that all methods share.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports BELNEDEX.objects

Namespace edokadb

#Region " clsStatushistory "
    ''' <summary>
    ''' Inherits the connection fields, the connection provider and m_iErrorCode from
    ''' clsDBInteractionBase, and overrides the five database methods that base declares.
    ''' </summary>
    Public Class clsStatushistory
        Inherits clsDBInteractionBase

        'table columns
        Private m_bAktiv As SqlBoolean
        ''' <summary>
        ''' The Sql types let each column carry NULL, and a field holding Null is sent to the
        ''' procedures as a database NULL rather than a default such as zero or an empty date.
        ''' </summary>
        Private m_daErstellt_am As SqlDateTime
        Private m_daMutiert_am As SqlDateTime
        Private m_iMutierer As SqlInt32
        Private m_iVerantwortlich As SqlInt32
        ''' <summary>
        ''' Key that Update, Delete and SelectOne send to locate the row; its property setter
        ''' refuses Null.
        ''' </summary>
        Private m_iStatushistorynr As SqlInt32
        Private m_iMandantnr As SqlInt32
        Private m_iStatus As SqlInt32
        ''' <summary>
        ''' Sent as VarChar with size 22 on every parameter that carries it.
        ''' </summary>
        Private m_sDokumentid As SqlString 'varchar(22)

        ' this is the default constructor
        ' the sqlconnection-object has to be passed from the application
        ' via the attribute eMainConnection (from the clsDBInteractionBase class)
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sends every field to pr_statushistory_Insert, including m_iStatushistorynr as an input,
        ''' so the caller supplies the key and nothing reads it back. Returns True on success; on
        ''' any failure it throws and never returns False.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "dbo.[pr_statushistory_Insert]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            ' The command takes the inherited connection as it is; whether it gets opened depends
            ' on the branch further down.
            cmdToExecute.Connection = m_scoMainConnection
            Try
                With cmdToExecute.Parameters
                    ' The False in the constructor marks the key and status parameters as not
                    ' nullable, matching the setters that reject Null; every other input passes
                    ' True.
                    .Add(New SqlParameter("@istatushistorynr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iStatushistorynr))
                    .Add(New SqlParameter("@istatus", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iStatus))
                    .Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iMandantnr))
                    .Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", System.Data.DataRowVersion.Proposed, m_bAktiv))
                    ' DateTime parameters use size 8, precision 23 and scale 3, the values SQL
                    ' Server reports for its datetime type.
                    .Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", System.Data.DataRowVersion.Proposed, m_daErstellt_am))
                    .Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", System.Data.DataRowVersion.Proposed, m_daMutiert_am))
                    .Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iMutierer))
                    .Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, m_sDokumentid))
                    .Add(New SqlParameter("@iverantwortlich", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iVerantwortlich))
                    ' Receives the procedure's status code, which is read back once
                    ' ExecuteNonQuery has finished.
                    .Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iErrorCode))
                End With

                ' A locally created connection is opened here and closed in Finally. A connection
                ' from the provider is not opened here, so it must already be open; if a
                ' transaction is pending, the command joins it so the insert commits or rolls back
                ' with the rest of that transaction.
                If m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                cmdToExecute.ExecuteNonQuery()
                ' Output values are filled only after execution, so this read has to follow
                ' ExecuteNonQuery.
                m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

                ' Any code other than zero counts as failure, and SqlInt32.Equals gives False for
                ' a Null code, so a NULL result fails too. This Throw is caught below: a code of 5
                ' reaches the caller as 'clsStatushistory::Insert::Error occured.' with an inner
                ' message ending 'reported the ErrorCode: 5'.
                If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                    Throw New Exception("Stored Procedure 'pr_statushistory_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If
                Insert = True
            Catch ex As Exception
                ' Wraps every failure, whether from opening, executing, casting or the error-code
                ' check, and keeps the original as InnerException.
                Throw New Exception("clsStatushistory::Insert::Error occured.", ex)
            Finally
                ' Runs on success and on failure; only a locally created connection is closed, so
                ' the provider's shared connection and transaction outlive this call.
                If m_bMainConnectionIsCreatedLocal Then m_scoMainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        Public Overrides Function Update() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "dbo.[pr_statushistory_Update]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection
            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@istatushistorynr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iStatushistorynr))
                    .Add(New SqlParameter("@istatus", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iStatus))
                    .Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iMandantnr))
                    .Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", System.Data.DataRowVersion.Proposed, m_bAktiv))
                    .Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", System.Data.DataRowVersion.Proposed, m_daErstellt_am))
                    .Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", System.Data.DataRowVersion.Proposed, m_daMutiert_am))
                    .Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iMutierer))
                    .Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, m_sDokumentid))
                    .Add(New SqlParameter("@iverantwortlich", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iVerantwortlich))
                    .Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iErrorCode))
                End With

                If m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                cmdToExecute.ExecuteNonQuery()
                m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

                If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                    Throw New Exception("Stored Procedure 'pr_statushistory_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If
                ' As with Insert, the caller gets True or an exception, never False.
                Update = True
            Catch ex As Exception
                Throw New Exception("clsStatushistory::Update::Error occured.", ex)
            Finally
                If m_bMainConnectionIsCreatedLocal Then m_scoMainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Needs only the key, so set iStatushistorynr before calling; the other fields are not
        ''' sent and keep their values afterwards.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "dbo.[pr_statushistory_Delete]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection
            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@istatushistorynr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iStatushistorynr))
                    .Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iErrorCode))
                End With

                If m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                cmdToExecute.ExecuteNonQuery()
                m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

                If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                    Throw New Exception("Stored Procedure 'pr_statushistory_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If
                Delete = True
            Catch ex As Exception
                Throw New Exception("clsStatushistory::Delete::Error occured.", ex)
            Finally
                If m_bMainConnectionIsCreatedLocal Then m_scoMainConnection.Close()
                cmdToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads one row by key into the fields and also returns it as a DataTable named
        ''' statushistory; set iStatushistorynr first.
        ''' </summary>
        Public Overrides Function SelectOne() As System.Data.DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "dbo.[pr_statushistory_SelectOne]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim daToExecute As SqlDataAdapter
            Dim dtReturn As DataTable = New DataTable("statushistory")
            ' The adapter wraps this same command, so the parameters and transaction attached
            ' below also apply to its Fill.
            daToExecute = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = m_scoMainConnection
            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@istatushistorynr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iStatushistorynr))
                    .Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iErrorCode))
                End With

                If m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' Fill runs the procedure and reads the result rows; the output code is read only
                ' afterwards, because output parameters are available only once the result set has
                ' been consumed.
                daToExecute.Fill(dtReturn)
                m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

                If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                    Throw New Exception("Stored Procedure 'pr_statushistory_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                ' With no matching row the table is empty, the fields keep whatever they held
                ' before, and no exception is raised, so callers must check Rows.Count to tell the
                ' cases apart. If the procedure returns several rows, only the first is copied.
                If dtReturn.Rows.Count > 0 Then
                    ' statushistorynr and status are cast without a DBNull check, matching their
                    ' non-nullable parameters; a NULL in either would make the cast throw and come
                    ' out as the wrapped SelectOne error. Every other column maps DBNull to the
                    ' matching Sql Null.
                    m_iStatushistorynr = New SqlInt32(CType(dtReturn.Rows(0)("statushistorynr"), Int32)) '0
                    m_iStatus = New SqlInt32(CType(dtReturn.Rows(0)("status"), Int32)) '1
                    If dtReturn.Rows(0)("mandantnr") Is System.DBNull.Value Then
                        m_iMandantnr = SqlInt32.Null '2
                    Else
                        m_iMandantnr = New SqlInt32(CType(dtReturn.Rows(0)("mandantnr"), Int32)) '2
                    End If
                    If dtReturn.Rows(0)("aktiv") Is System.DBNull.Value Then
                        m_bAktiv = SqlBoolean.Null '3
                    Else
                        m_bAktiv = New SqlBoolean(CType(dtReturn.Rows(0)("aktiv"), Boolean)) '3
                    End If
                    If dtReturn.Rows(0)("erstellt_am") Is System.DBNull.Value Then
                        m_daErstellt_am = SqlDateTime.Null '4
                    Else
                        m_daErstellt_am = New SqlDateTime(CType(dtReturn.Rows(0)("erstellt_am"), DateTime)) '4
                    End If
                    If dtReturn.Rows(0)("mutiert_am") Is System.DBNull.Value Then
                        m_daMutiert_am = SqlDateTime.Null '5
                    Else
                        m_daMutiert_am = New SqlDateTime(CType(dtReturn.Rows(0)("mutiert_am"), DateTime)) '5
                    End If
                    If dtReturn.Rows(0)("mutierer") Is System.DBNull.Value Then
                        m_iMutierer = SqlInt32.Null '6
                    Else
                        m_iMutierer = New SqlInt32(CType(dtReturn.Rows(0)("mutierer"), Int32)) '6
                    End If
                    If dtReturn.Rows(0)("dokumentid") Is System.DBNull.Value Then
                        m_sDokumentid = SqlString.Null '7
                    Else
                        m_sDokumentid = New SqlString(CType(dtReturn.Rows(0)("dokumentid"), String)) '7
                    End If
                    If dtReturn.Rows(0)("verantwortlich") Is System.DBNull.Value Then
                        m_iVerantwortlich = SqlInt32.Null '8
                    Else
                        m_iVerantwortlich = New SqlInt32(CType(dtReturn.Rows(0)("verantwortlich"), Int32)) '8
                    End If
                End If
                ' The table is returned even though its values have already been copied into the
                ' fields.
                SelectOne = dtReturn
            Catch ex As Exception
                Throw New Exception("clsStatushistory::SelectOne::Error occured.", ex)
            Finally
                If m_bMainConnectionIsCreatedLocal Then m_scoMainConnection.Close()
                cmdToExecute.Dispose()
                ' The adapter is created before Try, so it is never Nothing when disposed here.
                daToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Returns every row the procedure yields as a table named statushistory. Unlike SelectOne
        ''' it sends only the error-code parameter and leaves all fields untouched.
        ''' </summary>
        Public Overrides Function SelectAll() As System.Data.DataTable
            Dim cmdToExecute As SqlCommand = New SqlCommand
            cmdToExecute.CommandText = "dbo.[pr_statushistory_SelectAll]"
            cmdToExecute.CommandType = CommandType.StoredProcedure
            Dim daToExecute As SqlDataAdapter
            Dim dtReturn As DataTable = New DataTable("statushistory")
            daToExecute = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = m_scoMainConnection
            Try
                With cmdToExecute.Parameters
                    .Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, m_iErrorCode))
                End With

                If m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending Then
                        cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                    End If
                End If

                ' An empty result gives an empty table, not an error; only a non-zero or NULL code
                ' throws.
                daToExecute.Fill(dtReturn)
                m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)

                If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
                    Throw New Exception("Stored Procedure 'pr_statushistory_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If
                SelectAll = dtReturn
            Catch ex As Exception
                Throw New Exception("clsStatushistory::SelectAll::Error occured.", ex)
            Finally
                If m_bMainConnectionIsCreatedLocal Then m_scoMainConnection.Close()
                cmdToExecute.Dispose()
                daToExecute.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Key of the row for Update, Delete and SelectOne. Assigning Null throws
        ''' ArgumentOutOfRangeException, so a NULL key cannot be set through this property.
        ''' </summary>
        Public Property iStatushistorynr() As SqlInt32
            Get
                Return m_iStatushistorynr
            End Get
            Set(ByVal Value As SqlInt32)

                If Value.IsNull Then
                    Throw New System.ArgumentOutOfRangeException("iStatushistorynr", "iStatushistorynr can't be NULL")
                Else
                    m_iStatushistorynr = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like the key, status may not be Null; the same ArgumentOutOfRangeException guards this
        ''' column, which the procedures receive as non-nullable.
        ''' </summary>
        Public Property iStatus() As SqlInt32
            Get
                Return m_iStatus
            End Get
            Set(ByVal Value As SqlInt32)

                If Value.IsNull Then
                    Throw New System.ArgumentOutOfRangeException("iStatus", "iStatus can't be NULL")
                Else
                    m_iStatus = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Accepts any value including Null, which the procedures receive as a database NULL; the
        ''' properties below behave the same way.
        ''' </summary>
        Public Property iMandantnr() As SqlInt32
            Get
                Return m_iMandantnr
            End Get
            Set(ByVal Value As SqlInt32)
                'always castable
                m_iMandantnr = Value
            End Set
        End Property

        ''' <summary>
        ''' Sent as a Bit; Null is passed as NULL rather than as False.
        ''' </summary>
        Public Property bAktiv() As SqlBoolean
            Get
                Return m_bAktiv
            End Get
            Set(ByVal Value As SqlBoolean)

                'always castable
                m_bAktiv = Value
            End Set
        End Property

        ''' <summary>
        ''' SelectOne fills this from erstellt_am, but nothing in this class sets it before Insert,
        ''' so the caller must supply it, as with daMutiert_am.
        ''' </summary>
        Public Property daErstellt_am() As SqlDateTime
            Get
                Return m_daErstellt_am
            End Get
            Set(ByVal Value As SqlDateTime)

                'always castable
                m_daErstellt_am = Value
            End Set
        End Property

        Public Property daMutiert_am() As SqlDateTime
            Get
                Return m_daMutiert_am
            End Get
            Set(ByVal Value As SqlDateTime)

                'always castable
                m_daMutiert_am = Value
            End Set
        End Property

        Public Property iMutierer() As SqlInt32
            Get
                Return m_iMutierer
            End Get
            Set(ByVal Value As SqlInt32)
                'always castable
                m_iMutierer = Value
            End Set
        End Property

        ''' <summary>
        ''' No length check here; the value is limited only by the VarChar size of 22 set on the
        ''' parameters.
        ''' </summary>
        Public Property sDokumentid() As SqlString
            Get
                Return m_sDokumentid
            End Get
            Set(ByVal Value As SqlString)

                'always castable
                m_sDokumentid = Value
            End Set
        End Property

        Public Property iVerantwortlich() As SqlInt32
            Get
                Return m_iVerantwortlich
            End Get
            Set(ByVal Value As SqlInt32)
                'always castable
                m_iVerantwortlich = Value
            End Set
        End Property

    End Class
#End Region

End Namespace
