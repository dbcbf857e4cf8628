' Maps one Partner record onto nullable SQL-typed fields and moves it to and from SQL Server
' through five stored procedures. Callers fill the fields through the properties and then call
' Insert or Update, which send every field as a named input parameter. Delete and SelectOne send
' only the integer key in m_iNRPAR00, and SelectOne copies the first returned row back into the
' fields. Every method follows the same sequence: build a stored-procedure command on the
' inherited main connection, open that connection only when this object created it, otherwise join
' the provider's pending transaction, execute, read the @iErrorCode output and throw on any
' nonzero value, then close and dispose in Finally. Success returns True or a DataTable, and every
' failure reaches the caller as a wrapped System.Exception.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports BELNEDEX.edokadb

Namespace edokadb
''' <summary>
''' The connection state used below (m_scoMainConnection, m_bMainConnectionIsCreatedLocal,
''' m_cpMainConnectionProvider) and m_iErrorCode come from clsDBInteractionBase. Insert, Update,
''' Delete, SelectOne and SelectAll override members of that base, so callers can drive this class
''' through the base type.
''' </summary>
Public Class clsPartner_sik
    Inherits clsDBInteractionBase

#Region "Members Variables"
	''' <summary>
	''' Each field holds one column value as a System.Data.SqlTypes structure, so any of them can be
	''' NULL regardless of its type. A field that is never assigned keeps the default structure,
	''' which is Null, and is sent to the procedures as a database NULL.
	''' </summary>
	Private m_bSaldiert		As SqlBoolean
	Private m_bCDVSA00		As SqlBoolean
	Private m_iNRFOG012		As SqlInt32
	''' <summary>
	''' Key of the record. Delete and SelectOne send only this value, and Insert and Update send it
	''' with the rest. Its property setter refuses Null, but a field that was never set still starts
	''' out Null.
	''' </summary>
	Private m_iNRPAR00		As SqlInt32
	Private m_iAZEPL00		As SqlInt32
	Private m_sTXADZ021		As SqlString
	Private m_sTXADZ031		As SqlString
	Private m_sTXADZ051		As SqlString
	Private m_sTXADZ041		As SqlString
	Private m_sNRFOG21		As SqlString
	Private m_sBEBAN011		As SqlString
	Private m_sTXADZ011		As SqlString
	Private m_sBEBAN21		As SqlString
	Private m_sTSMUT00		As SqlString
	Private m_sSAVRS00		As SqlString
	Private m_sTXRes00		As SqlString
	Private m_sVDMUTER		As SqlString
	Private m_sTXADZ071		As SqlString
	Private m_sTXADZ061		As SqlString
	Private m_sCDVIG00		As SqlString
	Private m_sCDBAL00		As SqlString
	Private m_sBEBAN012		As SqlString
	Private m_sBKPAR00		As SqlString
	Private m_sBEBAN022		As SqlString
	Private m_sNRFOG022		As SqlString
	Private m_sCDBNK00		As SqlString
	Private m_sDMMSG00		As SqlString
	Private m_sIDMSG00		As SqlString
	Private m_sBEPGM00		As SqlString
	Private m_sZTMSG00		As SqlString
	Private m_sTXADZ012		As SqlString
	Private m_sNRPARAD		As SqlString
	Private m_sTXADZ072		As SqlString
	Private m_sNRFOG011		As SqlString
	Private m_sNRADR00		As SqlString
	Private m_sTXADZ062		As SqlString
	Private m_sTXADZ032		As SqlString
	Private m_sTXADZ022		As SqlString
	Private m_sTXADZ052		As SqlString
	Private m_sTXADZ042		As SqlString

#End Region

    '-------------------------------------------------------------------------------
    ' Insert (Transferred)
    ' 
    ' History:
    ' 08.02.2006 13:57:40	generated	
    '-------------------------------------------------------------------------------
    Public Overrides Function Insert() As Boolean
		' Create the command instance.
		Dim cmd As New SqlClient.SqlCommand
		' Set the command name.
		cmd.CommandText = "dbo.[pr_Partner_Insert]"
		' Set the command type to stored procedure (ex. "MyStoredProc") 
		' other option is 'Text' (ex. select * from sometable)
		cmd.CommandType = CommandType.StoredProcedure
		' Add a connection to the command.
		cmd.Connection = m_scoMainConnection
		' Everything inside this Try, including the check on the procedure's own error code, is
		' caught below and rethrown wrapped. Insert therefore either returns True or throws, and a
		' caller never sees False.
		Try
			'Add a parameters to the command
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sIDMSG00", SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sIDMSG00))
			' Arguments are name, SQL type, size, direction, nullable flag, precision, scale,
			' source column, row version and value. Source column and row version only matter when
			' a DataAdapter maps rows, so here the value, type, size and direction are what take
			' effect.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sDMMSG00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDMMSG00))
			' For VarChar parameters the size caps what is sent. A 15-character value in
			' m_sZTMSG00 reaches the procedure as its first 12 characters, and no error is raised
			' here.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sZTMSG00", SqlDbType.VarChar, 12, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sZTMSG00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEPGM00", SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEPGM00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sCDBNK00", SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sCDBNK00))
			' The key parameter is the only Int parameter marked not nullable. That flag does not
			' stop a Null field from being sent; the property setter is the only place that
			' rejects Null.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iNRPAR00", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iNRPAR00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBKPAR00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBKPAR00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iNRFOG012", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iNRFOG012))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEBAN012", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBAN012))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRFOG022", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRFOG022))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEBAN022", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBAN022))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ012", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ012))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ022", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ022))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ032", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ032))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ042", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ042))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ052", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ052))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ062", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ062))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ072", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ072))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRPARAD", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRPARAD))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRADR00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRADR00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRFOG011", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRFOG011))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEBAN011", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBAN011))
			' Size 4 here, so only the first four characters of m_sNRFOG21 are passed; "123456"
			' would arrive as "1234".
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRFOG21", SqlDbType.VarChar, 4, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRFOG21))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEBAN21", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBAN21))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ011", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ011))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ021", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ021))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ031", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ031))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ041", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ041))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ051", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ051))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ061", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ061))
			' This size is 53, while the neighbouring TXADZ parameters use 35, so up to 53
			' characters of m_sTXADZ071 are sent.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ071", SqlDbType.VarChar, 53, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ071))
			' Size 1: this parameter and the next two each carry a single character, so a value
			' "AB" would reach the procedure as "A".
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sCDBAL00", SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sCDBAL00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sCDVIG00", SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sCDVIG00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sSAVRS00", SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sSAVRS00))
			' Up to 26 characters of m_sTSMUT00 are passed as plain text. No date conversion
			' happens on this side.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTSMUT00", SqlDbType.VarChar, 26, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTSMUT00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sVDMUTER", SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVDMUTER))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXRes00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXRes00))
			' A SqlBoolean goes out as bit 1 or 0, and a Null field goes out as NULL even though
			' the nullable flag is False.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@bSaldiert", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bSaldiert))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iAZEPL00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iAZEPL00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@bCDVSA00", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bCDVSA00))
			' Output parameter that the procedure sets. Its value is only meaningful after
			' execution, and 0 means success.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

			' Single-line If with a nested Else If. When this object created the connection it
			' opens it here and uses no transaction. Otherwise it leaves the connection as the
			' provider supplied it and enlists the command only when the provider reports a
			' pending transaction. ExecuteNonQuery needs that provider connection to be open
			' already.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Open() _
			Else If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmd.Transaction = m_cpMainConnectionProvider.stCurrentTransaction

			' Execute command 
			cmd.ExecuteNonQuery()
			' The output value is read back into the shared m_iErrorCode field, so after a call it
			' keeps the last code of whichever method ran.
			m_iErrorCode = cmd.Parameters("@iErrorCode").Value
			' Check the ErrorCode and throw an exception if stored procedure reported an error
			If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
				' This throw is caught by the Catch of this same Try. The caller therefore
				' receives the wrapping exception, with this one as InnerException.
				Throw New System.Exception("Stored Procedure 'pr_Partner_Insert' reported the ErrorCode: " + m_iErrorCode.ToString)
			End If

			' Reached only when the error code is 0. The affected-row count from ExecuteNonQuery
			' is not used.
			Return True
		Catch ex As System.Exception
			' Insert appends the inner message to its own text. An error code of 5 gives
			' "clsPartner::Insert::Error occured.Stored Procedure 'pr_Partner_Insert' reported the
			' ErrorCode: 5".
			Throw New System.Exception("clsPartner::Insert::Error occured." + ex.Message, ex)
		Finally
			' Runs on success and on failure. A locally created connection is closed every time,
			' while a provider connection stays open for the provider's later commands and its
			' transaction.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
			' Clean up command object
			cmd.Dispose()
		End Try
	End Function

    '-------------------------------------------------------------------------------
    ' Update (Transferred)
    ' 
    ' History:
    ' 08.02.2006 13:57:40	generated	
    '-------------------------------------------------------------------------------
    Public Overrides Function Update() As Boolean
		' Create the command instance.
		Dim cmd As New SqlClient.SqlCommand
		' Set the command name.
		cmd.CommandText = "dbo.[pr_Partner_Update]"
		' Set the command type to stored procedure (ex. "MyStoredProc") 
		' other option is 'Text' (ex. select * from sometable)
		cmd.CommandType = CommandType.StoredProcedure
		' Add a connection to the command.
		cmd.Connection = m_scoMainConnection
		' Update builds the same parameter set as Insert, in the same order, and differs only in
		' the procedure name and the error text. A column added to one method must be added to the
		' other and to the row copy in SelectOne.
		Try
			'Add a parameters to the command
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sIDMSG00", SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sIDMSG00))
			' Same sizes as in Insert, so the same truncation applies. DMMSG00 keeps at most 50
			' characters here too.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sDMMSG00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDMMSG00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sZTMSG00", SqlDbType.VarChar, 12, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sZTMSG00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEPGM00", SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEPGM00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sCDBNK00", SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sCDBNK00))
			' The key is sent alongside the changed values. Changing m_iNRPAR00 before calling
			' Update therefore targets a different record.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iNRPAR00", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iNRPAR00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBKPAR00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBKPAR00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iNRFOG012", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iNRFOG012))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEBAN012", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBAN012))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRFOG022", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRFOG022))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEBAN022", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBAN022))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ012", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ012))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ022", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ022))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ032", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ032))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ042", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ042))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ052", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ052))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ062", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ062))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ072", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ072))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRPARAD", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRPARAD))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRADR00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRADR00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRFOG011", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRFOG011))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEBAN011", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBAN011))
			' As in Insert, only four characters of this field are passed.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sNRFOG21", SqlDbType.VarChar, 4, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRFOG21))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sBEBAN21", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBAN21))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ011", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ011))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ021", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ021))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ031", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ031))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ041", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ041))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ051", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ051))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ061", SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ061))
			' Same size 53 as in Insert for this one TXADZ parameter.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXADZ071", SqlDbType.VarChar, 53, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXADZ071))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sCDBAL00", SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sCDBAL00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sCDVIG00", SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sCDVIG00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sSAVRS00", SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sSAVRS00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTSMUT00", SqlDbType.VarChar, 26, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTSMUT00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sVDMUTER", SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVDMUTER))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@sTXRes00", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sTXRes00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@bSaldiert", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bSaldiert))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iAZEPL00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iAZEPL00))
			cmd.Parameters.Add(New SqlClient.SqlParameter("@bCDVSA00", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bCDVSA00))
			' Success is decided only by this output value after execution.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

			' Same connection and transaction choice as Insert. A provider connection must already
			' be open for ExecuteNonQuery to run.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Open() _
			Else If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmd.Transaction = m_cpMainConnectionProvider.stCurrentTransaction

			' Execute command 
			cmd.ExecuteNonQuery()
			' The value is kept in m_iErrorCode after the call, so a caller can inspect it even
			' when the method has thrown.
			m_iErrorCode = cmd.Parameters("@iErrorCode").Value
			' Check the ErrorCode and throw an exception if stored procedure reported an error
			If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
				' Caught by the Catch below and wrapped, like the other checks.
				Throw New System.Exception("Stored Procedure 'pr_Partner_Update' reported the ErrorCode: " + m_iErrorCode.ToString)
			End If

			' Only path that returns. Any procedure error or ADO.NET failure leaves through the
			' Catch.
			Return True
		Catch ex As System.Exception
			' Unlike Insert, this text does not include the inner message. The procedure name and
			' error code are only in InnerException.Message.
			Throw New System.Exception("clsPartner::Update::Error occured.", ex)
		Finally
			' Closes only a connection this object opened, which leaves any provider transaction
			' usable for further commands.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
			' Clean up command object
			cmd.Dispose()
		End Try
	End Function

    '-------------------------------------------------------------------------------
    ' Delete (Transferred)
    ' 
    ' History:
    ' 08.02.2006 13:57:40	generated	
    '-------------------------------------------------------------------------------
    Public Overrides Function Delete() As Boolean
		' Create the command instance.
		Dim cmd As New SqlClient.SqlCommand
		' Set the command name.
		cmd.CommandText = "dbo.[pr_Partner_Delete]"
		' Set the command type to stored procedure (ex. "MyStoredProc") 
		' other option is 'Text' (ex. select * from sometable)
		cmd.CommandType = CommandType.StoredProcedure
		' Add a connection to the command.
		cmd.Connection = m_scoMainConnection
		' Delete needs only the key. The other fields are neither sent nor changed, so the object
		' still holds the deleted values afterwards.
		Try
			'Add a parameters to the command
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iNRPAR00", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iNRPAR00))
			' Same output-code convention as the other procedures: 0 for success, anything else
			' raises.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

			' When the connection comes from the provider, the delete joins its pending
			' transaction, so a later rollback there also undoes it.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Open() _
			Else If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmd.Transaction = m_cpMainConnectionProvider.stCurrentTransaction

			' Execute command 
			cmd.ExecuteNonQuery()
			' The value is read after ExecuteNonQuery returns.
			m_iErrorCode = cmd.Parameters("@iErrorCode").Value
			' Check the ErrorCode and throw an exception if stored procedure reported an error
			If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
				' A nonzero code such as 3 produces "Stored Procedure 'pr_Partner_Delete' reported
				' the ErrorCode: 3" as the inner message.
				Throw New System.Exception("Stored Procedure 'pr_Partner_Delete' reported the ErrorCode: " + m_iErrorCode.ToString)
			End If

			' Returns True without looking at how many rows were removed. A key that matches
			' nothing counts as success unless the procedure sets an error code.
			Return True
		Catch ex As System.Exception
			' Wraps every failure in a new exception that keeps the original as InnerException.
			Throw New System.Exception("clsPartner::Delete::Error occured.", ex)
		Finally
			' Same cleanup rule as the other methods: close only what this object opened, then
			' dispose the command.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
			' Clean up command object
			cmd.Dispose()
		End Try
	End Function


    '-------------------------------------------------------------------------------
    ' SelectOne (Transferred)
    ' 
    ' History:
    ' 08.02.2006 13:57:40	generated	
    '-------------------------------------------------------------------------------
    Public Overrides Function SelectOne() As DataTable
		' Create the command instance.
		Dim cmd As New SqlClient.SqlCommand
		' Set the command name.
		cmd.CommandText = "dbo.[pr_Partner_SelectOne]"
		' Set the command type to stored procedure (ex. "MyStoredProc") 
		' other option is 'Text' (ex. select * from sometable)
		cmd.CommandType = CommandType.StoredProcedure
		' Create and fill a data table using sqlAdapter and command
		Dim dtT As New DataTable("Partner")
		' The adapter keeps a reference to cmd as its select command, so assigning the connection
		' on the next line still reaches the adapter.
		Dim da As New SqlClient.SqlDataAdapter(cmd)
		' Add a connection to the command.
		cmd.Connection = m_scoMainConnection
		' Any exception inside this Try, including a failed cast while copying a column, is
		' rethrown wrapped by the Catch below.
		Try
			' The key is the only input, taken from m_iNRPAR00. It has to be set before the call,
			' otherwise Null is sent.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iNRPAR00", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iNRPAR00))
			' Output code, read once Fill has finished.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

			' If a provider connection is closed, SqlDataAdapter.Fill opens it for the call and
			' closes it again. Only a locally created connection is opened explicitly here.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Open() _
			Else If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmd.Transaction = m_cpMainConnectionProvider.stCurrentTransaction

			' Execute command 
			da.Fill(dtT)
			' Output parameters become readable only after the data reader is closed. Fill closes
			' its reader before returning, which is why the code can be read at this point.
			m_iErrorCode = cmd.Parameters("@iErrorCode").Value
			' Check the ErrorCode and throw an exception if stored procedure reported an error
			If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
				' Raised even when rows came back, so a nonzero code discards the filled table.
				Throw New System.Exception("Stored Procedure 'pr_Partner_SelectOne' reported the ErrorCode: " + m_iErrorCode.ToString)
			End If

			' With no rows the fields keep their previous values, and the empty table is still
			' returned.
			If dtT.Rows.Count > 0 Then
				' Only row 0 is used. Each nullable column maps DBNull to the field's Null and
				' otherwise converts the value through String into SqlString.
				If dtT.Rows(0).Item("IDMSG00") Is DBNull.Value Then m_sIDMSG00 = SqlString.Null Else m_sIDMSG00 = CType(dtT.Rows(0).Item("IDMSG00"), String)
				If dtT.Rows(0).Item("DMMSG00") Is DBNull.Value Then m_sDMMSG00 = SqlString.Null Else m_sDMMSG00 = CType(dtT.Rows(0).Item("DMMSG00"), String)
				If dtT.Rows(0).Item("ZTMSG00") Is DBNull.Value Then m_sZTMSG00 = SqlString.Null Else m_sZTMSG00 = CType(dtT.Rows(0).Item("ZTMSG00"), String)
				If dtT.Rows(0).Item("BEPGM00") Is DBNull.Value Then m_sBEPGM00 = SqlString.Null Else m_sBEPGM00 = CType(dtT.Rows(0).Item("BEPGM00"), String)
				If dtT.Rows(0).Item("CDBNK00") Is DBNull.Value Then m_sCDBNK00 = SqlString.Null Else m_sCDBNK00 = CType(dtT.Rows(0).Item("CDBNK00"), String)
				' This column is cast without a DBNull check. A NULL key would make the cast
				' throw, and the Catch would then wrap it as a SelectOne error.
				m_iNRPAR00 = CType(dtT.Rows(0).Item("NRPAR00"), Integer)
				If dtT.Rows(0).Item("BKPAR00") Is DBNull.Value Then m_sBKPAR00 = SqlString.Null Else m_sBKPAR00 = CType(dtT.Rows(0).Item("BKPAR00"), String)
				' Integer columns follow the same pattern, with SqlInt32.Null standing for DBNull.
				If dtT.Rows(0).Item("NRFOG012") Is DBNull.Value Then m_iNRFOG012 = SqlInt32.Null Else m_iNRFOG012 = CType(dtT.Rows(0).Item("NRFOG012"), Integer)
				If dtT.Rows(0).Item("BEBAN012") Is DBNull.Value Then m_sBEBAN012 = SqlString.Null Else m_sBEBAN012 = CType(dtT.Rows(0).Item("BEBAN012"), String)
				If dtT.Rows(0).Item("NRFOG022") Is DBNull.Value Then m_sNRFOG022 = SqlString.Null Else m_sNRFOG022 = CType(dtT.Rows(0).Item("NRFOG022"), String)
				If dtT.Rows(0).Item("BEBAN022") Is DBNull.Value Then m_sBEBAN022 = SqlString.Null Else m_sBEBAN022 = CType(dtT.Rows(0).Item("BEBAN022"), String)
				If dtT.Rows(0).Item("TXADZ012") Is DBNull.Value Then m_sTXADZ012 = SqlString.Null Else m_sTXADZ012 = CType(dtT.Rows(0).Item("TXADZ012"), String)
				If dtT.Rows(0).Item("TXADZ022") Is DBNull.Value Then m_sTXADZ022 = SqlString.Null Else m_sTXADZ022 = CType(dtT.Rows(0).Item("TXADZ022"), String)
				If dtT.Rows(0).Item("TXADZ032") Is DBNull.Value Then m_sTXADZ032 = SqlString.Null Else m_sTXADZ032 = CType(dtT.Rows(0).Item("TXADZ032"), String)
				If dtT.Rows(0).Item("TXADZ042") Is DBNull.Value Then m_sTXADZ042 = SqlString.Null Else m_sTXADZ042 = CType(dtT.Rows(0).Item("TXADZ042"), String)
				If dtT.Rows(0).Item("TXADZ052") Is DBNull.Value Then m_sTXADZ052 = SqlString.Null Else m_sTXADZ052 = CType(dtT.Rows(0).Item("TXADZ052"), String)
				If dtT.Rows(0).Item("TXADZ062") Is DBNull.Value Then m_sTXADZ062 = SqlString.Null Else m_sTXADZ062 = CType(dtT.Rows(0).Item("TXADZ062"), String)
				If dtT.Rows(0).Item("TXADZ072") Is DBNull.Value Then m_sTXADZ072 = SqlString.Null Else m_sTXADZ072 = CType(dtT.Rows(0).Item("TXADZ072"), String)
				If dtT.Rows(0).Item("NRPARAD") Is DBNull.Value Then m_sNRPARAD = SqlString.Null Else m_sNRPARAD = CType(dtT.Rows(0).Item("NRPARAD"), String)
				If dtT.Rows(0).Item("NRADR00") Is DBNull.Value Then m_sNRADR00 = SqlString.Null Else m_sNRADR00 = CType(dtT.Rows(0).Item("NRADR00"), String)
				If dtT.Rows(0).Item("NRFOG011") Is DBNull.Value Then m_sNRFOG011 = SqlString.Null Else m_sNRFOG011 = CType(dtT.Rows(0).Item("NRFOG011"), String)
				If dtT.Rows(0).Item("BEBAN011") Is DBNull.Value Then m_sBEBAN011 = SqlString.Null Else m_sBEBAN011 = CType(dtT.Rows(0).Item("BEBAN011"), String)
				' The value read here is not truncated. A five-character value is stored as is,
				' and only the next Insert or Update cuts it to four.
				If dtT.Rows(0).Item("NRFOG21") Is DBNull.Value Then m_sNRFOG21 = SqlString.Null Else m_sNRFOG21 = CType(dtT.Rows(0).Item("NRFOG21"), String)
				If dtT.Rows(0).Item("BEBAN21") Is DBNull.Value Then m_sBEBAN21 = SqlString.Null Else m_sBEBAN21 = CType(dtT.Rows(0).Item("BEBAN21"), String)
				If dtT.Rows(0).Item("TXADZ011") Is DBNull.Value Then m_sTXADZ011 = SqlString.Null Else m_sTXADZ011 = CType(dtT.Rows(0).Item("TXADZ011"), String)
				If dtT.Rows(0).Item("TXADZ021") Is DBNull.Value Then m_sTXADZ021 = SqlString.Null Else m_sTXADZ021 = CType(dtT.Rows(0).Item("TXADZ021"), String)
				If dtT.Rows(0).Item("TXADZ031") Is DBNull.Value Then m_sTXADZ031 = SqlString.Null Else m_sTXADZ031 = CType(dtT.Rows(0).Item("TXADZ031"), String)
				If dtT.Rows(0).Item("TXADZ041") Is DBNull.Value Then m_sTXADZ041 = SqlString.Null Else m_sTXADZ041 = CType(dtT.Rows(0).Item("TXADZ041"), String)
				If dtT.Rows(0).Item("TXADZ051") Is DBNull.Value Then m_sTXADZ051 = SqlString.Null Else m_sTXADZ051 = CType(dtT.Rows(0).Item("TXADZ051"), String)
				If dtT.Rows(0).Item("TXADZ061") Is DBNull.Value Then m_sTXADZ061 = SqlString.Null Else m_sTXADZ061 = CType(dtT.Rows(0).Item("TXADZ061"), String)
				If dtT.Rows(0).Item("TXADZ071") Is DBNull.Value Then m_sTXADZ071 = SqlString.Null Else m_sTXADZ071 = CType(dtT.Rows(0).Item("TXADZ071"), String)
				If dtT.Rows(0).Item("CDBAL00") Is DBNull.Value Then m_sCDBAL00 = SqlString.Null Else m_sCDBAL00 = CType(dtT.Rows(0).Item("CDBAL00"), String)
				If dtT.Rows(0).Item("CDVIG00") Is DBNull.Value Then m_sCDVIG00 = SqlString.Null Else m_sCDVIG00 = CType(dtT.Rows(0).Item("CDVIG00"), String)
				If dtT.Rows(0).Item("SAVRS00") Is DBNull.Value Then m_sSAVRS00 = SqlString.Null Else m_sSAVRS00 = CType(dtT.Rows(0).Item("SAVRS00"), String)
				If dtT.Rows(0).Item("TSMUT00") Is DBNull.Value Then m_sTSMUT00 = SqlString.Null Else m_sTSMUT00 = CType(dtT.Rows(0).Item("TSMUT00"), String)
				If dtT.Rows(0).Item("VDMUTER") Is DBNull.Value Then m_sVDMUTER = SqlString.Null Else m_sVDMUTER = CType(dtT.Rows(0).Item("VDMUTER"), String)
				If dtT.Rows(0).Item("TXRes00") Is DBNull.Value Then m_sTXRes00 = SqlString.Null Else m_sTXRes00 = CType(dtT.Rows(0).Item("TXRes00"), String)
				' Cast without a DBNull check. This column and CDVSA00 below must hold 0 or 1 in
				' the returned row, or the copy fails.
				m_bSaldiert = CType(dtT.Rows(0).Item("Saldiert"), Boolean)
				If dtT.Rows(0).Item("AZEPL00") Is DBNull.Value Then m_iAZEPL00 = SqlInt32.Null Else m_iAZEPL00 = CType(dtT.Rows(0).Item("AZEPL00"), Integer)
				' This is the last field copied. A column missing from the result set makes Item
				' throw by name, and that error is wrapped too.
				m_bCDVSA00 = CType(dtT.Rows(0).Item("CDVSA00"), Boolean)

			End If

			' The caller gets the full DataTable, named "Partner", in addition to the updated
			' fields.
			Return dtT
		Catch ex As System.Exception
			' The original exception stays available as InnerException.
			Throw New System.Exception("clsPartner::SelectOne::Error occured.", ex)
		Finally
			' Closes only a locally created connection. A connection that Fill opened itself is
			' already closed by Fill.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
			' Clean up command object
			cmd.Dispose()
			' The returned table does not depend on the adapter, so disposing the adapter here
			' leaves the table usable.
			da.Dispose()
		End Try
	End Function


    '-------------------------------------------------------------------------------
    ' SelectAll (Transferred)
    ' 
    ' History:
    ' 08.02.2006 13:57:40	generated	
    '-------------------------------------------------------------------------------
    Public Overrides Function SelectAll() As System.Data.DataTable
		' Create the command instance.
		Dim cmd As New SqlClient.SqlCommand
		' Set the command name.
		cmd.CommandText = "dbo.[pr_Partner_SelectAll]"
		' Set the command type to stored procedure (ex. "MyStoredProc") 
		' other option is 'Text' (ex. select * from sometable)
		cmd.CommandType = CommandType.StoredProcedure
		' Create and fill a data table using sqlAdapter and command
		Dim dtT As New DataTable("Partner")
		' As in SelectOne, the adapter shares cmd, so the connection assigned below is used by
		' Fill.
		Dim da As New SqlClient.SqlDataAdapter(cmd)
		' Add a connection to the command.
		cmd.Connection = m_scoMainConnection
		' SelectAll neither reads nor writes the field values. It only touches m_iErrorCode.
		Try
			' The only parameter is the output error code. No filter is sent, so the result
			' contains whatever rows the procedure returns.
			cmd.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

			' Same connection and transaction choice as the other methods. Fill opens a closed
			' provider connection on its own.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Open() _
			Else If m_cpMainConnectionProvider.bIsTransactionPending = True Then cmd.Transaction = m_cpMainConnectionProvider.stCurrentTransaction

			' Execute command 
			da.Fill(dtT)
			' Readable here because Fill has already closed its data reader.
			m_iErrorCode = cmd.Parameters("@iErrorCode").Value
			' Check the ErrorCode and throw an exception if stored procedure reported an error
			If m_iErrorCode.Equals(New SqlInt32(0)) = False Then
				' A nonzero code throws even when rows were loaded, so the caller never receives a
				' partial table together with an error.
				Throw New System.Exception("Stored Procedure 'pr_Partner_SelectAll' reported the ErrorCode: " + m_iErrorCode.ToString)
			End If


			' Returns every row as filled, and an empty table when there are none.
			Return dtT
		Catch ex As System.Exception
			' Same wrapping pattern as in SelectOne.
			Throw New System.Exception("clsPartner::SelectAll::Error occured.", ex)
		Finally
			' Closes only a connection this object opened itself.
			If m_bMainConnectionIsCreatedLocal = True Then m_scoMainConnection.Close()
			' Clean up command object
			cmd.Dispose()
			' The table is independent of the adapter and stays usable after this Dispose.
			da.Dispose()
		End Try
	End Function

#Region "Propertys"
''' <summary>
''' The properties are plain pass-throughs to the fields. Apart from iNRPAR00 they accept Null and
''' any length, and length limits only apply when the parameters are built.
''' </summary>
Public Property sIDMSG00() As SqlString
		Get
			Return m_sIDMSG00
		End Get
		Set(ByVal Value As SqlString)
			m_sIDMSG00 = Value
		End Set
	End Property
Public Property sDMMSG00() As SqlString
		Get
			Return m_sDMMSG00
		End Get
		Set(ByVal Value As SqlString)
			m_sDMMSG00 = Value
		End Set
	End Property
Public Property sZTMSG00() As SqlString
		Get
			Return m_sZTMSG00
		End Get
		Set(ByVal Value As SqlString)
			m_sZTMSG00 = Value
		End Set
	End Property
Public Property sBEPGM00() As SqlString
		Get
			Return m_sBEPGM00
		End Get
		Set(ByVal Value As SqlString)
			m_sBEPGM00 = Value
		End Set
	End Property
Public Property sCDBNK00() As SqlString
		Get
			Return m_sCDBNK00
		End Get
		Set(ByVal Value As SqlString)
			m_sCDBNK00 = Value
		End Set
	End Property
''' <summary>
''' The key property that Delete and SelectOne depend on.
''' </summary>
Public Property iNRPAR00() As SqlInt32
		Get
			Return m_iNRPAR00
		End Get
		Set(ByVal Value As SqlInt32)
			' Refuses Null with ArgumentOutOfRangeException. A record can therefore be keyed only
			' by an actual integer set through this property.
			If (Value.IsNull = True) Then Throw New ArgumentOutOfRangeException("iNRPAR00", "iNRPAR00 can't be NULL")
			m_iNRPAR00 = Value
		End Set
	End Property
Public Property sBKPAR00() As SqlString
		Get
			Return m_sBKPAR00
		End Get
		Set(ByVal Value As SqlString)
			m_sBKPAR00 = Value
		End Set
	End Property
''' <summary>
''' Integer field that may be Null. SqlInt32.Null is sent as NULL and comes back as Null from
''' SelectOne.
''' </summary>
Public Property iNRFOG012() As SqlInt32
		Get
			Return m_iNRFOG012
		End Get
		Set(ByVal Value As SqlInt32)
			m_iNRFOG012 = Value
		End Set
	End Property
Public Property sBEBAN012() As SqlString
		Get
			Return m_sBEBAN012
		End Get
		Set(ByVal Value As SqlString)
			m_sBEBAN012 = Value
		End Set
	End Property
Public Property sNRFOG022() As SqlString
		Get
			Return m_sNRFOG022
		End Get
		Set(ByVal Value As SqlString)
			m_sNRFOG022 = Value
		End Set
	End Property
Public Property sBEBAN022() As SqlString
		Get
			Return m_sBEBAN022
		End Get
		Set(ByVal Value As SqlString)
			m_sBEBAN022 = Value
		End Set
	End Property
Public Property sTXADZ012() As SqlString
		Get
			Return m_sTXADZ012
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ012 = Value
		End Set
	End Property
Public Property sTXADZ022() As SqlString
		Get
			Return m_sTXADZ022
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ022 = Value
		End Set
	End Property
Public Property sTXADZ032() As SqlString
		Get
			Return m_sTXADZ032
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ032 = Value
		End Set
	End Property
Public Property sTXADZ042() As SqlString
		Get
			Return m_sTXADZ042
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ042 = Value
		End Set
	End Property
Public Property sTXADZ052() As SqlString
		Get
			Return m_sTXADZ052
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ052 = Value
		End Set
	End Property
Public Property sTXADZ062() As SqlString
		Get
			Return m_sTXADZ062
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ062 = Value
		End Set
	End Property
Public Property sTXADZ072() As SqlString
		Get
			Return m_sTXADZ072
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ072 = Value
		End Set
	End Property
Public Property sNRPARAD() As SqlString
		Get
			Return m_sNRPARAD
		End Get
		Set(ByVal Value As SqlString)
			m_sNRPARAD = Value
		End Set
	End Property
Public Property sNRADR00() As SqlString
		Get
			Return m_sNRADR00
		End Get
		Set(ByVal Value As SqlString)
			m_sNRADR00 = Value
		End Set
	End Property
Public Property sNRFOG011() As SqlString
		Get
			Return m_sNRFOG011
		End Get
		Set(ByVal Value As SqlString)
			m_sNRFOG011 = Value
		End Set
	End Property
Public Property sBEBAN011() As SqlString
		Get
			Return m_sBEBAN011
		End Get
		Set(ByVal Value As SqlString)
			m_sBEBAN011 = Value
		End Set
	End Property
''' <summary>
''' Values longer than four characters are stored here unchanged and are only cut when sent.
''' </summary>
Public Property sNRFOG21() As SqlString
		Get
			Return m_sNRFOG21
		End Get
		Set(ByVal Value As SqlString)
			m_sNRFOG21 = Value
		End Set
	End Property
Public Property sBEBAN21() As SqlString
		Get
			Return m_sBEBAN21
		End Get
		Set(ByVal Value As SqlString)
			m_sBEBAN21 = Value
		End Set
	End Property
Public Property sTXADZ011() As SqlString
		Get
			Return m_sTXADZ011
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ011 = Value
		End Set
	End Property
Public Property sTXADZ021() As SqlString
		Get
			Return m_sTXADZ021
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ021 = Value
		End Set
	End Property
Public Property sTXADZ031() As SqlString
		Get
			Return m_sTXADZ031
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ031 = Value
		End Set
	End Property
Public Property sTXADZ041() As SqlString
		Get
			Return m_sTXADZ041
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ041 = Value
		End Set
	End Property
Public Property sTXADZ051() As SqlString
		Get
			Return m_sTXADZ051
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ051 = Value
		End Set
	End Property
Public Property sTXADZ061() As SqlString
		Get
			Return m_sTXADZ061
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ061 = Value
		End Set
	End Property
''' <summary>
''' Accepts any length. Insert and Update send up to 53 characters of it.
''' </summary>
Public Property sTXADZ071() As SqlString
		Get
			Return m_sTXADZ071
		End Get
		Set(ByVal Value As SqlString)
			m_sTXADZ071 = Value
		End Set
	End Property
''' <summary>
''' Holds one character as far as the procedures are concerned, so a longer value is shortened to
''' its first character when sent.
''' </summary>
Public Property sCDBAL00() As SqlString
		Get
			Return m_sCDBAL00
		End Get
		Set(ByVal Value As SqlString)
			m_sCDBAL00 = Value
		End Set
	End Property
Public Property sCDVIG00() As SqlString
		Get
			Return m_sCDVIG00
		End Get
		Set(ByVal Value As SqlString)
			m_sCDVIG00 = Value
		End Set
	End Property
Public Property sSAVRS00() As SqlString
		Get
			Return m_sSAVRS00
		End Get
		Set(ByVal Value As SqlString)
			m_sSAVRS00 = Value
		End Set
	End Property
''' <summary>
''' Kept as SqlString, with no parsing or formatting in this class. Up to 26 characters are passed
''' on.
''' </summary>
Public Property sTSMUT00() As SqlString
		Get
			Return m_sTSMUT00
		End Get
		Set(ByVal Value As SqlString)
			m_sTSMUT00 = Value
		End Set
	End Property
Public Property sVDMUTER() As SqlString
		Get
			Return m_sVDMUTER
		End Get
		Set(ByVal Value As SqlString)
			m_sVDMUTER = Value
		End Set
	End Property
Public Property sTXRes00() As SqlString
		Get
			Return m_sTXRes00
		End Get
		Set(ByVal Value As SqlString)
			m_sTXRes00 = Value
		End Set
	End Property
''' <summary>
''' Three states: True, False and Null. SelectOne never yields Null for it, but this setter still
''' accepts Null.
''' </summary>
Public Property bSaldiert() As SqlBoolean
		Get
			Return m_bSaldiert
		End Get
		Set(ByVal Value As SqlBoolean)
			m_bSaldiert = Value
		End Set
	End Property
''' <summary>
''' Integer field that may be Null, read back with a DBNull check in SelectOne.
''' </summary>
Public Property iAZEPL00() As SqlInt32
		Get
			Return m_iAZEPL00
		End Get
		Set(ByVal Value As SqlInt32)
			m_iAZEPL00 = Value
		End Set
	End Property
''' <summary>
''' Like bSaldiert, it can be set to Null here, but SelectOne always reads a definite True or False
''' into it.
''' </summary>
Public Property bCDVSA00() As SqlBoolean
		Get
			Return m_bCDVSA00
		End Get
		Set(ByVal Value As SqlBoolean)
			m_bCDVSA00 = Value
		End Set
	End Property


#End Region

End Class
End Namespace
