' Maps one row of the [dbo].[FA_Dokumenttyp] table onto SqlTypes fields and moves it to and from
' the database through five stored procedures, one for each operation. Insert, Update and Delete
' send the fields as parameters. SelectOne reads a row by Eintragnr back into the fields, while
' SelectAll only returns every row as a DataTable. All five database methods use the inherited
' connection state the same way: they open and close the connection only when it was created
' locally, otherwise they join the provider's pending transaction, and afterwards they check the
' procedure's @iErrorCode output. The Eintragnr key ties the calls together: Insert receives it
' from the database, and Update, Delete and SelectOne need it set beforehand.
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
''' <summary>
''' 	<para>
''' 		[clsFA_Dokumenttyp] object provides the interface to the physical table [dbo].[FA_Dokumenttyp] in the database.
''' 	</para>
''' 	<para>
''' 		It inherits from clsDBInteractionBase wich provides the basis for all 
''' 		table related database interaction and implements some base functionalities.
''' 	</para>
''' </summary>
Public Class clsFA_Dokumenttyp
  Inherits clsDBInteractionBase
  ''' <summary>
  ''' Each field holds one column of the row as a SqlTypes value, so a database NULL is kept as the
  ''' type's Null rather than as 0 or an empty string.
  ''' </summary>
  Private m_daMutiert_am As SqlTypes.SqlDateTime
  Private m_daErstellt_am As SqlTypes.SqlDateTime
  Private m_iAktiv As SqlTypes.SqlInt32
  Private m_iMutierer As SqlTypes.SqlInt32
  Private m_iApplNr As SqlTypes.SqlInt32
  ''' <summary>
  ''' Row key: it is filled by Insert's output parameter or by SelectOne, and Update, Delete and
  ''' SelectOne send it as their non-nullable key parameter.
  ''' </summary>
  Private m_iEintragnr As SqlTypes.SqlInt32
  Private m_iEDOKA_Dokumenttyp As SqlTypes.SqlInt32
  Private m_sFA_Dokumenttyp As SqlTypes.SqlString
  ''' <summary>
  ''' Only delegates to the base constructor; no field gets an initial value here.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub
  ''' <summary>
  ''' 	<para>
  ''' 		The methode performs a database Insert with the property values of this instance. 
  ''' 		Therefore it calls the [dbo].[pr_edokaimport_FA_Dokumenttyp_Insert] stored procedure in the database.
  ''' 	</para>
  ''' </summary>
  ''' <returns>Boolean, flag whether the insert was successfull</returns>
  Public  Overrides Function  Insert () As Boolean 
    ' The command is created before the Try so that the Finally block can dispose it even when
    ' adding parameters or opening the connection fails.
    Dim cmd As SqlCommand = new SqlCommand()
    cmd.CommandText = "dbo.[pr_edokaimport_FA_Dokumenttyp_Insert]"
    cmd.CommandType = CommandType.StoredProcedure
    cmd.Connection = Me.m_scoMainConnection
    Try
      ' Parameter values come straight from the fields, so a field left at Null is sent to the
      ' procedure as database NULL.
      cmd.Parameters.Add(new SqlParameter("@iApplNr", SqlDbType.Int, 4, ParameterDirection.Input, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplNr))
      cmd.Parameters.Add(new SqlParameter("@sFA_Dokumenttyp", SqlDbType.VarChar, 255, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, Me.m_sFA_Dokumenttyp))
      cmd.Parameters.Add(new SqlParameter("@iEDOKA_Dokumenttyp", SqlDbType.Int, 4, ParameterDirection.Input, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iEDOKA_Dokumenttyp))
      cmd.Parameters.Add(new SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, true, 23, 3, "", DataRowVersion.Proposed, Me.m_daErstellt_am))
      cmd.Parameters.Add(new SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, true, 23, 3, "", DataRowVersion.Proposed, Me.m_daMutiert_am))
      cmd.Parameters.Add(new SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iMutierer))
      cmd.Parameters.Add(new SqlParameter("@iaktiv", SqlDbType.Int, 4, ParameterDirection.Input, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iAktiv))
      ' Eintragnr is an output here: the value passed in is ignored, and the procedure's value is
      ' read back after execution.
      cmd.Parameters.Add(new SqlParameter("@iEintragnr", SqlDbType.Int, 4, ParameterDirection.Output, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iEintragnr))
      ' Every procedure reports its outcome through @iErrorCode; 0 means success and any other
      ' value is turned into an exception below.
      cmd.Parameters.Add(new SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))
      ' A connection created by this instance is opened and closed around the single call. A
      ' provider-owned connection is not opened here, so it must already be open, and the command
      ' must join the provider's pending transaction, because ADO.NET rejects a command on a
      ' connection with an open transaction unless its Transaction is set.
      If (m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Open()
      Else
        If Me.m_cpMainConnectionProvider.bIsTransactionPending Then 
          cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If
      cmd.ExecuteNonQuery()
      ' Stores the returned key so that later Update, Delete or SelectOne calls on this same
      ' instance address the new row.
      Me.m_iEintragnr = cmd.Parameters("@iEintragnr").Value
      Me.m_iErrorCode = cmd.Parameters("@iErrorCode").Value
      ' For example, an error code of 5 throws "reported the ErrorCode: 5", which the Catch below
      ' then wraps as the inner exception.
      If Not(Me.m_iErrorCode.Equals(new SqlInt32(0))) Then 
        Throw new Exception("Stored Procedure 'pr_edokaimport_FA_Dokumenttyp_Insert' reported the ErrorCode: " & Me.m_iErrorCode.ToString())
      End If
      ' The result is only ever True; every failure leaves by an exception instead of returning
      ' False.
      Insert = true
    Catch ex As Exception
      ' Any failure, including the error-code exception above, is rethrown wrapped with the class
      ' and method name, so callers must read InnerException for the actual cause.
      Throw New Exception("clsFA_Dokumenttyp::Insert::Error occured.", ex)
    Finally
      ' Closing only a locally created connection leaves a provider-owned connection and its
      ' transaction open for further commands.
      If(m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Close
      End If
      cmd.Dispose
    End Try
  End Function
  ''' <summary>
  ''' 	<para>
  ''' 		The methode performs a database Update with the property values of this instance. 
  ''' 		Therefore it calls the [dbo].[pr_edokaimport_FA_Dokumenttyp_Update] stored procedure in the database.
  ''' 	</para>
  ''' </summary>
  ''' <returns>Boolean, flag whether the Update was successfull</returns>
  Public  Overrides Function  Update () As Boolean 
    Dim cmd As SqlCommand = new SqlCommand()
    cmd.CommandText = "dbo.[pr_edokaimport_FA_Dokumenttyp_Update]"
    cmd.CommandType = CommandType.StoredProcedure
    cmd.Connection = Me.m_scoMainConnection
    Try
      ' Unlike in Insert, the key is an input here and must be set beforehand, by Insert, by
      ' SelectOne or through the iEintragnr property.
      cmd.Parameters.Add(new SqlParameter("@iEintragnr", SqlDbType.Int, 4, ParameterDirection.Input, false, 10, 0, "", DataRowVersion.Proposed, Me.m_iEintragnr))
      cmd.Parameters.Add(new SqlParameter("@iApplNr", SqlDbType.Int, 4, ParameterDirection.Input, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iApplNr))
      cmd.Parameters.Add(new SqlParameter("@sFA_Dokumenttyp", SqlDbType.VarChar, 255, ParameterDirection.Input, true, 0, 0, "", DataRowVersion.Proposed, Me.m_sFA_Dokumenttyp))
      cmd.Parameters.Add(new SqlParameter("@iEDOKA_Dokumenttyp", SqlDbType.Int, 4, ParameterDirection.Input, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iEDOKA_Dokumenttyp))
      cmd.Parameters.Add(new SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, true, 23, 3, "", DataRowVersion.Proposed, Me.m_daErstellt_am))
      cmd.Parameters.Add(new SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, true, 23, 3, "", DataRowVersion.Proposed, Me.m_daMutiert_am))
      cmd.Parameters.Add(new SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iMutierer))
      cmd.Parameters.Add(new SqlParameter("@iaktiv", SqlDbType.Int, 4, ParameterDirection.Input, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iAktiv))
      ' Only the error code comes back, so the fields keep exactly the values that were sent.
      cmd.Parameters.Add(new SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))
      If (m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Open()
      Else
        If Me.m_cpMainConnectionProvider.bIsTransactionPending Then 
          cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If
      cmd.ExecuteNonQuery()
      Me.m_iErrorCode = cmd.Parameters("@iErrorCode").Value
      If Not(Me.m_iErrorCode.Equals(new SqlInt32(0))) Then 
        Throw new Exception("Stored Procedure 'pr_edokaimport_FA_Dokumenttyp_Update' reported the ErrorCode: " & Me.m_iErrorCode.ToString())
      End If
      Update = true
    Catch ex As Exception
      Throw New Exception("clsFA_Dokumenttyp::Update::Error occured.", ex)
    Finally
      If(m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Close
      End If
      cmd.Dispose
    End Try
  End Function
  ''' <summary>
  ''' 	<para>
  ''' 		The methode performs a database Delete with the property values of this instance. 
  ''' 		Therefore it calls the [dbo].[pr_edokaimport_FA_Dokumenttyp_Delete] stored procedure in the database.
  ''' 	</para>
  ''' </summary>
  ''' <returns>Boolean, flag whether the Delete was successfull</returns>
  Public  Overrides Function  Delete () As Boolean 
    Dim cmd As SqlCommand = new SqlCommand()
    cmd.CommandText = "dbo.[pr_edokaimport_FA_Dokumenttyp_Delete]"
    cmd.CommandType = CommandType.StoredProcedure
    cmd.Connection = Me.m_scoMainConnection
    Try
      ' Only the key is sent; the other fields are not used and keep their values after the call.
      cmd.Parameters.Add(new SqlParameter("@iEintragnr", SqlDbType.Int, 4, ParameterDirection.Input, false, 10, 0, "", DataRowVersion.Proposed, Me.m_iEintragnr))
      cmd.Parameters.Add(new SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))
      If (m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Open()
      Else
        If Me.m_cpMainConnectionProvider.bIsTransactionPending Then 
          cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If
      ' Connection handling, error-code check and wrapping follow the same pattern as Insert.
      cmd.ExecuteNonQuery()
      Me.m_iErrorCode = cmd.Parameters("@iErrorCode").Value
      If Not(Me.m_iErrorCode.Equals(new SqlInt32(0))) Then 
        Throw new Exception("Stored Procedure 'pr_edokaimport_FA_Dokumenttyp_Delete' reported the ErrorCode: " & Me.m_iErrorCode.ToString())
      End If
      Delete = true
    Catch ex As Exception
      Throw New Exception("clsFA_Dokumenttyp::Delete::Error occured.", ex)
    Finally
      If(m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Close
      End If
      cmd.Dispose
    End Try
  End Function
  ''' <summary>
  ''' 	<para>
  ''' 		The methode performs a SELECT of one record of the [dbo].[FA_Dokumenttyp]
  ''' 		records in the physical database based on a unique key. 
  ''' 		If dbo.[pr_edokaimport_FA_Dokumenttyp_SelectOne] does not return a record, all property values of the 
  ''' 		instance remain on their recent state. if dbo.[pr_edokaimport_FA_Dokumenttyp_SelectOne] returns a record, all 
  ''' 		property values are getting updated with the returned data.
  ''' 	</para>
  ''' </summary>
  ''' <returns>
  ''' 	<para>
  ''' 		[DataTable] with the retrieved data
  ''' 	</para>
  ''' </returns>
  Public  Overrides Function  SelectOne () As DataTable
    Dim cmd As SqlCommand = new SqlCommand()
    cmd.CommandText = "dbo.[pr_edokaimport_FA_Dokumenttyp_SelectOne]"
    cmd.CommandType = CommandType.StoredProcedure
    Dim dt As DataTable = new DataTable("FA_Dokumenttyp")
    ' The adapter executes the command itself inside Fill; disposing it and the command in Finally
    ' does not affect the returned DataTable.
    Dim da As sqlDataAdapter = new sqlDataAdapter(cmd)
    cmd.Connection = Me.m_scoMainConnection
    Try
      ' The key must be set before the call, since it is the only input that identifies the row to
      ' read.
      cmd.Parameters.Add(new SqlParameter("@iEintragnr", SqlDbType.Int, 4, ParameterDirection.Input, false, 10, 0, "", DataRowVersion.Proposed, Me.m_iEintragnr))
      cmd.Parameters.Add(new SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))
      If (m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Open()
      Else
        If Me.m_cpMainConnectionProvider.bIsTransactionPending Then 
          cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If
      da.Fill(dt)
      ' The error code is read only after Fill has consumed the result set, because output
      ' parameters are not populated before that.
      Me.m_iErrorCode = cmd.Parameters("@iErrorCode").Value
      If Not(Me.m_iErrorCode.Equals(new SqlInt32(0))) Then 
        Throw new Exception("Stored Procedure 'pr_edokaimport_FA_Dokumenttyp_SelectOne' reported the ErrorCode: " & Me.m_iErrorCode.ToString())
      End If
      ' With no row the fields keep whatever they held before, and the empty table is still
      ' returned; with several rows only the first is copied into the fields.
      If dt.Rows.Count > 0 Then
        ' Eintragnr is converted without a DBNull check, unlike the other columns, so the
        ' procedure must return it non-null.
        Me.m_iEintragnr = CType(dt.Rows(0)("Eintragnr"), Integer)
        ' Each nullable column maps DBNull to the SqlTypes Null; for example, a row whose ApplNr
        ' is NULL sets m_iApplNr to SqlInt32.Null, which a later Update sends back as NULL.
        If dt.Rows(0)("ApplNr") Is System.DBNull.Value Then
          Me.m_iApplNr = System.Data.SqlTypes.SqlInt32.Null
        Else
          Me.m_iApplNr = CType(dt.Rows(0)("ApplNr"), Integer)
        End If
        If dt.Rows(0)("FA_Dokumenttyp") Is System.DBNull.Value Then
          Me.m_sFA_Dokumenttyp = System.Data.SqlTypes.SqlString.Null
        Else
          Me.m_sFA_Dokumenttyp = CType(dt.Rows(0)("FA_Dokumenttyp"), String)
        End If
        If dt.Rows(0)("EDOKA_Dokumenttyp") Is System.DBNull.Value Then
          Me.m_iEDOKA_Dokumenttyp = System.Data.SqlTypes.SqlInt32.Null
        Else
          Me.m_iEDOKA_Dokumenttyp = CType(dt.Rows(0)("EDOKA_Dokumenttyp"), Integer)
        End If
        If dt.Rows(0)("erstellt_am") Is System.DBNull.Value Then
          Me.m_daErstellt_am = System.Data.SqlTypes.SqlDateTime.Null
        Else
          Me.m_daErstellt_am = CType(dt.Rows(0)("erstellt_am"), Date)
        End If
        If dt.Rows(0)("mutiert_am") Is System.DBNull.Value Then
          Me.m_daMutiert_am = System.Data.SqlTypes.SqlDateTime.Null
        Else
          Me.m_daMutiert_am = CType(dt.Rows(0)("mutiert_am"), Date)
        End If
        If dt.Rows(0)("mutierer") Is System.DBNull.Value Then
          Me.m_iMutierer = System.Data.SqlTypes.SqlInt32.Null
        Else
          Me.m_iMutierer = CType(dt.Rows(0)("mutierer"), Integer)
        End If
        If dt.Rows(0)("aktiv") Is System.DBNull.Value Then
          Me.m_iAktiv = System.Data.SqlTypes.SqlInt32.Null
        Else
          Me.m_iAktiv = CType(dt.Rows(0)("aktiv"), Integer)
        End If
      End If
      ' The table is returned as well, so callers can use either the refreshed fields or the raw
      ' row.
      SelectOne = dt
    Catch ex As Exception
      Throw New Exception("clsFA_Dokumenttyp::SelectOne::Error occured.", ex)
    Finally
      If(m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Close
      End If
      cmd.Dispose
      da.Dispose
    End Try
  End Function
  ''' <summary>
  ''' 	<para>
  ''' 		The methode performs a SELECT of all records of the [dbo].[FA_Dokumenttyp]
  ''' 		records in the physical database.
  ''' 	</para>
  ''' </summary>
  ''' <returns>
  ''' 	<para>
  ''' 		[DataTable] with the retrieved data
  ''' 	</para>
  ''' </returns>
  Public  Overrides Function  SelectAll () As DataTable
    Dim cmd As SqlCommand = new SqlCommand()
    cmd.CommandText = "dbo.[pr_edokaimport_FA_Dokumenttyp_SelectAll]"
    cmd.CommandType = CommandType.StoredProcedure
    Dim dt As DataTable = new DataTable("FA_Dokumenttyp")
    Dim da As sqlDataAdapter = new sqlDataAdapter(cmd)
    cmd.Connection = Me.m_scoMainConnection
    Try
      ' SelectAll sends no key; the error code is its only parameter.
      cmd.Parameters.Add(new SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, true, 10, 0, "", DataRowVersion.Proposed, Me.m_iErrorCode))
      If (m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Open()
      Else
        If Me.m_cpMainConnectionProvider.bIsTransactionPending Then 
          cmd.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If
      ' Unlike SelectOne, this method changes no field; the rows reach the caller only through the
      ' returned table.
      da.Fill(dt)
      Me.m_iErrorCode = cmd.Parameters("@iErrorCode").Value
      If Not(Me.m_iErrorCode.Equals(new SqlInt32(0))) Then 
        Throw new Exception("Stored Procedure 'pr_edokaimport_FA_Dokumenttyp_SelectAll' reported the ErrorCode: " & Me.m_iErrorCode.ToString())
      End If
      SelectAll = dt
    Catch ex As Exception
      Throw New Exception("clsFA_Dokumenttyp::SelectAll::Error occured.", ex)
    Finally
      If(m_bMainConnectionIsCreatedLocal) Then
        m_scoMainConnection.Close
      End If
      cmd.Dispose
      da.Dispose
    End Try
  End Function
  ''' <summary>
  ''' 	<para>
  ''' 		Property [iEintragnr] (int) 
  ''' 	</para>
  ''' </summary>
  Public Property iEintragnr As SqlTypes.SqlInt32
    Get
      Return m_iEintragnr
    End Get
    Set 
      ' Null is rejected because Update, Delete and SelectOne send this value as a non-nullable
      ' key parameter.
      If value.IsNull Then
        Throw New ArgumentOutOfRangeException("iEintragnr", "iEintragnr can't be NULL")
      Else
        m_iEintragnr = value
      End If
    End Set
  End Property
  ''' <summary>
  ''' 	<para>
  ''' 		Property [iApplNr] (int) 
  ''' 	</para>
  ''' </summary>
  Public Property iApplNr As SqlTypes.SqlInt32
    Get
      Return m_iApplNr
    End Get
    Set 
      ' No validation is done: Null is accepted and means database NULL for Insert and Update.
      m_iApplNr = value
    End Set
  End Property
  ''' <summary>
  ''' 	<para>
  ''' 		Property [sFA_Dokumenttyp] (varchar) 
  ''' 	</para>
  ''' </summary>
  Public Property sFA_Dokumenttyp As SqlTypes.SqlString
    Get
      Return m_sFA_Dokumenttyp
    End Get
    Set 
      m_sFA_Dokumenttyp = value
    End Set
  End Property
  ''' <summary>
  ''' 	<para>
  ''' 		Property [iEDOKA_Dokumenttyp] (int) 
  ''' 	</para>
  ''' </summary>
  Public Property iEDOKA_Dokumenttyp As SqlTypes.SqlInt32
    Get
      Return m_iEDOKA_Dokumenttyp
    End Get
    Set 
      m_iEDOKA_Dokumenttyp = value
    End Set
  End Property
  ''' <summary>
  ''' 	<para>
  ''' 		Property [daErstellt_am] (datetime) 
  ''' 	</para>
  ''' </summary>
  Public Property daErstellt_am As SqlTypes.SqlDateTime
    Get
      Return m_daErstellt_am
    End Get
    Set 
      ' Insert and Update send this date exactly as set; nothing here stamps it, so the caller
      ' provides creation and change dates.
      m_daErstellt_am = value
    End Set
  End Property
  ''' <summary>
  ''' 	<para>
  ''' 		Property [daMutiert_am] (datetime) 
  ''' 	</para>
  ''' </summary>
  Public Property daMutiert_am As SqlTypes.SqlDateTime
    Get
      Return m_daMutiert_am
    End Get
    Set 
      m_daMutiert_am = value
    End Set
  End Property
  ''' <summary>
  ''' 	<para>
  ''' 		Property [iMutierer] (int) 
  ''' 	</para>
  ''' </summary>
  Public Property iMutierer As SqlTypes.SqlInt32
    Get
      Return m_iMutierer
    End Get
    Set 
      ' Passed unchanged to Insert and Update; no range or existence check happens here.
      m_iMutierer = value
    End Set
  End Property
  ''' <summary>
  ''' 	<para>
  ''' 		Property [iAktiv] (int) 
  ''' 	</para>
  ''' </summary>
  Public Property iAktiv As SqlTypes.SqlInt32
    Get
      Return m_iAktiv
    End Get
    Set 
      ' Stored as an integer with no range enforced here; the value goes to the procedures
      ' unchanged.
      m_iAktiv = value
    End Set
  End Property
End Class
End Namespace
