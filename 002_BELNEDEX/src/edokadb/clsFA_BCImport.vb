' Holds one row of the FA_BCImport table in SqlTypes fields and moves it to and from SQL Server
' through five stored procedures. Insert, Update, Delete, SelectOne and SelectAll all follow the
' same steps: build a SqlCommand, bind the fields as parameters, run it on m_scoMainConnection,
' read the @iErrorCode output and throw if it is not zero. When m_bMainConnectionIsCreatedLocal is
' set, each method opens and closes the connection itself. Otherwise the connection is left as it
' is, and the command joins the provider's pending transaction if there is one. The fields are
' shared state: Insert writes the new key into m_iFabcimportnr and SelectOne loads a row into the
' fields, so Update, Delete and SelectOne need the key set first.
Namespace edokadb
    ''' --------------------------------------------------------------------------------
    ''' <summary>
    ''' This class represents the table FA_BCImport.
    ''' </summary>
    ''' --------------------------------------------------------------------------------
	Public Class clsFA_BCImport
		Inherits clsDBInteractionBase

		''' <summary>
		''' The fields use SqlTypes so each one can hold a database NULL. They are passed unchanged
		''' as parameter values, so a Null field becomes a NULL column value on Insert or Update.
		''' </summary>
		Private m_bAktiv As SqlTypes.SqlBoolean
		Private m_daErstellt_am As SqlTypes.SqlDateTime
		Private m_daMutiert_am As SqlTypes.SqlDateTime
		Private m_iStatus As SqlTypes.SqlInt32
		''' <summary>
		''' Row key. Insert fills it from an output parameter; Update, Delete and SelectOne use it
		''' as their only row selector.
		''' </summary>
		Private m_iFabcimportnr As SqlTypes.SqlInt32
		Private m_sDateiformat As SqlTypes.SqlString
		Private m_sDateiname As SqlTypes.SqlString
		Private m_sDokumentid As SqlTypes.SqlString


		''' --------------------------------------------------------------------------------
		''' <summary>
		''' This function inserts a new table entry into FA_BCImport.
		''' </summary>
		''' <returns>True if successful</returns>
		''' --------------------------------------------------------------------------------
		Public Overrides Function Insert() As Boolean
			' Sends every data field to the insert procedure and reads back both the generated key
			' and the error code. It returns True on success and throws on any failure, so callers
			' never see False.
			Dim cmdToExecute As SqlClient.SqlCommand

			' Create Instance of Connection and Command Object
			cmdToExecute = New SqlClient.SqlCommand

			' Mark the Command as a SPROC
			cmdToExecute.CommandText = "dbo.[pr_edokaimport_FA_BCImport_Insert]"
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' Add Parameters to SPROC
			cmdToExecute.Connection = m_scoMainConnection

			Try
				' dokumentid and dateiname are bound as VarChar(22) and dateiformat as
				' VarChar(50). SqlClient transmits at most that many characters for an input
				' parameter, so longer strings are cut rather than rejected.
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sDokumentid))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@sdateiname", SqlDbType.VarChar, 22, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sDateiname))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@istatus", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iStatus))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daErstellt_am))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daMutiert_am))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAktiv))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@sdateiformat", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sDateiformat))
				' The direction is Output, so the current m_iFabcimportnr value is not sent. The
				' procedure assigns the new key, which is copied back into the field after
				' execution.
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@ifabcimportnr", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFabcimportnr))
				' Every procedure in this class reports its status through this output parameter.
				' Zero means success.
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), _
				   "", DataRowVersion.Proposed, m_iErrorCode))


				' Execute the command
				If m_bMainConnectionIsCreatedLocal Then
					' Opened only when this object owns the connection. With a shared connection,
					' whoever provides it must already have opened it.
					m_scoMainConnection.Open()
				ElseIf m_cpMainConnectionProvider.bIsTransactionPending Then
					' SqlClient refuses to run a command on a connection with an open local
					' transaction unless the command carries that transaction. Without this line
					' the call would fail inside a caller's transaction.
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If

				cmdToExecute.ExecuteNonQuery()


				' Get parameters
				m_iFabcimportnr = cmdToExecute.Parameters("@ifabcimportnr").Value
				m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

				' Any code other than 0 becomes an exception. A Null code also fails this check,
				' because a Null SqlInt32 never equals SqlInt32(0). The exception is caught below
				' and wrapped again, so the procedure's message arrives as the inner exception.
				If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
					Throw New Exception("Stored Procedure 'pr_edokaimport_FA_BCImport_Insert' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If

				Return True

			Catch exc As Exception

				' some error occured. Bubble it to caller and encapsulate Exception object
				Throw New Exception("clsFA_BCImport::Insert::Error occured.", exc)

			Finally

				' Close connection.
				If m_bMainConnectionIsCreatedLocal Then
					' This runs on both success and failure, so a connection opened above is
					' always closed. A shared connection is left open for its owner.
					m_scoMainConnection.Close()
				End If

				' Disposing the command does not touch the connection, which is why the connection
				' is handled separately above.
				cmdToExecute.Dispose()

			End Try

		End Function

		''' --------------------------------------------------------------------------------
		''' <summary>
		''' This function updates a table entry in FA_BCImport.
		''' </summary>
		''' <returns>True if successful</returns>
		''' --------------------------------------------------------------------------------
		Public Overrides Function Update() As Boolean
			' Writes all data fields over the row whose key is in m_iFabcimportnr. The key is the
			' only parameter marked non-nullable, and no field is refreshed from the database
			' afterwards.
			Dim cmdToExecute As SqlClient.SqlCommand

			' Create Instance of Connection and Command Object
			cmdToExecute = New SqlClient.SqlCommand

			' Mark the Command as a SPROC
			cmdToExecute.CommandText = "dbo.[pr_edokaimport_FA_BCImport_Update]"
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' Add Parameters to SPROC
			cmdToExecute.Connection = m_scoMainConnection

			Try
				' The key is an input here, unlike in Insert. It has to come from an earlier
				' Insert, SelectOne or the iFabcimportnr setter.
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@ifabcimportnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFabcimportnr))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sDokumentid))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@sdateiname", SqlDbType.VarChar, 22, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sDateiname))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@istatus", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iStatus))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daErstellt_am))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daMutiert_am))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAktiv))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@sdateiformat", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sDateiformat))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), _
				   "", DataRowVersion.Proposed, m_iErrorCode))


				' Execute the command
				If m_bMainConnectionIsCreatedLocal Then
					m_scoMainConnection.Open()
				ElseIf m_cpMainConnectionProvider.bIsTransactionPending Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If

				cmdToExecute.ExecuteNonQuery()


				' Get parameters
				m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

				If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
					Throw New Exception("Stored Procedure 'pr_edokaimport_FA_BCImport_Update' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If

				Return True

			Catch exc As Exception

				' some error occured. Bubble it to caller and encapsulate Exception object
				Throw New Exception("clsFA_BCImport::Update::Error occured.", exc)

			Finally

				' Close connection.
				If m_bMainConnectionIsCreatedLocal Then
					m_scoMainConnection.Close()
				End If

				cmdToExecute.Dispose()

			End Try

		End Function

		''' --------------------------------------------------------------------------------
		''' <summary>
		''' This function deletes a table entry in FA_BCImport.
		''' </summary>
		''' <returns>True if successful</returns>
		''' --------------------------------------------------------------------------------
		Public Overrides Function Delete() As Boolean
			' Removes the row identified by m_iFabcimportnr. Only the key and the error code are
			' exchanged, and the other fields keep their values after the delete.
			Dim cmdToExecute As SqlClient.SqlCommand

			' Create Instance of Connection and Command Object
			cmdToExecute = New SqlClient.SqlCommand

			' Mark the Command as a SPROC
			cmdToExecute.CommandText = "dbo.[pr_edokaimport_FA_BCImport_Delete]"
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' Add Parameters to SPROC
			cmdToExecute.Connection = m_scoMainConnection

			Try
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@ifabcimportnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFabcimportnr))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), _
				   "", DataRowVersion.Proposed, m_iErrorCode))


				' Execute the command
				If m_bMainConnectionIsCreatedLocal Then
					m_scoMainConnection.Open()
				ElseIf m_cpMainConnectionProvider.bIsTransactionPending Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If

				cmdToExecute.ExecuteNonQuery()


				' Get parameters
				m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

				If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
					Throw New Exception("Stored Procedure 'pr_edokaimport_FA_BCImport_Delete' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If

				Return True

			Catch exc As Exception

				' some error occured. Bubble it to caller and encapsulate Exception object
				Throw New Exception("clsFA_BCImport::Delete::Error occured.", exc)

			Finally

				' Close connection.
				If m_bMainConnectionIsCreatedLocal Then
					m_scoMainConnection.Close()
				End If

				cmdToExecute.Dispose()

			End Try

		End Function

		''' --------------------------------------------------------------------------------
		''' <summary>
		''' This functions selects a table entry from FA_BCImport.
		''' </summary>
		''' <returns>DataTable with one or no row at all</returns>
		''' --------------------------------------------------------------------------------
		Public Overrides Function SelectOne() As DataTable
			' Reads the row for m_iFabcimportnr into a DataTable named FA_BCImport, copies its
			' first row into the fields and also returns the table to the caller.
			Dim cmdToExecute As SqlClient.SqlCommand
			Dim adpToExecute As SqlClient.SqlDataAdapter
			Dim dstReturn As DataTable

			' Create Instance of Connection and Command Object
			cmdToExecute = New SqlClient.SqlCommand

			' Mark the Command as a SPROC
			cmdToExecute.CommandText = "dbo.[pr_edokaimport_FA_BCImport_SelectOne]"
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' mit return value
			dstReturn = New DataTable("FA_BCImport")

			' The adapter holds a reference to this same command, so the parameters and connection
			' set below still apply when Fill runs.
			adpToExecute = New SqlClient.SqlDataAdapter(cmdToExecute)

			' Add Parameters to SPROC
			cmdToExecute.Connection = m_scoMainConnection

			Try
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@ifabcimportnr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFabcimportnr))
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), _
				   "", DataRowVersion.Proposed, m_iErrorCode))


				' Execute the command
				If m_bMainConnectionIsCreatedLocal Then
					m_scoMainConnection.Open()
				ElseIf m_cpMainConnectionProvider.bIsTransactionPending Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If

				' Fill runs the procedure and closes its reader. @iErrorCode can be read only
				' after the reader is closed, which is why the error code is read on the next line
				' rather than before Fill.
				adpToExecute.Fill(dstReturn)

				m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

				If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
					Throw New Exception("Stored Procedure 'pr_edokaimport_FA_BCImport_SelectOne' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If


				' If no row matches, every field keeps its previous value and an empty table is
				' returned. For example, asking for key 5 when no row 5 exists leaves the fields
				' as they were and gives zero rows.
				If dstReturn.Rows.Count > 0 Then
					' get values
					m_iFabcimportnr = New SqlTypes.SqlInt32(CType(dstReturn.Rows(0).Item("fabcimportnr"), Integer))


					' Each nullable column follows the same pattern: DBNull becomes the typed
					' Null, so a later Update sends NULL back instead of failing on a cast.
					If dstReturn.Rows(0).Item("dokumentid") Is DBNull.Value Then
						m_sDokumentid = SqlTypes.SqlString.Null
					Else
						m_sDokumentid = New SqlTypes.SqlString(CType(dstReturn.Rows(0).Item("dokumentid"), String))
					End If

					If dstReturn.Rows(0).Item("dateiname") Is DBNull.Value Then
						m_sDateiname = SqlTypes.SqlString.Null
					Else
						m_sDateiname = New SqlTypes.SqlString(CType(dstReturn.Rows(0).Item("dateiname"), String))
					End If

					If dstReturn.Rows(0).Item("status") Is DBNull.Value Then
						m_iStatus = SqlTypes.SqlInt32.Null
					Else
						m_iStatus = New SqlTypes.SqlInt32(CType(dstReturn.Rows(0).Item("status"), Integer))
					End If

					If dstReturn.Rows(0).Item("erstellt_am") Is DBNull.Value Then
						m_daErstellt_am = SqlTypes.SqlDateTime.Null
					Else
						m_daErstellt_am = New SqlTypes.SqlDateTime(CType(dstReturn.Rows(0).Item("erstellt_am"), Date))
					End If

					If dstReturn.Rows(0).Item("mutiert_am") Is DBNull.Value Then
						m_daMutiert_am = SqlTypes.SqlDateTime.Null
					Else
						m_daMutiert_am = New SqlTypes.SqlDateTime(CType(dstReturn.Rows(0).Item("mutiert_am"), Date))
					End If

					If dstReturn.Rows(0).Item("aktiv") Is DBNull.Value Then
						m_bAktiv = SqlTypes.SqlBoolean.Null
					Else
						m_bAktiv = New SqlTypes.SqlBoolean(CType(dstReturn.Rows(0).Item("aktiv"), Boolean))
					End If

					If dstReturn.Rows(0).Item("dateiformat") Is DBNull.Value Then
						m_sDateiformat = SqlTypes.SqlString.Null
					Else
						m_sDateiformat = New SqlTypes.SqlString(CType(dstReturn.Rows(0).Item("dateiformat"), String))
					End If
				End If

				' The table is returned even though its first row has already been copied into the
				' fields, so callers can use either.
				Return dstReturn

			Catch exc As Exception

				' some error occured. Bubble it to caller and encapsulate Exception object
				Throw New Exception("clsFA_BCImport::SelectOne::Error occured.", exc)

			Finally

				' Close connection.
				If m_bMainConnectionIsCreatedLocal Then
					m_scoMainConnection.Close()
				End If

				cmdToExecute.Dispose()
				adpToExecute.Dispose()

			End Try

		End Function

		''' --------------------------------------------------------------------------------
		''' <summary>
		''' This functions selects all table entries from FA_BCImport.
		''' </summary>
		''' <returns>DataTable with the rows</returns>
		''' --------------------------------------------------------------------------------
		Public Overrides Function SelectAll() As DataTable
			' Returns every row from the procedure and leaves all the fields untouched. Only
			' m_iErrorCode is updated.
			Dim cmdToExecute As SqlClient.SqlCommand
			Dim adpToExecute As SqlClient.SqlDataAdapter
			Dim dstReturn As DataTable

			' Create Instance of Connection and Command Object
			cmdToExecute = New SqlClient.SqlCommand

			' Mark the Command as a SPROC
			cmdToExecute.CommandText = "dbo.[pr_edokaimport_FA_BCImport_SelectAll]"
			cmdToExecute.CommandType = CommandType.StoredProcedure

			' mit return value
			dstReturn = New DataTable("FA_BCImport")

			adpToExecute = New SqlClient.SqlDataAdapter(cmdToExecute)

			' Add Parameters to SPROC
			cmdToExecute.Connection = m_scoMainConnection

			Try
				' The error code is the only parameter, because the procedure takes no filter.
				cmdToExecute.Parameters.Add( _
				 New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), _
				   "", DataRowVersion.Proposed, m_iErrorCode))


				' Execute the command
				If m_bMainConnectionIsCreatedLocal Then
					m_scoMainConnection.Open()
				ElseIf m_cpMainConnectionProvider.bIsTransactionPending Then
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If

				' The rows are loaded into the table as returned, with no conversion to SqlTypes.
				adpToExecute.Fill(dstReturn)

				m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

				If Not (m_iErrorCode.Equals(New SqlTypes.SqlInt32(0))) Then
					Throw New Exception("Stored Procedure 'pr_edokaimport_FA_BCImport_SelectAll' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If


				Return dstReturn

			Catch exc As Exception

				' some error occured. Bubble it to caller and encapsulate Exception object
				Throw New Exception("clsFA_BCImport::SelectAll::Error occured.", exc)

			Finally

				' Close connection.
				If m_bMainConnectionIsCreatedLocal Then
					m_scoMainConnection.Close()
				End If

				cmdToExecute.Dispose()
				adpToExecute.Dispose()

			End Try

		End Function

		''' <summary>
		''' iFabcimportnr
		''' </summary>
		Public Property iFabcimportnr() As SqlTypes.SqlInt32
			Get
				Return m_iFabcimportnr
			End Get
			Set(ByVal Value As SqlTypes.SqlInt32)
				' Only the key setter rejects Null, with an ArgumentOutOfRangeException. Update,
				' Delete and SelectOne send this key as a non-nullable parameter.
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iFabcimportnr", "iFabcimportnr can't be NULL")
				End If
				m_iFabcimportnr = Value
			End Set
		End Property

		''' <summary>
		''' sDokumentid
		''' </summary>
		Public Property sDokumentid() As SqlTypes.SqlString
			Get
				Return m_sDokumentid
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				' This setter and every setter below it accept Null. The value is sent as a NULL
				' column value on Insert and Update.
				m_sDokumentid = Value
			End Set
		End Property

		''' <summary>
		''' sDateiname
		''' </summary>
		Public Property sDateiname() As SqlTypes.SqlString
			Get
				Return m_sDateiname
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				m_sDateiname = Value
			End Set
		End Property

		''' <summary>
		''' iStatus
		''' </summary>
		Public Property iStatus() As SqlTypes.SqlInt32
			Get
				Return m_iStatus
			End Get
			Set(ByVal Value As SqlTypes.SqlInt32)
				m_iStatus = Value
			End Set
		End Property

		''' <summary>
		''' daErstellt_am
		''' </summary>
		Public Property daErstellt_am() As SqlTypes.SqlDateTime
			Get
				Return m_daErstellt_am
			End Get
			Set(ByVal Value As SqlTypes.SqlDateTime)
				m_daErstellt_am = Value
			End Set
		End Property

		''' <summary>
		''' daMutiert_am
		''' </summary>
		Public Property daMutiert_am() As SqlTypes.SqlDateTime
			Get
				Return m_daMutiert_am
			End Get
			Set(ByVal Value As SqlTypes.SqlDateTime)
				m_daMutiert_am = Value
			End Set
		End Property

		''' <summary>
		''' bAktiv
		''' </summary>
		Public Property bAktiv() As SqlTypes.SqlBoolean
			Get
				Return m_bAktiv
			End Get
			Set(ByVal Value As SqlTypes.SqlBoolean)
				m_bAktiv = Value
			End Set
		End Property

		''' <summary>
		''' sDateiformat
		''' </summary>
		Public Property sDateiformat() As SqlTypes.SqlString
			Get
				Return m_sDateiformat
			End Get
			Set(ByVal Value As SqlTypes.SqlString)
				m_sDateiformat = Value
			End Set
		End Property

	End Class
End Namespace
