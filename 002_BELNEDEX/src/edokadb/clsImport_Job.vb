' Maps one import-job row onto typed fields and moves it to and from SQL Server through five
' stored procedures. Callers fill the fields through the properties, then call Insert, Update or
' Delete, or call SelectOne to load the fields from the row keyed by iImport_JobNr, or SelectAll
' for every row. Each method builds a stored-procedure command from the fields, opens the
' inherited connection only when it was created locally or else joins the provider's pending
' transaction, executes, and turns a nonzero @iErrorCode into an exception. Only Insert writes the
' key back, so a new object needs Insert before Update or Delete can address its row.
Imports BELNEDEX.edokadb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb

''' <summary>
''' Keeps the columns as SqlTypes so a database NULL can be held and sent back; the connection,
''' provider and error-code members come from clsDBInteractionBase.
''' </summary>
Public Class clsImport_Job
    Inherits clsDBInteractionBase

#Region "inherit all methods"


    ''' <summary>
    ''' Inserts a row from the current field values and keeps the key the procedure returns; it
    ''' returns True on success and never False, since every failure ends in an exception.
    ''' </summary>
    Public Overrides Function Insert() As Boolean

        Dim scmInsert As SqlCommand

        scmInsert = New SqlCommand

        scmInsert.CommandText = "dbo.[pr_Import_Job_Insert]"
        scmInsert.CommandType = Data.CommandType.StoredProcedure
        scmInsert.Connection = m_scoMainConnection

        Try
            ' Arguments are name, type, size, direction, nullable flag, precision, scale, source
            ' column, row version and value; DateTime columns use precision 23 and scale 3.
            scmInsert.Parameters.Add(New SqlParameter("@daStart_TS", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daStart_TS))
            scmInsert.Parameters.Add(New SqlParameter("@daEnde_TS", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daEnde_TS))
            scmInsert.Parameters.Add(New SqlParameter("@iFeherhaft", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iFeherhaft))
            scmInsert.Parameters.Add(New SqlParameter("@iApplikationNr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iApplikationNr))
            scmInsert.Parameters.Add(New SqlParameter("@iJournal_Ausgeliefert", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iJournal_Ausgeliefert))
            scmInsert.Parameters.Add(New SqlParameter("@daJournal_Datum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daJournal_Datum))
            ' Declared Output, so the current m_iImport_JobNr is not sent; the procedure fills it
            ' with the new key, read back after execution.
            scmInsert.Parameters.Add(New SqlParameter("@iImport_JobNr", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iImport_JobNr))
            scmInsert.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' A connection created by this object is opened here and closed in Finally; a
            ' provider-owned connection is left as it is and the command only joins its
            ' transaction when one is pending, so several objects can write inside one
            ' transaction.
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmInsert.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            scmInsert.ExecuteNonQuery()

            ' Output parameters are filled only once the call has finished, so the key and status
            ' are read after ExecuteNonQuery.
            m_iImport_JobNr = CType(scmInsert.Parameters("@iImport_JobNr").Value, SqlInt32)
            m_iErrorCode = CType(scmInsert.Parameters("@iErrorCode").Value, SqlInt32)

            ' Any nonzero code, e.g. 5, throws here; the Catch below catches this too and wraps it
            ' again, so callers find the procedure message as InnerException.
            If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Import_Job_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return True
            End If

        Catch excSQL As Exception
            ' Every failure, whether from opening the connection, from SQL Server or from a
            ' nonzero code, leaves as an Exception whose message names class and method, with the
            ' cause kept as InnerException.
            Throw New Exception("clsImport_Job::Insert::Error occured.", excSQL)
        Finally
            ' Runs on success and failure alike; only a locally created connection is closed, so
            ' the provider's shared connection stays open for later calls, and the command is
            ' always disposed.
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If
            scmInsert.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Writes every field to the row whose key is m_iImport_JobNr; the key must already hold that
    ''' row's number, from Insert, SelectOne or the property, because Update never reads it back.
    ''' </summary>
    Public Overrides Function Update() As Boolean

        Dim scmUpdate As SqlCommand

        scmUpdate = New SqlCommand

        scmUpdate.CommandText = "dbo.[pr_Import_Job_Update]"
        scmUpdate.CommandType = Data.CommandType.StoredProcedure
        scmUpdate.Connection = m_scoMainConnection

        Try
            ' The key is the only parameter marked non-nullable; it selects the row and is not
            ' itself changed.
            scmUpdate.Parameters.Add(New SqlParameter("@iImport_JobNr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iImport_JobNr))
            scmUpdate.Parameters.Add(New SqlParameter("@daStart_TS", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daStart_TS))
            scmUpdate.Parameters.Add(New SqlParameter("@daEnde_TS", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daEnde_TS))
            scmUpdate.Parameters.Add(New SqlParameter("@iFeherhaft", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iFeherhaft))
            scmUpdate.Parameters.Add(New SqlParameter("@iApplikationNr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iApplikationNr))
            scmUpdate.Parameters.Add(New SqlParameter("@iJournal_Ausgeliefert", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iJournal_Ausgeliefert))
            scmUpdate.Parameters.Add(New SqlParameter("@daJournal_Datum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daJournal_Datum))
            scmUpdate.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmUpdate.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            scmUpdate.ExecuteNonQuery()

            ' Update has no key output, so only the status code is read back and checked.
            m_iErrorCode = CType(scmUpdate.Parameters("@iErrorCode").Value, SqlInt32)

            If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Import_Job_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return True
            End If

        Catch excSQL As Exception
            Throw New Exception("clsImport_Job::Update::Error occured.", excSQL)
        Finally
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If
            scmUpdate.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Removes the row keyed by m_iImport_JobNr; the other fields are neither sent nor cleared, so
    ''' the object still holds the deleted row's values afterwards.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        Dim scmDelete As SqlCommand

        scmDelete = New SqlCommand

        scmDelete.CommandText = "dbo.[pr_Import_Job_Delete]"
        scmDelete.CommandType = Data.CommandType.StoredProcedure
        scmDelete.Connection = m_scoMainConnection

        Try
            scmDelete.Parameters.Add(New SqlParameter("@iImport_JobNr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iImport_JobNr))
            scmDelete.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmDelete.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            scmDelete.ExecuteNonQuery()

            m_iErrorCode = CType(scmDelete.Parameters("@iErrorCode").Value, SqlInt32)

            If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Import_Job_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return True
            End If

        Catch excSQL As Exception
            Throw New Exception("clsImport_Job::Delete::Error occured.", excSQL)
        Finally
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If
            scmDelete.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Loads the row keyed by m_iImport_JobNr, copies its columns into the fields and returns the
    ''' filled table.
    ''' </summary>
    Public Overrides Function SelectOne() As DataTable

        Dim scmSelectOne As SqlCommand
        Dim sdaSelectOne As SqlDataAdapter
        Dim dtbSelectOne As DataTable

        scmSelectOne = New SqlCommand

        scmSelectOne.CommandText = "dbo.[pr_Import_Job_SelectOne]"
        scmSelectOne.CommandType = Data.CommandType.StoredProcedure
        dtbSelectOne = New DataTable("Import_Job")
        ' The adapter wraps this command, so the parameters, connection and transaction set on it
        ' below are the ones Fill uses.
        sdaSelectOne = New SqlDataAdapter(scmSelectOne)
        scmSelectOne.Connection = m_scoMainConnection

        Try
            scmSelectOne.Parameters.Add(New SqlParameter("@iImport_JobNr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iImport_JobNr))
            scmSelectOne.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))


            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmSelectOne.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Fill runs the procedure and reads all result rows before returning, which is why
            ' @iErrorCode can be read right after it.
            sdaSelectOne.Fill(dtbSelectOne)

            m_iErrorCode = CType(scmSelectOne.Parameters("@iErrorCode").Value, SqlInt32)

            If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Import_Job_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                ' When no row matches, the fields keep their earlier values and the empty table is
                ' still returned, so callers must check Rows.Count to tell a miss from a hit.
                If dtbSelectOne.Rows.Count > 0 Then

                    m_iImport_JobNr = CType(dtbSelectOne.Rows(0)("Import_JobNr"), Integer)
                    ' Each nullable column turns DBNull into the matching SqlTypes Null and any
                    ' other value into Date or Integer, which widens to SqlDateTime or SqlInt32;
                    ' e.g. Feherhaft = 1 becomes SqlInt32 1, and DBNull becomes SqlInt32.Null.
                    If dtbSelectOne.Rows(0)("Start_TS") Is DBNull.Value Then
                        m_daStart_TS = Data.SqlTypes.SqlDateTime.Null
                    Else
                        m_daStart_TS = CType(dtbSelectOne.Rows(0)("Start_TS"), Date)
                    End If
                    If dtbSelectOne.Rows(0)("Ende_TS") Is DBNull.Value Then
                        m_daEnde_TS = Data.SqlTypes.SqlDateTime.Null
                    Else
                        m_daEnde_TS = CType(dtbSelectOne.Rows(0)("Ende_TS"), Date)
                    End If
                    If dtbSelectOne.Rows(0)("Feherhaft") Is DBNull.Value Then
                        m_iFeherhaft = Data.SqlTypes.SqlInt32.Null
                    Else
                        m_iFeherhaft = CType(dtbSelectOne.Rows(0)("Feherhaft"), Integer)
                    End If
                    If dtbSelectOne.Rows(0)("ApplikationNr") Is DBNull.Value Then
                        m_iApplikationNr = Data.SqlTypes.SqlInt32.Null
                    Else
                        m_iApplikationNr = CType(dtbSelectOne.Rows(0)("ApplikationNr"), Integer)
                    End If
                    If dtbSelectOne.Rows(0)("Journal_Ausgeliefert") Is DBNull.Value Then
                        m_iJournal_Ausgeliefert = Data.SqlTypes.SqlInt32.Null
                    Else
                        m_iJournal_Ausgeliefert = CType(dtbSelectOne.Rows(0)("Journal_Ausgeliefert"), Integer)
                    End If
                    If dtbSelectOne.Rows(0)("Journal_Datum") Is DBNull.Value Then
                        m_daJournal_Datum = Data.SqlTypes.SqlDateTime.Null
                    Else
                        m_daJournal_Datum = CType(dtbSelectOne.Rows(0)("Journal_Datum"), Date)
                    End If

                End If

                Return dtbSelectOne

            End If

        Catch excSQL As Exception
            Throw New Exception("clsImport_Job::SelectOne::Error occured.", excSQL)
        Finally
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If
            ' Command and adapter are disposed whether Fill succeeded or not; the returned table
            ' is not disposed and belongs to the caller.
            scmSelectOne.Dispose()
            sdaSelectOne.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns every row the procedure yields in a new table named Import_Job; it sends no key and
    ''' leaves the fields untouched, so it works on an object whose fields were never set.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim scmSelectAll As SqlCommand
        Dim sdaSelectAll As SqlDataAdapter
        Dim dtbSelectAll As DataTable

        scmSelectAll = New SqlCommand

        scmSelectAll.CommandText = "dbo.[pr_Import_Job_SelectAll]"
        scmSelectAll.CommandType = Data.CommandType.StoredProcedure
        dtbSelectAll = New DataTable("Import_Job")
        sdaSelectAll = New SqlDataAdapter(scmSelectAll)
        scmSelectAll.Connection = m_scoMainConnection

        Try
            scmSelectAll.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmSelectAll.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            sdaSelectAll.Fill(dtbSelectAll)

            m_iErrorCode = CType(scmSelectAll.Parameters("@iErrorCode").Value, SqlInt32)

            ' The same status rule as in the other methods: a nonzero code throws and is wrapped
            ' by the Catch below.
            If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                Throw New Exception("Stored Procedure 'pr_Import_Job_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else

                Return dtbSelectAll

            End If

        Catch excSQL As Exception
            Throw New Exception("clsImport_Job::SelectAll::Error occured.", excSQL)
        Finally
            If m_bMainConnectionIsCreatedLocal = True Then
                m_scoMainConnection.Close()
            End If
            scmSelectAll.Dispose()
            sdaSelectAll.Dispose()
        End Try

    End Function
#End Region

#Region "Variables"

    ''' <summary>
    ''' Field values stay in SqlTypes form, so a NULL loaded by SelectOne goes back unchanged
    ''' through Update.
    ''' </summary>
    Private m_daEnde_TS As SqlDateTime
    Private m_daStart_TS As SqlDateTime
    Private m_daJournal_Datum As SqlDateTime
    Private m_iJournal_Ausgeliefert As SqlInt32
    Private m_iApplikationNr As SqlInt32
    Private m_iImport_JobNr As SqlInt32
    Private m_iFeherhaft As SqlInt32

#End Region

#Region "Properties"

    ''' <summary>
    ''' The key is the only property that validates: setting a null SqlInt32 throws
    ''' ArgumentOutOfRangeException, in line with Update, Delete and SelectOne sending the key as
    ''' non-nullable input.
    ''' </summary>
    Public Property iImport_JobNr() As SqlInt32
        Get
            Return m_iImport_JobNr
        End Get
        Set(ByVal Value As SqlInt32)
            If Value.IsNull = True Then
                Throw New ArgumentOutOfRangeException("iImport_JobNr", "iImport_JobNr can't be NULL")
            Else
                m_iImport_JobNr = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This and the remaining setters store any value, including Null, without checks; a value
    ''' reaches the database only on the next Insert or Update.
    ''' </summary>
    Public Property daStart_TS() As SqlDateTime
        Get
            Return m_daStart_TS
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daStart_TS = Value
        End Set
    End Property

    Public Property daEnde_TS() As SqlDateTime
        Get
            Return m_daEnde_TS
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daEnde_TS = Value
        End Set
    End Property

    Public Property iFeherhaft() As SqlInt32
        Get
            Return m_iFeherhaft
        End Get
        Set(ByVal Value As SqlInt32)
            m_iFeherhaft = Value
        End Set
    End Property


    Public Property iApplikationNr() As SqlInt32
        Get
            Return m_iApplikationNr
        End Get
        Set(ByVal Value As SqlInt32)
            m_iApplikationNr = Value
        End Set
    End Property

    Public Property iJournal_Ausgeliefert() As SqlInt32
        Get
            Return m_iJournal_Ausgeliefert
        End Get
        Set(ByVal Value As SqlInt32)
            m_iJournal_Ausgeliefert = Value
        End Set
    End Property

    Public Property daJournal_Datum() As SqlDateTime
        Get
            Return m_daJournal_Datum
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daJournal_Datum = Value
        End Set
    End Property


#End Region

#Region "constructor"

#End Region


End Class
End Namespace
