' Reads and writes one VV record through the dbo.pr_VV_* stored procedures, holding its columns in
' SqlTypes fields behind properties. Callers set the properties and call Insert or Update, or set
' iNRVVG00 and call SelectOne, which copies the first returned row back into the fields; Delete
' sends only iNRVVG00. Each method builds its own SqlCommand on the shared m_scoMainConnection,
' opening and closing it when m_bMainConnectionIsCreatedLocal is set and otherwise joining the
' provider's pending transaction. Every procedure reports through an @iErrorCode output stored in
' m_iErrorCode, and any value other than 0 is raised as an exception.
Option Strict On
Option Explicit On 

Imports EDKB08_GSF

Namespace edokadb
''' <summary>
''' Overrides the Insert, Update, Delete, SelectOne and SelectAll members of clsDBInteractionBase,
''' so callers holding a base-class reference reach these stored-procedure versions.
''' </summary>
Public Class clsVV
    Inherits clsDBInteractionBase

#Region " Member Variables "
    ''' <summary>
    ''' Column values are kept as SqlInt32 and SqlString so that a database NULL survives as the
    ''' type's Null; a field that was never assigned also starts as Null, because the default value
    ''' of these structures is Null, and is therefore sent to the procedures as NULL.
    ''' </summary>
    Private m_iNRPRD00 As System.Data.SqlTypes.SqlInt32
    Private m_iNRVBS00 As System.Data.SqlTypes.SqlInt32
    Private m_iNRSPR00 As System.Data.SqlTypes.SqlInt32
    ''' <summary>
    ''' Record key: the only column value Delete and SelectOne send, and the only parameter created
    ''' with isNullable False; its property refuses Null.
    ''' </summary>
    Private m_iNRVVG00 as System.Data.SqlTypes.SqlInt32
    Private m_iNRPAR00 As system.Data.SqlTypes.SqlInt32
    Private m_sNAVVG00 as System.Data.SqlTypes.SqlString
    Private m_sSAREC00 As system.Data.SqlTypes.SqlString
    Private m_sBEPRDLG as System.Data.SqlTypes.SqlString
    Private m_sTXRBK00 as System.Data.SqlTypes.SqlString
    Private m_sNEVVG00 as System.Data.SqlTypes.SqlString
#End Region

#Region " Constructors "
    Public Sub New()
        MyBase.New
    End Sub
#End Region

#Region " Methods "
    ''' <summary>
    ''' Returns True or throws: every failure, including a non-zero error code, leaves through the
    ''' Catch block as an exception, so the False assigned first never reaches a caller.
    ''' </summary>
    Public Overrides Function Insert() As Boolean
        Dim sqlcomInsert as System.Data.SqlClient.SQLCommand
        Dim sqlprmNRVVG00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmNRPAR00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmNRSPR00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmBEPRDLG as System.Data.SqlClient.SQLParameter
        Dim sqlprmNRPRD00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmTXRBK00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmNEVVG00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmNAVVG00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmNRVBS00 As System.Data.SqlClient.SQLParameter
        Dim sqlprmSAREC00 As System.Data.SqlClient.SQLParameter
        Dim sqlprmErrorCode as System.Data.SqlClient.SQLParameter

        Insert = False

        sqlcomInsert = New System.Data.SqlClient.SQLCommand

        sqlcomInsert.CommandText = "dbo.[pr_VV_Insert]"
        sqlcomInsert.CommandType = CommandType.StoredProcedure
        sqlcomInsert.Connection = m_scoMainConnection

        Try
            ' Arguments of this SqlParameter overload are name, type, size, direction, isNullable,
            ' precision, scale, source column, row version and value; source column and row
            ' version are only used by DataAdapter updates, so here the value passed last is what
            ' the procedure receives.
            sqlprmNRVVG00 = New System.Data.SqlClient.SQLParameter("@iNRVVG00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRVVG00)
            sqlcomInsert.Parameters.Add(sqlprmNRVVG00)

            sqlprmNRPAR00 = New System.Data.SqlClient.SQLParameter("@iNRPAR00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRPAR00)
            sqlcomInsert.Parameters.Add(sqlprmNRPAR00)

            sqlprmNRSPR00 = New System.Data.SqlClient.SQLParameter("@iNRSPR00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRSPR00)
            sqlcomInsert.Parameters.Add(sqlprmNRSPR00)

            ' BEPRDLG is the only NVarChar parameter, so it keeps Unicode characters; SqlClient
            ' cuts string inputs to the given size, so a 40-character value arrives as its first
            ' 35.
            sqlprmBEPRDLG = New System.Data.SqlClient.SQLParameter("@sBEPRDLG", System.Data.SqlDbType.NVarChar, 35, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sBEPRDLG)
            sqlcomInsert.Parameters.Add(sqlprmBEPRDLG)

            sqlprmNRPRD00 = New System.Data.SqlClient.SQLParameter("@iNRPRD00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRPRD00)
            sqlcomInsert.Parameters.Add(sqlprmNRPRD00)

            sqlprmTXRBK00 = New System.Data.SqlClient.SQLParameter("@sTXRBK00", System.Data.SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sTXRBK00)
            sqlcomInsert.Parameters.Add(sqlprmTXRBK00)

            ' NEVVG00 and NAVVG00 are limited to 16 characters, so a longer property value is
            ' truncated on the way in rather than rejected.
            sqlprmNEVVG00 = New System.Data.SqlClient.SQLParameter("@sNEVVG00", System.Data.SqlDbType.VarChar, 16, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sNEVVG00)
            sqlcomInsert.Parameters.Add(sqlprmNEVVG00)

            sqlprmNAVVG00 = New System.Data.SqlClient.SQLParameter("@sNAVVG00", System.Data.SqlDbType.VarChar, 16, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sNAVVG00)
            sqlcomInsert.Parameters.Add(sqlprmNAVVG00)

            ' Integer inputs carry a size of 4 bytes and precision 10, the fixed width of SQL int;
            ' only the value differs between them.
            sqlprmNRVBS00 = New System.Data.SqlClient.SQLParameter("@iNRVBS00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRVBS00)
            sqlcomInsert.Parameters.Add(sqlprmNRVBS00)

            ' Size 1 means only the first character of sSAREC00 is sent, e.g. 'AB' arrives as 'A'.
            sqlprmSAREC00 = New System.Data.SqlClient.SQLParameter("@sSAREC00", System.Data.SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sSAREC00)
            sqlcomInsert.Parameters.Add(sqlprmSAREC00)

            ' Output only: the value passed in is ignored, and the procedure's result is read back
            ' from this parameter after execution.
            sqlprmErrorCode = New System.Data.SqlClient.SQLParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iErrorCode)
            sqlcomInsert.Parameters.Add(sqlprmErrorCode)

            ' A locally created connection is opened here and closed in Finally; a connection from
            ' the provider is used as it is and must already be open, because SqlClient refuses to
            ' execute a command on a closed connection.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                ' SqlClient rejects a command without its Transaction set while the connection has
                ' a local transaction pending, so the provider's transaction is attached; without
                ' a pending transaction the command runs outside any transaction of the provider.
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlcomInsert.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            sqlcomInsert.ExecuteNonQuery()
            ' Read after ExecuteNonQuery, since output parameter values are only available once
            ' the procedure has finished.
            m_iErrorCode = CType(sqlcomInsert.Parameters.Item("@iErrorCode").Value, System.Data.SqlTypes.SqlInt32)
            ' SqlInt32.Equals treats Null as unequal to 0, so a procedure that leaves @iErrorCode
            ' NULL is reported as a failure just like a non-zero code such as 1.
            If Not (m_iErrorCode.Equals(New System.Data.SqlTypes.SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure '" & "pr_VV_Insert" & "' reported the ErrorCode: " & m_iErrorCode.ToString())
            End If

            Insert = True

        Catch Exc As System.Exception

            ' The error-code exception thrown above is caught here too, so callers always get this
            ' message with the procedure's message as InnerException.
            Throw New System.Exception("clsVV::Insert::Error occured.", Exc)

        Finally
            ' Only a connection opened by this method is closed; a provider's connection stays
            ' open for the next command in its transaction, and the command is disposed either
            ' way.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            sqlcomInsert.Dispose()
        End Try
    End Function

    Public Overrides Function Update() As Boolean
        Dim sqlcomUpdate as System.Data.SqlClient.SQLCommand
        Dim sqlprmNRPAR00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmNRSPR00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmBEPRDLG as System.Data.SqlClient.SQLParameter
        Dim sqlprmNRPRD00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmTXRBK00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmNEVVG00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmNAVVG00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmNRVBS00 As System.Data.SqlClient.SQLParameter
        Dim sqlprmSAREC00 As System.Data.SqlClient.SQLParameter
        Dim sqlprmNRVVG00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmErrorCode as System.Data.SqlClient.SQLParameter

        Update = False

        sqlcomUpdate = New System.Data.SqlClient.SQLCommand

        sqlcomUpdate.CommandText = "dbo.[pr_VV_Update]"
        sqlcomUpdate.CommandType = CommandType.StoredProcedure
        sqlcomUpdate.Connection = m_scoMainConnection

        Try
            ' With CommandType.StoredProcedure the parameters are bound by name, so the order in
            ' which they are added here does not have to match the procedure's declaration.
            sqlprmNRVVG00 = New System.Data.SqlClient.SQLParameter("@iNRVVG00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRVVG00)
            sqlcomUpdate.Parameters.Add(sqlprmNRVVG00)

            sqlprmNRPAR00 = New System.Data.SqlClient.SQLParameter("@iNRPAR00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRPAR00)
            sqlcomUpdate.Parameters.Add(sqlprmNRPAR00)

            sqlprmNRSPR00 = New System.Data.SqlClient.SQLParameter("@iNRSPR00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRSPR00)
            sqlcomUpdate.Parameters.Add(sqlprmNRSPR00)

            sqlprmBEPRDLG = New System.Data.SqlClient.SQLParameter("@sBEPRDLG", System.Data.SqlDbType.NVarChar, 35, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sBEPRDLG)
            sqlcomUpdate.Parameters.Add(sqlprmBEPRDLG)

            sqlprmNRPRD00 = New System.Data.SqlClient.SQLParameter("@iNRPRD00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRPRD00)
            sqlcomUpdate.Parameters.Add(sqlprmNRPRD00)

            sqlprmTXRBK00 = New System.Data.SqlClient.SQLParameter("@sTXRBK00", System.Data.SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sTXRBK00)
            sqlcomUpdate.Parameters.Add(sqlprmTXRBK00)

            sqlprmNEVVG00 = New System.Data.SqlClient.SQLParameter("@sNEVVG00", System.Data.SqlDbType.VarChar, 16, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sNEVVG00)
            sqlcomUpdate.Parameters.Add(sqlprmNEVVG00)

            sqlprmNAVVG00 = New System.Data.SqlClient.SQLParameter("@sNAVVG00", System.Data.SqlDbType.VarChar, 16, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sNAVVG00)
            sqlcomUpdate.Parameters.Add(sqlprmNAVVG00)

            sqlprmNRVBS00 = New System.Data.SqlClient.SQLParameter("@iNRVBS00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRVBS00)
            sqlcomUpdate.Parameters.Add(sqlprmNRVBS00)

            sqlprmSAREC00 = New System.Data.SqlClient.SQLParameter("@sSAREC00", System.Data.SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, 0, "", System.Data.DataRowVersion.Proposed, Me.m_sSAREC00)
            sqlcomUpdate.Parameters.Add(sqlprmSAREC00)

            sqlprmErrorCode = New System.Data.SqlClient.SQLParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iErrorCode)
            sqlcomUpdate.Parameters.Add(sqlprmErrorCode)

            ' Same connection rule as Insert: a provider's connection is used as it is and must be
            ' open, while a local one is opened here.
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlcomUpdate.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            sqlcomUpdate.ExecuteNonQuery()
            m_iErrorCode = CType(sqlcomUpdate.Parameters.Item("@iErrorCode").Value, System.Data.SqlTypes.SqlInt32)
            If Not (m_iErrorCode.Equals(New System.Data.SqlTypes.SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure '" & "pr_VV_Update" & "' reported the ErrorCode: " & m_iErrorCode.ToString())
            End If

            Update = True

        Catch Exc As System.Exception

            Throw New System.Exception("clsVV::Update::Error occured.", Exc)

        Finally
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            sqlcomUpdate.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Sends only the key; the fields are not cleared afterwards, so they still hold the deleted
    ''' record's values.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        Dim sqlcomDelete as System.Data.SqlClient.SQLCommand
        Dim sqlprmNRVVG00 as System.Data.SqlClient.SQLParameter
        Dim sqlprmErrorCode as System.Data.SqlClient.SQLParameter

        Delete = False

        sqlcomDelete = New System.Data.SqlClient.SQLCommand

        sqlcomDelete.CommandText = "dbo.[pr_VV_Delete]"
        sqlcomDelete.CommandType = CommandType.StoredProcedure
        sqlcomDelete.Connection = m_scoMainConnection

        Try
            ' A never-assigned key is Null and reaches pr_VV_Delete as NULL; the property setter
            ' only guards assignments made through iNRVVG00.
            sqlprmNRVVG00 = New System.Data.SqlClient.SQLParameter("@iNRVVG00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRVVG00)
            sqlcomDelete.Parameters.Add(sqlprmNRVVG00)

            sqlprmErrorCode = New System.Data.SqlClient.SQLParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iErrorCode)
            sqlcomDelete.Parameters.Add(sqlprmErrorCode)

            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlcomDelete.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            sqlcomDelete.ExecuteNonQuery()
            m_iErrorCode = CType(sqlcomDelete.Parameters.Item("@iErrorCode").Value, System.Data.SqlTypes.SqlInt32)
            If Not (m_iErrorCode.Equals(New System.Data.SqlTypes.SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure '" & "pr_VV_Delete" & "' reported the ErrorCode: " & m_iErrorCode.ToString())
            End If

            Delete = True

        Catch Exc As System.Exception

            Throw New System.Exception("clsVV::Delete::Error occured.", Exc)

        Finally
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            sqlcomDelete.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns the whole result table and also copies its first row into the fields, so after the
    ''' call the properties describe the record found for iNRVVG00.
    ''' </summary>
    Public Overrides Function SelectOne() As DataTable
        Dim sqlcomSelectOne As System.Data.SqlClient.SQLCommand
        Dim sqlprmNRVVG00 As System.Data.SqlClient.SQLParameter
        Dim sqlprmErrorCode As System.Data.SqlClient.SQLParameter

        Dim resultDataTable As New DataTable("VV")
        Dim adapter As SqlClient.SqlDataAdapter

        sqlcomSelectOne = New System.Data.SqlClient.SQLCommand

        sqlcomSelectOne.CommandText = "dbo.[pr_VV_SelectOne]"
        sqlcomSelectOne.CommandType = CommandType.StoredProcedure
        ' The adapter wraps the same command object, so the connection and parameters assigned
        ' afterwards are still used when Fill runs.
        adapter = New SqlClient.SqlDataAdapter(sqlcomSelectOne)
        sqlcomSelectOne.Connection = m_scoMainConnection

        Try
            ' Uses the key currently in the field, whether set through the property or left from
            ' an earlier SelectOne.
            sqlprmNRVVG00 = New System.Data.SqlClient.SQLParameter("@iNRVVG00", System.Data.SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iNRVVG00)
            sqlcomSelectOne.Parameters.Add(sqlprmNRVVG00)

            sqlprmErrorCode = New System.Data.SqlClient.SQLParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iErrorCode)
            sqlcomSelectOne.Parameters.Add(sqlprmErrorCode)

            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlcomSelectOne.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Fill runs the procedure and leaves the connection in the state it found it, open
            ' here after the step above; the output parameter is read only after Fill has closed
            ' the data reader.
            adapter.Fill(resultDataTable)

            m_iErrorCode = CType(sqlcomSelectOne.Parameters.Item("@iErrorCode").Value, System.Data.SqlTypes.SqlInt32)
            If Not (m_iErrorCode.Equals(New System.Data.SqlTypes.SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure '" & "pr_VV_SelectOne" & "' reported the ErrorCode: " & m_iErrorCode.ToString())
            End If

            ' Datenfelder in Membervariable schreiben, falls ein Datensatz gefunden wurde
            If resultDataTable.Rows.Count > 0 Then
                ' The key column is converted without the DBNull test used for the other columns;
                ' Int32 widens implicitly to SqlInt32.
                Me.m_iNRVVG00 = CType(resultDataTable.Rows(0).Item("NRVVG00"), Int32)
                ' Each nullable column maps DBNull to the field type's Null, so a NULL read here
                ' is sent back as NULL by a later Update.
                If resultDataTable.Rows(0).Item("NRPAR00") Is System.DBNull.Value Then
                    Me.m_iNRPAR00 = System.Data.SqlTypes.SqlInt32.Null
                Else
                    Me.m_iNRPAR00 = CType(resultDataTable.Rows(0).Item("NRPAR00"), Int32)
                End If
                If resultDataTable.Rows(0).Item("NRSPR00") Is System.DBNull.Value Then
                    Me.m_iNRSPR00 = System.Data.SqlTypes.SqlInt32.Null
                Else
                    Me.m_iNRSPR00 = CType(resultDataTable.Rows(0).Item("NRSPR00"), Int32)
                End If
                If resultDataTable.Rows(0).Item("BEPRDLG") Is System.DBNull.Value Then
                    Me.m_sBEPRDLG = System.Data.SqlTypes.SqlString.Null
                Else
                    Me.m_sBEPRDLG = CType(resultDataTable.Rows(0).Item("BEPRDLG"), String)
                End If
                If resultDataTable.Rows(0).Item("NRPRD00") Is System.DBNull.Value Then
                    Me.m_iNRPRD00 = System.Data.SqlTypes.SqlInt32.Null
                Else
                    Me.m_iNRPRD00 = CType(resultDataTable.Rows(0).Item("NRPRD00"), Int32)
                End If
                If resultDataTable.Rows(0).Item("TXRBK00") Is System.DBNull.Value Then
                    Me.m_sTXRBK00 = System.Data.SqlTypes.SqlString.Null
                Else
                    Me.m_sTXRBK00 = CType(resultDataTable.Rows(0).Item("TXRBK00"), String)
                End If
                If resultDataTable.Rows(0).Item("NEVVG00") Is System.DBNull.Value Then
                    Me.m_sNEVVG00 = System.Data.SqlTypes.SqlString.Null
                Else
                    Me.m_sNEVVG00 = CType(resultDataTable.Rows(0).Item("NEVVG00"), String)
                End If
                If resultDataTable.Rows(0).Item("NAVVG00") Is System.DBNull.Value Then
                    Me.m_sNAVVG00 = System.Data.SqlTypes.SqlString.Null
                Else
                    Me.m_sNAVVG00 = CType(resultDataTable.Rows(0).Item("NAVVG00"), String)
                End If
                If resultDataTable.Rows(0).Item("NRVBS00") Is System.DBNull.Value Then
                    Me.m_iNRVBS00 = System.Data.SqlTypes.SqlInt32.Null
                Else
                    Me.m_iNRVBS00 = CType(resultDataTable.Rows(0).Item("NRVBS00"), Int32)
                End If
                If resultDataTable.Rows(0).Item("SAREC00") Is System.DBNull.Value Then
                    Me.m_sSAREC00 = System.Data.SqlTypes.SqlString.Null
                Else
                    Me.m_sSAREC00 = CType(resultDataTable.Rows(0).Item("SAREC00"), String)
                End If
            End If

            ' Any rows after the first are returned in the table but not copied into the fields.
            SelectOne = resultDataTable

        Catch Exc As System.Exception

            Throw New System.Exception("clsVV::SelectOne::Error occured.", Exc)

        Finally
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            ' Both the command and the adapter are disposed; the returned DataTable stays usable
            ' because it does not depend on them once filled.
            sqlcomSelectOne.Dispose()
            adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns every row pr_VV_SelectAll yields in a table named VV; no input parameters are sent
    ''' and the fields are left unchanged.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable
        Dim sqlcomSelectAll As System.Data.SqlClient.SQLCommand
        Dim sqlprmErrorCode As System.Data.SqlClient.SQLParameter

        Dim resultDataTable As New  DataTable("VV")
        Dim adapter As SqlClient.SqlDataAdapter

        sqlcomSelectAll = New System.Data.SqlClient.SQLCommand

        sqlcomSelectAll.CommandText = "dbo.[pr_VV_SelectAll]"
        sqlcomSelectAll.CommandType = CommandType.StoredProcedure
        adapter = New SqlClient.SqlDataAdapter(sqlcomSelectAll)
        sqlcomSelectAll.Connection = m_scoMainConnection

        Try
            sqlprmErrorCode = New System.Data.SqlClient.SQLParameter("@iErrorCode", System.Data.SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", System.Data.DataRowVersion.Proposed, Me.m_iErrorCode)
            sqlcomSelectAll.Parameters.Add(sqlprmErrorCode)

            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Open()
            Else
                If m_cpMainConnectionProvider.bIsTransactionPending Then
                    sqlcomSelectAll.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' As in SelectOne, the error code is checked only after Fill, so a failing procedure
            ' can still have filled rows, which are discarded when the exception is raised.
            adapter.Fill(resultDataTable)

            m_iErrorCode = CType(sqlcomSelectAll.Parameters.Item("@iErrorCode").Value, System.Data.SqlTypes.SqlInt32)
            If Not (m_iErrorCode.Equals(New System.Data.SqlTypes.SqlInt32(0))) Then
               Throw New System.Exception("Stored Procedure '" & "pr_VV_SelectAll" & "' reported the ErrorCode: " & m_iErrorCode.ToString())
            End If

            SelectAll = resultDataTable

        Catch Exc As System.Exception

            Throw New System.Exception("clsVV::SelectAll::Error occured.", Exc)

        Finally
            If m_bMainConnectionIsCreatedLocal Then
                m_scoMainConnection.Close()
            End If
            sqlcomSelectAll.Dispose()
            adapter.Dispose()
        End Try
    End Function
#End Region

#Region " Properties "

#Region "Nummer"
    ''' <summary>
    ''' The only setter with a check: Null is refused with ArgumentOutOfRangeException, since the
    ''' key is sent as a non-nullable parameter to every procedure that takes it.
    ''' </summary>
    Public Property iNRVVG00() As System.Data.SqlTypes.SqlInt32
        Get
            Return m_iNRVVG00
        End Get
        Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
           If Value.IsNull Then
                Throw New System.ArgumentOutOfRangeException("iNRVVG00", "iNRVVG00 can't be NULL")
            End If
			m_iNRVVG00 = Value
        End Set
    End Property
#End Region

#Region "Nummer"
    ''' <summary>
    ''' This and the remaining setters accept Null without checks; Null is sent as NULL, and string
    ''' lengths are only enforced by truncation to the parameter size.
    ''' </summary>
    Public Property iNRPAR00() As System.Data.SqlTypes.SqlInt32
        Get
            Return m_iNRPAR00
        End Get
        Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
            m_iNRPAR00 = Value
        End Set
    End Property
#End Region

#Region "Nummer"
    Public Property iNRSPR00() As system.Data.SqlTypes.SqlInt32
        Get
            Return m_iNRSPR00
        End Get
        Set(ByVal Value As system.Data.SqlTypes.SqlInt32)
            m_iNRSPR00 = Value
        End Set
    End Property
#End Region

#Region "Nummer"
    ''' <summary>
    ''' Sent as NVarChar of up to 35 characters, unlike the VarChar string columns.
    ''' </summary>
    Public Property sBEPRDLG() As system.Data.SqlTypes.SqlString
        Get
            Return m_sBEPRDLG
        End Get
        Set(ByVal Value As system.Data.SqlTypes.SqlString)
            m_sBEPRDLG = Value
        End Set
    End Property
#End Region

#Region "Nummer"
    Public Property iNRPRD00() As System.Data.SqlTypes.SqlInt32
        Get
            Return m_iNRPRD00
        End Get
        Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
            m_iNRPRD00 = Value
        End Set
    End Property
#End Region

#Region "Nummer"
    Public Property sTXRBK00() As System.Data.SqlTypes.SqlString
        Get
            Return m_sTXRBK00
        End Get
        Set(ByVal Value As System.Data.SqlTypes.SqlString)
            m_sTXRBK00 = Value
        End Set
    End Property
#End Region

#Region "Nummer"
    Public Property sNEVVG00() As System.Data.SqlTypes.SqlString
        Get
            Return m_sNEVVG00
        End Get
        Set(ByVal Value As System.Data.SqlTypes.SqlString)
            m_sNEVVG00 = Value
        End Set
    End Property
#End Region

#Region "Nummer"
    Public Property sNAVVG00() As system.Data.SqlTypes.SqlString
        Get
            Return m_sNAVVG00
        End Get
        Set(ByVal Value As system.Data.SqlTypes.SqlString)
            m_sNAVVG00 = Value
        End Set
    End Property
#End Region

#Region "Nummer"
    Public Property iNRVBS00() As system.Data.SqlTypes.SqlInt32
        Get
            Return m_iNRVBS00
        End Get
        Set(ByVal Value As system.Data.SqlTypes.SqlInt32)
            m_iNRVBS00 = Value
        End Set
    End Property
#End Region

#Region "Nummer"
    ''' <summary>
    ''' Only the first character of a longer value is sent by Insert and Update.
    ''' </summary>
    Public Property sSAREC00() As system.Data.SqlTypes.SqlString
        Get
            Return m_sSAREC00
        End Get
        Set(ByVal Value As system.Data.SqlTypes.SqlString)
           m_sSAREC00 = Value
        End Set
    End Property
#End Region

#End Region
End Class
End Namespace
