Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports EDKB08_GSF.clsGSF_Debug
Imports EDKB08_GSF.clsProjectSpecificCodeFragments

Namespace edokadb
    ''' <summary>
    ''' Records one entry of a repeated scan of a document, with batch number, status and client
    ''' details. Insert follows the same connection, transaction and error-code pattern as
    ''' clsKey_tabelle.
    ''' </summary>
    Public Class clsMehrfachscann
        Inherits clsDBInteractionBase

        Private m_bAktiv As System.Data.SqlTypes.SqlBoolean
        Private m_daStatusdatum As System.Data.SqlTypes.SqlDateTime
        Private m_daMutiert_am As System.Data.SqlTypes.SqlDateTime
        Private m_daErstellt_am As System.Data.SqlTypes.SqlDateTime
        Private m_daMutationsdatum As System.Data.SqlTypes.SqlDateTime
        Private m_iMutierer As System.Data.SqlTypes.SqlInt32
        Private m_iNreintrag As System.Data.SqlTypes.SqlInt32
        Private m_iStatus As System.Data.SqlTypes.SqlInt32
        Private m_iMandantnr As System.Data.SqlTypes.SqlInt32
        Private m_sDokumentid As System.Data.SqlTypes.SqlString
        Private m_sStapelnr As System.Data.SqlTypes.SqlString
        Private m_sColddokumentid As System.Data.SqlTypes.SqlString

        ''' <summary>
        ''' Assigns nothing, so all twelve fields start out Null and keep that state until their
        ''' properties are set.
        ''' </summary>
        Public Sub New()
            Return
        End Sub

#Region "General"
#Region "Insert"
        ''' <summary>
        ''' Inserts the member fields as a new row. nreintrag, mutationsdatum, stapelnr, status and
        ''' statusdatum are mandatory, and their setters reject Null; the others may be NULL. A
        ''' mandatory field never assigned still holds Null and is passed as such.
        ''' </summary>
        Public Overrides Function Insert() As Boolean

            ' A new command is built on every call and disposed in the Finally block, so nothing
            ' carries over between inserts except the member fields and m_iErrorCode.
            Dim scmMainCommand As New SqlCommand
            scmMainCommand.CommandText = "dbo.[pv_mehrfachscann_Insert_EDKB02]"
            scmMainCommand.CommandType = CommandType.StoredProcedure
            scmMainCommand.Connection = m_scoMainConnection
            Try
                ' The constructor arguments are name, type, size, direction, isNullable,
                ' precision, scale, source column, row version and value. The isNullable flag is
                ' only metadata and rejects nothing; the property setters are what keep Null out
                ' of the mandatory fields.
                scmMainCommand.Parameters.Add(New SqlParameter("@inreintrag", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iNreintrag))
                ' Precision 23 and scale 3 are the digit counts of a SQL datetime, which holds
                ' times to about three milliseconds.
                scmMainCommand.Parameters.Add(New SqlParameter("@damutationsdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, m_daMutationsdatum))
                scmMainCommand.Parameters.Add(New SqlParameter("@scolddokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sColddokumentid))
                ' The batch number is capped at 20 characters and the document id at 22; longer
                ' values are cut when sent.
                scmMainCommand.Parameters.Add(New SqlParameter("@sstapelnr", SqlDbType.VarChar, 20, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sStapelnr))
                scmMainCommand.Parameters.Add(New SqlParameter("@istatus", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iStatus))
                scmMainCommand.Parameters.Add(New SqlParameter("@dastatusdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, False, 23, 3, "", DataRowVersion.Proposed, m_daStatusdatum))
                ' From here down to @sdokumentid every parameter is nullable, matching the setters
                ' of these fields, which accept Null without a check.
                scmMainCommand.Parameters.Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMandantnr))
                scmMainCommand.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
                scmMainCommand.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellt_am))
                scmMainCommand.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiert_am))
                scmMainCommand.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
                scmMainCommand.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
                ' The value given here is not sent, because the direction is Output; the
                ' procedure's own code is read back after execution.
                scmMainCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

                ' Opens a locally created connection. Otherwise the command joins the provider's
                ' pending transaction so that it can run on the shared connection.
                If m_bMainConnectionIsCreatedLocal = True Then
                    m_scoMainConnection.Open()
                ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                    scmMainCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
                End If

                ' The affected row count is discarded; success is judged only by the @iErrorCode
                ' output.
                scmMainCommand.ExecuteNonQuery()
                ' This overwrites m_iErrorCode, so after a call it holds the code of the most
                ' recent insert, whether it succeeded or failed.
                m_iErrorCode = scmMainCommand.Parameters("@iErrorCode").Value
                ' A nonzero code means the procedure rejected the insert. The Catch below wraps
                ' this exception, so the code appears in InnerException.
                If (m_iErrorCode.Equals(New SqlInt32(0)) = False) Then
                    Throw New Exception("Stored Procedure 'pv_mehrfachscann_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
                End If

                ' This is the only return. Every failure throws instead, so callers never see
                ' False and must catch exceptions.
                Return True
            Catch ex As Exception
                ' Any failure is rewrapped under one message, including a failed Open, a
                ' SqlException from the procedure and the nonzero-code exception, with the cause
                ' kept in InnerException.
                Throw New Exception("clsMehrfachscann::Insert::Error occured.", ex)
            Finally
                ' Only a locally created connection is closed; a shared one stays open for the
                ' provider's transaction.
                If (m_bMainConnectionIsCreatedLocal = True) Then
                    m_scoMainConnection.Close()
                End If
                ' The command is disposed after the connection is closed, so it can be released
                ' even when Open or ExecuteNonQuery failed.
                scmMainCommand.Dispose()
            End Try
        End Function
#End Region
#Region "Properties"
		''' <summary>
		''' Returns Null until a value has been set, because the field starts at its SqlTypes
		''' default.
		''' </summary>
		Public Property iNreintrag() As System.Data.SqlTypes.SqlInt32
			Get
				Return m_iNreintrag
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
				' Null is refused to match the non-nullable @inreintrag parameter.
				If (Value.IsNull) Then
					Throw New ArgumentOutOfRangeException("iNreintrag", "iNreintrag can't be NULL")
				Else
					m_iNreintrag = Value
				End If
			End Set
		End Property
		Public Property daMutationsdatum() As System.Data.SqlTypes.SqlDateTime
			Get
				Return m_daMutationsdatum
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
				' A rejected Null leaves the field unchanged, so the previous value, or the
				' initial Null, is still what Insert would send.
				If (Value.IsNull) Then
					Throw New ArgumentOutOfRangeException("daMutationsdatum", "daMutationsdatum can't be NULL")
				Else
					m_daMutationsdatum = Value
				End If
			End Set
		End Property
		Public Property sColddokumentid() As System.Data.SqlTypes.SqlString
			Get
				Return m_sColddokumentid
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlString)
				' Optional; Null is passed through as NULL.
				m_sColddokumentid = Value
			End Set
		End Property
		''' <summary>
		''' Holds the batch number. The field keeps the full string, while Insert sends at most 20
		''' characters, so the getter can return more than was stored.
		''' </summary>
		Public Property sStapelnr() As System.Data.SqlTypes.SqlString
			Get
				Return m_sStapelnr
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlString)
				' An empty string is not Null and passes this check; only SqlString.Null is
				' refused.
				If (Value.IsNull) Then
					Throw New ArgumentOutOfRangeException("sStapelnr", "sStapelnr can't be NULL")
				Else
					m_sStapelnr = Value
				End If
			End Set
		End Property
		''' <summary>
		''' Holds the status code, which is mandatory; no range is enforced here, so any non-Null
		''' integer is accepted.
		''' </summary>
		Public Property iStatus() As System.Data.SqlTypes.SqlInt32
			Get
				Return m_iStatus
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
				If (Value.IsNull) Then
					Throw New ArgumentOutOfRangeException("iStatus", "iStatus can't be NULL")
				Else
					m_iStatus = Value
				End If
			End Set
		End Property
		''' <summary>
		''' Holds the status date, which is required as well; unlike the optional date fields below
		''' it cannot be cleared back to Null once set.
		''' </summary>
		Public Property daStatusdatum() As System.Data.SqlTypes.SqlDateTime
			Get
				Return m_daStatusdatum
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
				If (Value.IsNull) Then
					Throw New ArgumentOutOfRangeException("daStatusdatum", "daStatusdatum can't be NULL")
				Else
					m_daStatusdatum = Value
				End If
			End Set
		End Property
		''' <summary>
		''' Holds the client number and is optional; Null and any integer are stored as given.
		''' </summary>
		Public Property iMandantnr() As System.Data.SqlTypes.SqlInt32
			Get
				Return m_iMandantnr
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
				m_iMandantnr = Value
			End Set
		End Property
		''' <summary>
		''' Holds the active flag and is optional; SqlBoolean.Null is sent as a NULL bit rather than
		''' as false.
		''' </summary>
		Public Property bAktiv() As System.Data.SqlTypes.SqlBoolean
			Get
				Return m_bAktiv
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlBoolean)
				m_bAktiv = Value
			End Set
		End Property
		''' <summary>
		''' Holds the creation date and is optional. Nothing here fills it in, so it stays Null
		''' unless the caller assigns it.
		''' </summary>
		Public Property daErstellt_am() As System.Data.SqlTypes.SqlDateTime
			Get
				Return m_daErstellt_am
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
				m_daErstellt_am = Value
			End Set
		End Property
		''' <summary>
		''' Holds the modification date and is optional, with the same behaviour as daErstellt_am.
		''' </summary>
		Public Property daMutiert_am() As System.Data.SqlTypes.SqlDateTime
			Get
				Return m_daMutiert_am
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlDateTime)
				m_daMutiert_am = Value
			End Set
		End Property
		''' <summary>
		''' Holds the user number of the person making the change and is optional; it is stored as
		''' given.
		''' </summary>
		Public Property iMutierer() As System.Data.SqlTypes.SqlInt32
			Get
				Return m_iMutierer
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlInt32)
				m_iMutierer = Value
			End Set
		End Property
		''' <summary>
		''' Holds the document id. Its setter has no checks, so Null and strings of any length are
		''' stored as given, and only the first 22 characters reach the database.
		''' </summary>
		Public Property sDokumentid() As System.Data.SqlTypes.SqlString
			Get
				Return m_sDokumentid
			End Get
			Set(ByVal Value As System.Data.SqlTypes.SqlString)
				m_sDokumentid = Value
			End Set
		End Property
#End Region
#End Region


    End Class
End Namespace
