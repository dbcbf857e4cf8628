' Maps one database record, keyed by the integer NRPAR00, onto Sql-typed fields and moves it to
' and from SQL Server through five stored procedures. Insert and Update send every field as a
' named input, Delete and SelectOne send only the key, and SelectAll sends only the error-code
' output. Each method builds a command and adds its parameters. It then opens m_scoMainConnection
' when m_bMainConnectionIsCreatedLocal is True, or otherwise joins the provider's pending
' transaction. Next it executes, checks the returned error code, and finally closes and disposes.
' Only SelectOne writes database values back into the fields, and it overwrites earlier property
' values when a row is found.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
''' <summary>
''' All five overrides share m_scoMainConnection, m_bMainConnectionIsCreatedLocal,
''' m_cpMainConnectionProvider and m_iErrorCode, none of which is declared in this class. Each call
''' reassigns m_iErrorCode, so after any method returns normally that member holds 0.
''' </summary>
Public Class clsPartner
    Inherits clsDBInteractionBase
#Region "Interface to the application"
#Region "Constructor(s)"
#End Region

#Region "Public Functions / Methods"


    ''' <summary>
    ''' Creates the record from the current field values and returns True. It never returns False,
    ''' because every failure path, including a nonzero procedure code, ends in an exception.
    ''' Callers therefore need a Try block rather than a check of the result.
    ''' </summary>
    Public Overrides Function Insert() As Boolean

        Dim cmdInsert As SqlCommand

        ' Create the required SQLCommand object
        cmdInsert = New SqlCommand()
        ' The bracketed name is resolved in the dbo schema. The other four methods call sibling
        ' procedures with the same prefix, and only the suffix differs.
        cmdInsert.CommandText = "dbo.[pr_Partner_Insert]"
        ' With CommandType.StoredProcedure, SqlClient passes parameters by name. The order of the
        ' Add calls below therefore need not match the procedure's declaration, but each name must
        ' match a parameter the procedure declares, or the server rejects the call.
        cmdInsert.CommandType = CommandType.StoredProcedure
        ' The command only borrows m_scoMainConnection. The Finally block disposes the command but
        ' closes the connection only in the local case, so a connection supplied from outside
        ' stays open for its owner.
        cmdInsert.Connection = m_scoMainConnection

        ' Everything from parameter creation to the error-code check sits inside this Try. An
        ' ADO.NET error, a cast failure and the deliberate throw for a nonzero code all reach the
        ' same Catch and are rethrown wrapped.
        Try
            ' Create the Parameters (INPUT AND OUTPUT)
            cmdInsert.Parameters.Add(New SqlParameter("@sIDMSG00" _
            , SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sIDMSG00))
            ' Each SqlParameter takes, in order, a name, SQL type, size, direction, nullability
            ' flag, precision, scale, an empty source column, a row version and the value. The
            ' source column and row version matter only to DataAdapter updates, not to direct
            ' execution. Size caps variable-length input: a 60-character m_sDMMSG00 reaches the
            ' procedure as its first 50 characters.
            cmdInsert.Parameters.Add(New SqlParameter("@sDMMSG00" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sDMMSG00))
            cmdInsert.Parameters.Add(New SqlParameter("@sZTMSG00" _
            , SqlDbType.VarChar, 12, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sZTMSG00))
            cmdInsert.Parameters.Add(New SqlParameter("@sBEPGM00" _
            , SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEPGM00))
            cmdInsert.Parameters.Add(New SqlParameter("@sCDBNK00" _
            , SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sCDBNK00))
            ' The key is flagged non-nullable with precision 10, the digit width of a 32-bit
            ' integer. The flag is only metadata for SqlClient, though. If m_iNRPAR00 was never
            ' set, it still holds SqlInt32.Null and the procedure receives NULL.
            cmdInsert.Parameters.Add(New SqlParameter("@iNRPAR00" _
            , SqlDbType.Int, 4, ParameterDirection.Input, False, 10, _
             0, "", DataRowVersion.Proposed, m_iNRPAR00))
            cmdInsert.Parameters.Add(New SqlParameter("@sBKPAR00" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBKPAR00))
            ' Unlike the key, this integer is nullable. It may be Null after SelectOne or after a
            ' direct assignment, and a Null SqlInt32 is sent as SQL NULL.
            cmdInsert.Parameters.Add(New SqlParameter("@iNRFOG012" _
            , SqlDbType.Int, 4, ParameterDirection.Input, True, 10, _
             0, "", DataRowVersion.Proposed, m_iNRFOG012))
            cmdInsert.Parameters.Add(New SqlParameter("@sBEBAN012" _
            , SqlDbType.VarChar, 150, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEBAN012))
            cmdInsert.Parameters.Add(New SqlParameter("@sNRFOG022" _
            , SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRFOG022))
            cmdInsert.Parameters.Add(New SqlParameter("@sBEBAN022" _
            , SqlDbType.VarChar, 150, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEBAN022))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ012" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ012))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ022" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ022))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ032" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ032))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ042" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ042))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ052" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ052))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ062" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ062))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ072" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ072))
            cmdInsert.Parameters.Add(New SqlParameter("@sNRPARAD" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRPARAD))
            cmdInsert.Parameters.Add(New SqlParameter("@sNRADR00" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRADR00))
            cmdInsert.Parameters.Add(New SqlParameter("@sNRFOG011" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRFOG011))
            cmdInsert.Parameters.Add(New SqlParameter("@sBEBAN011" _
            , SqlDbType.VarChar, 150, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEBAN011))
            ' At size 4, a value such as "ABCDEFG" in m_sNRFOG21 is sent as "ABCD". It is the
            ' narrowest text parameter apart from the one-character ones further down.
            cmdInsert.Parameters.Add(New SqlParameter("@sNRFOG21" _
            , SqlDbType.VarChar, 4, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRFOG21))
            cmdInsert.Parameters.Add(New SqlParameter("@sBEBAN21" _
            , SqlDbType.VarChar, 150, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEBAN21))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ011" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ011))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ021" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ021))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ031" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ031))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ041" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ041))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ051" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ051))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ061" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ061))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXADZ071" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ071))
            ' This and the next two text parameters are one character wide, so only the first
            ' character of a longer string reaches the procedure.
            cmdInsert.Parameters.Add(New SqlParameter("@sCDBAL00" _
            , SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sCDBAL00))
            cmdInsert.Parameters.Add(New SqlParameter("@sCDVIG00" _
            , SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sCDVIG00))
            cmdInsert.Parameters.Add(New SqlParameter("@sSAVRS00" _
            , SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sSAVRS00))
            ' m_sTSMUT00 travels as VarChar(26) rather than as a date type. Its text is passed
            ' through unchanged up to 26 characters.
            cmdInsert.Parameters.Add(New SqlParameter("@sTSMUT00" _
            , SqlDbType.VarChar, 26, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTSMUT00))
            cmdInsert.Parameters.Add(New SqlParameter("@sVDMUTER" _
            , SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sVDMUTER))
            cmdInsert.Parameters.Add(New SqlParameter("@sTXRes00" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXRes00))
            ' Bit parameters take SqlBoolean values. The bSaldiert and bCDVSA00 setters reject
            ' Null, but a new instance starts with the Null default. It sends NULL here until
            ' those properties are assigned or SelectOne loads a row.
            cmdInsert.Parameters.Add(New SqlParameter("@bSaldiert" _
            , SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, _
             0, "", DataRowVersion.Proposed, m_bSaldiert))
            cmdInsert.Parameters.Add(New SqlParameter("@iAZEPL00" _
            , SqlDbType.Int, 4, ParameterDirection.Input, True, 10, _
             0, "", DataRowVersion.Proposed, m_iAZEPL00))
            cmdInsert.Parameters.Add(New SqlParameter("@bCDVSA00" _
            , SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, _
             0, "", DataRowVersion.Proposed, m_bCDVSA00))
            ' m_daValidto is nullable. SqlDateTime.Null is sent as SQL NULL, and any other value
            ' is sent as a DateTime of size 8.
            cmdInsert.Parameters.Add(New SqlParameter("@davalidto" _
            , SqlDbType.DateTime, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_daValidto))
            ' This is the only output parameter. The procedure reports its status through it, and
            ' after execution only a value of 0 counts as success.
            cmdInsert.Parameters.Add(New SqlParameter("@iErrorCode" _
            , SqlDbType.Int, 4, ParameterDirection.Output, True, 10, _
             0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Execute the stored proc
            If m_bMainConnectionIsCreatedLocal = True Then
                ' open own connection
                m_scoMainConnection.Open()
            Else
                ' is there a transaction pending?
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    ' take the pending transaction
                    cmdInsert.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' The connection must be open at this point. In the local case it was just opened;
            ' otherwise whoever owns it must have opened it, because ExecuteNonQuery throws
            ' InvalidOperationException on a closed connection. The pending transaction is
            ' attached above because SqlClient refuses a command that lacks the transaction on a
            ' connection that has one. The returned row count is discarded.
            cmdInsert.ExecuteNonQuery()
            ' Output values are filled in only once execution completes, so this read must follow
            ' ExecuteNonQuery. The value is converted to SqlInt32 and stored in m_iErrorCode.
            m_iErrorCode = New SqlInt32(CType(cmdInsert.Parameters.Item("@iErrorCode").Value, SqlInt32))
            ' SqlInt32.Equals is True only when both values are non-null and equal. A code of 0
            ' passes, while 5 throws, and a Null code fails the test as well.
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                ' This throw is inside the Try, so callers never see it directly. The Catch below
                ' wraps it, and the procedure's code survives only in the inner exception's
                ' message text.
                Throw New System.Exception("Stored Procedure 'pr_Partner_Insert' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            ' This line is reached only when the procedure reported exactly 0.
            Return True
        Catch objException As Exception
            ' Every failure leaves through here with the same generic message and the original
            ' exception as InnerException. Callers must inspect InnerException to tell a database
            ' error from a nonzero procedure code.
            Throw New Exception("clsPartner::Insert::Error occured.", objException)
        Finally
            ' Finally runs on success and on failure. Closing only in the local case mirrors the
            ' Open above. A connection from the provider is left open, and any pending transaction
            ' is neither committed nor rolled back here.
            If m_bMainConnectionIsCreatedLocal = True Then
                ' we've opened the connection, so close it now
                m_scoMainConnection.Close()
            End If
            ' Cleanup command and connection objects.
            cmdInsert.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Sends every field to the update procedure under the same names, sizes and nullability flags
    ''' as Insert. It returns True on success and throws otherwise; it never returns False.
    ''' </summary>
    Public Overrides Function Update() As Boolean

        Dim cmdUpdate As SqlCommand

        ' Create the required SQLCommand object
        cmdUpdate = New SqlCommand()
        ' Only the procedure name and the method name in the error text differ from Insert. The
        ' two parameter lists are identical, so a field added to the class needs an entry in both.
        cmdUpdate.CommandText = "dbo.[pr_Partner_Update]"
        cmdUpdate.CommandType = CommandType.StoredProcedure
        cmdUpdate.Connection = m_scoMainConnection

        Try
            ' Create the Parameters (INPUT AND OUTPUT)
            cmdUpdate.Parameters.Add(New SqlParameter("@sIDMSG00" _
            , SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sIDMSG00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sDMMSG00" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sDMMSG00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sZTMSG00" _
            , SqlDbType.VarChar, 12, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sZTMSG00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sBEPGM00" _
            , SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEPGM00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sCDBNK00" _
            , SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sCDBNK00))
            ' Same key parameter as in Insert. A Null m_iNRPAR00 reaches the procedure as NULL
            ' despite the non-nullable flag.
            cmdUpdate.Parameters.Add(New SqlParameter("@iNRPAR00" _
            , SqlDbType.Int, 4, ParameterDirection.Input, False, 10, _
             0, "", DataRowVersion.Proposed, m_iNRPAR00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sBKPAR00" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBKPAR00))
            cmdUpdate.Parameters.Add(New SqlParameter("@iNRFOG012" _
            , SqlDbType.Int, 4, ParameterDirection.Input, True, 10, _
             0, "", DataRowVersion.Proposed, m_iNRFOG012))
            cmdUpdate.Parameters.Add(New SqlParameter("@sBEBAN012" _
            , SqlDbType.VarChar, 150, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEBAN012))
            cmdUpdate.Parameters.Add(New SqlParameter("@sNRFOG022" _
            , SqlDbType.VarChar, 35, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRFOG022))
            cmdUpdate.Parameters.Add(New SqlParameter("@sBEBAN022" _
            , SqlDbType.VarChar, 150, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEBAN022))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ012" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ012))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ022" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ022))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ032" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ032))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ042" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ042))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ052" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ052))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ062" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ062))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ072" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ072))
            cmdUpdate.Parameters.Add(New SqlParameter("@sNRPARAD" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRPARAD))
            cmdUpdate.Parameters.Add(New SqlParameter("@sNRADR00" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRADR00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sNRFOG011" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRFOG011))
            cmdUpdate.Parameters.Add(New SqlParameter("@sBEBAN011" _
            , SqlDbType.VarChar, 150, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEBAN011))
            cmdUpdate.Parameters.Add(New SqlParameter("@sNRFOG21" _
            , SqlDbType.VarChar, 4, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sNRFOG21))
            cmdUpdate.Parameters.Add(New SqlParameter("@sBEBAN21" _
            , SqlDbType.VarChar, 150, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sBEBAN21))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ011" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ011))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ021" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ021))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ031" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ031))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ041" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ041))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ051" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ051))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ061" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ061))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXADZ071" _
            , SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXADZ071))
            cmdUpdate.Parameters.Add(New SqlParameter("@sCDBAL00" _
            , SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sCDBAL00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sCDVIG00" _
            , SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sCDVIG00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sSAVRS00" _
            , SqlDbType.VarChar, 1, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sSAVRS00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTSMUT00" _
            , SqlDbType.VarChar, 26, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTSMUT00))
            cmdUpdate.Parameters.Add(New SqlParameter("@sVDMUTER" _
            , SqlDbType.VarChar, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sVDMUTER))
            cmdUpdate.Parameters.Add(New SqlParameter("@sTXRes00" _
            , SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_sTXRes00))
            cmdUpdate.Parameters.Add(New SqlParameter("@bSaldiert" _
            , SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, _
             0, "", DataRowVersion.Proposed, m_bSaldiert))
            cmdUpdate.Parameters.Add(New SqlParameter("@iAZEPL00" _
            , SqlDbType.Int, 4, ParameterDirection.Input, True, 10, _
             0, "", DataRowVersion.Proposed, m_iAZEPL00))
            cmdUpdate.Parameters.Add(New SqlParameter("@bCDVSA00" _
            , SqlDbType.Bit, 1, ParameterDirection.Input, False, 0, _
             0, "", DataRowVersion.Proposed, m_bCDVSA00))
            cmdUpdate.Parameters.Add(New SqlParameter("@davalidto" _
            , SqlDbType.DateTime, 8, ParameterDirection.Input, True, 0, _
             0, "", DataRowVersion.Proposed, m_daValidto))
            ' The output parameter is handled as in Insert. It must stay an Output parameter,
            ' because the read after execution depends on the procedure setting it.
            cmdUpdate.Parameters.Add(New SqlParameter("@iErrorCode" _
            , SqlDbType.Int, 4, ParameterDirection.Output, True, 10, _
             0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Execute the stored proc
            If m_bMainConnectionIsCreatedLocal = True Then
                ' open own connection
                m_scoMainConnection.Open()
            Else
                ' is there a transaction pending?
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    ' take the pending transaction
                    cmdUpdate.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' This runs under the same open-connection and transaction rules as Insert. The number
            ' of affected rows is ignored, so an update that touches no row still succeeds if the
            ' procedure returns code 0.
            cmdUpdate.ExecuteNonQuery()
            m_iErrorCode = New SqlInt32(CType(cmdUpdate.Parameters.Item("@iErrorCode").Value, SqlInt32))
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                ' Caught by this method's own Catch and wrapped, like the Insert counterpart.
                Throw New System.Exception("Stored Procedure 'pr_Partner_Update' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            Return True
        Catch objException As Exception
            ' The wrapped message names Update, which lets a log tell this failure apart from the
            ' identical Insert path.
            Throw New Exception("clsPartner::Update::Error occured.", objException)
        Finally
            ' The connection is closed only when it was opened locally above, and the command is
            ' disposed in every case.
            If m_bMainConnectionIsCreatedLocal = True Then
                ' we've opened the connection, so close it now
                m_scoMainConnection.Close()
            End If
            ' Cleanup command and connection objects.
            cmdUpdate.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Removes by key only. No field other than m_iNRPAR00 is sent, and after a successful delete
    ''' the object's other fields keep their values.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        Dim cmdDelete As SqlCommand

        ' Create the required SQLCommand object
        cmdDelete = New SqlCommand()
        ' The procedure name is the only command setting that differs in kind from Insert and
        ' Update; the command type and connection follow the same pattern.
        cmdDelete.CommandText = "dbo.[pr_Partner_Delete]"
        cmdDelete.CommandType = CommandType.StoredProcedure
        cmdDelete.Connection = m_scoMainConnection

        Try
            ' Create the Parameters (INPUT AND OUTPUT)
            cmdDelete.Parameters.Add(New SqlParameter("@iNRPAR00" _
            , SqlDbType.Int, 4, ParameterDirection.Input, False, 10, _
             0, "", DataRowVersion.Proposed, m_iNRPAR00))
            ' With only the key and the error code, Delete needs no other property set. A key that
            ' was never assigned is sent as NULL.
            cmdDelete.Parameters.Add(New SqlParameter("@iErrorCode" _
            , SqlDbType.Int, 4, ParameterDirection.Output, True, 10, _
             0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Execute the stored proc
            If m_bMainConnectionIsCreatedLocal = True Then
                ' open own connection
                m_scoMainConnection.Open()
            Else
                ' is there a transaction pending?
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    ' take the pending transaction
                    cmdDelete.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' The affected-row count is discarded here too. Deleting a key that matches no row
            ' counts as success whenever the procedure returns code 0.
            cmdDelete.ExecuteNonQuery()
            m_iErrorCode = New SqlInt32(CType(cmdDelete.Parameters.Item("@iErrorCode").Value, SqlInt32))
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                ' Wrapped by the Catch below, like the other nonzero-code throws.
                Throw New System.Exception("Stored Procedure 'pr_Partner_Delete' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            Return True
        Catch objException As Exception
            ' Same wrapping as Insert, with Delete named in the message.
            Throw New Exception("clsPartner::Delete::Error occured.", objException)
        Finally
            ' The connection is closed only in the local case, matching the Open above.
            If m_bMainConnectionIsCreatedLocal = True Then
                ' we've opened the connection, so close it now
                m_scoMainConnection.Close()
            End If
            ' Cleanup command and connection objects.
            cmdDelete.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Fetches by m_iNRPAR00 into a new DataTable, copies the first row's columns into the fields,
    ''' and returns the table. If no row is found, the fields stay as they were and the empty table
    ''' is returned.
    ''' </summary>
    Public Overrides Function SelectOne() As DataTable

        Dim cmdSelectOne As SqlCommand

        ' Create the required SQLCommand object
        cmdSelectOne = New SqlCommand()
        ' This procedure returns a result set, so it runs through a SqlDataAdapter instead of
        ' ExecuteNonQuery.
        cmdSelectOne.CommandText = "dbo.[pr_Partner_SelectOne]"
        cmdSelectOne.CommandType = CommandType.StoredProcedure

        ' The name is only the DataTable's own label. Column names come from the procedure's
        ' result set, and the loading code below reads columns such as IDMSG00 and NRPAR00 by
        ' name. A missing column makes DataRow.Item throw, and the error ends up wrapped.
        Dim dtReturn As DataTable = New DataTable("Partner")

        ' The adapter is built around the command before the connection is set. That order works
        ' because the adapter uses the command's connection only when Fill runs.
        Dim adptSelectOne As SqlDataAdapter = New SqlDataAdapter(cmdSelectOne)
        ' The connection and transaction rules that follow are the same as in the write methods.
        cmdSelectOne.Connection = m_scoMainConnection

        Try
            ' Create the Parameters (INPUT AND OUTPUT)
            cmdSelectOne.Parameters.Add(New SqlParameter("@iNRPAR00" _
            , SqlDbType.Int, 4, ParameterDirection.Input, False, 10, _
             0, "", DataRowVersion.Proposed, m_iNRPAR00))
            cmdSelectOne.Parameters.Add(New SqlParameter("@iErrorCode" _
            , SqlDbType.Int, 4, ParameterDirection.Output, True, 10, _
             0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Execute the stored proc
            If m_bMainConnectionIsCreatedLocal = True Then
                ' open own connection
                m_scoMainConnection.Open()
            Else
                ' is there a transaction pending?
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    ' take the pending transaction
                    cmdSelectOne.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Fill runs the procedure and appends rows to dtReturn, which is new, so it holds only
            ' this call's rows. Fill leaves an already-open connection open, so in the local case
            ' closing still falls to Finally.
            adptSelectOne.Fill(dtReturn)
            ' The output value becomes readable only after Fill has consumed the result set, which
            ' is why this check follows Fill.
            m_iErrorCode = New SqlInt32(CType(cmdSelectOne.Parameters.Item("@iErrorCode").Value, SqlInt32))
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure 'pr_Partner_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            ' load the member variables
            If (dtReturn.Rows.Count > 0) Then
                ' Only row 0 is read, even if the procedure returns more. Each nullable column is
                ' tested against DBNull first, because CType cannot convert DBNull to String or
                ' Integer. A DBNull IDMSG00 gives SqlString.Null, and "AB" gives a SqlString
                ' holding "AB".
                If dtReturn.Rows(0).Item("IDMSG00") Is DBNull.Value Then
                    m_sIDMSG00 = SqlString.Null
                Else
                    m_sIDMSG00 = New SqlString(CType(dtReturn.Rows(0).Item("IDMSG00"), String))
                End If
                If dtReturn.Rows(0).Item("DMMSG00") Is DBNull.Value Then
                    m_sDMMSG00 = SqlString.Null
                Else
                    m_sDMMSG00 = New SqlString(CType(dtReturn.Rows(0).Item("DMMSG00"), String))
                End If
                If dtReturn.Rows(0).Item("ZTMSG00") Is DBNull.Value Then
                    m_sZTMSG00 = SqlString.Null
                Else
                    m_sZTMSG00 = New SqlString(CType(dtReturn.Rows(0).Item("ZTMSG00"), String))
                End If
                If dtReturn.Rows(0).Item("BEPGM00") Is DBNull.Value Then
                    m_sBEPGM00 = SqlString.Null
                Else
                    m_sBEPGM00 = New SqlString(CType(dtReturn.Rows(0).Item("BEPGM00"), String))
                End If
                If dtReturn.Rows(0).Item("CDBNK00") Is DBNull.Value Then
                    m_sCDBNK00 = SqlString.Null
                Else
                    m_sCDBNK00 = New SqlString(CType(dtReturn.Rows(0).Item("CDBNK00"), String))
                End If
                ' The key, Saldiert and CDVSA00 are read without a DBNull test, which matches the
                ' three setters that refuse Null. A DBNull in one of these makes CType throw, and
                ' the Catch wraps the error.
                m_iNRPAR00 = New SqlInt32(CType(dtReturn.Rows(0).Item("NRPAR00"), Integer))
                If dtReturn.Rows(0).Item("BKPAR00") Is DBNull.Value Then
                    m_sBKPAR00 = SqlString.Null
                Else
                    m_sBKPAR00 = New SqlString(CType(dtReturn.Rows(0).Item("BKPAR00"), String))
                End If
                If dtReturn.Rows(0).Item("NRFOG012") Is DBNull.Value Then
                    m_iNRFOG012 = SqlInt32.Null
                Else
                    ' Integer columns go through CType to Integer, so a stored 42 becomes SqlInt32
                    ' 42.
                    m_iNRFOG012 = New SqlInt32(CType(dtReturn.Rows(0).Item("NRFOG012"), Integer))
                End If
                If dtReturn.Rows(0).Item("BEBAN012") Is DBNull.Value Then
                    m_sBEBAN012 = SqlString.Null
                Else
                    m_sBEBAN012 = New SqlString(CType(dtReturn.Rows(0).Item("BEBAN012"), String))
                End If
                If dtReturn.Rows(0).Item("NRFOG022") Is DBNull.Value Then
                    m_sNRFOG022 = SqlString.Null
                Else
                    m_sNRFOG022 = New SqlString(CType(dtReturn.Rows(0).Item("NRFOG022"), String))
                End If
                If dtReturn.Rows(0).Item("BEBAN022") Is DBNull.Value Then
                    m_sBEBAN022 = SqlString.Null
                Else
                    m_sBEBAN022 = New SqlString(CType(dtReturn.Rows(0).Item("BEBAN022"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ012") Is DBNull.Value Then
                    m_sTXADZ012 = SqlString.Null
                Else
                    m_sTXADZ012 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ012"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ022") Is DBNull.Value Then
                    m_sTXADZ022 = SqlString.Null
                Else
                    m_sTXADZ022 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ022"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ032") Is DBNull.Value Then
                    m_sTXADZ032 = SqlString.Null
                Else
                    m_sTXADZ032 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ032"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ042") Is DBNull.Value Then
                    m_sTXADZ042 = SqlString.Null
                Else
                    m_sTXADZ042 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ042"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ052") Is DBNull.Value Then
                    m_sTXADZ052 = SqlString.Null
                Else
                    m_sTXADZ052 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ052"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ062") Is DBNull.Value Then
                    m_sTXADZ062 = SqlString.Null
                Else
                    m_sTXADZ062 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ062"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ072") Is DBNull.Value Then
                    m_sTXADZ072 = SqlString.Null
                Else
                    m_sTXADZ072 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ072"), String))
                End If
                If dtReturn.Rows(0).Item("NRPARAD") Is DBNull.Value Then
                    m_sNRPARAD = SqlString.Null
                Else
                    m_sNRPARAD = New SqlString(CType(dtReturn.Rows(0).Item("NRPARAD"), String))
                End If
                If dtReturn.Rows(0).Item("NRADR00") Is DBNull.Value Then
                    m_sNRADR00 = SqlString.Null
                Else
                    m_sNRADR00 = New SqlString(CType(dtReturn.Rows(0).Item("NRADR00"), String))
                End If
                If dtReturn.Rows(0).Item("NRFOG011") Is DBNull.Value Then
                    m_sNRFOG011 = SqlString.Null
                Else
                    m_sNRFOG011 = New SqlString(CType(dtReturn.Rows(0).Item("NRFOG011"), String))
                End If
                If dtReturn.Rows(0).Item("BEBAN011") Is DBNull.Value Then
                    m_sBEBAN011 = SqlString.Null
                Else
                    m_sBEBAN011 = New SqlString(CType(dtReturn.Rows(0).Item("BEBAN011"), String))
                End If
                If dtReturn.Rows(0).Item("NRFOG21") Is DBNull.Value Then
                    m_sNRFOG21 = SqlString.Null
                Else
                    m_sNRFOG21 = New SqlString(CType(dtReturn.Rows(0).Item("NRFOG21"), String))
                End If
                If dtReturn.Rows(0).Item("BEBAN21") Is DBNull.Value Then
                    m_sBEBAN21 = SqlString.Null
                Else
                    m_sBEBAN21 = New SqlString(CType(dtReturn.Rows(0).Item("BEBAN21"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ011") Is DBNull.Value Then
                    m_sTXADZ011 = SqlString.Null
                Else
                    m_sTXADZ011 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ011"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ021") Is DBNull.Value Then
                    m_sTXADZ021 = SqlString.Null
                Else
                    m_sTXADZ021 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ021"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ031") Is DBNull.Value Then
                    m_sTXADZ031 = SqlString.Null
                Else
                    m_sTXADZ031 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ031"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ041") Is DBNull.Value Then
                    m_sTXADZ041 = SqlString.Null
                Else
                    m_sTXADZ041 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ041"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ051") Is DBNull.Value Then
                    m_sTXADZ051 = SqlString.Null
                Else
                    m_sTXADZ051 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ051"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ061") Is DBNull.Value Then
                    m_sTXADZ061 = SqlString.Null
                Else
                    m_sTXADZ061 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ061"), String))
                End If
                If dtReturn.Rows(0).Item("TXADZ071") Is DBNull.Value Then
                    m_sTXADZ071 = SqlString.Null
                Else
                    m_sTXADZ071 = New SqlString(CType(dtReturn.Rows(0).Item("TXADZ071"), String))
                End If
                If dtReturn.Rows(0).Item("CDBAL00") Is DBNull.Value Then
                    m_sCDBAL00 = SqlString.Null
                Else
                    m_sCDBAL00 = New SqlString(CType(dtReturn.Rows(0).Item("CDBAL00"), String))
                End If
                If dtReturn.Rows(0).Item("CDVIG00") Is DBNull.Value Then
                    m_sCDVIG00 = SqlString.Null
                Else
                    m_sCDVIG00 = New SqlString(CType(dtReturn.Rows(0).Item("CDVIG00"), String))
                End If
                If dtReturn.Rows(0).Item("SAVRS00") Is DBNull.Value Then
                    m_sSAVRS00 = SqlString.Null
                Else
                    m_sSAVRS00 = New SqlString(CType(dtReturn.Rows(0).Item("SAVRS00"), String))
                End If
                If dtReturn.Rows(0).Item("TSMUT00") Is DBNull.Value Then
                    m_sTSMUT00 = SqlString.Null
                Else
                    m_sTSMUT00 = New SqlString(CType(dtReturn.Rows(0).Item("TSMUT00"), String))
                End If
                If dtReturn.Rows(0).Item("VDMUTER") Is DBNull.Value Then
                    m_sVDMUTER = SqlString.Null
                Else
                    m_sVDMUTER = New SqlString(CType(dtReturn.Rows(0).Item("VDMUTER"), String))
                End If
                If dtReturn.Rows(0).Item("TXRes00") Is DBNull.Value Then
                    m_sTXRes00 = SqlString.Null
                Else
                    m_sTXRes00 = New SqlString(CType(dtReturn.Rows(0).Item("TXRes00"), String))
                End If
                ' The same direct conversion as the key. A stored bit of 1 becomes SqlBoolean
                ' True.
                m_bSaldiert = New SqlBoolean(CType(dtReturn.Rows(0).Item("Saldiert"), Boolean))
                If dtReturn.Rows(0).Item("AZEPL00") Is DBNull.Value Then
                    m_iAZEPL00 = SqlInt32.Null
                Else
                    m_iAZEPL00 = New SqlInt32(CType(dtReturn.Rows(0).Item("AZEPL00"), Integer))
                End If
                ' The second non-nullable bit column, loaded the same way as Saldiert.
                m_bCDVSA00 = New SqlBoolean(CType(dtReturn.Rows(0).Item("CDVSA00"), Boolean))
                ' A DBNull validto yields SqlDateTime.Null. Any other value becomes a SqlDateTime,
                ' whose constructor throws for dates outside the SQL Server datetime range.
                If dtReturn.Rows(0).Item("validto") Is DBNull.Value Then
                    m_daValidto = SqlDateTime.Null
                Else
                    m_daValidto = New SqlDateTime(CType(dtReturn.Rows(0).Item("validto"), Date))
                End If
            End If

            ' The caller receives the whole table, including any rows beyond the first, even
            ' though only the first was copied into the fields.
            Return dtReturn
        Catch objException As Exception
            ' Wrapping here also covers cast and missing-column failures raised while the fields
            ' were being loaded. Fields assigned before such a failure keep their new values.
            Throw New Exception("clsPartner::SelectOne::Error occured.", objException)
        Finally
            If m_bMainConnectionIsCreatedLocal = True Then
                ' we've opened the connection, so close it now
                m_scoMainConnection.Close()
            End If
            ' Cleanup command and connection objects.
            cmdSelectOne.Dispose()
            ' Both the command and the adapter are disposed. dtReturn is not, because it is handed
            ' to the caller.
            adptSelectOne.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Returns every row the procedure yields. Unlike SelectOne, it sends no key and leaves all
    ''' fields untouched, changing only m_iErrorCode.
    ''' </summary>
    Public Overrides Function SelectAll() As DataTable

        Dim cmdSelectAll As SqlCommand

        ' Create the required SQLCommand object
        cmdSelectAll = New SqlCommand()
        cmdSelectAll.CommandText = "dbo.[pr_Partner_SelectAll]"
        cmdSelectAll.CommandType = CommandType.StoredProcedure

        ' A fresh table per call, so repeated calls never accumulate rows from earlier runs.
        Dim dtReturn As DataTable = New DataTable("Partner")

        Dim adptSelectAll As SqlDataAdapter = New SqlDataAdapter(cmdSelectAll)
        cmdSelectAll.Connection = m_scoMainConnection

        Try
            ' Create the Parameters (INPUT AND OUTPUT)
            cmdSelectAll.Parameters.Add(New SqlParameter("@iErrorCode" _
            , SqlDbType.Int, 4, ParameterDirection.Output, True, 10, _
             0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Execute the stored proc
            If m_bMainConnectionIsCreatedLocal = True Then
                ' open own connection
                m_scoMainConnection.Open()
            Else
                ' is there a transaction pending?
                If m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    ' take the pending transaction
                    cmdSelectAll.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If
            End If

            ' Fill uses the same open-connection and transaction state as the other methods, and
            ' leaves the connection open for Finally to handle.
            adptSelectAll.Fill(dtReturn)
            ' Read after Fill for the same reason as in SelectOne. A nonzero code discards the
            ' filled table by throwing.
            m_iErrorCode = New SqlInt32(CType(cmdSelectAll.Parameters.Item("@iErrorCode").Value, SqlInt32))
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New System.Exception("Stored Procedure 'pr_Partner_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString)
            End If

            ' A table with no rows is a normal result when the procedure returns code 0.
            Return dtReturn
        Catch objException As Exception
            Throw New Exception("clsPartner::SelectAll::Error occured.", objException)
        Finally
            If m_bMainConnectionIsCreatedLocal = True Then
                ' we've opened the connection, so close it now
                m_scoMainConnection.Close()
            End If
            ' Cleanup command and connection objects.
            cmdSelectAll.Dispose()
            ' The adapter is disposed alongside the command. The returned table stays usable
            ' because it holds its own copy of the rows.
            adptSelectAll.Dispose()
        End Try

    End Function


#End Region

#Region "Public Properties"


#Region "Public Properties - Den Ursprungsdaten zugeordnet"

    ''' <summary>
    ''' These fields back the public properties and the procedure parameters one for one. As Sql
    ''' types they can hold database NULL directly. Their default before any assignment is Null, so
    ''' a fresh object sends NULL for every parameter until properties are set or SelectOne loads a
    ''' row.
    ''' </summary>
    Private m_bCDVSA00, m_bSaldiert As SqlBoolean
    Private m_daValidto As SqlDateTime
    ''' <summary>
    ''' m_iNRPAR00 is the only value sent by Delete and SelectOne. m_iNRFOG012 and m_iAZEPL00 may
    ''' legitimately hold Null.
    ''' </summary>
    Private m_iNRPAR00, m_iNRFOG012, m_iAZEPL00 As SqlInt32
    ''' <summary>
    ''' A SqlString holds text of any length, so over-long values are accepted here. They are cut
    ''' only when Insert or Update sends them at the size of the matching parameter.
    ''' </summary>
    Private m_sTXADZ031, m_sTXADZ041, m_sTXADZ061, m_sTXADZ051, _
    m_sBEBAN21, m_sNRFOG21, m_sTXADZ021, m_sTXADZ011, m_sVDMUTER, _
    m_sTSMUT00, m_sIDMSG00, m_sTXRes00, m_sCDBAL00, m_sTXADZ071, _
    m_sSAVRS00, m_sCDVIG00, m_sNRFOG022, m_sBEBAN012, m_sTXADZ012, _
    m_sBEBAN022, m_sBKPAR00, m_sZTMSG00, m_sDMMSG00, m_sCDBNK00, _
    m_sBEPGM00, m_sTXADZ022, m_sNRADR00, m_sNRPARAD, m_sBEBAN011, _
    m_sNRFOG011, m_sTXADZ072, m_sTXADZ042, m_sTXADZ032, m_sTXADZ062, _
    m_sTXADZ052 As SqlString

    ''' <summary>
    ''' Properties without a null check, like this one, accept SqlString.Null, which Insert and
    ''' Update send as SQL NULL. Setting a property changes nothing in the database until Insert or
    ''' Update runs.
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
    ''' This is the key property. Its getter may still return Null on a new instance, because the
    ''' guard below runs only on assignment.
    ''' </summary>
    Public Property iNRPAR00() As SqlInt32
        Get
            Return m_iNRPAR00
        End Get
        Set(ByVal Value As SqlInt32)
            ' SqlInt32 is a structure, so Value is never Nothing, and database null shows only
            ' through IsNull. Assigning Nothing in Visual Basic yields the default, which is Null,
            ' so that also throws.
            If Value.IsNull Then
                ' The exception fires before the assignment, so the previous key value is kept.
                Throw New ArgumentOutOfRangeException("iNRPAR00", "iNRPAR00 can't be NULL")
            End If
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
    Public Property sTXADZ071() As SqlString
        Get
            Return m_sTXADZ071
        End Get
        Set(ByVal Value As SqlString)
            m_sTXADZ071 = Value
        End Set
    End Property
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
    ''' One of only three properties whose setter refuses Null. SelectOne bypasses the setter and
    ''' writes the field directly.
    ''' </summary>
    Public Property bSaldiert() As SqlBoolean
        Get
            Return m_bSaldiert
        End Get
        Set(ByVal Value As SqlBoolean)
            ' SqlBoolean.Null fails here, while True and False are both accepted.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("bSaldiert", "bSaldiert can't be NULL")
            End If
            m_bSaldiert = Value
        End Set
    End Property
    ''' <summary>
    ''' Nullable integer; SelectOne stores SqlInt32.Null here when the AZEPL00 column is DBNull.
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
    ''' Same guard as bSaldiert, and likewise SelectOne assigns the field without going through it.
    ''' </summary>
    Public Property bCDVSA00() As SqlBoolean
        Get
            Return m_bCDVSA00
        End Get
        Set(ByVal Value As SqlBoolean)
            ' Throws for SqlBoolean.Null and leaves the previous value in place.
            If Value.IsNull Then
                Throw New ArgumentOutOfRangeException("bCDVSA00", "bCDVSA00 can't be NULL")
            End If
            m_bCDVSA00 = Value
        End Set
    End Property
    Public Property daValidto() As SqlDateTime
        Get
            Return m_daValidto
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daValidto = Value
        End Set
    End Property

#End Region

#End Region

#Region "Private Functions / Methods"
#End Region

#Region "Variables"
#End Region

#End Region

End Class
End Namespace
