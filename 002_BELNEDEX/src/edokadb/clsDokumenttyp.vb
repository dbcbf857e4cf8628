' Holds one row of the data served by the pr_dokumenttyp_* stored procedures as typed fields, and
' moves it between this object and SQL Server through five calls: insert, update, delete, select
' one and select all. Each call builds a SqlCommand on the inherited main connection, binds fields
' as parameters, runs it, then reads the @iErrorCode output and throws when that is not 0. The
' connection is opened and closed here only when the base marks it as created locally. Otherwise
' the connection provider owns it, and the command joins the provider's pending transaction.
' SelectOne needs iDokumenttypnr set first and copies the first returned row back into the fields.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
	''' <summary>
	''' Three places agree column by column: the nullable flag of each parameter, the DBNull test in
	''' SelectOne, and the Null check in the setter. The 19 columns passed with a False flag are
	''' exactly those SelectOne casts without a DBNull test and whose setters reject Null. Changing
	''' a column's nullability means changing all three together. If only one changes, either
	''' SelectOne throws on a NULL value or a Null reaches a parameter the procedure treats as
	''' required.
	''' </summary>
	Public Class clsDokumenttyp
		Inherits clsDBInteractionBase

#Region " member vars "
		''' <summary>
		''' Bit columns. SqlBoolean rather than Boolean lets a field hold SQL NULL, which SelectOne
		''' assigns for the nullable columns and which the procedures then receive as a NULL
		''' parameter value.
		''' </summary>
		Private	m_bNurnative As SqlBoolean
		Private	m_bFunktionen_zuweisen As SqlBoolean
		Private	m_bEmail_versand As SqlBoolean
		Private	m_bVertrauliches_dokument As SqlBoolean
		Private	m_bUnterschrift_links As SqlBoolean
		Private	m_bUnterschrift_rechts As SqlBoolean
		Private	m_bDokument_wird_erstellt As SqlBoolean
		Private	m_bHostdokument As SqlBoolean
		Private	m_bAmsdokument As SqlBoolean
		Private	m_bAktiv As SqlBoolean
		Private	m_bCold_ersetzen As SqlBoolean
		Private	m_bDokument_wird_retourniert As SqlBoolean
		Private	m_bZu_retournieren As SqlBoolean
		Private	m_bZu_vercolden As SqlBoolean
		Private	m_bEingang_ersetzt_ausgang As SqlBoolean
		Private	m_bWird_importiert As SqlBoolean
		Private	m_bPartnersaldierung_statusalt As SqlBoolean
		Private	m_bWird_nicht_geloescht As SqlBoolean
		Private	m_bVertrag As SqlBoolean
		Private	m_bBedingtretournierbar As SqlBoolean
		''' <summary>
		''' Both SqlDateTime columns are nullable. SelectOne maps a NULL to SqlDateTime.Null, and
		''' their properties accept Null without a check.
		''' </summary>
		Private	m_daMutiert_am As SqlDateTime
		Private	m_daErstellt_am As SqlDateTime
		''' <summary>
		''' Integer columns, including m_iDokumenttypnr, the key that SelectOne and Delete send as
		''' their only input besides the error code.
		''' </summary>
		Private	m_iDoktypbedingteretournierung As SqlInt32
		Private	m_iCold_folder As SqlInt32
		Private	m_iTagebisvernichtungbedingteretournierung As SqlInt32
		Private	m_iProzessnr As SqlInt32
		Private	m_iProzessnr1 As SqlInt32
		Private	m_iDokumentstatus_barcode As SqlInt32
		Private	m_iObjektbezeichnungnr As SqlInt32
		Private	m_iOwner As SqlInt32
		Private	m_iPhysisches_archiv As SqlInt32
		Private	m_iDokumentstatus As SqlInt32
		Private	m_iAufbewahrungsfrist_physisch As SqlInt32
		Private	m_iAufbewahrungsfrist_elektronisch As SqlInt32
		Private	m_iMutierer As SqlInt32
		Private	m_iMandantnr As SqlInt32
		Private	m_iMonate_bis_zur_archivierung As SqlInt32
		Private	m_iAnzahl_tage As SqlInt32
		Private	m_iDokumenttypnr As SqlInt32
		Private	m_iTage_mutation As SqlInt32
		Private	m_iDbearbeitungszeit As SqlInt32
		Private	m_iOffice_vorlagenr As SqlInt32
		Private	m_iDokumentart_host As SqlInt32
		Private	m_iDokumentart_coldeingang As SqlInt32
		Private	m_iDokumentart_nativ As SqlInt32
		Private	m_iDokumentart_weitere As SqlInt32
		Private	m_iDokumentart_neuerstellung As SqlInt32
		Private	m_iDokumentart_kundendossier As SqlInt32
		Private	m_iDokumentart_retournierung As SqlInt32
		Private	m_iDokumentart_coldausgang As SqlInt32
		''' <summary>
		''' Text columns, all nullable. The procedures receive them as VarChar parameters sized 50
		''' for the host type and 255 for the other two.
		''' </summary>
		Private	m_sHostdokumenttyp As SqlString
		Private	m_sBezeichnung As SqlString
		Private	m_sBeschreibung As SqlString
#End Region
		''' <summary>
		''' Nothing here assigns the fields, so each one keeps its type's initial value until a
		''' property setter or SelectOne changes it. The connection fields used by every method come
		''' from the base class.
		''' </summary>
		Public Sub New()
			MyBase.New()
		End Sub

#Region " Methods "
		Public Overrides Function Insert() As Boolean
			' The command is created before the Try so the Finally block can dispose it on every
			' path, including a failure while adding parameters.
			Dim cmdToExecute As SqlCommand = New SqlCommand

			' CommandType.StoredProcedure below makes SqlClient call this name and bind the
			' parameters by name. The order of the Add calls therefore does not matter, but each
			' name must match one the procedure declares.
			cmdToExecute.CommandText = "dbo.[pr_dokumenttyp_Insert]"

			cmdToExecute.CommandType = CommandType.StoredProcedure

			' The connection comes from the base class, and whether it is already open depends on
			' who created it; the branch before execution handles both cases.
			cmdToExecute.Connection = Me.m_scoMainConnection

			Try
				' Parameters
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokumenttypnr))
				' VarChar parameters with an explicit size cut longer input. For example, a
				' 300-character sBezeichnung is sent as its first 255 characters without any
				' error.
				cmdToExecute.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBezeichnung))
				cmdToExecute.Parameters.Add(New SqlParameter("@sbeschreibung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBeschreibung))
				' The arguments after the type are size, direction, nullable flag, precision,
				' scale, source column, row version and value. Source column and row version
				' matter only for data adapter updates. The nullable flag does not stop a Null
				' value from being sent, so the property setters are the only guard against Null
				' on required columns.
				cmdToExecute.Parameters.Add(New SqlParameter("@bzu_vercolden", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bZu_vercolden))
				cmdToExecute.Parameters.Add(New SqlParameter("@bzu_retournieren", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bZu_retournieren))
				cmdToExecute.Parameters.Add(New SqlParameter("@beingang_ersetzt_ausgang", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bEingang_ersetzt_ausgang))
				cmdToExecute.Parameters.Add(New SqlParameter("@bwird_importiert", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bWird_importiert))
				cmdToExecute.Parameters.Add(New SqlParameter("@ianzahl_tage", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iAnzahl_tage))
				cmdToExecute.Parameters.Add(New SqlParameter("@idbearbeitungszeit", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDbearbeitungszeit))
				cmdToExecute.Parameters.Add(New SqlParameter("@itage_mutation", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iTage_mutation))
				cmdToExecute.Parameters.Add(New SqlParameter("@bpartnersaldierung_statusalt", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bPartnersaldierung_statusalt))
				cmdToExecute.Parameters.Add(New SqlParameter("@bwird_nicht_geloescht", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bWird_nicht_geloescht))
				cmdToExecute.Parameters.Add(New SqlParameter("@bvertrauliches_dokument", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bVertrauliches_dokument))
				cmdToExecute.Parameters.Add(New SqlParameter("@bunterschrift_links", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bUnterschrift_links))
				cmdToExecute.Parameters.Add(New SqlParameter("@bunterschrift_rechts", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bUnterschrift_rechts))
				cmdToExecute.Parameters.Add(New SqlParameter("@imonate_bis_zur_archivierung", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iMonate_bis_zur_archivierung))
				cmdToExecute.Parameters.Add(New SqlParameter("@iaufbewahrungsfrist_elektronisch", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iAufbewahrungsfrist_elektronisch))
				cmdToExecute.Parameters.Add(New SqlParameter("@iaufbewahrungsfrist_physisch", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iAufbewahrungsfrist_physisch))
				' From @imandantnr on, the parameters accept Null, except
				' @idokumentart_coldausgang, @idokumentart_coldeingang and @bamsdokument. A Null
				' field here is sent to the procedure as SQL NULL.
				cmdToExecute.Parameters.Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMandantnr))
				cmdToExecute.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
				' The DateTime parameters carry precision 23 and scale 3, the shape of SQL
				' Server's datetime type. The SqlDateTime field is passed unchanged, Null
				' included.
				cmdToExecute.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellt_am))
				cmdToExecute.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiert_am))
				cmdToExecute.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
				cmdToExecute.Parameters.Add(New SqlParameter("@ioffice_vorlagenr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iOffice_vorlagenr))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_kundendossier", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_kundendossier))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_neuerstellung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_neuerstellung))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_retournierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_retournierung))
				' These two integer parameters are not nullable even though the ones around them
				' are. Their properties reject Null to match, and SelectOne casts them without a
				' DBNull test.
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_coldausgang", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_coldausgang))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_coldeingang", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_coldeingang))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_host", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_host))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_weitere", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_weitere))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_nativ", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_nativ))
				cmdToExecute.Parameters.Add(New SqlParameter("@iprozessnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iProzessnr))
				cmdToExecute.Parameters.Add(New SqlParameter("@iprozessnr1", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iProzessnr1))
				' @bamsdokument is required while the neighbouring host parameters are nullable,
				' so bAmsdokument is one of the guarded properties.
				cmdToExecute.Parameters.Add(New SqlParameter("@bamsdokument", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bAmsdokument))
				cmdToExecute.Parameters.Add(New SqlParameter("@bhostdokument", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bHostdokument))
				cmdToExecute.Parameters.Add(New SqlParameter("@shostdokumenttyp", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sHostdokumenttyp))
				cmdToExecute.Parameters.Add(New SqlParameter("@icold_folder", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iCold_folder))
				cmdToExecute.Parameters.Add(New SqlParameter("@iphysisches_archiv", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iPhysisches_archiv))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentstatus", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentstatus))
				cmdToExecute.Parameters.Add(New SqlParameter("@bDokument_wird_erstellt", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_wird_erstellt))
				cmdToExecute.Parameters.Add(New SqlParameter("@bDokument_wird_retourniert", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_wird_retourniert))
				cmdToExecute.Parameters.Add(New SqlParameter("@bcold_ersetzen", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bCold_ersetzen))
				cmdToExecute.Parameters.Add(New SqlParameter("@bemail_versand", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bEmail_versand))
				cmdToExecute.Parameters.Add(New SqlParameter("@bfunktionen_zuweisen", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFunktionen_zuweisen))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentstatus_barcode", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentstatus_barcode))
				cmdToExecute.Parameters.Add(New SqlParameter("@bnurnative", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bNurnative))
				cmdToExecute.Parameters.Add(New SqlParameter("@iOwner", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iOwner))
				cmdToExecute.Parameters.Add(New SqlParameter("@bvertrag", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bVertrag))
				cmdToExecute.Parameters.Add(New SqlParameter("@iobjektbezeichnungnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iObjektbezeichnungnr))
				cmdToExecute.Parameters.Add(New SqlParameter("@bbedingtretournierbar", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBedingtretournierbar))
				cmdToExecute.Parameters.Add(New SqlParameter("@idoktypbedingteretournierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDoktypbedingteretournierung))
				cmdToExecute.Parameters.Add(New SqlParameter("@itagebisvernichtungbedingteretournierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iTagebisvernichtungbedingteretournierung))

				' The procedure fills @iErrorCode; its value is read only after execution. The
				' field passed here merely gives the parameter a SqlInt32 value.
				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
				' A locally created connection is opened here and closed in Finally. A provider's
				' connection is used as the provider holds it. When the provider has a transaction
				' pending, the command must be attached to it, because SqlClient refuses to run a
				' command that lacks the transaction on a connection that has one. When neither
				' branch applies, the provider's connection must already be open, since
				' ExecuteNonQuery does not open it.
				If m_bMainConnectionIsCreatedLocal Then
					' if connection is not provided from outside we have to open it here
					Me.m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending Then
					' if a transaction is pending we have to enlist the command in that transaction
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If

				' The affected-row count this returns is discarded. Only the error code decides
				' success, so a procedure that changes no row but reports 0 still yields True.
				cmdToExecute.ExecuteNonQuery()

				' get output parameter values
				m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
				' Equals compares against a non-null 0, so both a non-zero code and a NULL code
				' throw here; a NULL code appears when the procedure never assigns the output. The
				' CType above works because SqlClient returns the output as SqlInt32 when the
				' parameter was created with a SqlInt32 value.
				If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
					Throw New Exception("Stored Procedure 'pr_dokumenttyp_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
				End If

				' Reached only after a zero error code; the function has no path that yields
				' False.
				Insert = True

			Catch ex As Exception
				' Every failure is rewrapped, including the error-code exception just thrown, so
				' callers find the procedure's message or the SqlException in InnerException.
				Throw New Exception("clsDokumenttyp::Insert::Error occured.", ex)

			Finally
				' Only a connection this object opened is closed here. A provider's connection
				' stays open for the provider's further commands and its transaction.
				If Me.m_bMainConnectionIsCreatedLocal Then
					Me.m_scoMainConnection.Close()
				End If
				' Disposing the command does not touch the connection; closing that connection is
				' decided only by the check above.
				cmdToExecute.Dispose()

			End Try
		End Function

		''' <summary>
		''' Sends the same parameter set as Insert to pr_dokumenttyp_Update. All fields go out, not
		''' only changed ones. An instance that was neither filled by SelectOne nor fully assigned
		''' therefore sends initial field values for every column it never touched.
		''' </summary>
		Public Overrides Function Update() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand

			' Different procedure from Insert, same calling pattern. Changing the shared steps in
			' one method without the others makes the five methods handle connections or error
			' codes differently.
			cmdToExecute.CommandText = "dbo.[pr_dokumenttyp_Update]"

			cmdToExecute.CommandType = CommandType.StoredProcedure

			cmdToExecute.Connection = Me.m_scoMainConnection

			Try
				' Parameters
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokumenttypnr))
				' This list must stay in step with Insert's and with the procedure. A field added
				' to the class needs a parameter here and in Insert, a mapping in SelectOne and,
				' if required, a Null check in its setter.
				cmdToExecute.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBezeichnung))
				cmdToExecute.Parameters.Add(New SqlParameter("@sbeschreibung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBeschreibung))
				cmdToExecute.Parameters.Add(New SqlParameter("@bzu_vercolden", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bZu_vercolden))
				cmdToExecute.Parameters.Add(New SqlParameter("@bzu_retournieren", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bZu_retournieren))
				cmdToExecute.Parameters.Add(New SqlParameter("@beingang_ersetzt_ausgang", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bEingang_ersetzt_ausgang))
				cmdToExecute.Parameters.Add(New SqlParameter("@bwird_importiert", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bWird_importiert))
				cmdToExecute.Parameters.Add(New SqlParameter("@ianzahl_tage", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iAnzahl_tage))
				cmdToExecute.Parameters.Add(New SqlParameter("@idbearbeitungszeit", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDbearbeitungszeit))
				cmdToExecute.Parameters.Add(New SqlParameter("@itage_mutation", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iTage_mutation))
				cmdToExecute.Parameters.Add(New SqlParameter("@bpartnersaldierung_statusalt", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bPartnersaldierung_statusalt))
				cmdToExecute.Parameters.Add(New SqlParameter("@bwird_nicht_geloescht", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bWird_nicht_geloescht))
				cmdToExecute.Parameters.Add(New SqlParameter("@bvertrauliches_dokument", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bVertrauliches_dokument))
				cmdToExecute.Parameters.Add(New SqlParameter("@bunterschrift_links", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bUnterschrift_links))
				cmdToExecute.Parameters.Add(New SqlParameter("@bunterschrift_rechts", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bUnterschrift_rechts))
				cmdToExecute.Parameters.Add(New SqlParameter("@imonate_bis_zur_archivierung", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iMonate_bis_zur_archivierung))
				cmdToExecute.Parameters.Add(New SqlParameter("@iaufbewahrungsfrist_elektronisch", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iAufbewahrungsfrist_elektronisch))
				cmdToExecute.Parameters.Add(New SqlParameter("@iaufbewahrungsfrist_physisch", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iAufbewahrungsfrist_physisch))
				cmdToExecute.Parameters.Add(New SqlParameter("@imandantnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMandantnr))
				cmdToExecute.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
				cmdToExecute.Parameters.Add(New SqlParameter("@daerstellt_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellt_am))
				cmdToExecute.Parameters.Add(New SqlParameter("@damutiert_am", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiert_am))
				cmdToExecute.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
				cmdToExecute.Parameters.Add(New SqlParameter("@ioffice_vorlagenr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iOffice_vorlagenr))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_kundendossier", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_kundendossier))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_neuerstellung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_neuerstellung))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_retournierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_retournierung))
				' The same two required integer parameters as in Insert. A Null here reaches the
				' procedure only if the field was never assigned through its guarded property.
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_coldausgang", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_coldausgang))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_coldeingang", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_coldeingang))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_host", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_host))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_weitere", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_weitere))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentart_nativ", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentart_nativ))
				cmdToExecute.Parameters.Add(New SqlParameter("@iprozessnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iProzessnr))
				cmdToExecute.Parameters.Add(New SqlParameter("@iprozessnr1", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iProzessnr1))
				cmdToExecute.Parameters.Add(New SqlParameter("@bamsdokument", SqlDbType.Bit, 1, ParameterDirection.Input, False, 1, 0, "", DataRowVersion.Proposed, m_bAmsdokument))
				cmdToExecute.Parameters.Add(New SqlParameter("@bhostdokument", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bHostdokument))
				cmdToExecute.Parameters.Add(New SqlParameter("@shostdokumenttyp", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sHostdokumenttyp))
				cmdToExecute.Parameters.Add(New SqlParameter("@icold_folder", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iCold_folder))
				cmdToExecute.Parameters.Add(New SqlParameter("@iphysisches_archiv", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iPhysisches_archiv))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentstatus", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentstatus))
				cmdToExecute.Parameters.Add(New SqlParameter("@bDokument_wird_erstellt", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_wird_erstellt))
				cmdToExecute.Parameters.Add(New SqlParameter("@bDokument_wird_retourniert", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bDokument_wird_retourniert))
				cmdToExecute.Parameters.Add(New SqlParameter("@bcold_ersetzen", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bCold_ersetzen))
				cmdToExecute.Parameters.Add(New SqlParameter("@bemail_versand", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bEmail_versand))
				cmdToExecute.Parameters.Add(New SqlParameter("@bfunktionen_zuweisen", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFunktionen_zuweisen))
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumentstatus_barcode", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumentstatus_barcode))
				cmdToExecute.Parameters.Add(New SqlParameter("@bnurnative", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bNurnative))
				cmdToExecute.Parameters.Add(New SqlParameter("@iOwner", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iOwner))
				cmdToExecute.Parameters.Add(New SqlParameter("@bvertrag", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bVertrag))
				cmdToExecute.Parameters.Add(New SqlParameter("@iobjektbezeichnungnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iObjektbezeichnungnr))
				cmdToExecute.Parameters.Add(New SqlParameter("@bbedingtretournierbar", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBedingtretournierbar))
				cmdToExecute.Parameters.Add(New SqlParameter("@idoktypbedingteretournierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDoktypbedingteretournierung))
				cmdToExecute.Parameters.Add(New SqlParameter("@itagebisvernichtungbedingteretournierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iTagebisvernichtungbedingteretournierung))

				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
				' Same connection and transaction handling as Insert. Without the transaction
				' assignment, an Update made inside the provider's transaction would fail before
				' reaching the server.
				If m_bMainConnectionIsCreatedLocal Then
					' if connection is not provided from outside we have to open it here
					Me.m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending Then
					' if a transaction is pending we have to enlist the command in that transaction
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If

				cmdToExecute.ExecuteNonQuery()

				' get output parameter values
				m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
				' A non-zero or NULL code throws even though ExecuteNonQuery succeeded, so the
				' update counts as failed from the caller's view.
				If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
					Throw New Exception("Stored Procedure 'pr_dokumenttyp_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
				End If

				Update = True

			Catch ex As Exception
				' Callers distinguish Update failures from Insert failures only by this outer
				' message; the cause is in InnerException.
				Throw New Exception("clsDokumenttyp::Update::Error occured.", ex)

			Finally
				If Me.m_bMainConnectionIsCreatedLocal Then
					Me.m_scoMainConnection.Close()
				End If
				cmdToExecute.Dispose()

			End Try
		End Function

		''' <summary>
		''' Deletes by key only. m_iDokumenttypnr is the sole input, so it must hold the target
		''' row's key. The other fields are neither sent nor cleared, and the instance keeps
		''' describing the row after it is gone.
		''' </summary>
		Public Overrides Function Delete() As Boolean
			Dim cmdToExecute As SqlCommand = New SqlCommand


			' The same open, enlist and close pattern as Insert applies, so a Delete can run
			' inside the provider's transaction together with other writes.
			cmdToExecute.CommandText = "dbo.[pr_dokumenttyp_Delete]"

			cmdToExecute.CommandType = CommandType.StoredProcedure

			cmdToExecute.Connection = Me.m_scoMainConnection

			Try
				' Parameters
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokumenttypnr))

				' Only the error code comes back; how many rows the procedure removed is not
				' reported to the caller.
				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
				If m_bMainConnectionIsCreatedLocal Then
					' if connection is not provided from outside we have to open it here
					Me.m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending Then
					' if a transaction is pending we have to enlist the command in that transaction
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If

				cmdToExecute.ExecuteNonQuery()

				' get output parameter values
				m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
				' A non-zero or NULL code throws even if the procedure deleted nothing, for
				' example when the key was not found and the procedure reports that through the
				' code.
				If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
					Throw New Exception("Stored Procedure 'pr_dokumenttyp_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
				End If

				Delete = True

			Catch ex As Exception
				Throw New Exception("clsDokumenttyp::Delete::Error occured.", ex)

			Finally
				If Me.m_bMainConnectionIsCreatedLocal Then
					Me.m_scoMainConnection.Close()
				End If
				cmdToExecute.Dispose()

			End Try
		End Function

		''' <summary>
		''' Reads the row for m_iDokumenttypnr, copies its first row into the fields and also
		''' returns the whole table. With no matching row the table is empty and the fields keep
		''' their previous values. No exception is raised in that case unless the procedure sets a
		''' non-zero code, so callers must check Rows.Count to tell a miss from a hit.
		''' </summary>
		Public Overrides Function SelectOne() As DataTable
			Dim cmdToExecute As SqlCommand = New SqlCommand
			' The columns come from the procedure's result set, not from this class. Every name
			' read below must exist in it, or the lookup throws and the error is wrapped by the
			' Catch.
			Dim dtReturn As DataTable = New DataTable("dokumenttyp")
			' The adapter keeps a reference to this command, so the text, type, connection and
			' parameters set afterwards still apply when Fill runs.
			Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)		' DataAdapter für die Befehls- und Connectionobjekte


			cmdToExecute.CommandText = "dbo.[pr_dokumenttyp_SelectOne]"

			cmdToExecute.CommandType = CommandType.StoredProcedure

			cmdToExecute.Connection = Me.m_scoMainConnection

			Try
				' Parameters
				cmdToExecute.Parameters.Add(New SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, False, 10, 0, "", DataRowVersion.Proposed, m_iDokumenttypnr))

				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
				' Fill would open and close a closed connection itself, but a local connection is
				' opened here first, so it stays open until Finally. A provider's connection is
				' used as is and joins its pending transaction as in Insert.
				If m_bMainConnectionIsCreatedLocal Then
					' if connection is not provided from outside we have to open it here
					Me.m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending Then
					' if a transaction is pending we have to enlist the command in that transaction
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If


				' Daten holen
				adapter.Fill(dtReturn)

				' get output parameter values
				m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
				' Output parameter values arrive only after the result set has been consumed. Fill
				' reads it completely, so the error code is already valid at this point.
				If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
					Throw New Exception("Stored Procedure 'pr_dokumenttyp_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
				End If

				' Zero rows leave all fields untouched. With several rows only the first is
				' mapped, although the returned table still contains all of them.
				If dtReturn.Rows.Count > 0 Then
					' The key is overwritten with the value read. Like the other required columns
					' it is cast without a DBNull test, so a NULL there raises
					' InvalidCastException, which the Catch wraps.
					m_iDokumenttypnr = CType(dtReturn.Rows(0)("dokumenttypnr"), Integer)
					' A nullable column is tested against DBNull.Value first and mapped to the Sql
					' type's Null. A non-null value is cast to the CLR type and converted
					' implicitly to the field's Sql type.
					If dtReturn.Rows(0)("bezeichnung") Is DBNull.Value Then
						m_sBezeichnung = SqlString.Null
					Else
						m_sBezeichnung = CType(dtReturn.Rows(0)("bezeichnung"), String)
					End If
					If dtReturn.Rows(0)("beschreibung") Is DBNull.Value Then
						m_sBeschreibung = SqlString.Null
					Else
						m_sBeschreibung = CType(dtReturn.Rows(0)("beschreibung"), String)
					End If

					' From here to aufbewahrungsfrist_physisch every column is required and cast
					' directly, matching the parameters marked not nullable and the guarded
					' setters.
					m_bZu_vercolden = CType(dtReturn.Rows(0)("zu_vercolden"), Boolean)
					m_bZu_retournieren = CType(dtReturn.Rows(0)("zu_retournieren"), Boolean)
					m_bEingang_ersetzt_ausgang = CType(dtReturn.Rows(0)("eingang_ersetzt_ausgang"), Boolean)
					m_bWird_importiert = CType(dtReturn.Rows(0)("wird_importiert"), Boolean)
					m_iAnzahl_tage = CType(dtReturn.Rows(0)("anzahl_tage"), Integer)
					m_iDbearbeitungszeit = CType(dtReturn.Rows(0)("dbearbeitungszeit"), Integer)
					m_iTage_mutation = CType(dtReturn.Rows(0)("tage_mutation"), Integer)
					m_bPartnersaldierung_statusalt = CType(dtReturn.Rows(0)("partnersaldierung_statusalt"), Boolean)
					m_bWird_nicht_geloescht = CType(dtReturn.Rows(0)("wird_nicht_geloescht"), Boolean)
					m_bVertrauliches_dokument = CType(dtReturn.Rows(0)("vertrauliches_dokument"), Boolean)
					m_bUnterschrift_links = CType(dtReturn.Rows(0)("unterschrift_links"), Boolean)
					m_bUnterschrift_rechts = CType(dtReturn.Rows(0)("unterschrift_rechts"), Boolean)
					m_iMonate_bis_zur_archivierung = CType(dtReturn.Rows(0)("monate_bis_zur_archivierung"), Integer)
					m_iAufbewahrungsfrist_elektronisch = CType(dtReturn.Rows(0)("aufbewahrungsfrist_elektronisch"), Integer)
					m_iAufbewahrungsfrist_physisch = CType(dtReturn.Rows(0)("aufbewahrungsfrist_physisch"), Integer)
					' Example: a row with mandantnr NULL sets m_iMandantnr to SqlInt32.Null.
					' iMandantnr then returns Null, and a later Insert or Update sends NULL back
					' for that column.
					If dtReturn.Rows(0)("mandantnr") Is DBNull.Value Then
						m_iMandantnr = SqlInt32.Null
					Else
						m_iMandantnr = CType(dtReturn.Rows(0)("mandantnr"), Integer)
					End If
					If dtReturn.Rows(0)("aktiv") Is DBNull.Value Then
						m_bAktiv = SqlBoolean.Null
					Else
						m_bAktiv = CType(dtReturn.Rows(0)("aktiv"), Boolean)
					End If
					If dtReturn.Rows(0)("erstellt_am") Is DBNull.Value Then
						m_daErstellt_am = SqlDateTime.Null
					Else
						' The Date from the row becomes SqlDateTime by implicit conversion;
						' mutiert_am below follows the same path.
						m_daErstellt_am = CType(dtReturn.Rows(0)("erstellt_am"), Date)
					End If
					If dtReturn.Rows(0)("mutiert_am") Is DBNull.Value Then
						m_daMutiert_am = SqlDateTime.Null
					Else
						m_daMutiert_am = CType(dtReturn.Rows(0)("mutiert_am"), Date)
					End If
					If dtReturn.Rows(0)("mutierer") Is DBNull.Value Then
						m_iMutierer = SqlInt32.Null
					Else
						m_iMutierer = CType(dtReturn.Rows(0)("mutierer"), Integer)
					End If
					If dtReturn.Rows(0)("office_vorlagenr") Is DBNull.Value Then
						m_iOffice_vorlagenr = SqlInt32.Null
					Else
						m_iOffice_vorlagenr = CType(dtReturn.Rows(0)("office_vorlagenr"), Integer)
					End If
					If dtReturn.Rows(0)("dokumentart_kundendossier") Is DBNull.Value Then
						m_iDokumentart_kundendossier = SqlInt32.Null
					Else
						m_iDokumentart_kundendossier = CType(dtReturn.Rows(0)("dokumentart_kundendossier"), Integer)
					End If
					If dtReturn.Rows(0)("dokumentart_neuerstellung") Is DBNull.Value Then
						m_iDokumentart_neuerstellung = SqlInt32.Null
					Else
						m_iDokumentart_neuerstellung = CType(dtReturn.Rows(0)("dokumentart_neuerstellung"), Integer)
					End If
					If dtReturn.Rows(0)("dokumentart_retournierung") Is DBNull.Value Then
						m_iDokumentart_retournierung = SqlInt32.Null
					Else
						m_iDokumentart_retournierung = CType(dtReturn.Rows(0)("dokumentart_retournierung"), Integer)
					End If
					' These two columns have no DBNull test, consistent with their required
					' parameters and guarded setters. A NULL in either makes the whole SelectOne
					' fail.
					m_iDokumentart_coldausgang = CType(dtReturn.Rows(0)("dokumentart_coldausgang"), Integer)
					m_iDokumentart_coldeingang = CType(dtReturn.Rows(0)("dokumentart_coldeingang"), Integer)
					If dtReturn.Rows(0)("dokumentart_host") Is DBNull.Value Then
						m_iDokumentart_host = SqlInt32.Null
					Else
						m_iDokumentart_host = CType(dtReturn.Rows(0)("dokumentart_host"), Integer)
					End If
					If dtReturn.Rows(0)("dokumentart_weitere") Is DBNull.Value Then
						m_iDokumentart_weitere = SqlInt32.Null
					Else
						m_iDokumentart_weitere = CType(dtReturn.Rows(0)("dokumentart_weitere"), Integer)
					End If
					If dtReturn.Rows(0)("dokumentart_nativ") Is DBNull.Value Then
						m_iDokumentart_nativ = SqlInt32.Null
					Else
						m_iDokumentart_nativ = CType(dtReturn.Rows(0)("dokumentart_nativ"), Integer)
					End If
					If dtReturn.Rows(0)("prozessnr") Is DBNull.Value Then
						m_iProzessnr = SqlInt32.Null
					Else
						m_iProzessnr = CType(dtReturn.Rows(0)("prozessnr"), Integer)
					End If
					If dtReturn.Rows(0)("prozessnr1") Is DBNull.Value Then
						m_iProzessnr1 = SqlInt32.Null
					Else
						m_iProzessnr1 = CType(dtReturn.Rows(0)("prozessnr1"), Integer)
					End If
					' amsdokument is likewise required and cast directly, unlike hostdokument
					' right after it.
					m_bAmsdokument = CType(dtReturn.Rows(0)("amsdokument"), Boolean)
					If dtReturn.Rows(0)("hostdokument") Is DBNull.Value Then
						m_bHostdokument = SqlBoolean.Null
					Else
						m_bHostdokument = CType(dtReturn.Rows(0)("hostdokument"), Boolean)
					End If
					If dtReturn.Rows(0)("hostdokumenttyp") Is DBNull.Value Then
						m_sHostdokumenttyp = SqlString.Null
					Else
						m_sHostdokumenttyp = CType(dtReturn.Rows(0)("hostdokumenttyp"), String)
					End If
					If dtReturn.Rows(0)("cold_folder") Is DBNull.Value Then
						m_iCold_folder = SqlInt32.Null
					Else
						m_iCold_folder = CType(dtReturn.Rows(0)("cold_folder"), Integer)
					End If
					If dtReturn.Rows(0)("physisches_archiv") Is DBNull.Value Then
						m_iPhysisches_archiv = SqlInt32.Null
					Else
						m_iPhysisches_archiv = CType(dtReturn.Rows(0)("physisches_archiv"), Integer)
					End If
					If dtReturn.Rows(0)("dokumentstatus") Is DBNull.Value Then
						m_iDokumentstatus = SqlInt32.Null
					Else
						m_iDokumentstatus = CType(dtReturn.Rows(0)("dokumentstatus"), Integer)
					End If
					' DataRow column lookup falls back to a case-insensitive match when names are
					' unique, so the capitalised names here and for Owner resolve against the
					' result set either way.
					If dtReturn.Rows(0)("Dokument_wird_erstellt") Is DBNull.Value Then
						m_bDokument_wird_erstellt = SqlBoolean.Null
					Else
						m_bDokument_wird_erstellt = CType(dtReturn.Rows(0)("Dokument_wird_erstellt"), Boolean)
					End If
					If dtReturn.Rows(0)("Dokument_wird_retourniert") Is DBNull.Value Then
						m_bDokument_wird_retourniert = SqlBoolean.Null
					Else
						m_bDokument_wird_retourniert = CType(dtReturn.Rows(0)("Dokument_wird_retourniert"), Boolean)
					End If
					If dtReturn.Rows(0)("cold_ersetzen") Is DBNull.Value Then
						m_bCold_ersetzen = SqlBoolean.Null
					Else
						m_bCold_ersetzen = CType(dtReturn.Rows(0)("cold_ersetzen"), Boolean)
					End If
					If dtReturn.Rows(0)("email_versand") Is DBNull.Value Then
						m_bEmail_versand = SqlBoolean.Null
					Else
						m_bEmail_versand = CType(dtReturn.Rows(0)("email_versand"), Boolean)
					End If
					If dtReturn.Rows(0)("funktionen_zuweisen") Is DBNull.Value Then
						m_bFunktionen_zuweisen = SqlBoolean.Null
					Else
						m_bFunktionen_zuweisen = CType(dtReturn.Rows(0)("funktionen_zuweisen"), Boolean)
					End If
					If dtReturn.Rows(0)("dokumentstatus_barcode") Is DBNull.Value Then
						m_iDokumentstatus_barcode = SqlInt32.Null
					Else
						m_iDokumentstatus_barcode = CType(dtReturn.Rows(0)("dokumentstatus_barcode"), Integer)
					End If
					If dtReturn.Rows(0)("nurnative") Is DBNull.Value Then
						m_bNurnative = SqlBoolean.Null
					Else
						m_bNurnative = CType(dtReturn.Rows(0)("nurnative"), Boolean)
					End If
					If dtReturn.Rows(0)("Owner") Is DBNull.Value Then
						m_iOwner = SqlInt32.Null
					Else
						m_iOwner = CType(dtReturn.Rows(0)("Owner"), Integer)
					End If
					If dtReturn.Rows(0)("vertrag") Is DBNull.Value Then
						m_bVertrag = SqlBoolean.Null
					Else
						m_bVertrag = CType(dtReturn.Rows(0)("vertrag"), Boolean)
					End If
					If dtReturn.Rows(0)("objektbezeichnungnr") Is DBNull.Value Then
						m_iObjektbezeichnungnr = SqlInt32.Null
					Else
						m_iObjektbezeichnungnr = CType(dtReturn.Rows(0)("objektbezeichnungnr"), Integer)
					End If
					' The last three columns follow the nullable pattern, so a row where all three
					' are NULL loads as Null fields rather than failing.
					If dtReturn.Rows(0)("bedingtretournierbar") Is DBNull.Value Then
						m_bBedingtretournierbar = SqlBoolean.Null
					Else
						m_bBedingtretournierbar = CType(dtReturn.Rows(0)("bedingtretournierbar"), Boolean)
					End If
					If dtReturn.Rows(0)("doktypbedingteretournierung") Is DBNull.Value Then
						m_iDoktypbedingteretournierung = SqlInt32.Null
					Else
						m_iDoktypbedingteretournierung = CType(dtReturn.Rows(0)("doktypbedingteretournierung"), Integer)
					End If
					If dtReturn.Rows(0)("tagebisvernichtungbedingteretournierung") Is DBNull.Value Then
						m_iTagebisvernichtungbedingteretournierung = SqlInt32.Null
					Else
						m_iTagebisvernichtungbedingteretournierung = CType(dtReturn.Rows(0)("tagebisvernichtungbedingteretournierung"), Integer)
					End If
				End If

				' Returned whether or not a row was found. Nothing is cached, so every call
				' queries the database again.
				Return dtReturn

			Catch ex As Exception
				' Any mapping error caught here leaves the fields partly overwritten: columns
				' assigned before the failing one already hold the new row's values.
				Throw New Exception("clsDokumenttyp::SelectOne::Error occured.", ex)

			Finally
				If Me.m_bMainConnectionIsCreatedLocal Then
					Me.m_scoMainConnection.Close()
				End If
				' Both the command and the adapter are disposed. The returned DataTable holds its
				' own data and stays usable after them.
				cmdToExecute.Dispose()
				adapter.Dispose()

			End Try
		End Function

		''' <summary>
		''' Returns every row the procedure delivers and maps none of them into fields. All fields
		''' except m_iErrorCode stay unchanged, and since only the error code parameter is sent, no
		''' field needs to be set first.
		''' </summary>
		Public Overrides Function SelectAll() As DataTable
			Dim cmdToExecute As SqlCommand = New SqlCommand
			Dim dtReturn As DataTable = New DataTable("dokumenttyp")
			' The adapter shares the command as in SelectOne, so the settings applied below reach
			' Fill.
			Dim adapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)		' DataAdapter für die Befehls- und Connectionobjekte


			cmdToExecute.CommandText = "dbo.[pr_dokumenttyp_SelectAll]"

			cmdToExecute.CommandType = CommandType.StoredProcedure

			cmdToExecute.Connection = Me.m_scoMainConnection

			Try
				' Parameters
				cmdToExecute.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))
				' Same open-or-enlist decision as the other methods. On a provider's connection
				' with no pending transaction, Fill opens the connection itself if it is closed
				' and closes it again.
				If m_bMainConnectionIsCreatedLocal Then
					' if connection is not provided from outside we have to open it here
					Me.m_scoMainConnection.Open()
				ElseIf Me.m_cpMainConnectionProvider.bIsTransactionPending Then
					' if a transaction is pending we have to enlist the command in that transaction
					cmdToExecute.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
				End If

				' Daten holen
				adapter.Fill(dtReturn)

				' get output parameter values
				m_iErrorCode = CType(cmdToExecute.Parameters("@iErrorCode").Value, SqlInt32)
				' Even with rows already filled, a non-zero or NULL code throws, and the filled
				' table is discarded with the exception.
				If Not m_iErrorCode.Equals(New SqlInt32(0)) Then
					Throw New Exception("Stored Procedure 'pr_dokumenttyp_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
				End If

				' Row order is whatever the procedure returns; nothing here sorts or filters.
				Return dtReturn

			Catch ex As Exception
				Throw New Exception("clsDokumenttyp::SelectAll::Error occured.", ex)

			Finally
				If Me.m_bMainConnectionIsCreatedLocal Then
					Me.m_scoMainConnection.Close()
				End If
				cmdToExecute.Dispose()
				adapter.Dispose()

			End Try
		End Function
#End Region

#Region " properties "
		''' <summary>
		''' The key read by SelectOne and Delete and sent by Insert and Update. Setting Null throws
		''' ArgumentOutOfRangeException. An instance whose key was never set still reaches the
		''' procedures with the field's initial value, because the check lives only in the setter.
		''' </summary>
		Public Property iDokumenttypnr() As SqlInt32
			' Primary Key
			Get
				Return m_iDokumenttypnr
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iDokumenttypnr", "iDokumenttypnr can't be NULL")
				Else
					m_iDokumenttypnr = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Accepts Null, which SelectOne also produces for a NULL column. A value longer than 255
		''' characters is cut when Insert or Update sends it.
		''' </summary>
		Public Property sBezeichnung() As SqlString
			Get
				Return m_sBezeichnung
			End Get
			Set(ByVal Value As SqlString)
				m_sBezeichnung = Value
			End Set
		End Property

		''' <summary>
		''' Same rules as sBezeichnung: Null allowed, 255-character parameter limit.
		''' </summary>
		Public Property sBeschreibung() As SqlString
			Get
				Return m_sBeschreibung
			End Get
			Set(ByVal Value As SqlString)
				m_sBeschreibung = Value
			End Set
		End Property

		''' <summary>
		''' Rejects Null with ArgumentOutOfRangeException naming the property. On rejection the
		''' field keeps its old value, so the instance stays consistent with what was last accepted.
		''' </summary>
		Public Property bZu_vercolden() As SqlBoolean
			Get
				Return m_bZu_vercolden
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bZu_vercolden", "bZu_vercolden can't be NULL")
				Else
					m_bZu_vercolden = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Guarded like bZu_vercolden; only True or False can be assigned through this property.
		''' </summary>
		Public Property bZu_retournieren() As SqlBoolean
			Get
				Return m_bZu_retournieren
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bZu_retournieren", "bZu_retournieren can't be NULL")
				Else
					m_bZu_retournieren = Value
				End If
			End Set
		End Property

		Public Property bEingang_ersetzt_ausgang() As SqlBoolean
			Get
				Return m_bEingang_ersetzt_ausgang
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bEingang_ersetzt_ausgang", "bEingang_ersetzt_ausgang can't be NULL")
				Else
					m_bEingang_ersetzt_ausgang = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Guarded. SelectOne assigns the field directly and bypasses this check, but it casts the
		''' column without a DBNull test, so a Null cannot enter that way either.
		''' </summary>
		Public Property bWird_importiert() As SqlBoolean
			Get
				Return m_bWird_importiert
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bWird_importiert", "bWird_importiert can't be NULL")
				Else
					m_bWird_importiert = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Guarded against Null only. Any other integer, including 0 or a negative number, is
		''' accepted and sent unchanged, since no range is checked here.
		''' </summary>
		Public Property iAnzahl_tage() As SqlInt32
			Get
				Return m_iAnzahl_tage
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iAnzahl_tage", "iAnzahl_tage can't be NULL")
				Else
					m_iAnzahl_tage = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Same rule as iAnzahl_tage: Null rejected, no range check on other values.
		''' </summary>
		Public Property iDbearbeitungszeit() As SqlInt32
			Get
				Return m_iDbearbeitungszeit
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iDbearbeitungszeit", "iDbearbeitungszeit can't be NULL")
				Else
					m_iDbearbeitungszeit = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Same rule again; the value is passed to both Insert and Update as a required Int
		''' parameter.
		''' </summary>
		Public Property iTage_mutation() As SqlInt32
			Get
				Return m_iTage_mutation
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iTage_mutation", "iTage_mutation can't be NULL")
				Else
					m_iTage_mutation = Value
				End If
			End Set
		End Property

		Public Property bPartnersaldierung_statusalt() As SqlBoolean
			Get
				Return m_bPartnersaldierung_statusalt
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bPartnersaldierung_statusalt", "bPartnersaldierung_statusalt can't be NULL")
				Else
					m_bPartnersaldierung_statusalt = Value
				End If
			End Set
		End Property

		Public Property bWird_nicht_geloescht() As SqlBoolean
			Get
				Return m_bWird_nicht_geloescht
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bWird_nicht_geloescht", "bWird_nicht_geloescht can't be NULL")
				Else
					m_bWird_nicht_geloescht = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Guarded bit, same pattern as the other required flags above.
		''' </summary>
		Public Property bVertrauliches_dokument() As SqlBoolean
			Get
				Return m_bVertrauliches_dokument
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bVertrauliches_dokument", "bVertrauliches_dokument can't be NULL")
				Else
					m_bVertrauliches_dokument = Value
				End If
			End Set
		End Property

		Public Property bUnterschrift_links() As SqlBoolean
			Get
				Return m_bUnterschrift_links
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bUnterschrift_links", "bUnterschrift_links can't be NULL")
				Else
					m_bUnterschrift_links = Value
				End If
			End Set
		End Property

		Public Property bUnterschrift_rechts() As SqlBoolean
			Get
				Return m_bUnterschrift_rechts
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bUnterschrift_rechts", "bUnterschrift_rechts can't be NULL")
				Else
					m_bUnterschrift_rechts = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Like the two aufbewahrungsfrist properties below, accepts any non-null integer. A value
		''' of 0 or less is not rejected here.
		''' </summary>
		Public Property iMonate_bis_zur_archivierung() As SqlInt32
			Get
				Return m_iMonate_bis_zur_archivierung
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iMonate_bis_zur_archivierung", "iMonate_bis_zur_archivierung can't be NULL")
				Else
					m_iMonate_bis_zur_archivierung = Value
				End If
			End Set
		End Property

		Public Property iAufbewahrungsfrist_elektronisch() As SqlInt32
			Get
				Return m_iAufbewahrungsfrist_elektronisch
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iAufbewahrungsfrist_elektronisch", "iAufbewahrungsfrist_elektronisch can't be NULL")
				Else
					m_iAufbewahrungsfrist_elektronisch = Value
				End If
			End Set
		End Property

		''' <summary>
		''' The last guarded property in this run; the ones that follow accept Null unless noted.
		''' </summary>
		Public Property iAufbewahrungsfrist_physisch() As SqlInt32
			Get
				Return m_iAufbewahrungsfrist_physisch
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iAufbewahrungsfrist_physisch", "iAufbewahrungsfrist_physisch can't be NULL")
				Else
					m_iAufbewahrungsfrist_physisch = Value
				End If
			End Set
		End Property

		''' <summary>
		''' From here on most properties accept Null. The exceptions are iDokumentart_coldausgang,
		''' iDokumentart_coldeingang and bAmsdokument, which mirror their required parameters.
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
		''' Accepts Null as well as True and False, so code that reads it must handle three states,
		''' not two.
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
		''' Not set automatically. Insert and Update send whatever this holds, Null included, so any
		''' value for erstellt_am must be assigned by the caller or by the procedure.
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
		''' Same as daErstellt_am; nothing in this class updates it before an Update.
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

		Public Property iOffice_vorlagenr() As SqlInt32
			Get
				Return m_iOffice_vorlagenr
			End Get
			Set(ByVal Value As SqlInt32)
				m_iOffice_vorlagenr = Value
			End Set
		End Property

		Public Property iDokumentart_kundendossier() As SqlInt32
			Get
				Return m_iDokumentart_kundendossier
			End Get
			Set(ByVal Value As SqlInt32)
				m_iDokumentart_kundendossier = Value
			End Set
		End Property

		Public Property iDokumentart_neuerstellung() As SqlInt32
			Get
				Return m_iDokumentart_neuerstellung
			End Get
			Set(ByVal Value As SqlInt32)
				m_iDokumentart_neuerstellung = Value
			End Set
		End Property

		Public Property iDokumentart_retournierung() As SqlInt32
			Get
				Return m_iDokumentart_retournierung
			End Get
			Set(ByVal Value As SqlInt32)
				m_iDokumentart_retournierung = Value
			End Set
		End Property

		Public Property iDokumentart_coldausgang() As SqlInt32
			Get
				Return m_iDokumentart_coldausgang
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iDokumentart_coldausgang", "iDokumentart_coldausgang can't be NULL")
				Else
					m_iDokumentart_coldausgang = Value
				End If
			End Set
		End Property

		''' <summary>
		''' Guarded for the same reason as iDokumentart_coldausgang.
		''' </summary>
		Public Property iDokumentart_coldeingang() As SqlInt32
			Get
				Return m_iDokumentart_coldeingang
			End Get
			Set(ByVal Value As SqlInt32)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("iDokumentart_coldeingang", "iDokumentart_coldeingang can't be NULL")
				Else
					m_iDokumentart_coldeingang = Value
				End If
			End Set
		End Property

		Public Property iDokumentart_host() As SqlInt32
			Get
				Return m_iDokumentart_host
			End Get
			Set(ByVal Value As SqlInt32)
				m_iDokumentart_host = Value
			End Set
		End Property

		Public Property iDokumentart_weitere() As SqlInt32
			Get
				Return m_iDokumentart_weitere
			End Get
			Set(ByVal Value As SqlInt32)
				m_iDokumentart_weitere = Value
			End Set
		End Property

		Public Property iDokumentart_nativ() As SqlInt32
			Get
				Return m_iDokumentart_nativ
			End Get
			Set(ByVal Value As SqlInt32)
				m_iDokumentart_nativ = Value
			End Set
		End Property

		Public Property iProzessnr() As SqlInt32
			Get
				Return m_iProzessnr
			End Get
			Set(ByVal Value As SqlInt32)
				m_iProzessnr = Value
			End Set
		End Property

		Public Property iProzessnr1() As SqlInt32
			Get
				Return m_iProzessnr1
			End Get
			Set(ByVal Value As SqlInt32)
				m_iProzessnr1 = Value
			End Set
		End Property

		Public Property bAmsdokument() As SqlBoolean
			Get
				Return m_bAmsdokument
			End Get
			Set(ByVal Value As SqlBoolean)
				If Value.IsNull Then
					Throw New ArgumentOutOfRangeException("bAmsdokument", "bAmsdokument can't be NULL")
				Else
					m_bAmsdokument = Value
				End If
			End Set
		End Property

		Public Property bHostdokument() As SqlBoolean
			Get
				Return m_bHostdokument
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bHostdokument = Value
			End Set
		End Property

		''' <summary>
		''' Accepts Null. It is sent as VarChar with size 50, so a longer text is cut to 50
		''' characters.
		''' </summary>
		Public Property sHostdokumenttyp() As SqlString
			Get
				Return m_sHostdokumenttyp
			End Get
			Set(ByVal Value As SqlString)
				m_sHostdokumenttyp = Value
			End Set
		End Property

		Public Property iCold_folder() As SqlInt32
			Get
				Return m_iCold_folder
			End Get
			Set(ByVal Value As SqlInt32)
				m_iCold_folder = Value
			End Set
		End Property

		Public Property iPhysisches_archiv() As SqlInt32
			Get
				Return m_iPhysisches_archiv
			End Get
			Set(ByVal Value As SqlInt32)
				m_iPhysisches_archiv = Value
			End Set
		End Property

		Public Property iDokumentstatus() As SqlInt32
			Get
				Return m_iDokumentstatus
			End Get
			Set(ByVal Value As SqlInt32)
				m_iDokumentstatus = Value
			End Set
		End Property

		Public Property bDokument_wird_erstellt() As SqlBoolean
			Get
				Return m_bDokument_wird_erstellt
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bDokument_wird_erstellt = Value
			End Set
		End Property

		Public Property bDokument_wird_retourniert() As SqlBoolean
			Get
				Return m_bDokument_wird_retourniert
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bDokument_wird_retourniert = Value
			End Set
		End Property

		Public Property bCold_ersetzen() As SqlBoolean
			Get
				Return m_bCold_ersetzen
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bCold_ersetzen = Value
			End Set
		End Property

		Public Property bEmail_versand() As SqlBoolean
			Get
				Return m_bEmail_versand
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bEmail_versand = Value
			End Set
		End Property

		Public Property bFunktionen_zuweisen() As SqlBoolean
			Get
				Return m_bFunktionen_zuweisen
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bFunktionen_zuweisen = Value
			End Set
		End Property

		Public Property iDokumentstatus_barcode() As SqlInt32
			Get
				Return m_iDokumentstatus_barcode
			End Get
			Set(ByVal Value As SqlInt32)
				m_iDokumentstatus_barcode = Value
			End Set
		End Property

		Public Property bNurnative() As SqlBoolean
			Get
				Return m_bNurnative
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bNurnative = Value
			End Set
		End Property

		''' <summary>
		''' Accepts Null. The column is read from the result set as Owner; the match on case is not
		''' required, as noted in SelectOne.
		''' </summary>
		Public Property iOwner() As SqlInt32
			Get
				Return m_iOwner
			End Get
			Set(ByVal Value As SqlInt32)
				m_iOwner = Value
			End Set
		End Property

		Public Property bVertrag() As SqlBoolean
			Get
				Return m_bVertrag
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bVertrag = Value
			End Set
		End Property

		Public Property iObjektbezeichnungnr() As SqlInt32
			Get
				Return m_iObjektbezeichnungnr
			End Get
			Set(ByVal Value As SqlInt32)
				m_iObjektbezeichnungnr = Value
			End Set
		End Property

		Public Property bBedingtretournierbar() As SqlBoolean
			Get
				Return m_bBedingtretournierbar
			End Get
			Set(ByVal Value As SqlBoolean)
				m_bBedingtretournierbar = Value
			End Set
		End Property

		Public Property iDoktypbedingteretournierung() As SqlInt32
			Get
				Return m_iDoktypbedingteretournierung
			End Get
			Set(ByVal Value As SqlInt32)
				m_iDoktypbedingteretournierung = Value
			End Set
		End Property

		''' <summary>
		''' The last column of the row. Like the other nullable ones, it passes Null through
		''' unchanged in both directions: loaded from a NULL column and sent back as NULL.
		''' </summary>
		Public Property iTagebisvernichtungbedingteretournierung() As SqlInt32
			Get
				Return m_iTagebisvernichtungbedingteretournierung
			End Get
			Set(ByVal Value As SqlInt32)
				m_iTagebisvernichtungbedingteretournierung = Value
			End Set
		End Property
#End Region

	End Class
End Namespace
