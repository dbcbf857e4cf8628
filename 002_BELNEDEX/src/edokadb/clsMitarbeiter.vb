' Keeps one staff row as typed SqlTypes fields and moves it to and from SQL Server through five
' stored procedures, one each for insert, update, delete, select-one and select-all. Each public
' method builds a SqlCommand and binds the fields it needs, plus an output @iErrorCode. It then
' opens the inherited connection or joins the provider's pending transaction, runs the procedure,
' and turns any non-zero error code into an exception. SelectOne, Update and Delete find the row
' by the key set through iMitarbeiternr, so callers set that property first. SelectOne copies the
' first returned row back into the fields, so a load, some property changes and an Update make the
' usual round trip. Four properties refuse Null, which matches the four parameters bound as not
' nullable and the four columns SelectOne reads without a DBNull check.
Option Strict On

Imports System.Data.SqlTypes
Imports System.Data.SqlClient
Imports System.Data
Imports System

Namespace edokadb

	''' <summary>
	''' Data-access class for one staff row. It relies on the base class for the connection
	''' (m_scoMainConnection), its ownership flag, the connection provider and the shared
	''' m_iErrorCode field.
	''' </summary>
	Public Class clsMitarbeiter
		Inherits clsDBInteractionBase

	#Region "Member Variables"

		''' <summary>
		''' Each field is a System.Data.SqlTypes structure, so it can hold a database NULL. A new
		''' instance starts with every field Null, because the default value of these structures is
		''' Null. SelectOne puts Null back into a field whenever the column is DBNull.
		''' </summary>
		Private m_bMailempfang As SqlBoolean
		Private m_bEdokaMesasge As SqlBoolean
		Private m_bShowtip As SqlBoolean
        Private m_bAktiv As SqlBoolean
		Private m_bMailDirektVersenden As SqlBoolean
		Private m_bEdoka_mail As SqlBoolean
		Private m_bJournalisierung As SqlBoolean
		Private m_bMailDokumentrueckgang As SqlBoolean
		Private m_daErstellt_am As SqlDateTime
        Private m_daMutiert_am As SqlDateTime
		''' <summary>
		''' Key of a related partner row. It is bound as not nullable, SelectOne reads it without a
		''' DBNull check, and its setter rejects Null.
		''' </summary>
		Private m_iPartnernr As SqlInt32
		Private m_iKlassifizierung As SqlInt32
		Private m_iMutierer As SqlInt32
        Private m_iMandantnr As SqlInt32
		Private m_iFunktionnr As SqlInt32
		''' <summary>
		''' Primary key of the row. Update, Delete and SelectOne use only this value to locate the
		''' record, so it must be set before any of them is called.
		''' </summary>
		Private m_iMitarbeiternr As SqlInt32
		''' <summary>
		''' Required like the key: bound as not nullable, read from the row without a DBNull check,
		''' and guarded by its setter.
		''' </summary>
		Private m_iFuermandant As SqlInt32
        Private m_iSprache As SqlInt32
		Private m_sRang As SqlString
		Private m_sAnrede As SqlString
        ''' <summary>
        ''' Bound with size 10 in Insert and Update, while most other text fields use 50.
        ''' </summary>
        Private m_sKurzzeichen As SqlString
        Private m_sVorname As SqlString
        Private m_sName As SqlString
		Private m_sFax As SqlString
		Private m_sTelefon As SqlString
		Private m_sUnterschrift_text As SqlString
		Private m_sFunktion As SqlString
		Private m_sTgnummer As SqlString
		Private m_sEmail As SqlString

	#End Region ' Member Variables

	#Region "Construction"

		''' <summary>
		''' Only runs the base constructor, so all fields start as Null until they are set through
		''' properties or loaded by SelectOne.
		''' </summary>
		Public Sub New()
			MyBase.New()
		End Sub

	#End Region ' Construction

	#Region "Public Methods"

		''' <summary>Insert a clsMitarbeiter into DB</summary>
		''' <returns>true on success</returns>
		''' <exception cref="Exception">throws an Exception if something goes wrong</exception>
		Public Overrides Function Insert() As Boolean
			' The command is created outside Try so that Finally can always dispose it, even when
			' adding parameters or opening the connection fails.
			Dim cmdToExecute As SqlCommand = New SqlCommand
			Dim retValue As Object
			cmdToExecute.CommandText = "dbo.[pr_mitarbeiter_Insert]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
            ' The inherited connection is used as it stands. Whether it gets opened here depends
            ' on the ownership check further down.
            cmdToExecute.Connection = m_scoMainConnection
			Try
				' SqlParameter arguments in order: name, type, size, direction, IsNullable,
				' precision, scale, source column (empty, no DataRow mapping), row version, and
				' value. The value is the SqlTypes field itself, so a Null field is sent to the
				' procedure as NULL.
				cmdToExecute.Parameters.Add(New SqlParameter("@imitarbeiternr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMitarbeiternr))
				' Text parameters carry a fixed size of 50, 10 or 255. SqlClient cuts a longer
				' input string to that size before sending it.
				cmdToExecute.Parameters.Add(New SqlParameter("@svorname", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sVorname))
				cmdToExecute.Parameters.Add(New SqlParameter("@sname", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sName))
				cmdToExecute.Parameters.Add(New SqlParameter("@skurzzeichen", SqlDbType.VarChar, 10, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sKurzzeichen))
				cmdToExecute.Parameters.Add(New SqlParameter("@sanrede", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sAnrede))
				cmdToExecute.Parameters.Add(New SqlParameter("@stgnummer", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sTgnummer))
				cmdToExecute.Parameters.Add(New SqlParameter("@semail", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sEmail))
				cmdToExecute.Parameters.Add(New SqlParameter("@sfax", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sFax))
				cmdToExecute.Parameters.Add(New SqlParameter("@stelefon", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sTelefon))
				cmdToExecute.Parameters.Add(New SqlParameter("@sunterschrift_text", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sUnterschrift_text))
				cmdToExecute.Parameters.Add(New SqlParameter("@ifunktionnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFunktionnr))
				cmdToExecute.Parameters.Add(New SqlParameter("@isprache", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iSprache))
				' The four parameters bound with IsNullable False are the key, fuermandant,
				' showtip and partnernr. Their non-null rule is enforced by the property setters,
				' not by this flag.
				cmdToExecute.Parameters.Add(New SqlParameter("@ifuermandant", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFuermandant))
				cmdToExecute.Parameters.Add(New SqlParameter("@bshowtip", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bShowtip))
				cmdToExecute.Parameters.Add(New SqlParameter("@ipartnernr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iPartnernr))
				cmdToExecute.Parameters.Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMandantnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAktiv))
				' DateTime parameters use precision 23 and scale 3, which describe the SQL
				' datetime type (millisecond display, 8 bytes).
				cmdToExecute.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daErstellt_am))
				cmdToExecute.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daMutiert_am))
				cmdToExecute.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMutierer))
				cmdToExecute.Parameters.Add(New SqlParameter("@bMailempfang", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bMailempfang))
				cmdToExecute.Parameters.Add(New SqlParameter("@bEdokaMesasge", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bEdokaMesasge))
				cmdToExecute.Parameters.Add(New SqlParameter("@sfunktion", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sFunktion))
				cmdToExecute.Parameters.Add(New SqlParameter("@bMailDirektVersenden", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bMailDirektVersenden))
				cmdToExecute.Parameters.Add(New SqlParameter("@sRang", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sRang))
				cmdToExecute.Parameters.Add(New SqlParameter("@bMailDokumentrueckgang", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bMailDokumentrueckgang))
				cmdToExecute.Parameters.Add(New SqlParameter("@iklassifizierung", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iKlassifizierung))
				cmdToExecute.Parameters.Add(New SqlParameter("@bedoka_mail", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bEdoka_mail))
				cmdToExecute.Parameters.Add(New SqlParameter("@bjournalisierung", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bJournalisierung))
				' Output parameter for the procedure's status. The m_iErrorCode value passed here
				' is only a placeholder, because the procedure writes the real value.
				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))
				' Ownership rule: if the base class created the connection, this method opens it
				' and Finally closes it. Otherwise the provider keeps it open. If the provider has
				' a transaction running, the command must be enlisted in it, because SqlClient
				' refuses to execute a command on a connection with a pending local transaction
				' unless Transaction is set.
				If (Me.m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
					cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
				End If
				' No row count is checked. Success is judged only by the error code the procedure
				' returns.
				cmdToExecute.ExecuteNonQuery()
				' The output value is read only after execution, because SqlClient fills output
				' parameters once the call completes.
				retValue = cmdToExecute.Parameters("@iErrorCode").Value
				' Because the parameter was created with a SqlInt32 value, SqlClient returns the
				' output as SqlInt32, so the cast works. If no value comes back, New SqlInt32
				' gives a Null code instead.
				m_iErrorCode = If(retValue Is Nothing, New SqlInt32, CType(retValue, SqlInt32))
				' SqlInt32.Equals is false whenever one side is Null. So both a non-zero code and
				' a missing (Null) code throw. For example, a returned 0 leads to Return True,
				' while a returned 3 throws "...reported the ErrorCode: 3".
				If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
					Throw New Exception("Stored Procedure 'pr_mitarbeiter_Insert' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If
				Return True
			Catch ex As Exception
				Throw New Exception("clsMitarbeiter::Insert::Error occured.", ex)
			Finally
				' Only a locally owned connection is closed. A provider-owned connection stays
				' open so later commands in the same transaction can use it.
				If Me.m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Close()
				End If
				cmdToExecute.Dispose()
			End Try
		End Function ' Insert

		''' <summary>Update a clsMitarbeiter in the DB</summary>
		''' <returns>true on success</returns>
		''' <exception cref="Exception">throws an Exception if something goes wrong</exception>
		Public Overrides Function Update() As Boolean
			' Same flow as Insert, but it calls the update procedure. Every field is sent, so a
			' field still Null in this instance reaches the procedure as NULL. Loading the row
			' with SelectOne before changing single properties keeps the other columns' values in
			' the call.
			Dim cmdToExecute As SqlCommand = New SqlCommand
			Dim retValue As Object
			cmdToExecute.CommandText = "dbo.[pr_mitarbeiter_Update]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection
			Try
				' The key parameter tells the procedure which row to change. The remaining
				' parameters carry the new column values.
				cmdToExecute.Parameters.Add(New SqlParameter("@imitarbeiternr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMitarbeiternr))
				cmdToExecute.Parameters.Add(New SqlParameter("@svorname", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sVorname))
				cmdToExecute.Parameters.Add(New SqlParameter("@sname", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sName))
				cmdToExecute.Parameters.Add(New SqlParameter("@skurzzeichen", SqlDbType.VarChar, 10, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sKurzzeichen))
				cmdToExecute.Parameters.Add(New SqlParameter("@sanrede", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sAnrede))
				cmdToExecute.Parameters.Add(New SqlParameter("@stgnummer", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sTgnummer))
				cmdToExecute.Parameters.Add(New SqlParameter("@semail", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sEmail))
				cmdToExecute.Parameters.Add(New SqlParameter("@sfax", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sFax))
				cmdToExecute.Parameters.Add(New SqlParameter("@stelefon", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sTelefon))
				cmdToExecute.Parameters.Add(New SqlParameter("@sunterschrift_text", SqlDbType.VarChar, 50, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sUnterschrift_text))
				cmdToExecute.Parameters.Add(New SqlParameter("@ifunktionnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFunktionnr))
				cmdToExecute.Parameters.Add(New SqlParameter("@isprache", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iSprache))
				cmdToExecute.Parameters.Add(New SqlParameter("@ifuermandant", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iFuermandant))
				cmdToExecute.Parameters.Add(New SqlParameter("@bshowtip", SqlDbType.Bit, 1, ParameterDirection.Input, False, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bShowtip))
				cmdToExecute.Parameters.Add(New SqlParameter("@ipartnernr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iPartnernr))
				cmdToExecute.Parameters.Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMandantnr))
                cmdToExecute.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bAktiv))
				cmdToExecute.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daErstellt_am))
				cmdToExecute.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, CType(23, Byte), CType(3, Byte), "", DataRowVersion.Proposed, m_daMutiert_am))
				cmdToExecute.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMutierer))
                cmdToExecute.Parameters.Add(New SqlParameter("@bMailempfang", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bMailempfang))
                cmdToExecute.Parameters.Add(New SqlParameter("@bEdokaMesasge", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bEdokaMesasge))
				cmdToExecute.Parameters.Add(New SqlParameter("@sfunktion", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sFunktion))
                cmdToExecute.Parameters.Add(New SqlParameter("@bMailDirektVersenden", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bMailDirektVersenden))
				cmdToExecute.Parameters.Add(New SqlParameter("@sRang", SqlDbType.VarChar, 255, ParameterDirection.Input, True, CType(0, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_sRang))
                cmdToExecute.Parameters.Add(New SqlParameter("@bMailDokumentrueckgang", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bMailDokumentrueckgang))
                cmdToExecute.Parameters.Add(New SqlParameter("@iklassifizierung", SqlDbType.Int, 4, ParameterDirection.Input, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iKlassifizierung))
				cmdToExecute.Parameters.Add(New SqlParameter("@bedoka_mail", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bEdoka_mail))
				cmdToExecute.Parameters.Add(New SqlParameter("@bjournalisierung", SqlDbType.Bit, 1, ParameterDirection.Input, True, CType(1, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_bJournalisierung))
				' Status comes back through this output parameter and is checked the same way as
				' in Insert.
				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))
				' Same connection ownership and transaction enlistment rule as Insert.
				If (Me.m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
					cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
				End If
				cmdToExecute.ExecuteNonQuery()
				retValue = cmdToExecute.Parameters("@iErrorCode").Value
				' A missing output value becomes a Null SqlInt32, and the check below treats Null
				' as an error.
				m_iErrorCode = If(retValue Is Nothing, New SqlInt32, CType(retValue, SqlInt32))
				If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
					Throw New Exception("Stored Procedure 'pr_mitarbeiter_Update' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If
				Return True
			Catch ex As Exception
				' Every failure, including a non-zero procedure code, is rethrown wrapped with the
				' method name.
				Throw New Exception("clsMitarbeiter::Update::Error occured.", ex)
			Finally
				' Closes only a connection this class opened itself.
				If Me.m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Close()
				End If
				cmdToExecute.Dispose()
			End Try
		End Function ' Update
        
		''' <summary>Delete a clsMitarbeiter from the DB</summary>
		''' <returns>true on success</returns>
		''' <exception cref="Exception">throws an Exception if something goes wrong</exception>
		Public Overrides Function Delete() As Boolean
			' Sends only the key and reads the error code. No other field is used, and none is
			' cleared after the delete.
			Dim cmdToExecute As SqlCommand = New SqlCommand
			Dim retValue As Object
			cmdToExecute.CommandText = "dbo.[pr_mitarbeiter_Delete]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
            cmdToExecute.Connection = m_scoMainConnection
			Try
				' The row is chosen only by m_iMitarbeiternr. If the key was never set, it is Null
				' and is passed as NULL.
				cmdToExecute.Parameters.Add(New SqlParameter("@imitarbeiternr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMitarbeiternr))
				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))
				' Opens a locally owned connection, or joins the provider's pending transaction,
				' exactly as in Insert and Update.
				If (Me.m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
					cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
				End If
				cmdToExecute.ExecuteNonQuery()
				retValue = cmdToExecute.Parameters("@iErrorCode").Value
				' The error-code handling is identical to Insert: Nothing becomes Null, and any
				' value other than 0 throws.
				m_iErrorCode = If(retValue Is Nothing, New SqlInt32, CType(retValue, SqlInt32))
				If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
					Throw New Exception("Stored Procedure 'pr_mitarbeiter_Delete' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If
				Return True
			Catch ex As Exception
				' Wraps any failure so the caller sees which method failed.
				Throw New Exception("clsMitarbeiter::Delete::Error occured.", ex)
			Finally
				If Me.m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Close()
				End If
				cmdToExecute.Dispose()
			End Try
		End Function ' Delete

		''' <summary>Selects a single row from mitarbeiter</summary>
		''' <remarks>fills the member variables with the row-contents of the first row</remarks>
		''' <returns>the contents of the row (if any)</returns>
		''' <exception cref="Exception">throws an Exception if something goes wrong</exception>
		Public Overrides Function SelectOne() As DataTable
			' Runs the select-one procedure through a SqlDataAdapter. It returns the result table
			' and, when a row comes back, overwrites every field from the first row.
			Dim cmdToExecute As SqlCommand = New SqlCommand
			cmdToExecute.CommandText = "dbo.[pr_mitarbeiter_SelectOne]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			' The table is named after the database table, so callers receive a DataTable titled
			' accordingly.
			Dim toReturn As DataTable = New DataTable("mitarbeiter")
			Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            ' The connection is assigned after the adapter is created. The adapter holds the same
            ' command object, so it sees this connection.
            cmdToExecute.Connection = m_scoMainConnection
			Try
				cmdToExecute.Parameters.Add(New SqlParameter("@imitarbeiternr", SqlDbType.Int, 4, ParameterDirection.Input, False, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iMitarbeiternr))
				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))
				' Same ownership rule. If the connection is not owned and is closed,
				' SqlDataAdapter.Fill opens and closes it by itself.
				If (Me.m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
					cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
				End If
				' Fill reads the entire result set. Output parameters of a stored procedure are
				' only populated after the results are consumed, which is why the error code is
				' read after this line.
				adapter.Fill(toReturn)
				Dim retValue As Object = cmdToExecute.Parameters("@iErrorCode").Value
				m_iErrorCode = If(retValue Is Nothing, New SqlInt32, CType(retValue, SqlInt32))
				' A non-zero or missing error code throws before any field is touched, so a failed
				' call leaves the instance unchanged.
				If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
					Throw New Exception("Stored Procedure 'pr_mitarbeiter_SelectOne' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If
				' With zero rows, the empty table is returned, no error is raised, and all fields
				' keep their previous values. Callers must check the row count to detect a missing
				' record.
				If toReturn.Rows.Count > 0 Then
					' The Integer from the row widens implicitly to SqlInt32. This column and
					' fuermandant, showtip and partnernr are cast without a DBNull check, so a
					' NULL in any of them raises an InvalidCastException, which the Catch wraps.
					m_iMitarbeiternr = CType(toReturn.Rows(0)("mitarbeiternr"), Integer)
					' Pattern for every nullable column: DBNull becomes the typed Null, and any
					' other value is cast to the CLR type and widened to the SqlTypes field.
					If toReturn.Rows(0)("vorname") Is DBNull.Value Then
						m_sVorname = SqlString.Null
					Else
						m_sVorname = CType(toReturn.Rows(0)("vorname"), String)
					End If
					If toReturn.Rows(0)("name") Is DBNull.Value Then
						m_sName = SqlString.Null
					Else
						m_sName = CType(toReturn.Rows(0)("name"), String)
					End If
					If toReturn.Rows(0)("kurzzeichen") Is DBNull.Value Then
						m_sKurzzeichen = SqlString.Null
					Else
						m_sKurzzeichen = CType(toReturn.Rows(0)("kurzzeichen"), String)
					End If
					If toReturn.Rows(0)("anrede") Is DBNull.Value Then
						m_sAnrede = SqlString.Null
					Else
						m_sAnrede = CType(toReturn.Rows(0)("anrede"), String)
					End If
					If toReturn.Rows(0)("tgnummer") Is DBNull.Value Then
						m_sTgnummer = SqlString.Null
					Else
						m_sTgnummer = CType(toReturn.Rows(0)("tgnummer"), String)
					End If
					If toReturn.Rows(0)("email") Is DBNull.Value Then
						m_sEmail = SqlString.Null
					Else
						m_sEmail = CType(toReturn.Rows(0)("email"), String)
					End If
					If toReturn.Rows(0)("fax") Is DBNull.Value Then
						m_sFax = SqlString.Null
					Else
						m_sFax = CType(toReturn.Rows(0)("fax"), String)
					End If
					If toReturn.Rows(0)("telefon") Is DBNull.Value Then
						m_sTelefon = SqlString.Null
					Else
						m_sTelefon = CType(toReturn.Rows(0)("telefon"), String)
					End If
					If toReturn.Rows(0)("unterschrift_text") Is DBNull.Value Then
						m_sUnterschrift_text = SqlString.Null
					Else
						m_sUnterschrift_text = CType(toReturn.Rows(0)("unterschrift_text"), String)
					End If
					If toReturn.Rows(0)("funktionnr") Is DBNull.Value Then
						m_iFunktionnr = SqlInt32.Null
					Else
						m_iFunktionnr = CType(toReturn.Rows(0)("funktionnr"), Integer)
					End If
					If toReturn.Rows(0)("sprache") Is DBNull.Value Then
						m_iSprache = SqlInt32.Null
					Else
						m_iSprache = CType(toReturn.Rows(0)("sprache"), Integer)
					End If
					' The three required columns are read directly, in line with their setters
					' that reject Null.
					m_iFuermandant = CType(toReturn.Rows(0)("fuermandant"), Integer)
					m_bShowtip = CType(toReturn.Rows(0)("showtip"), Boolean)
					m_iPartnernr = CType(toReturn.Rows(0)("partnernr"), Integer)
					If toReturn.Rows(0)("mandantnr") Is DBNull.Value Then
						m_iMandantnr = SqlInt32.Null
					Else
						m_iMandantnr = CType(toReturn.Rows(0)("mandantnr"), Integer)
					End If
					If toReturn.Rows(0)("aktiv") Is DBNull.Value Then
						m_bAktiv = SqlBoolean.Null
					Else
						m_bAktiv = CType(toReturn.Rows(0)("aktiv"), Boolean)
					End If
					If toReturn.Rows(0)("erstellt_am") Is DBNull.Value Then
						m_daErstellt_am = SqlDateTime.Null
					Else
						' The .NET Date widens to SqlDateTime. A Date outside the SqlDateTime
						' range would throw, but values read from a datetime column already fit.
						m_daErstellt_am = CType(toReturn.Rows(0)("erstellt_am"), Date)
					End If
					If toReturn.Rows(0)("mutiert_am") Is DBNull.Value Then
						m_daMutiert_am = SqlDateTime.Null
					Else
						m_daMutiert_am = CType(toReturn.Rows(0)("mutiert_am"), Date)
					End If
					If toReturn.Rows(0)("mutierer") Is DBNull.Value Then
						m_iMutierer = SqlInt32.Null
					Else
						m_iMutierer = CType(toReturn.Rows(0)("mutierer"), Integer)
					End If
					' Column names from here on use the mixed case of the result set, such as
					' Mailempfang and Rang. DataRow lookup by name is case-insensitive when no two
					' columns differ only by case.
					If toReturn.Rows(0)("Mailempfang") Is DBNull.Value Then
						m_bMailempfang = SqlBoolean.Null
					Else
						m_bMailempfang = CType(toReturn.Rows(0)("Mailempfang"), Boolean)
					End If
					If toReturn.Rows(0)("EdokaMesasge") Is DBNull.Value Then
						m_bEdokaMesasge = SqlBoolean.Null
					Else
						m_bEdokaMesasge = CType(toReturn.Rows(0)("EdokaMesasge"), Boolean)
					End If
					If toReturn.Rows(0)("funktion") Is DBNull.Value Then
						m_sFunktion = SqlString.Null
					Else
						m_sFunktion = CType(toReturn.Rows(0)("funktion"), String)
					End If
					If toReturn.Rows(0)("MailDirektVersenden") Is DBNull.Value Then
						m_bMailDirektVersenden = SqlBoolean.Null
					Else
						m_bMailDirektVersenden = CType(toReturn.Rows(0)("MailDirektVersenden"), Boolean)
					End If
					If toReturn.Rows(0)("Rang") Is DBNull.Value Then
						m_sRang = SqlString.Null
					Else
						m_sRang = CType(toReturn.Rows(0)("Rang"), String)
					End If
					If toReturn.Rows(0)("MailDokumentrueckgang") Is DBNull.Value Then
						m_bMailDokumentrueckgang = SqlBoolean.Null
					Else
						m_bMailDokumentrueckgang = CType(toReturn.Rows(0)("MailDokumentrueckgang"), Boolean)
					End If
					If toReturn.Rows(0)("klassifizierung") Is DBNull.Value Then
						m_iKlassifizierung = SqlInt32.Null
					Else
						m_iKlassifizierung = CType(toReturn.Rows(0)("klassifizierung"), Integer)
					End If
					If toReturn.Rows(0)("edoka_mail") Is DBNull.Value Then
						m_bEdoka_mail = SqlBoolean.Null
					Else
						m_bEdoka_mail = CType(toReturn.Rows(0)("edoka_mail"), Boolean)
					End If
					If toReturn.Rows(0)("journalisierung") Is DBNull.Value Then
						m_bJournalisierung = SqlBoolean.Null
					Else
						m_bJournalisierung = CType(toReturn.Rows(0)("journalisierung"), Boolean)
					End If
				End If
				' Returns the full table, so callers can use extra columns or rows beyond those
				' copied into the fields.
				Return toReturn
			Catch ex As Exception
				Throw New Exception("clsMitarbeiter::SelectOne::Error occured.", ex)
			Finally
				If Me.m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Close()
				End If
				cmdToExecute.Dispose()
				' The adapter wraps the same command and is disposed along with it. Both are
				' disposed after the connection is closed.
				adapter.Dispose()
			End Try
		End Function ' SelectOne

		''' <summary>Selects a all rows from mitarbeiter</summary>
		''' <returns>the contents of the table Mitarbeiter</returns>
		''' <remarks>does not fill the member variables</remarks>
		''' <exception cref="Exception">throws an Exception if something goes wrong</exception>
		Public Overrides Function SelectAll() As DataTable
			' Fetches every row into a new table and leaves all fields untouched. Only
			' m_iErrorCode is updated.
			Dim cmdToExecute As SqlCommand = New SqlCommand
			cmdToExecute.CommandText = "dbo.[pr_mitarbeiter_SelectAll]"
			cmdToExecute.CommandType = CommandType.StoredProcedure
			Dim toReturn As DataTable = New DataTable("mitarbeiter")
			Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
            cmdToExecute.Connection = m_scoMainConnection
			Try
				' The only parameter is the output error code. No key or filter is sent.
				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, CType(10, Byte), CType(0, Byte), "", DataRowVersion.Proposed, m_iErrorCode))
				' Same connection rule as the other methods: open when owned locally, otherwise
				' enlist in the provider's pending transaction.
				If (Me.m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending = True Then
					cmdToExecute.Transaction = Me.m_cpMainConnectionProvider.stCurrentTransaction
				End If
				' Fill consumes all rows first, so the output error code can be read afterwards.
				adapter.Fill(toReturn)
				Dim retValue As Object = cmdToExecute.Parameters("@iErrorCode").Value
				m_iErrorCode = If(retValue Is Nothing, New SqlInt32, CType(retValue, SqlInt32))
				' Same check as the other methods: any value other than 0, including Null, aborts
				' with an exception.
				If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
					Throw New Exception("Stored Procedure 'pr_mitarbeiter_SelectAll' reported the ErrorCode: " + m_iErrorCode.ToString())
				End If
				Return toReturn
			Catch ex As Exception
				' Wrapped like every other method, so callers see one exception type with the
				' cause inside.
				Throw New Exception("clsMitarbeiter::SelectAll::Error occured.", ex)
			Finally
				If Me.m_bMainConnectionIsCreatedLocal Then
                    m_scoMainConnection.Close()
				End If
				cmdToExecute.Dispose()
				adapter.Dispose()
			End Try
        End Function
#End Region ' Public Methods

#Region "Public Properties"


        ''' <summary>
        ''' The setter rejects Null with ArgumentOutOfRangeException, because this key identifies
        ''' the row for Update, Delete and SelectOne.
        ''' </summary>
        Public Property iMitarbeiternr() As SqlInt32
            Get
                Return m_iMitarbeiternr
            End Get
            Set(ByVal Value As SqlInt32)
                If Value.IsNull Then
                    Throw New ArgumentOutOfRangeException("iMitarbeiternr", "iMitarbeiternr can't be NULL")
                Else
                    m_iMitarbeiternr = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' No validation. A Null value is saved as NULL by Insert and Update.
        ''' </summary>
        Public Property sVorname() As SqlString
            Get
                Return m_sVorname
            End Get
            Set(ByVal Value As SqlString)
                m_sVorname = Value
            End Set
        End Property

        Public Property sName() As SqlString
            Get
                Return m_sName
            End Get
            Set(ByVal Value As SqlString)
                m_sName = Value
            End Set
        End Property

        ''' <summary>
        ''' Any length is accepted here, but Insert and Update bind the value with size 10.
        ''' </summary>
        Public Property sKurzzeichen() As SqlString
            Get
                Return m_sKurzzeichen
            End Get
            Set(ByVal Value As SqlString)
                m_sKurzzeichen = Value
            End Set
        End Property
		
		
		Public Property sAnrede() As SqlString
			Get
				Return m_sAnrede
			End Get
			Set(ByVal Value As SqlString)
				m_sAnrede = Value
			End Set
		End Property
		
		
		Public Property sTgnummer() As SqlString
			Get
				Return m_sTgnummer
			End Get
			Set(ByVal Value As SqlString)
				m_sTgnummer = Value
			End Set
		End Property
		
		
		Public Property sEmail() As SqlString
			Get
				Return m_sEmail
			End Get
			Set(ByVal Value As SqlString)
				m_sEmail = Value
			End Set
		End Property
		
		
		Public Property sFax() As SqlString
			Get
				Return m_sFax
			End Get
			Set(ByVal Value As SqlString)
				m_sFax = Value
			End Set
		End Property
		
		
		Public Property sTelefon() As SqlString
			Get
				Return m_sTelefon
			End Get
			Set(ByVal Value As SqlString)
				m_sTelefon = Value
			End Set
		End Property
		
		
		''' <summary>
		''' Accepts Null. Insert and Update bind it with size 50.
		''' </summary>
		Public Property sUnterschrift_text() As SqlString
			Get
				Return m_sUnterschrift_text
			End Get
			Set(ByVal Value As SqlString)
				m_sUnterschrift_text = Value
			End Set
		End Property
		
		
		''' <summary>
		''' Accepts Null, which is sent as NULL. SelectOne also yields Null when the column is
		''' DBNull.
		''' </summary>
		Public Property iFunktionnr() As SqlInt32
			Get
				Return m_iFunktionnr
			End Get
			Set(ByVal Value As SqlInt32)
				m_iFunktionnr = Value
			End Set
		End Property
		
			
		Public Property iSprache() As SqlInt32
			Get
				Return m_iSprache
			End Get
			Set(ByVal Value As SqlInt32)
				m_iSprache = Value
			End Set
		End Property
	
	''' <summary>
	''' Rejects Null because the parameter is bound as not nullable and SelectOne reads this column
	''' without a DBNull check.
	''' </summary>
	Public Property iFuermandant() As SqlInt32
			Get
				Return m_iFuermandant
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iFuermandant", "iFuermandant can't be NULL")
				Else
					m_iFuermandant = Value
				End If
			End Set
		End Property
	
	''' <summary>
	''' Rejects Null. SQL bit maps to a two-valued SqlBoolean here, and a NULL from the database
	''' would fail the cast in SelectOne.
	''' </summary>
	Public Property bShowtip() As SqlBoolean
			Get
				Return m_bShowtip
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bShowtip", "bShowtip can't be NULL")
				Else
					m_bShowtip = Value
				End If
			End Set
		End Property
	
	''' <summary>
	''' Rejects Null, matching the not-nullable parameter and the unchecked read in SelectOne.
	''' </summary>
	Public Property iPartnernr() As SqlInt32
			Get
				Return m_iPartnernr
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iPartnernr", "iPartnernr can't be NULL")
				Else
					m_iPartnernr = Value
				End If
			End Set
		End Property
	
		''' <summary>
		''' Unlike iFuermandant, this number may be Null and is bound as nullable.
		''' </summary>
		Public Property iMandantnr() As SqlInt32
			Get
				Return m_iMandantnr
			End Get
			Set(ByVal Value As SqlInt32)
				m_iMandantnr = Value
			End Set
        End Property

        ''' <summary>
        ''' A three-state value: True, False or Null. Null is kept when the column is DBNull.
        ''' </summary>
        Public Property bAktiv() As SqlBoolean
            Get
                Return m_bAktiv
            End Get
            Set(ByVal Value As SqlBoolean)
                m_bAktiv = Value
            End Set
        End Property
		
	
		''' <summary>
		''' Not filled in by this class. Whatever the caller sets, including Null, is passed to the
		''' procedure unchanged.
		''' </summary>
		Public Property daErstellt_am() As SqlDateTime
			Get
				Return m_daErstellt_am
			End Get
			Set(ByVal Value As SqlDateTime)
				m_daErstellt_am = Value
			End Set
		End Property

		''' <summary>
		''' Passed unchanged by both Insert and Update. This class never sets it from the clock.
		''' </summary>
		Public Property daMutiert_am() As SqlDateTime
			Get
				Return m_daMutiert_am
			End Get
			Set(ByVal Value As SqlDateTime)
				m_daMutiert_am = Value
			End Set
		End Property
		
	
		Public Property iMutierer() As SqlInt32
			Get
				Return m_iMutierer
			End Get
			Set(ByVal Value As SqlInt32)
				m_iMutierer = Value
			End Set
        End Property

        Public Property bMailempfang() As SqlBoolean
            Get
                Return m_bMailempfang
            End Get
            Set(ByVal Value As SqlBoolean)
                m_bMailempfang = Value
            End Set
        End Property

        Public Property bEdokaMesasge() As SqlBoolean
            Get
                Return m_bEdokaMesasge
            End Get
            Set(ByVal Value As SqlBoolean)
                m_bEdokaMesasge = Value
            End Set
        End Property
		
		
		''' <summary>
		''' Bound with size 255, like sRang, so it can hold longer text than most other fields.
		''' </summary>
		Public Property sFunktion() As SqlString
			Get
				Return m_sFunktion
			End Get
			Set(ByVal Value As SqlString)
				m_sFunktion = Value
			End Set
		End Property
		
	Public Property bMailDirektVersenden() As SqlBoolean
			Get
				Return m_bMailDirektVersenden
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bMailDirektVersenden = Value
			End Set
		End Property
	
		Public Property sRang() As SqlString
			Get
				Return m_sRang
			End Get
			Set(ByVal Value As SqlString)
				m_sRang = Value
			End Set
		End Property
		
	Public Property bMailDokumentrueckgang() As SqlBoolean
			Get
				Return m_bMailDokumentrueckgang
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bMailDokumentrueckgang = Value
			End Set
		End Property
	
		''' <summary>
		''' A nullable integer. Null is sent as NULL and restored from DBNull by SelectOne.
		''' </summary>
		Public Property iKlassifizierung() As SqlInt32
			Get
				Return m_iKlassifizierung
			End Get
			Set(ByVal Value As SqlInt32)
				m_iKlassifizierung = Value
			End Set
		End Property
		
	Public Property bEdoka_mail() As SqlBoolean
			Get
				Return m_bEdoka_mail
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bEdoka_mail = Value
			End Set
		End Property
	
	''' <summary>
	''' A three-state flag like the other optional booleans. It is the last parameter before the
	''' error code in Insert and Update.
	''' </summary>
	Public Property bJournalisierung() As SqlBoolean
			Get
				Return m_bJournalisierung
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bJournalisierung = Value
			End Set
		End Property
	
#End Region ' Public Properties
		

	End Class ' clsMitarbeiter

End Namespace
