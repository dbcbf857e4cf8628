Imports EDKB08_GSF.lib.DBInteraction
Imports System.Data.SqlTypes

Namespace edokadb
''' <summary>
''' Data access for one dokumentcoldindexwert row. Each method runs one stored procedure on the base
''' class connection. The fields are SqlTypes so that a database NULL survives a SelectOne followed
''' by an Update, and a new instance starts with every field Null, the default of each SqlType
''' structure.
''' </summary>
Public Class clsDokumentcoldindexwert
  Inherits clsDBInteractionBase

#Region "  FIELD ATTRIBUTE "
  Private m_bAktiv As SqlBoolean
  Private m_daMutiert_am As SqlDateTime
  Private m_daErstellt_am As SqlDateTime
  Private m_iIndextyp As SqlInt32
  Private m_iColdindexwertnr As SqlInt32
  Private m_iMutierer As SqlInt32
  Private m_iMandantnr As SqlInt32
  Private m_sNRSTA00 As SqlString
  Private m_sNRDOC00 As SqlString
  Private m_sBEGSF00 As SqlString
  Private m_sBERES03 As SqlString
  Private m_sBEUSR00 As SqlString
  Private m_sBKPAR00 As SqlString
  Private m_sNAVVG00 As SqlString
  Private m_sDokumentid As SqlString
  Private m_sNRPAR00 As SqlString
  Private m_sBEBEZ00 As SqlString
  Private m_sBESTA00 As SqlString
  Private m_sBEORT00 As SqlString
  Private m_sDMSTA01 As SqlString
  Private m_sBEDAT00 As SqlString
#End Region

#Region "  CTR ("
  ''' <summary>
  ''' Nothing is initialised, so an Insert straight after construction sends every column as NULL.
  ''' </summary>
  Public Sub New()
  End Sub
#End Region

#Region "    Insert ()"
  ''' <summary>
  ''' Inserts the current field values. The method returns True or throws and has no False path, so
  ''' callers must catch rather than test the result.
  ''' </summary>
  Public Overrides Function Insert() As Boolean

    Dim cmdToExecute As SqlClient.SqlCommand
    cmdToExecute = New SqlClient.SqlCommand

    '//*** Stored Procedure to execute. ***\\'
    cmdToExecute.CommandText = "dbo.[pr_dokumentcoldindexwert_Insert]"
    cmdToExecute.CommandType = CommandType.StoredProcedure

    '//*** Use base class' connection object ***\\'
    cmdToExecute.Connection = m_scoMainConnection

    Try

      '//*** Add parameters ***\\'


      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iindextyp", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iIndextyp))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMandantnr))
      ' Size 22 caps what SqlClient sends. A longer id is cut to its first 22 characters rather
      ' than rejected, and the string columns below are cut the same way at 255.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sNRPAR00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRPAR00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBKPAR00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBKPAR00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sNAVVG00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNAVVG00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEBEZ00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBEZ00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sDMSTA01", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDMSTA01))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEDAT00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEDAT00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBESTA00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBESTA00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEORT00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEORT00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sNRDOC00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRDOC00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sNRSTA00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRSTA00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEGSF00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEGSF00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEUSR00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEUSR00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBERES03", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBERES03))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
      ' Precision 23 and scale 3 describe the SQL Server datetime type. A SqlDateTime can only
      ' hold values inside that type's range, so an out-of-range date already fails when the field
      ' is set.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellt_am))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiert_am))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))

      ' The value handed in is not sent, because the direction is Output. The key the procedure
      ' returns replaces m_iColdindexwertnr afterwards, so a following Update or Delete on this
      ' object targets the new row.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@icoldindexwertnr", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iColdindexwertnr))
      ' Every procedure here must set @iErrorCode, and any value other than 0 is turned into an
      ' exception below.
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

      '//*** Only Open Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        ' A locally created connection is opened and closed within this one call, so nothing stays
        ' open between calls.
        m_scoMainConnection.Open()
      Else
        '//*** Only assign the ConnectionProvider's Transaction to Command if ***\\'
        '//*** the Connection is also assigned.                               ***\\'
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          ' SqlClient rejects a command on a connection that has a pending local transaction
          ' unless the command carries that transaction. This assignment keeps Insert working
          ' inside the caller's transaction.
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      '//*** Execute the command. ***\\'
      cmdToExecute.ExecuteNonQuery()


      '//*** Get Values for output and ReturnValue parameters ***\\'
      m_iColdindexwertnr = cmdToExecute.Parameters("@icoldindexwertnr").Value
      ' The output values are read only after ExecuteNonQuery has returned, since they are not
      ' available before the command finishes.
      m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value


      '//*** Check for SqlServer - ReturnValue ***\\'
      '//*** (Error Bubbling)                 ***\\'
      If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
        ' The procedure's error code travels only in this message text. The wrapping below makes
        ' this exception the InnerException.
        Throw New Exception("Stored Procedure 'pr_dokumentcoldindexwert_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
      End If


      Return True

    Catch ex As Exception
      ' Every failure, including a nonzero procedure code, leaves as a generic Exception carrying
      ' the method name, with the original error as its InnerException.
      Throw New Exception("clsDokumentcoldindexwert::Insert::Error occured.", ex)

    Finally
      '//*** Only Close Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        ' This runs on success and on failure, so a locally opened connection is closed before the
        ' exception reaches the caller. A provided connection is left open for its owner.
        m_scoMainConnection.Close()
      End If

      '//*** Finally get rid of the SqlCommand object ***\\'
      cmdToExecute.Dispose()

    End Try

  End Function
#End Region


#Region "    Update ()"
  ''' <summary>
  ''' Sends every field for the row whose key is m_iColdindexwertnr. Fields left Null are sent as
  ''' NULL, not skipped, so an object built by hand rather than by SelectOne passes NULL for every
  ''' column it did not set.
  ''' </summary>
  Public Overrides Function Update() As Boolean
    Dim cmdToExecute As SqlClient.SqlCommand
    cmdToExecute = New SqlClient.SqlCommand

    '//*** Stored Procedure to execute. ***\\'
    cmdToExecute.CommandText = "dbo.[pr_dokumentcoldindexwert_Update]"
    cmdToExecute.CommandType = CommandType.StoredProcedure

    '//*** Use base class' connection object ***\\'
    cmdToExecute.Connection = m_scoMainConnection

    ' The key parameter below is marked non-nullable and must hold an existing row number, for
    ' example one taken from Insert or SelectOne.
    Try

      '//*** Add parameters ***\\'

      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@icoldindexwertnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iColdindexwertnr))

      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iindextyp", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iIndextyp))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMandantnr))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sNRPAR00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRPAR00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBKPAR00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBKPAR00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sNAVVG00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNAVVG00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEBEZ00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEBEZ00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sDMSTA01", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDMSTA01))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEDAT00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEDAT00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBESTA00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBESTA00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEORT00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEORT00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sNRDOC00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRDOC00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sNRSTA00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sNRSTA00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEGSF00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEGSF00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBEUSR00", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBEUSR00))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@sBERES03", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBERES03))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellt_am))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiert_am))
      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))

      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

      '//*** Only Open Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        '//*** Only assign the ConnectionProvider's Transaction to Command if ***\\'
        '//*** the Connection is also assigned.                               ***\\'
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          ' Same transaction rule as in Insert: without it the command fails on a connection with
          ' a pending transaction.
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      '//*** Execute the command. ***\\'
      cmdToExecute.ExecuteNonQuery()

      '//*** Get Values for output and ReturnValue parameters ***\\'
      m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

      '//*** Check for SqlServer - ReturnValue ***\\'
      '//*** (Error Bubbling)                 ***\\'
      If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
        Throw New Exception("Stored Procedure 'pr_dokumentcoldindexwert_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
      End If

      Return True

    Catch ex As Exception
      Throw New Exception("clsDokumentcoldindexwert::Update::Error occured.", ex)

    Finally
      '//*** Only Close Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If

      '//*** Finally get rid of the SqlCommand object ***\\'
      cmdToExecute.Dispose()

    End Try
  End Function
#End Region


#Region "    Delete ()"
  ''' <summary>
  ''' Deletes the row with key m_iColdindexwertnr. The field values on this object are left as they
  ''' were.
  ''' </summary>
  Public Overrides Function Delete() As Boolean
    Dim cmdToExecute As SqlClient.SqlCommand
    cmdToExecute = New SqlClient.SqlCommand

    '//*** Stored Procedure to execute. ***\\'
    cmdToExecute.CommandText = "dbo.[pr_dokumentcoldindexwert_Delete]"
    cmdToExecute.CommandType = CommandType.StoredProcedure

    '//*** Use base class' connection object ***\\'
    cmdToExecute.Connection = m_scoMainConnection

    Try

      '//*** Add parameters ***\\'

      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@icoldindexwertnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iColdindexwertnr))

      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

      '//*** Only Open Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        '//*** Only assign the ConnectionProvider's Transaction to Command if ***\\'
        '//*** the Connection is also assigned.                               ***\\'
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          ' Same transaction rule as in Insert.
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      '//*** Execute the command. ***\\'
      cmdToExecute.ExecuteNonQuery()

      '//*** Get Values for output and ReturnValue parameters ***\\'
      m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

      '//*** Check for SqlServer - ReturnValue ***\\'
      '//*** (Error Bubbling)                 ***\\'
      If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
        Throw New Exception("Stored Procedure 'pr_dokumentcoldindexwert_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
      End If


      Return True

    Catch ex As Exception
      Throw New Exception("clsDokumentcoldindexwert::Delete::Error occured.", ex)

    Finally
      '//*** Only Close Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If

      '//*** Finally get rid of the SqlCommand object ***\\'
      cmdToExecute.Dispose()

    End Try
  End Function
#End Region


#Region "    SelectOne ()"
  ''' <summary>
  ''' Loads the row with key m_iColdindexwertnr into the fields and also returns it as a table.
  ''' </summary>
  Public Overrides Function SelectOne() As DataTable
    Dim cmdToExecute As SqlClient.SqlCommand
    cmdToExecute = New SqlClient.SqlCommand
    Dim oReturnTable As DataTable
    oReturnTable = New DataTable("dokumentcoldindexwert")
    ' The adapter wraps this same command object, so the parameters, connection and transaction
    ' set below are what Fill uses.
    Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)

    '//*** Stored Procedure to execute. ***\\'
    cmdToExecute.CommandText = "dbo.[pr_dokumentcoldindexwert_SelectOne]"
    cmdToExecute.CommandType = CommandType.StoredProcedure

    '//*** Use base class' connection object ***\\'
    cmdToExecute.Connection = m_scoMainConnection

    Try

      '//*** Add parameters ***\\'

      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@icoldindexwertnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iColdindexwertnr))

      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

      '//*** Only Open Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        '//*** Only assign the ConnectionProvider's Transaction to Command if ***\\'
        '//*** the Connection is also assigned.                               ***\\'
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          ' Same transaction rule as in Insert.
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      '//*** Execute the command. ***\\'
      '//*** --> used DataAdapter.Fill()-Method to execute
      '//***Reason: to be able to CAST/CONVERT the returned SQL-Datatypes
      '//***into .NET/Framework Datatypes. I DON'T want to use the
      '//***SQL-Datatypes within the .NET Framework! THIS DEFINITELY CAUSES PROBLEMS!
      adapter.Fill(oReturnTable)

      '//*** Get Values for output and ReturnValue parameters ***\\'
      m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

      '//*** Check for SqlServer - ReturnValue ***\\'
      '//*** (Error Bubbling)                 ***\\'
      If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
        ' This check only works because Fill has already read the whole result. SqlClient sets
        ' output parameters once the returned data is consumed, so the error code must be read
        ' after Fill, never before.
        Throw New Exception("Stored Procedure 'pr_dokumentcoldindexwert_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
      End If


      ' When no row comes back, the fields keep their previous values and an empty table is
      ' returned. Callers must test Rows.Count to tell a missing row from a loaded one.
      If oReturnTable.Rows.Count > 0 Then
        ' The key column is converted without a DBNull test, so the procedure must always return
        ' it filled.
        m_iColdindexwertnr = CInt(oReturnTable.Rows(0).Item("coldindexwertnr"))
        ' A DBNull becomes the SqlType Null, not a default such as 0 or an empty string. A later
        ' Update therefore sends NULL back for that column.
        If oReturnTable.Rows(0).Item("indextyp") Is System.DBNull.Value Then
          m_iIndextyp = SqlInt32.Null
        Else
          m_iIndextyp = CInt(oReturnTable.Rows(0).Item("indextyp"))
        End If
        If oReturnTable.Rows(0).Item("mandantnr") Is System.DBNull.Value Then
          m_iMandantnr = SqlInt32.Null
        Else
          m_iMandantnr = CInt(oReturnTable.Rows(0).Item("mandantnr"))
        End If
        If oReturnTable.Rows(0).Item("dokumentid") Is System.DBNull.Value Then
          m_sDokumentid = SqlString.Null
        Else
          m_sDokumentid = CStr(oReturnTable.Rows(0).Item("dokumentid"))
        End If
        If oReturnTable.Rows(0).Item("NRPAR00") Is System.DBNull.Value Then
          m_sNRPAR00 = SqlString.Null
        Else
          m_sNRPAR00 = CStr(oReturnTable.Rows(0).Item("NRPAR00"))
        End If
        If oReturnTable.Rows(0).Item("BKPAR00") Is System.DBNull.Value Then
          m_sBKPAR00 = SqlString.Null
        Else
          m_sBKPAR00 = CStr(oReturnTable.Rows(0).Item("BKPAR00"))
        End If
        If oReturnTable.Rows(0).Item("NAVVG00") Is System.DBNull.Value Then
          m_sNAVVG00 = SqlString.Null
        Else
          m_sNAVVG00 = CStr(oReturnTable.Rows(0).Item("NAVVG00"))
        End If
        If oReturnTable.Rows(0).Item("BEBEZ00") Is System.DBNull.Value Then
          m_sBEBEZ00 = SqlString.Null
        Else
          m_sBEBEZ00 = CStr(oReturnTable.Rows(0).Item("BEBEZ00"))
        End If
        If oReturnTable.Rows(0).Item("DMSTA01") Is System.DBNull.Value Then
          m_sDMSTA01 = SqlString.Null
        Else
          m_sDMSTA01 = CStr(oReturnTable.Rows(0).Item("DMSTA01"))
        End If
        If oReturnTable.Rows(0).Item("BEDAT00") Is System.DBNull.Value Then
          m_sBEDAT00 = SqlString.Null
        Else
          m_sBEDAT00 = CStr(oReturnTable.Rows(0).Item("BEDAT00"))
        End If
        If oReturnTable.Rows(0).Item("BESTA00") Is System.DBNull.Value Then
          m_sBESTA00 = SqlString.Null
        Else
          m_sBESTA00 = CStr(oReturnTable.Rows(0).Item("BESTA00"))
        End If
        If oReturnTable.Rows(0).Item("BEORT00") Is System.DBNull.Value Then
          m_sBEORT00 = SqlString.Null
        Else
          m_sBEORT00 = CStr(oReturnTable.Rows(0).Item("BEORT00"))
        End If
        If oReturnTable.Rows(0).Item("NRDOC00") Is System.DBNull.Value Then
          m_sNRDOC00 = SqlString.Null
        Else
          m_sNRDOC00 = CStr(oReturnTable.Rows(0).Item("NRDOC00"))
        End If
        If oReturnTable.Rows(0).Item("NRSTA00") Is System.DBNull.Value Then
          m_sNRSTA00 = SqlString.Null
        Else
          m_sNRSTA00 = CStr(oReturnTable.Rows(0).Item("NRSTA00"))
        End If
        If oReturnTable.Rows(0).Item("BEGSF00") Is System.DBNull.Value Then
          m_sBEGSF00 = SqlString.Null
        Else
          m_sBEGSF00 = CStr(oReturnTable.Rows(0).Item("BEGSF00"))
        End If
        If oReturnTable.Rows(0).Item("BEUSR00") Is System.DBNull.Value Then
          m_sBEUSR00 = SqlString.Null
        Else
          m_sBEUSR00 = CStr(oReturnTable.Rows(0).Item("BEUSR00"))
        End If
        If oReturnTable.Rows(0).Item("BERES03") Is System.DBNull.Value Then
          m_sBERES03 = SqlString.Null
        Else
          m_sBERES03 = CStr(oReturnTable.Rows(0).Item("BERES03"))
        End If
        If oReturnTable.Rows(0).Item("aktiv") Is System.DBNull.Value Then
          m_bAktiv = SqlBoolean.Null
        Else
          m_bAktiv = CBool(oReturnTable.Rows(0).Item("aktiv"))
        End If
        If oReturnTable.Rows(0).Item("erstellt_am") Is System.DBNull.Value Then
          m_daErstellt_am = SqlDateTime.Null
        Else
          m_daErstellt_am = CDate(oReturnTable.Rows(0).Item("erstellt_am"))
        End If
        If oReturnTable.Rows(0).Item("mutiert_am") Is System.DBNull.Value Then
          m_daMutiert_am = SqlDateTime.Null
        Else
          m_daMutiert_am = CDate(oReturnTable.Rows(0).Item("mutiert_am"))
        End If
        If oReturnTable.Rows(0).Item("mutierer") Is System.DBNull.Value Then
          m_iMutierer = SqlInt32.Null
        Else
          m_iMutierer = CInt(oReturnTable.Rows(0).Item("mutierer"))
        End If
      End If

      ' The table holds plain .NET values, with DBNull for NULL, while the fields hold SqlTypes.
      ' The two are separate copies, and changing one does not change the other.
      Return oReturnTable


    Catch ex As Exception
      Throw New Exception("clsDokumentcoldindexwert::SelectOne::Error occured.", ex)

    Finally
      '//*** Only Close Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If

      '//*** Finally get rid of the SqlCommand object ***\\'
      cmdToExecute.Dispose()
      '//*** Finally get rid of the SqlDataAdapter object ***\\'
      adapter.Dispose()

    End Try
  End Function
#End Region


#Region "    SelectAll ()"
  ''' <summary>
  ''' Returns all rows as a table only. The fields of this object are not touched.
  ''' </summary>
  Public Overrides Function SelectAll() As DataTable
    Dim cmdToExecute As SqlClient.SqlCommand
    cmdToExecute = New SqlClient.SqlCommand
    Dim oReturnTable As DataTable
    oReturnTable = New DataTable("dokumentcoldindexwert")
    Dim adapter As New SqlClient.SqlDataAdapter(cmdToExecute)


    '//*** Stored Procedure to execute. ***\\'
    cmdToExecute.CommandText = "dbo.[pr_dokumentcoldindexwert_SelectAll]"
    cmdToExecute.CommandType = CommandType.StoredProcedure

    '//*** Use base class' connection object ***\\'
    cmdToExecute.Connection = m_scoMainConnection

    Try

      '//*** Add parameters ***\\'

      cmdToExecute.Parameters.Add(New SqlClient.SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

      '//*** Only Open Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Open()
      Else
        '//*** Only assign the ConnectionProvider's Transaction to Command if ***\\'
        '//*** the Connection is also assigned.                               ***\\'
        If m_cpMainConnectionProvider.bIsTransactionPending Then
          ' Same transaction rule as in Insert.
          cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
        End If
      End If

      '//*** Execute the command. ***\\'
      '//*** --> used DataAdapter.Fill()-Method to execute
      '//***Reason: to be able to CAST/CONVERT the returned SQL-Datatypes
      '//***into .NET/Framework Datatypes. I DON'T want to use the
      '//***SQL-Datatypes within the .NET Framework! THIS DEFINITELY CAUSES PROBLEMS!
      adapter.Fill(oReturnTable)

      '//*** Get Values for output and ReturnValue parameters ***\\'
      m_iErrorCode = cmdToExecute.Parameters("@iErrorCode").Value

      '//*** Check for SqlServer - ReturnValue ***\\'
      '//*** (Error Bubbling)                 ***\\'
      If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
        Throw New Exception("Stored Procedure 'pr_dokumentcoldindexwert_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
      End If


      ' This is reached only after the error-code check, so a table is never returned when the
      ' procedure reported a nonzero code.
      Return oReturnTable

    Catch ex As Exception
      Throw New Exception("clsDokumentcoldindexwert::SelectAll::Error occured.", ex)

    Finally
      '//*** Only Close Connection if Connection was created locally ***\\'
      '//*** (If Connection was provided we assume it is open and also managed from outside ***\\'
      '//*** of this DBInteraction class' scope of duties                                   ***\\'
      If m_bMainConnectionIsCreatedLocal Then
        m_scoMainConnection.Close()
      End If

      '//*** Finally get rid of the SqlCommand object ***\\'
      cmdToExecute.Dispose()
      '//*** Finally get rid of the SqlDataAdapter object ***\\'
      adapter.Dispose()

    End Try
  End Function
#End Region


#Region "  PROPERTIES"
#Region "    iColdindexwertnr"
  Public Property iColdindexwertnr() As SqlInt32
    Get
      Return m_iColdindexwertnr
    End Get
    Set(ByVal Value As SqlInt32)
      ' Null is refused because Update, Delete and SelectOne send this key as a non-nullable
      ' parameter. The field itself is Null on a new instance until it is set here, by Insert or
      ' by SelectOne.
      If (Value.IsNull) Then
        Throw New ArgumentOutOfRangeException("iColdindexwertnr", "iColdindexwertnr can't be NULL")
      End If
      m_iColdindexwertnr = Value
    End Set
  End Property
#End Region
#Region "    iIndextyp"
  ''' <summary>
  ''' This and the other properties accept Null, which is stored and then sent to the procedures as
  ''' NULL.
  ''' </summary>
  Public Property iIndextyp() As SqlInt32
    Get
      Return m_iIndextyp
    End Get
    Set(ByVal Value As SqlInt32)
      m_iIndextyp = Value
    End Set
  End Property
#End Region
#Region "    iMandantnr"
  Public Property iMandantnr() As SqlInt32
    Get
      Return m_iMandantnr
    End Get
    Set(ByVal Value As SqlInt32)
      m_iMandantnr = Value
    End Set
  End Property
#End Region
#Region "    sDokumentid"
  Public Property sDokumentid() As SqlString
    Get
      Return m_sDokumentid
    End Get
    Set(ByVal Value As SqlString)
      m_sDokumentid = Value
    End Set
  End Property
#End Region
#Region "    sNRPAR00"
  Public Property sNRPAR00() As SqlString
    Get
      Return m_sNRPAR00
    End Get
    Set(ByVal Value As SqlString)
      m_sNRPAR00 = Value
    End Set
  End Property
#End Region
#Region "    sBKPAR00"
  Public Property sBKPAR00() As SqlString
    Get
      Return m_sBKPAR00
    End Get
    Set(ByVal Value As SqlString)
      m_sBKPAR00 = Value
    End Set
  End Property
#End Region
#Region "    sNAVVG00"
  Public Property sNAVVG00() As SqlString
    Get
      Return m_sNAVVG00
    End Get
    Set(ByVal Value As SqlString)
      m_sNAVVG00 = Value
    End Set
  End Property
#End Region
#Region "    sBEBEZ00"
  Public Property sBEBEZ00() As SqlString
    Get
      Return m_sBEBEZ00
    End Get
    Set(ByVal Value As SqlString)
      m_sBEBEZ00 = Value
    End Set
  End Property
#End Region
#Region "    sDMSTA01"
  Public Property sDMSTA01() As SqlString
    Get
      Return m_sDMSTA01
    End Get
    Set(ByVal Value As SqlString)
      m_sDMSTA01 = Value
    End Set
  End Property
#End Region
#Region "    sBEDAT00"
  Public Property sBEDAT00() As SqlString
    Get
      Return m_sBEDAT00
    End Get
    Set(ByVal Value As SqlString)
      m_sBEDAT00 = Value
    End Set
  End Property
#End Region
#Region "    sBESTA00"
  Public Property sBESTA00() As SqlString
    Get
      Return m_sBESTA00
    End Get
    Set(ByVal Value As SqlString)
      m_sBESTA00 = Value
    End Set
  End Property
#End Region
#Region "    sBEORT00"
  Public Property sBEORT00() As SqlString
    Get
      Return m_sBEORT00
    End Get
    Set(ByVal Value As SqlString)
      m_sBEORT00 = Value
    End Set
  End Property
#End Region
#Region "    sNRDOC00"
  Public Property sNRDOC00() As SqlString
    Get
      Return m_sNRDOC00
    End Get
    Set(ByVal Value As SqlString)
      m_sNRDOC00 = Value
    End Set
  End Property
#End Region
#Region "    sNRSTA00"
  Public Property sNRSTA00() As SqlString
    Get
      Return m_sNRSTA00
    End Get
    Set(ByVal Value As SqlString)
      m_sNRSTA00 = Value
    End Set
  End Property
#End Region
#Region "    sBEGSF00"
  Public Property sBEGSF00() As SqlString
    Get
      Return m_sBEGSF00
    End Get
    Set(ByVal Value As SqlString)
      m_sBEGSF00 = Value
    End Set
  End Property
#End Region
#Region "    sBEUSR00"
  Public Property sBEUSR00() As SqlString
    Get
      Return m_sBEUSR00
    End Get
    Set(ByVal Value As SqlString)
      m_sBEUSR00 = Value
    End Set
  End Property
#End Region
#Region "    sBERES03"
  Public Property sBERES03() As SqlString
    Get
      Return m_sBERES03
    End Get
    Set(ByVal Value As SqlString)
      m_sBERES03 = Value
    End Set
  End Property
#End Region
#Region "    bAktiv"
  Public Property bAktiv() As SqlBoolean
    Get
      Return m_bAktiv
    End Get
    Set(ByVal Value As SqlBoolean)
      m_bAktiv = Value
    End Set
  End Property
#End Region
#Region "    daErstellt_am"
  ''' <summary>
  ''' The setter takes SqlDateTime, so a Date outside the SQL Server datetime range fails in the
  ''' caller's conversion, before any database call.
  ''' </summary>
  Public Property daErstellt_am() As SqlDateTime
    Get
      Return m_daErstellt_am
    End Get
    Set(ByVal Value As SqlDateTime)
      m_daErstellt_am = Value
    End Set
  End Property
#End Region
#Region "    daMutiert_am"
  Public Property daMutiert_am() As SqlDateTime
    Get
      Return m_daMutiert_am
    End Get
    Set(ByVal Value As SqlDateTime)
      m_daMutiert_am = Value
    End Set
  End Property
#End Region
#Region "    iMutierer"
  Public Property iMutierer() As SqlInt32
    Get
      Return m_iMutierer
    End Get
    Set(ByVal Value As SqlInt32)
      m_iMutierer = Value
    End Set
  End Property
#End Region
#End Region
End Class
End Namespace
