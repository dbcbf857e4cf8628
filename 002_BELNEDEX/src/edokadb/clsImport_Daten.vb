' Keeps one row of import data in typed fields and moves it to and from SQL Server through five
' stored procedures: insert, update, delete, select-one and select-all. Each method builds a
' command and binds the fields as parameters, plus an output error code. It then either opens the
' inherited connection itself, when that connection is marked as created locally, or joins the
' provider's pending transaction. After the call it reads the error code and throws on any nonzero
' value. SelectOne also copies the first returned row back into the fields, so a caller sets
' iImport_Data_Nr, calls SelectOne, then reads the properties.
Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
	Public Class clsImport_Daten
        Inherits clsDBInteractionBase

        ''' <summary>
        ''' Raw binary payload bound as an Image parameter; when not null, its byte length becomes
        ''' the parameter size.
        ''' </summary>
        Private m_blobDaten As SqlBinary
        ''' <summary>
        ''' Job number, allowed to be Null; a Null value reaches the procedure as a database null.
        ''' </summary>
        Private m_iImport_Jobnr As SqlInt32
        ''' <summary>
        ''' Row key sent by Insert, Update, Delete and SelectOne; the property setter refuses Null,
        ''' so it keeps whatever non-null value was last assigned or loaded.
        ''' </summary>
        Private m_iImport_Data_Nr As SqlInt32
        ''' <summary>
        ''' Format code, bound as a VarChar parameter with size 3.
        ''' </summary>
        Private m_sDatenformat As SqlString

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Sends all four fields; the key goes in as an input, so the caller must set it first.
        ''' Returns True on success and throws otherwise, so False is never returned.
        ''' </summary>
        Public Overrides Function Insert() As Boolean
            Dim cmdSave As New SqlClient.SqlCommand

            cmdSave.CommandText = "dbo.[pr_inport_Import_Daten_Insert]"
            cmdSave.CommandType = CommandType.StoredProcedure
            cmdSave.Connection = m_scoMainConnection

            Try

                ' The key parameter is the only one declared non-nullable; precision 10 and scale
                ' 0 are the usual values for an Int column.
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iImport_Data_Nr", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iImport_Data_Nr))
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iImport_Jobnr", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iImport_Jobnr))
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@sdatenformat", System.Data.SqlDbType.VarChar, 3, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_sDatenformat))
                ' Size defaults to 0 so a Null blob still gets a valid parameter; a 2048-byte blob
                ' gives size 2048.
                Dim iSize As Integer = 0
                If m_blobDaten.IsNull = False Then iSize = m_blobDaten.Length
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@blobdaten", System.Data.SqlDbType.Image, iSize, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_blobDaten))
                ' The output parameter is seeded with the current error code, but only the value
                ' read back after execution is used.
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iErrorCode))

                ' A locally created connection is opened here and closed in Finally. A shared
                ' connection is used as it is, and the command joins its transaction only when one
                ' is pending.
                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmdSave.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                cmdSave.ExecuteNonQuery()

                ' The procedure reports failure through this output rather than through a SQL
                ' error, so it has to be read after every call.
                m_iErrorCode = CType(cmdSave.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)

                If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                    ' This exception is caught by the Catch below and wrapped again, so callers
                    ' find the procedure's error code in the InnerException.
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Daten_Insert' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If
                Return True
            Catch Exc As Exception
                ' Every failure, whether from connection, execution or a nonzero error code, is
                ' rethrown with the class and method name and the original as InnerException.
                Throw New Exception("clsImport_Daten::Insert::Error occured.", Exc)
            Finally
                ' Runs on success and failure alike; a connection not created locally is left open
                ' for its owner.
                If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
                cmdSave.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Same parameter set and connection handling as Insert, calling the update procedure; the
        ''' key is passed as an input alongside the new field values.
        ''' </summary>
        Public Overrides Function Update() As Boolean
            Dim cmdSave As New SqlClient.SqlCommand

            cmdSave.CommandText = "dbo.[pr_inport_Import_Daten_Update]"
            cmdSave.CommandType = CommandType.StoredProcedure
            cmdSave.Connection = m_scoMainConnection

            Try

                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iImport_Data_Nr", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iImport_Data_Nr))
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iImport_Jobnr", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iImport_Jobnr))
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@sdatenformat", System.Data.SqlDbType.VarChar, 3, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_sDatenformat))
                Dim iSize As Integer = 0
                If m_blobDaten.IsNull = False Then iSize = m_blobDaten.Length
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@blobdaten", System.Data.SqlDbType.Image, iSize, System.Data.ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_blobDaten))
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iErrorCode))

                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmdSave.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                cmdSave.ExecuteNonQuery()

                m_iErrorCode = CType(cmdSave.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)

                If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Daten_Update' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If
                Return True
            Catch Exc As Exception
                Throw New Exception("clsImport_Daten::Update::Error occured.", Exc)
            Finally
                If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
                cmdSave.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Only the key and the error code are sent; the other fields are ignored and stay as they
        ''' are in memory.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            Dim cmdSave As New SqlClient.SqlCommand

            cmdSave.CommandText = "dbo.[pr_inport_Import_Daten_Delete]"
            cmdSave.CommandType = CommandType.StoredProcedure
            cmdSave.Connection = m_scoMainConnection

            Try

                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iImport_Data_Nr", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iImport_Data_Nr))
                cmdSave.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iErrorCode))

                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmdSave.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                cmdSave.ExecuteNonQuery()

                m_iErrorCode = CType(cmdSave.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)

                If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Daten_Delete' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If
                Return True
            Catch Exc As Exception
                Throw New Exception("clsImport_Daten::Delete::Error occured.", Exc)
            Finally
                If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
                cmdSave.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Loads one row by key into a DataTable and, when a row comes back, copies it into the
        ''' fields so the properties reflect the stored values.
        ''' </summary>
        Public Overrides Function SelectOne() As DataTable
            Dim cmdSelectById As New SqlClient.SqlCommand

            cmdSelectById.CommandText = "dbo.[pr_inport_Import_Daten_SelectOne]"
            cmdSelectById.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("Import_Daten")
            Dim da As New SqlClient.SqlDataAdapter(cmdSelectById)

            cmdSelectById.Connection = m_scoMainConnection

            Try
                cmdSelectById.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iImport_Data_Nr", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iImport_Data_Nr))
                cmdSelectById.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iErrorCode))

                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmdSelectById.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                ' The adapter opens and closes the connection itself if it is still closed. The
                ' output error code can only be read once Fill has finished with its reader, which
                ' is why it is read after this line.
                da.Fill(dt)
                m_iErrorCode = CType(cmdSelectById.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)

                If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Daten_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If

                ' On an empty result the fields keep their previous values and the empty table is
                ' still returned, so callers must check Rows.Count. If several rows come back,
                ' only the first is copied.
                If dt.Rows.Count > 0 Then

                    ' The key column is converted without a DBNull check; a null there fails the
                    ' cast and ends up wrapped by the Catch.
                    m_iImport_Data_Nr = New SqlInt32(CType(dt.Rows(0)("Import_Data_Nr"), Integer))
                    ' DBNull maps to the Null value of each Sql type rather than to 0 or an empty
                    ' string, so a missing value stays distinguishable and is written back as null
                    ' by Insert or Update.
                    If dt.Rows(0)("Import_Jobnr") Is System.DBNull.Value Then m_iImport_Jobnr = SqlInt32.Null Else m_iImport_Jobnr = New SqlInt32(CType(dt.Rows(0)("Import_Jobnr"), Integer))
                    If dt.Rows(0)("datenformat") Is System.DBNull.Value Then m_sDatenformat = SqlString.Null Else m_sDatenformat = New SqlString(CType(dt.Rows(0)("datenformat"), String))
                    ' The byte array from the row is wrapped in a SqlBinary, so a later Insert or
                    ' Update sizes the Image parameter from its length.
                    If dt.Rows(0)("daten") Is System.DBNull.Value Then m_blobDaten = SqlBinary.Null Else m_blobDaten = New SqlBinary(CType(dt.Rows(0)("daten"), Byte()))
                End If
                ' Return the complete result rows collection...
                Return dt
            Catch Exc As Exception
                Throw New Exception("clsImport_Daten::SelectOne::Error occured.", Exc)
            Finally
                If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
                cmdSelectById.Dispose()
                da.Dispose()
            End Try

        End Function

        ''' <summary>
        ''' Returns every row the procedure yields without changing any field; only the error code
        ''' is bound.
        ''' </summary>
        Public Overrides Function SelectAll() As DataTable
            Dim cmdSelectAll As New SqlClient.SqlCommand
            cmdSelectAll.CommandText = "dbo.[pr_inport_Import_Daten_SelectAll]"
            cmdSelectAll.CommandType = CommandType.StoredProcedure
            Dim dt As New DataTable("Import_Daten")
            Dim da As New SqlClient.SqlDataAdapter(cmdSelectAll)

            cmdSelectAll.Connection = m_scoMainConnection

            Try
                ' Sending the current error code as the initial value has no effect on the result;
                ' the procedure sets it.
                cmdSelectAll.Parameters.Add(New System.Data.SqlClient.SqlParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, System.Data.ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", System.Data.DataRowVersion.Proposed, m_iErrorCode))

                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                Else
                    If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmdSelectAll.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                ' With a shared connection already open, Fill leaves it open, which is why only a
                ' locally created connection is closed in Finally.
                da.Fill(dt)
                m_iErrorCode = CType(cmdSelectAll.Parameters.Item("@iErrorCode").Value, SqlTypes.SqlInt32)

                If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
                    Throw New Exception("Stored Procedure 'pr_inport_Import_Daten_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString)
                End If
                ' Return the complete result rows collection...
                Return dt
            Catch Exc As Exception
                Throw New Exception("clsImport_Daten::SelectAll::Error occured.", Exc)
            Finally
                If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
                cmdSelectAll.Dispose()
                da.Dispose()
            End Try

        End Function

        Public Property iImport_Data_Nr() As SqlInt32
            Get
                Return m_iImport_Data_Nr
            End Get
            Set(ByVal Value As SqlInt32)
                ' Null is rejected here because the key is bound as non-nullable in every call
                ' that sends it; ArgumentOutOfRangeException is used for that check.
                If Value.IsNull = True Then Throw New ArgumentOutOfRangeException("iImport_Data_Nr", "iImport_Data_Nr can't be NULL")
                m_iImport_Data_Nr = Value
            End Set
        End Property

        Public Property iImport_Jobnr() As SqlInt32
            Get
                Return m_iImport_Jobnr
            End Get
            Set(ByVal Value As SqlInt32)
                ' Null is accepted and passed through to the procedures as a database null.
                m_iImport_Jobnr = Value
            End Set
        End Property

        Public Property sDatenformat() As SqlString
            Get
                Return m_sDatenformat
            End Get
            Set(ByVal Value As SqlString)
                ' Not checked against the 3-character size of the VarChar parameter it is bound
                ' to.
                m_sDatenformat = Value
            End Set
        End Property

        Public Property blobDaten() As SqlBinary
            Get
                Return m_blobDaten
            End Get
            Set(ByVal Value As SqlBinary)
                ' Accepts Null; the save methods then use parameter size 0 and send a database
                ' null.
                m_blobDaten = Value
            End Set
        End Property

    End Class
End Namespace
