' Maps one row of the dokument table onto a set of SqlTypes fields and moves it to and from SQL
' Server through five stored procedures. Insert and Update send every field as a named parameter,
' Delete and SelectOne send only the document id, and SelectAll sends nothing. SelectOne copies
' the first returned row back into the fields, so to change a few columns a caller sets
' sDokumentid, calls SelectOne, changes properties and then calls Update. All five methods share
' the connection m_scoMainConnection, its locally-created flag, the provider's pending transaction
' and m_iErrorCode, and each of them reports failure by throwing, never by returning False or
' Nothing.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes


Namespace edokadb
''' <summary>
''' Class to interact with the database table dokument.
''' </summary>
Public Class clsDokument
    Inherits clsDBInteractionBase

    ''' <summary>
    ''' Like every field below, this starts as the SqlTypes default, which is Null, so a column that
    ''' was never set through its property or loaded by SelectOne goes out as SQL NULL from Insert
    ''' and Update.
    ''' </summary>
    Private m_iAnzeigeStatus As SqlInt32
    Private m_bBl_scan As SqlBoolean
    Private m_bBldossier As SqlBoolean
    Private m_bBereit_zur_archivierung As SqlBoolean
    Private m_bUnvollstaendig As SqlBoolean
    Private m_bAusgangsarchiviert As SqlBoolean
    Private m_daDatum_ausgangsarchivierung As SqlDateTime
    Private m_iMa_ausgangsarchivierung As SqlInt32
    Private m_bZu_retournieren As SqlBoolean
    Private m_bEingangsarchiviert As SqlBoolean
    Private m_daDatum_eingangsarchivierung As SqlDateTime
    Private m_iMa_eingangsarchivierung As SqlInt32
    Private m_iStatus_edoka_batch_ausgang As SqlInt32
    Private m_iStatus_edoka_batch_eingang As SqlInt32
    ''' <summary>
    ''' Goes out as VarChar(255); text longer than that is cut to 255 characters by SqlClient when
    ''' the parameter is sent, not rejected.
    ''' </summary>
    Private m_sLoeschgrund As SqlString
    Private m_iColdstatus As SqlInt32
    ''' <summary>
    ''' Sent as VarChar(1024), the widest string parameter of the class; every other string field is
    ''' limited to 255 characters or fewer.
    ''' </summary>
    Private m_sVersandadresse As SqlString
    ''' <summary>
    ''' Held as a nullable 32-bit integer; it is sent as an Int parameter and read back with CType
    ''' to Int32, so a column value outside the Int32 range throws OverflowException in SelectOne.
    ''' </summary>
    Private m_iBarcodenr As SqlInt32
    Private m_sColddokumentid As SqlString
    Private m_bAmsdokument As SqlBoolean
    Private m_iVerantwortlich As SqlInt32
    Private m_iZustaendiger As SqlInt32
    Private m_iUnterschriftlinks As SqlInt32
    Private m_iUnterschriftrechts As SqlInt32
    Private m_iPostzustellung As SqlInt32
    Private m_bAktiv As SqlBoolean
    Private m_iStatusnr As SqlInt32
    Private m_bZustaendig_kube As SqlBoolean
    Private m_sZustelladresse As SqlString
    Private m_bVertraulich As SqlBoolean
    ''' <summary>
    ''' One of several SqlDateTime fields; each is sent as a datetime parameter with precision 23
    ''' and scale 3 and read back by SelectOne through a DateTime conversion.
    ''' </summary>
    Private m_daErstellungsdatum As SqlDateTime
    Private m_daArchivierungsdatum As SqlDateTime
    Private m_daTermin As SqlDateTime
    Private m_iMutiererteam As SqlInt32
    Private m_sAnredezustelladresse As SqlString
    Private m_iDokdurchkubeweitergegeben As SqlInt32
    Private m_iBck As SqlInt32
    Private m_iBearbeitungszeit_in_minuten As SqlInt32
    Private m_iMonierung_in_tagen As SqlInt32
    Private m_iAufbewahrung_elektronisch As SqlInt32
    Private m_iAufbewahrung_phaysisch As SqlInt32
    Private m_iIn_edoka_datenbank As SqlInt32
    Private m_iBearbeitung_nach_abschluss As SqlInt32
    Private m_sColdfolder As SqlString
    Private m_sColdschema As SqlString
    Private m_daErinnerungam As SqlDateTime
    ''' <summary>
    ''' FANummer1, FANummer2 and fanummer3 are all sent as VarChar(128) and are independent nullable
    ''' strings; nothing in this class links their values.
    ''' </summary>
    Private m_sFANummer1 As SqlString
    Private m_sFANummer2 As SqlString
    Private m_bFapartnerwechsel As SqlBoolean
    Private m_bFAStatuswechsel As SqlBoolean
    Private m_bFAVerantwortlicherwechsel As SqlBoolean
    ''' <summary>
    ''' Sent as VarChar(22), the same width as the document id, but unlike the id it is marked
    ''' nullable and has no check in its property.
    ''' </summary>
    Private m_sBedRDokumentid As SqlString
    Private m_bBedRRetourniert As SqlBoolean
    Private m_iBRVernichtungnachTagen As SqlInt32
    Private m_bOfficedokumentgeloescht As SqlBoolean
    Private m_sFanummer3 As SqlString
    Private m_sVvnr As SqlString
    ''' <summary>
    ''' The key of the row: it is the first parameter of Insert and Update and the only input
    ''' parameter of Delete and SelectOne. Its property refuses Null, and SelectOne reads it without
    ''' a DBNull branch.
    ''' </summary>
    Private m_sDokumentid As SqlString
    Private m_iMitarbeiternr As SqlInt32
    Private m_iMitarbeiternr1 As SqlInt32
    Private m_iNrpar00 As SqlInt32
    ''' <summary>
    ''' Sent as VarChar(20), two characters narrower than sDokumentid; longer values are cut to 20
    ''' characters when sent.
    ''' </summary>
    Private m_sDokumentidn As SqlString
    Private m_sDokumentname As SqlString
    Private m_iErsteller As SqlInt32
    Private m_iErstellerteam As SqlInt32
    Private m_daErstelltam As SqlDateTime
    Private m_iMutierer As SqlInt32
    Private m_iMutierertieam As SqlInt32
    Private m_daMutiertam As SqlDateTime
    Private m_sSpeicherort As SqlString
    ''' <summary>
    ''' Sent as Bit; SelectOne maps DBNull to SqlBoolean.Null, so an unset value is not turned into
    ''' False.
    ''' </summary>
    Private m_bGesperrt As SqlBoolean
    Private m_iGesperrt_durch As SqlInt32
    Private m_daGesperrtam As SqlDateTime
    Private m_sBezeichnung As SqlString
    Private m_sBemerkung As SqlString
    Private m_bAuserstuebernahme As SqlBoolean
    ''' <summary>
    ''' Sent as an Int parameter and read back with a DBNull check like the other integer fields; no
    ''' range is enforced here.
    ''' </summary>
    Private m_iDokumenttypnr As SqlInt32
    ''' <summary>
    ''' The last field; it is sent as VarChar(255) by Insert and Update and loaded from bemerkunguvm
    ''' by SelectOne.
    ''' </summary>
    Private m_sBemerkunguvm As SqlString

#Region " Database interaction methods "

    ''' <summary>
    ''' Inserts a new record into the database.
    ''' </summary>
    ''' <returns>
    ''' <list type="table">
    ''' <item>
    ''' <term>true</term>
    ''' <description>insertion was successful</description>
    ''' </item>
    ''' </list>
    ''' </returns>
    ''' <remarks>
    ''' <list type="table">
    ''' <listheader>
    ''' <term></term> 
    ''' <description></description>
    ''' </listheader>
    ''' <item>
    ''' <term>Variable "iErrorCode" contains:</term>
    ''' <description>
    ''' <list type="bullet">
    ''' <item>
    ''' <term>0 = Success</term>
    ''' </item>
    ''' <item>
    ''' <term>-1 = Fehler</term>
    ''' </item>
    ''' </list>
    ''' </description>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Overrides Function Insert() As Boolean
        ' Builds one call to pr_dokument_Insert carrying every field as a named parameter, runs it
        ' on m_scoMainConnection and returns True only when the procedure's output @iErrorCode is
        ' 0; every other outcome is thrown, so the method never returns False. The command is
        ' created before the Try so that the Finally block can always dispose it.
        Dim scmInsertCommand As SqlCommand = New SqlCommand

        ' With CommandType.StoredProcedure SqlClient issues a remote procedure call with named
        ' parameters, so no SQL text is built from field values and the order of the parameters
        ' below does not have to match the procedure's declared order.
        scmInsertCommand.CommandText = "dbo.[pr_dokument_Insert]"
        scmInsertCommand.CommandType = CommandType.StoredProcedure
        ' The connection is only attached here; opening it happens inside the Try, so a failing
        ' Open is wrapped like any other error and the Finally block still runs.
        scmInsertCommand.Connection = m_scoMainConnection

        Try
            ' SqlParameter arguments are name, type, size, direction, isNullable, precision,
            ' scale, source column, row version and value; the source column and row version only
            ' matter when a DataAdapter binds the parameter. isNullable False is metadata only:
            ' SqlClient does not reject a Null value because of it, so the non-null rule for the
            ' id rests on the sDokumentid setter. A string longer than the size of 22 is cut to 22
            ' characters before sending.
            scmInsertCommand.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
            ' Each SqlTypes value whose IsNull is True is sent as SQL NULL. Int parameters use
            ' size 4 and precision 10, the storage and digit count of a 32-bit integer.
            scmInsertCommand.Parameters.Add(New SqlParameter("@imitarbeiternr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMitarbeiternr))
            scmInsertCommand.Parameters.Add(New SqlParameter("@imitarbeiternr1", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMitarbeiternr1))
            scmInsertCommand.Parameters.Add(New SqlParameter("@inrpar00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iNrpar00))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sdokumentidn", SqlDbType.VarChar, 20, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumentidn))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sdokumentname", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumentname))
            scmInsertCommand.Parameters.Add(New SqlParameter("@iersteller", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iErsteller))
            scmInsertCommand.Parameters.Add(New SqlParameter("@ierstellerteam", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iErstellerteam))
            ' DateTime parameters use size 8, precision 23 and scale 3, the shape of a SQL Server
            ' datetime value; the server stores it to its own time resolution.
            scmInsertCommand.Parameters.Add(New SqlParameter("@daerstelltam", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstelltam))
            scmInsertCommand.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
            scmInsertCommand.Parameters.Add(New SqlParameter("@imutierertieam", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierertieam))
            scmInsertCommand.Parameters.Add(New SqlParameter("@damutiertam", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiertam))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sspeicherort", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sSpeicherort))
            ' Bit parameters use size 1 and precision 1; a Null SqlBoolean goes out as NULL, so a
            ' flag column can be left NULL instead of False.
            scmInsertCommand.Parameters.Add(New SqlParameter("@bgesperrt", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bGesperrt))
            scmInsertCommand.Parameters.Add(New SqlParameter("@igesperrt_durch", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iGesperrt_durch))
            scmInsertCommand.Parameters.Add(New SqlParameter("@dagesperrtam", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daGesperrtam))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBezeichnung))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sbemerkung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBemerkung))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bauserstuebernahme", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAuserstuebernahme))
            scmInsertCommand.Parameters.Add(New SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumenttypnr))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bunvollstaendig", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bUnvollstaendig))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sbemerkunguvm", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBemerkunguvm))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bbereit_zur_archivierung", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBereit_zur_archivierung))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bausgangsarchiviert", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAusgangsarchiviert))
            scmInsertCommand.Parameters.Add(New SqlParameter("@dadatum_ausgangsarchivierung", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daDatum_ausgangsarchivierung))
            scmInsertCommand.Parameters.Add(New SqlParameter("@ima_ausgangsarchivierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMa_ausgangsarchivierung))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bzu_retournieren", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bZu_retournieren))
            scmInsertCommand.Parameters.Add(New SqlParameter("@beingangsarchiviert", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bEingangsarchiviert))
            scmInsertCommand.Parameters.Add(New SqlParameter("@dadatum_eingangsarchivierung", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daDatum_eingangsarchivierung))
            scmInsertCommand.Parameters.Add(New SqlParameter("@ima_eingangsarchivierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMa_eingangsarchivierung))
            scmInsertCommand.Parameters.Add(New SqlParameter("@istatus_edoka_batch_ausgang", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iStatus_edoka_batch_ausgang))
            scmInsertCommand.Parameters.Add(New SqlParameter("@istatus_edoka_batch_eingang", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iStatus_edoka_batch_eingang))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sloeschgrund", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sLoeschgrund))
            scmInsertCommand.Parameters.Add(New SqlParameter("@icoldstatus", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iColdstatus))
            ' The one VarChar(1024) parameter; Update declares the same width, and both must
            ' change together if the column is widened.
            scmInsertCommand.Parameters.Add(New SqlParameter("@sversandadresse", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVersandadresse))
            scmInsertCommand.Parameters.Add(New SqlParameter("@ibarcodenr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBarcodenr))
            scmInsertCommand.Parameters.Add(New SqlParameter("@scolddokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sColddokumentid))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bamsdokument", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAmsdokument))
            scmInsertCommand.Parameters.Add(New SqlParameter("@iverantwortlich", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iVerantwortlich))
            scmInsertCommand.Parameters.Add(New SqlParameter("@izustaendiger", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iZustaendiger))
            scmInsertCommand.Parameters.Add(New SqlParameter("@iunterschriftlinks", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iUnterschriftlinks))
            scmInsertCommand.Parameters.Add(New SqlParameter("@iunterschriftrechts", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iUnterschriftrechts))
            scmInsertCommand.Parameters.Add(New SqlParameter("@ipostzustellung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iPostzustellung))
            scmInsertCommand.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
            scmInsertCommand.Parameters.Add(New SqlParameter("@istatusnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iStatusnr))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bzustaendig_kube", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bZustaendig_kube))
            scmInsertCommand.Parameters.Add(New SqlParameter("@szustelladresse", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sZustelladresse))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bvertraulich", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bVertraulich))
            scmInsertCommand.Parameters.Add(New SqlParameter("@daerstellungsdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellungsdatum))
            scmInsertCommand.Parameters.Add(New SqlParameter("@daarchivierungsdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daArchivierungsdatum))
            scmInsertCommand.Parameters.Add(New SqlParameter("@datermin", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daTermin))
            scmInsertCommand.Parameters.Add(New SqlParameter("@imutiererteam", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutiererteam))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sanredezustelladresse", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sAnredezustelladresse))
            scmInsertCommand.Parameters.Add(New SqlParameter("@idokdurchkubeweitergegeben", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokdurchkubeweitergegeben))
            scmInsertCommand.Parameters.Add(New SqlParameter("@ibck", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBck))
            scmInsertCommand.Parameters.Add(New SqlParameter("@ibearbeitungszeit_in_minuten", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBearbeitungszeit_in_minuten))
            scmInsertCommand.Parameters.Add(New SqlParameter("@imonierung_in_tagen", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMonierung_in_tagen))
            scmInsertCommand.Parameters.Add(New SqlParameter("@iaufbewahrung_elektronisch", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iAufbewahrung_elektronisch))
            scmInsertCommand.Parameters.Add(New SqlParameter("@iaufbewahrung_phaysisch", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iAufbewahrung_phaysisch))
            scmInsertCommand.Parameters.Add(New SqlParameter("@iin_edoka_datenbank", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iIn_edoka_datenbank))
            scmInsertCommand.Parameters.Add(New SqlParameter("@ibearbeitung_nach_abschluss", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBearbeitung_nach_abschluss))
            scmInsertCommand.Parameters.Add(New SqlParameter("@scoldfolder", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sColdfolder))
            scmInsertCommand.Parameters.Add(New SqlParameter("@scoldschema", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sColdschema))
            scmInsertCommand.Parameters.Add(New SqlParameter("@daerinnerungam", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErinnerungam))
            ' The three FANummer parameters are VarChar(128); a longer value is cut to 128
            ' characters without an error.
            scmInsertCommand.Parameters.Add(New SqlParameter("@sFANummer1", SqlDbType.VarChar, 128, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sFANummer1))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sFANummer2", SqlDbType.VarChar, 128, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sFANummer2))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bfapartnerwechsel", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFapartnerwechsel))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bFAStatuswechsel", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFAStatuswechsel))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bFAVerantwortlicherwechsel", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFAVerantwortlicherwechsel))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sBedRDokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBedRDokumentid))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bBedRRetourniert", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBedRRetourniert))
            scmInsertCommand.Parameters.Add(New SqlParameter("@iBRVernichtungnachTagen", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBRVernichtungnachTagen))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bofficedokumentgeloescht", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bOfficedokumentgeloescht))
            scmInsertCommand.Parameters.Add(New SqlParameter("@sfanummer3", SqlDbType.VarChar, 128, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sFanummer3))
            ' VarChar(25); values beyond 25 characters are cut when sent.
            scmInsertCommand.Parameters.Add(New SqlParameter("@svvnr", SqlDbType.VarChar, 25, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvnr))
            scmInsertCommand.Parameters.Add(New SqlParameter("@iAnzeigeStatus", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iAnzeigeStatus))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bbl_scan", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBl_scan))
            scmInsertCommand.Parameters.Add(New SqlParameter("@bbldossier", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBldossier))
            ' The only output parameter: the procedure sets it to its status, and the value read
            ' back after execution decides between success and failure.
            scmInsertCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' When the connection was created for this object it is opened here and closed in
            ' Finally, so every call is one open and close. Otherwise the connection belongs to
            ' m_cpMainConnectionProvider and must already be open; a closed one makes
            ' ExecuteNonQuery throw InvalidOperationException, which the Catch wraps.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Open()
            ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                ' SqlClient refuses to run a command without its Transaction on a connection that
                ' has an open local transaction, so this assignment is needed; with it, the insert
                ' commits or rolls back together with the provider's transaction.
                scmInsertCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
            End If

            ' The affected-row count is discarded, so success is judged only by @iErrorCode; a
            ' SqlException raised by the server leaves through the Catch below.
            scmInsertCommand.ExecuteNonQuery()

            ' Output parameter values are only filled in once execution has completed, so this
            ' read must come after ExecuteNonQuery. Assigning to m_iErrorCode leaves the status in
            ' that field after the method ends.
            m_iErrorCode = scmInsertCommand.Parameters("@iErrorCode").Value

            ' A status of 0 returns True. Any other status, for example -1, raises an exception
            ' whose message ends with "reported the ErrorCode: -1", which the Catch below then
            ' wraps.
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New Exception("Stored Procedure 'pr_dokument_Insert' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return True
            End If

        Catch ex As Exception
            ' Every failure, including the non-zero-status exception thrown just above, leaves as
            ' a new Exception named clsDokument::Insert with the original as InnerException;
            ' callers looking for the SqlException or the status text must read InnerException.
            Throw New Exception("clsDokument::Insert::Error occured.", ex)
        Finally
            ' Runs after Return True as well as after a throw. A provider-owned connection is left
            ' open so that later commands in the same transaction can still use it.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Close()
            End If
            ' The command and its parameters are no longer needed once the status has been read;
            ' the fields keep their values.
            scmInsertCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Updates a record in the database.
    ''' </summary>
    ''' <returns>
    ''' <list type="table">
    ''' <item>
    ''' <term>true</term>
    ''' <description>update succeeds</description>
    ''' </item>
    ''' </list>
    ''' </returns>
    ''' <remarks>
    ''' <list type="table">
    ''' <listheader>
    ''' <term></term> 
    ''' <description></description>
    ''' </listheader>
    ''' <item>
    ''' <term>Variable "iErrorCode" contains:</term>
    ''' <description>
    ''' <list type="bullet">
    ''' <item>
    ''' <term>0 = Success</term>
    ''' </item>
    ''' <item>
    ''' <term>-1 = Fehler</term>
    ''' </item>
    ''' </list>
    ''' </description>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Overrides Function Update() As Boolean
        ' Same sequence as Insert, but calls pr_dokument_Update. The procedure receives the
        ' current value of every field, Nulls included, so fields that were neither set through
        ' properties nor loaded by SelectOne go out as NULL; loading the row with SelectOne first
        ' keeps untouched columns at their stored values.
        Dim scmUpdateCommand As SqlCommand = New SqlCommand

        scmUpdateCommand.CommandText = "dbo.[pr_dokument_Update]"
        scmUpdateCommand.CommandType = CommandType.StoredProcedure
        scmUpdateCommand.Connection = m_scoMainConnection

        Try
            ' The same non-nullable VarChar(22) id parameter appears in Insert, Update, Delete and
            ' SelectOne, so its width must match in all four places if the column changes.
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
            ' Parameter names, types and sizes here mirror the Insert list line for line. A new
            ' column needs a field, a line in both lists, a branch in SelectOne and a property, or
            ' it will silently go out as NULL or never be loaded.
            scmUpdateCommand.Parameters.Add(New SqlParameter("@imitarbeiternr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMitarbeiternr))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@imitarbeiternr1", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMitarbeiternr1))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@inrpar00", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iNrpar00))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sdokumentidn", SqlDbType.VarChar, 20, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumentidn))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sdokumentname", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sDokumentname))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iersteller", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iErsteller))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@ierstellerteam", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iErstellerteam))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@daerstelltam", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstelltam))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@imutierer", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierer))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@imutierertieam", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutierertieam))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@damutiertam", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daMutiertam))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sspeicherort", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sSpeicherort))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bgesperrt", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bGesperrt))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@igesperrt_durch", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iGesperrt_durch))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@dagesperrtam", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daGesperrtam))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sbezeichnung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBezeichnung))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sbemerkung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBemerkung))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bauserstuebernahme", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAuserstuebernahme))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@idokumenttypnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokumenttypnr))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bunvollstaendig", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bUnvollstaendig))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sbemerkunguvm", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBemerkunguvm))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bbereit_zur_archivierung", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBereit_zur_archivierung))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bausgangsarchiviert", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAusgangsarchiviert))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@dadatum_ausgangsarchivierung", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daDatum_ausgangsarchivierung))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@ima_ausgangsarchivierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMa_ausgangsarchivierung))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bzu_retournieren", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bZu_retournieren))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@beingangsarchiviert", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bEingangsarchiviert))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@dadatum_eingangsarchivierung", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daDatum_eingangsarchivierung))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@ima_eingangsarchivierung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMa_eingangsarchivierung))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@istatus_edoka_batch_ausgang", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iStatus_edoka_batch_ausgang))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@istatus_edoka_batch_eingang", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iStatus_edoka_batch_eingang))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sloeschgrund", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sLoeschgrund))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@icoldstatus", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iColdstatus))
            ' Matches the VarChar(1024) width used by Insert for the same field.
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sversandadresse", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVersandadresse))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@ibarcodenr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBarcodenr))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@scolddokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sColddokumentid))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bamsdokument", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAmsdokument))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iverantwortlich", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iVerantwortlich))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@izustaendiger", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iZustaendiger))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iunterschriftlinks", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iUnterschriftlinks))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iunterschriftrechts", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iUnterschriftrechts))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@ipostzustellung", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iPostzustellung))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@baktiv", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bAktiv))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@istatusnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iStatusnr))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bzustaendig_kube", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bZustaendig_kube))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@szustelladresse", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sZustelladresse))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bvertraulich", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bVertraulich))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@daerstellungsdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErstellungsdatum))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@daarchivierungsdatum", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daArchivierungsdatum))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@datermin", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daTermin))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@imutiererteam", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMutiererteam))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sanredezustelladresse", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sAnredezustelladresse))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@idokdurchkubeweitergegeben", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iDokdurchkubeweitergegeben))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@ibck", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBck))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@ibearbeitungszeit_in_minuten", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBearbeitungszeit_in_minuten))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@imonierung_in_tagen", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iMonierung_in_tagen))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iaufbewahrung_elektronisch", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iAufbewahrung_elektronisch))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iaufbewahrung_phaysisch", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iAufbewahrung_phaysisch))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iin_edoka_datenbank", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iIn_edoka_datenbank))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@ibearbeitung_nach_abschluss", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBearbeitung_nach_abschluss))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@scoldfolder", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sColdfolder))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@scoldschema", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sColdschema))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@daerinnerungam", SqlDbType.DateTime, 8, ParameterDirection.Input, True, 23, 3, "", DataRowVersion.Proposed, m_daErinnerungam))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sFANummer1", SqlDbType.VarChar, 128, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sFANummer1))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sFANummer2", SqlDbType.VarChar, 128, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sFANummer2))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bfapartnerwechsel", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFapartnerwechsel))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bFAStatuswechsel", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFAStatuswechsel))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bFAVerantwortlicherwechsel", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bFAVerantwortlicherwechsel))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sBedRDokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sBedRDokumentid))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bBedRRetourniert", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBedRRetourniert))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iBRVernichtungnachTagen", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iBRVernichtungnachTagen))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bofficedokumentgeloescht", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bOfficedokumentgeloescht))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@sfanummer3", SqlDbType.VarChar, 128, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sFanummer3))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@svvnr", SqlDbType.VarChar, 25, ParameterDirection.Input, True, 0, 0, "", DataRowVersion.Proposed, m_sVvnr))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iAnzeigeStatus", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, m_iAnzeigeStatus))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bbl_scan", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBl_scan))
            scmUpdateCommand.Parameters.Add(New SqlParameter("@bbldossier", SqlDbType.Bit, 1, ParameterDirection.Input, True, 1, 0, "", DataRowVersion.Proposed, m_bBldossier))
            ' Output-only status; Update judges success by it alone.
            scmUpdateCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' If the connection is provider-owned and no transaction is pending, it is used as it
            ' stands, so the provider must have opened it beforehand.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Open()
            ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                ' Enlisting in the pending transaction lets several Update calls and other
                ' commands commit or roll back as one unit.
                scmUpdateCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
            End If

            ' If the procedure changes no row but still reports status 0, the method returns True,
            ' because the affected-row count from ExecuteNonQuery is not looked at.
            scmUpdateCommand.ExecuteNonQuery()

            ' Read only after execution, when SqlClient has filled in the output value.
            m_iErrorCode = scmUpdateCommand.Parameters("@iErrorCode").Value

            ' Only a status of exactly 0 counts as success; the message carries the status text so
            ' that it survives the wrapping in the Catch below.
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New Exception("Stored Procedure 'pr_dokument_Update' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return True
            End If

        Catch ex As Exception
            ' The caller sees clsDokument::Update with the real cause in InnerException; the
            ' object's fields are not rolled back and still hold the values that were sent.
            Throw New Exception("clsDokument::Update::Error occured.", ex)
        Finally
            ' Closes only a connection this object opened; a provider-owned one stays open for the
            ' rest of its transaction.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Close()
            End If
            ' Disposing the command does not touch the connection, which is handled in the lines
            ' above.
            scmUpdateCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Deletes a record from the database.
    ''' </summary>
    ''' <returns>
    ''' <list type="table">
    ''' <item>
    ''' <term>true</term>
    ''' <description>deletion succeeds</description>
    ''' </item>
    ''' </list>
    ''' </returns>
    ''' <remarks>
    ''' <list type="table">
    ''' <listheader>
    ''' <term></term> 
    ''' <description></description>
    ''' </listheader>
    ''' <item>
    ''' <term>Variable "iErrorCode" contains:</term>
    ''' <description>
    ''' <list type="bullet">
    ''' <item>
    ''' <term>0 = Success</term>
    ''' </item>
    ''' <item>
    ''' <term>-1 = Fehler</term>
    ''' </item>
    ''' </list>
    ''' </description>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Overrides Function Delete() As Boolean
        ' Calls pr_dokument_Delete with only the document id and the output status. No other field
        ' is read or changed, so afterwards the object still holds the deleted row's values and
        ' Insert could send them again.
        Dim scmDeleteCommand As SqlCommand = New SqlCommand

        scmDeleteCommand.CommandText = "dbo.[pr_dokument_Delete]"
        scmDeleteCommand.CommandType = CommandType.StoredProcedure
        scmDeleteCommand.Connection = m_scoMainConnection

        Try
            ' Only sDokumentid is needed. If the field is still Null because it was never set, it
            ' is sent as SQL NULL despite the non-nullable flag, and the procedure's status
            ' decides the outcome.
            scmDeleteCommand.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
            ' The status parameter, read back after the call, as in Insert and Update.
            scmDeleteCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Same ownership rule as the other methods: open a locally created connection,
            ' otherwise use the provider's connection and its transaction if one is pending.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Open()
            ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                ' Inside a pending transaction the delete only becomes permanent when the provider
                ' commits.
                scmDeleteCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
            End If

            ' The row count is discarded, so a delete that removes nothing still returns True when
            ' the procedure reports 0.
            scmDeleteCommand.ExecuteNonQuery()

            ' Taken from the output parameter after execution; it stays in m_iErrorCode for
            ' callers.
            m_iErrorCode = scmDeleteCommand.Parameters("@iErrorCode").Value

            ' A non-zero status turns into an exception here, so a False return value never
            ' occurs.
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New Exception("Stored Procedure 'pr_dokument_Delete' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                Return True
            End If

        Catch ex As Exception
            ' Wraps the server error or the status exception under the clsDokument::Delete
            ' message, with the cause kept as InnerException.
            Throw New Exception("clsDokument::Delete::Error occured.", ex)
        Finally
            ' Runs on every path; only a connection owned by this object is closed.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Close()
            End If
            ' Frees the command; the fields are left exactly as they were before the call.
            scmDeleteCommand.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads a specific record from the database.
    ''' </summary>
    ''' <returns>
    ''' <list type="table">
    ''' <item>
    ''' <term>DataTable</term>
    ''' <description>Contains the queried data</description>
    ''' </item>
    ''' </list>
    ''' </returns>
    ''' <remarks>
    ''' <list type="table">
    ''' <listheader>
    ''' <term></term> 
    ''' <description></description>
    ''' </listheader>
    ''' <item>
    ''' <term>Variable "iErrorCode" contains:</term>
    ''' <description>
    ''' <list type="bullet">
    ''' <item>
    ''' <term>0 = Success</term>
    ''' </item>
    ''' <item>
    ''' <term>-1 = Fehler</term>
    ''' </item>
    ''' </list>
    ''' </description>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Overrides Function SelectOne() As DataTable
        ' Calls pr_dokument_SelectOne for sDokumentid, returns the rows it yields as a new
        ' DataTable named dokument and, when there is at least one row, copies row 0 into every
        ' field, turning DBNull into the matching SqlTypes Null. Unlike the other four methods it
        ' both returns data and changes the object's state.
        Dim scmSelectCommand As SqlCommand = New SqlCommand

        ' Like the other methods, a named procedure call; the id is the only value that goes in.
        scmSelectCommand.CommandText = "dbo.[pr_dokument_SelectOne]"
        scmSelectCommand.CommandType = CommandType.StoredProcedure

        ' The name dokument is given to the DataTable only; the column names come from the
        ' procedure's result set, and every lookup below depends on them.
        Dim dtaReturn As DataTable = New DataTable("dokument")
        ' The adapter keeps a reference to the command, so the connection and parameters added
        ' after this line are still used by Fill.
        Dim daaSelectAdapter As SqlDataAdapter = New SqlDataAdapter(scmSelectCommand)
        ' Attached before the Try, like the other methods; opening still waits until inside the
        ' Try.
        scmSelectCommand.Connection = m_scoMainConnection

        Try
            ' The lookup key; a Null field is sent as NULL here, because only the property setter
            ' blocks Null.
            scmSelectCommand.Parameters.Add(New SqlParameter("@sdokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, False, 0, 0, "", DataRowVersion.Proposed, m_sDokumentid))
            ' The output status, readable only after the result set has been consumed.
            scmSelectCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Fill would open and close a closed connection by itself, but opening it here gives
            ' one explicit lifetime that the Finally closes; Fill leaves an already open
            ' connection open.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Open()
            ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                ' Reading inside the provider's transaction lets the select see that transaction's
                ' uncommitted changes and satisfies SqlClient's rule for commands on a connection
                ' with a pending transaction.
                scmSelectCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
            End If

            ' Fill reads the whole result set and closes its reader; SqlClient only delivers
            ' output parameter values after the reader is closed, which is why the status is read
            ' on the next line and not earlier.
            daaSelectAdapter.Fill(dtaReturn)

            ' The status is read after Fill, so a non-zero code is only noticed after the rows
            ' have already been loaded into the table.
            m_iErrorCode = scmSelectCommand.Parameters("@iErrorCode").Value

            ' On a non-zero status the filled table is discarded and the fields are left
            ' untouched, because the throw happens before the copy below.
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New Exception("Stored Procedure 'pr_dokument_SelectOne' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                ' With no rows nothing below runs: the fields keep whatever they held before, and
                ' the empty table is still returned with status 0. A caller detects a row that was
                ' not found by checking Rows.Count, not by catching an exception.
                If (dtaReturn.Rows.Count > 0) Then
                    ' dokumentid has no DBNull branch: a DBNull there makes CType throw
                    ' InvalidCastException, which the Catch wraps. This assignment writes the
                    ' field directly and so bypasses the sDokumentid setter's Null check.
                    m_sDokumentid = CType(dtaReturn.Rows(0)("dokumentid"), String)
                    ' Each column follows the same pattern: DBNull becomes the typed Null;
                    ' otherwise the value is converted with CType to the CLR type and widened
                    ' implicitly to the SqlTypes field. Example: mitarbeiternr holding 42 gives
                    ' SqlInt32 42, holding DBNull gives SqlInt32.Null, which a later Update sends
                    ' back as NULL.
                    If (dtaReturn.Rows(0)("mitarbeiternr") Is System.DBNull.Value) Then
                        m_iMitarbeiternr = SqlInt32.Null
                    Else
                        ' CType to Int32 also accepts other numeric column types whose value fits;
                        ' a value outside the Int32 range throws OverflowException, and the fields
                        ' assigned before it keep their new values.
                        m_iMitarbeiternr = CType(dtaReturn.Rows(0)("mitarbeiternr"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("mitarbeiternr1") Is System.DBNull.Value) Then
                        m_iMitarbeiternr1 = SqlInt32.Null
                    Else
                        m_iMitarbeiternr1 = CType(dtaReturn.Rows(0)("mitarbeiternr1"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("nrpar00") Is System.DBNull.Value) Then
                        m_iNrpar00 = SqlInt32.Null
                    Else
                        m_iNrpar00 = CType(dtaReturn.Rows(0)("nrpar00"), Int32)
                    End If
                    ' String columns are assigned as String and widened to SqlString; an empty
                    ' string stays an empty, non-Null SqlString.
                    If (dtaReturn.Rows(0)("dokumentidn") Is System.DBNull.Value) Then
                        m_sDokumentidn = SqlString.Null
                    Else
                        m_sDokumentidn = CType(dtaReturn.Rows(0)("dokumentidn"), String)
                    End If
                    If (dtaReturn.Rows(0)("dokumentname") Is System.DBNull.Value) Then
                        m_sDokumentname = SqlString.Null
                    Else
                        m_sDokumentname = CType(dtaReturn.Rows(0)("dokumentname"), String)
                    End If
                    If (dtaReturn.Rows(0)("ersteller") Is System.DBNull.Value) Then
                        m_iErsteller = SqlInt32.Null
                    Else
                        m_iErsteller = CType(dtaReturn.Rows(0)("ersteller"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("erstellerteam") Is System.DBNull.Value) Then
                        m_iErstellerteam = SqlInt32.Null
                    Else
                        m_iErstellerteam = CType(dtaReturn.Rows(0)("erstellerteam"), Int32)
                    End If
                    ' Datetime columns go through DateTime to SqlDateTime; a value outside the
                    ' 1753 to 9999 range of SqlDateTime would throw SqlTypeException at this
                    ' conversion.
                    If (dtaReturn.Rows(0)("erstelltam") Is System.DBNull.Value) Then
                        m_daErstelltam = SqlDateTime.Null
                    Else
                        m_daErstelltam = CType(dtaReturn.Rows(0)("erstelltam"), DateTime)
                    End If
                    If (dtaReturn.Rows(0)("mutierer") Is System.DBNull.Value) Then
                        m_iMutierer = SqlInt32.Null
                    Else
                        m_iMutierer = CType(dtaReturn.Rows(0)("mutierer"), Int32)
                    End If
                    ' The column name must be spelled exactly as the procedure returns it,
                    ' including the spelling shared with the field and parameter.
                    If (dtaReturn.Rows(0)("mutierertieam") Is System.DBNull.Value) Then
                        m_iMutierertieam = SqlInt32.Null
                    Else
                        m_iMutierertieam = CType(dtaReturn.Rows(0)("mutierertieam"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("mutiertam") Is System.DBNull.Value) Then
                        m_daMutiertam = SqlDateTime.Null
                    Else
                        m_daMutiertam = CType(dtaReturn.Rows(0)("mutiertam"), DateTime)
                    End If
                    If (dtaReturn.Rows(0)("speicherort") Is System.DBNull.Value) Then
                        m_sSpeicherort = SqlString.Null
                    Else
                        m_sSpeicherort = CType(dtaReturn.Rows(0)("speicherort"), String)
                    End If
                    ' A bit column arrives as Boolean; DBNull becomes SqlBoolean.Null rather than
                    ' False, so a missing flag is never mistaken for False.
                    If (dtaReturn.Rows(0)("gesperrt") Is System.DBNull.Value) Then
                        m_bGesperrt = SqlBoolean.Null
                    Else
                        m_bGesperrt = CType(dtaReturn.Rows(0)("gesperrt"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("gesperrt_durch") Is System.DBNull.Value) Then
                        m_iGesperrt_durch = SqlInt32.Null
                    Else
                        m_iGesperrt_durch = CType(dtaReturn.Rows(0)("gesperrt_durch"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("gesperrtam") Is System.DBNull.Value) Then
                        m_daGesperrtam = SqlDateTime.Null
                    Else
                        m_daGesperrtam = CType(dtaReturn.Rows(0)("gesperrtam"), DateTime)
                    End If
                    If (dtaReturn.Rows(0)("bezeichnung") Is System.DBNull.Value) Then
                        m_sBezeichnung = SqlString.Null
                    Else
                        m_sBezeichnung = CType(dtaReturn.Rows(0)("bezeichnung"), String)
                    End If
                    If (dtaReturn.Rows(0)("bemerkung") Is System.DBNull.Value) Then
                        m_sBemerkung = SqlString.Null
                    Else
                        m_sBemerkung = CType(dtaReturn.Rows(0)("bemerkung"), String)
                    End If
                    If (dtaReturn.Rows(0)("auserstuebernahme") Is System.DBNull.Value) Then
                        m_bAuserstuebernahme = SqlBoolean.Null
                    Else
                        m_bAuserstuebernahme = CType(dtaReturn.Rows(0)("auserstuebernahme"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("dokumenttypnr") Is System.DBNull.Value) Then
                        m_iDokumenttypnr = SqlInt32.Null
                    Else
                        m_iDokumenttypnr = CType(dtaReturn.Rows(0)("dokumenttypnr"), Int32)
                    End If
                    ' Once any branch throws, for example on a bad cast, the fields already
                    ' assigned above keep their new values while those below keep their old ones;
                    ' the exception is still wrapped and thrown.
                    If (dtaReturn.Rows(0)("unvollstaendig") Is System.DBNull.Value) Then
                        m_bUnvollstaendig = SqlBoolean.Null
                    Else
                        m_bUnvollstaendig = CType(dtaReturn.Rows(0)("unvollstaendig"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("bemerkunguvm") Is System.DBNull.Value) Then
                        m_sBemerkunguvm = SqlString.Null
                    Else
                        m_sBemerkunguvm = CType(dtaReturn.Rows(0)("bemerkunguvm"), String)
                    End If
                    If (dtaReturn.Rows(0)("bereit_zur_archivierung") Is System.DBNull.Value) Then
                        m_bBereit_zur_archivierung = SqlBoolean.Null
                    Else
                        m_bBereit_zur_archivierung = CType(dtaReturn.Rows(0)("bereit_zur_archivierung"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("ausgangsarchiviert") Is System.DBNull.Value) Then
                        m_bAusgangsarchiviert = SqlBoolean.Null
                    Else
                        m_bAusgangsarchiviert = CType(dtaReturn.Rows(0)("ausgangsarchiviert"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("datum_ausgangsarchivierung") Is System.DBNull.Value) Then
                        m_daDatum_ausgangsarchivierung = SqlDateTime.Null
                    Else
                        m_daDatum_ausgangsarchivierung = CType(dtaReturn.Rows(0)("datum_ausgangsarchivierung"), DateTime)
                    End If
                    If (dtaReturn.Rows(0)("ma_ausgangsarchivierung") Is System.DBNull.Value) Then
                        m_iMa_ausgangsarchivierung = SqlInt32.Null
                    Else
                        m_iMa_ausgangsarchivierung = CType(dtaReturn.Rows(0)("ma_ausgangsarchivierung"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("zu_retournieren") Is System.DBNull.Value) Then
                        m_bZu_retournieren = SqlBoolean.Null
                    Else
                        m_bZu_retournieren = CType(dtaReturn.Rows(0)("zu_retournieren"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("eingangsarchiviert") Is System.DBNull.Value) Then
                        m_bEingangsarchiviert = SqlBoolean.Null
                    Else
                        m_bEingangsarchiviert = CType(dtaReturn.Rows(0)("eingangsarchiviert"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("datum_eingangsarchivierung") Is System.DBNull.Value) Then
                        m_daDatum_eingangsarchivierung = SqlDateTime.Null
                    Else
                        m_daDatum_eingangsarchivierung = CType(dtaReturn.Rows(0)("datum_eingangsarchivierung"), DateTime)
                    End If
                    If (dtaReturn.Rows(0)("ma_eingangsarchivierung") Is System.DBNull.Value) Then
                        m_iMa_eingangsarchivierung = SqlInt32.Null
                    Else
                        m_iMa_eingangsarchivierung = CType(dtaReturn.Rows(0)("ma_eingangsarchivierung"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("status_edoka_batch_ausgang") Is System.DBNull.Value) Then
                        m_iStatus_edoka_batch_ausgang = SqlInt32.Null
                    Else
                        m_iStatus_edoka_batch_ausgang = CType(dtaReturn.Rows(0)("status_edoka_batch_ausgang"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("status_edoka_batch_eingang") Is System.DBNull.Value) Then
                        m_iStatus_edoka_batch_eingang = SqlInt32.Null
                    Else
                        m_iStatus_edoka_batch_eingang = CType(dtaReturn.Rows(0)("status_edoka_batch_eingang"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("loeschgrund") Is System.DBNull.Value) Then
                        m_sLoeschgrund = SqlString.Null
                    Else
                        m_sLoeschgrund = CType(dtaReturn.Rows(0)("loeschgrund"), String)
                    End If
                    If (dtaReturn.Rows(0)("coldstatus") Is System.DBNull.Value) Then
                        m_iColdstatus = SqlInt32.Null
                    Else
                        m_iColdstatus = CType(dtaReturn.Rows(0)("coldstatus"), Int32)
                    End If
                    ' The widest string column; it is read into the field in full, and only on
                    ' sending is it limited to 1024 characters.
                    If (dtaReturn.Rows(0)("versandadresse") Is System.DBNull.Value) Then
                        m_sVersandadresse = SqlString.Null
                    Else
                        m_sVersandadresse = CType(dtaReturn.Rows(0)("versandadresse"), String)
                    End If
                    If (dtaReturn.Rows(0)("barcodenr") Is System.DBNull.Value) Then
                        m_iBarcodenr = SqlInt32.Null
                    Else
                        m_iBarcodenr = CType(dtaReturn.Rows(0)("barcodenr"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("colddokumentid") Is System.DBNull.Value) Then
                        m_sColddokumentid = SqlString.Null
                    Else
                        m_sColddokumentid = CType(dtaReturn.Rows(0)("colddokumentid"), String)
                    End If
                    If (dtaReturn.Rows(0)("amsdokument") Is System.DBNull.Value) Then
                        m_bAmsdokument = SqlBoolean.Null
                    Else
                        m_bAmsdokument = CType(dtaReturn.Rows(0)("amsdokument"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("verantwortlich") Is System.DBNull.Value) Then
                        m_iVerantwortlich = SqlInt32.Null
                    Else
                        m_iVerantwortlich = CType(dtaReturn.Rows(0)("verantwortlich"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("zustaendiger") Is System.DBNull.Value) Then
                        m_iZustaendiger = SqlInt32.Null
                    Else
                        m_iZustaendiger = CType(dtaReturn.Rows(0)("zustaendiger"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("unterschriftlinks") Is System.DBNull.Value) Then
                        m_iUnterschriftlinks = SqlInt32.Null
                    Else
                        m_iUnterschriftlinks = CType(dtaReturn.Rows(0)("unterschriftlinks"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("unterschriftrechts") Is System.DBNull.Value) Then
                        m_iUnterschriftrechts = SqlInt32.Null
                    Else
                        m_iUnterschriftrechts = CType(dtaReturn.Rows(0)("unterschriftrechts"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("postzustellung") Is System.DBNull.Value) Then
                        m_iPostzustellung = SqlInt32.Null
                    Else
                        m_iPostzustellung = CType(dtaReturn.Rows(0)("postzustellung"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("aktiv") Is System.DBNull.Value) Then
                        m_bAktiv = SqlBoolean.Null
                    Else
                        m_bAktiv = CType(dtaReturn.Rows(0)("aktiv"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("statusnr") Is System.DBNull.Value) Then
                        m_iStatusnr = SqlInt32.Null
                    Else
                        m_iStatusnr = CType(dtaReturn.Rows(0)("statusnr"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("zustaendig_kube") Is System.DBNull.Value) Then
                        m_bZustaendig_kube = SqlBoolean.Null
                    Else
                        m_bZustaendig_kube = CType(dtaReturn.Rows(0)("zustaendig_kube"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("zustelladresse") Is System.DBNull.Value) Then
                        m_sZustelladresse = SqlString.Null
                    Else
                        m_sZustelladresse = CType(dtaReturn.Rows(0)("zustelladresse"), String)
                    End If
                    If (dtaReturn.Rows(0)("vertraulich") Is System.DBNull.Value) Then
                        m_bVertraulich = SqlBoolean.Null
                    Else
                        m_bVertraulich = CType(dtaReturn.Rows(0)("vertraulich"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("erstellungsdatum") Is System.DBNull.Value) Then
                        m_daErstellungsdatum = SqlDateTime.Null
                    Else
                        m_daErstellungsdatum = CType(dtaReturn.Rows(0)("erstellungsdatum"), DateTime)
                    End If
                    If (dtaReturn.Rows(0)("archivierungsdatum") Is System.DBNull.Value) Then
                        m_daArchivierungsdatum = SqlDateTime.Null
                    Else
                        m_daArchivierungsdatum = CType(dtaReturn.Rows(0)("archivierungsdatum"), DateTime)
                    End If
                    If (dtaReturn.Rows(0)("termin") Is System.DBNull.Value) Then
                        m_daTermin = SqlDateTime.Null
                    Else
                        m_daTermin = CType(dtaReturn.Rows(0)("termin"), DateTime)
                    End If
                    ' mutiererteam and the earlier mutierertieam are two separate columns loaded
                    ' into two separate fields.
                    If (dtaReturn.Rows(0)("mutiererteam") Is System.DBNull.Value) Then
                        m_iMutiererteam = SqlInt32.Null
                    Else
                        m_iMutiererteam = CType(dtaReturn.Rows(0)("mutiererteam"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("anredezustelladresse") Is System.DBNull.Value) Then
                        m_sAnredezustelladresse = SqlString.Null
                    Else
                        m_sAnredezustelladresse = CType(dtaReturn.Rows(0)("anredezustelladresse"), String)
                    End If
                    If (dtaReturn.Rows(0)("dokdurchkubeweitergegeben") Is System.DBNull.Value) Then
                        m_iDokdurchkubeweitergegeben = SqlInt32.Null
                    Else
                        m_iDokdurchkubeweitergegeben = CType(dtaReturn.Rows(0)("dokdurchkubeweitergegeben"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("bck") Is System.DBNull.Value) Then
                        m_iBck = SqlInt32.Null
                    Else
                        m_iBck = CType(dtaReturn.Rows(0)("bck"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("bearbeitungszeit_in_minuten") Is System.DBNull.Value) Then
                        m_iBearbeitungszeit_in_minuten = SqlInt32.Null
                    Else
                        m_iBearbeitungszeit_in_minuten = CType(dtaReturn.Rows(0)("bearbeitungszeit_in_minuten"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("monierung_in_tagen") Is System.DBNull.Value) Then
                        m_iMonierung_in_tagen = SqlInt32.Null
                    Else
                        m_iMonierung_in_tagen = CType(dtaReturn.Rows(0)("monierung_in_tagen"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("aufbewahrung_elektronisch") Is System.DBNull.Value) Then
                        m_iAufbewahrung_elektronisch = SqlInt32.Null
                    Else
                        m_iAufbewahrung_elektronisch = CType(dtaReturn.Rows(0)("aufbewahrung_elektronisch"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("aufbewahrung_phaysisch") Is System.DBNull.Value) Then
                        m_iAufbewahrung_phaysisch = SqlInt32.Null
                    Else
                        m_iAufbewahrung_phaysisch = CType(dtaReturn.Rows(0)("aufbewahrung_phaysisch"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("in_edoka_datenbank") Is System.DBNull.Value) Then
                        m_iIn_edoka_datenbank = SqlInt32.Null
                    Else
                        m_iIn_edoka_datenbank = CType(dtaReturn.Rows(0)("in_edoka_datenbank"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("bearbeitung_nach_abschluss") Is System.DBNull.Value) Then
                        m_iBearbeitung_nach_abschluss = SqlInt32.Null
                    Else
                        m_iBearbeitung_nach_abschluss = CType(dtaReturn.Rows(0)("bearbeitung_nach_abschluss"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("coldfolder") Is System.DBNull.Value) Then
                        m_sColdfolder = SqlString.Null
                    Else
                        m_sColdfolder = CType(dtaReturn.Rows(0)("coldfolder"), String)
                    End If
                    If (dtaReturn.Rows(0)("coldschema") Is System.DBNull.Value) Then
                        m_sColdschema = SqlString.Null
                    Else
                        m_sColdschema = CType(dtaReturn.Rows(0)("coldschema"), String)
                    End If
                    If (dtaReturn.Rows(0)("erinnerungam") Is System.DBNull.Value) Then
                        m_daErinnerungam = SqlDateTime.Null
                    Else
                        m_daErinnerungam = CType(dtaReturn.Rows(0)("erinnerungam"), DateTime)
                    End If
                    ' DataRow lookups by column name fall back to a case-insensitive match when no
                    ' exact-case column exists, so the mixed casing of names such as FANummer1 and
                    ' fanummer3 only matters if two columns differ by case alone.
                    If (dtaReturn.Rows(0)("FANummer1") Is System.DBNull.Value) Then
                        m_sFANummer1 = SqlString.Null
                    Else
                        m_sFANummer1 = CType(dtaReturn.Rows(0)("FANummer1"), String)
                    End If
                    If (dtaReturn.Rows(0)("FANummer2") Is System.DBNull.Value) Then
                        m_sFANummer2 = SqlString.Null
                    Else
                        m_sFANummer2 = CType(dtaReturn.Rows(0)("FANummer2"), String)
                    End If
                    If (dtaReturn.Rows(0)("fapartnerwechsel") Is System.DBNull.Value) Then
                        m_bFapartnerwechsel = SqlBoolean.Null
                    Else
                        m_bFapartnerwechsel = CType(dtaReturn.Rows(0)("fapartnerwechsel"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("FAStatuswechsel") Is System.DBNull.Value) Then
                        m_bFAStatuswechsel = SqlBoolean.Null
                    Else
                        m_bFAStatuswechsel = CType(dtaReturn.Rows(0)("FAStatuswechsel"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("FAVerantwortlicherwechsel") Is System.DBNull.Value) Then
                        m_bFAVerantwortlicherwechsel = SqlBoolean.Null
                    Else
                        m_bFAVerantwortlicherwechsel = CType(dtaReturn.Rows(0)("FAVerantwortlicherwechsel"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("BedRDokumentid") Is System.DBNull.Value) Then
                        m_sBedRDokumentid = SqlString.Null
                    Else
                        m_sBedRDokumentid = CType(dtaReturn.Rows(0)("BedRDokumentid"), String)
                    End If
                    If (dtaReturn.Rows(0)("BedRRetourniert") Is System.DBNull.Value) Then
                        m_bBedRRetourniert = SqlBoolean.Null
                    Else
                        m_bBedRRetourniert = CType(dtaReturn.Rows(0)("BedRRetourniert"), Boolean)
                    End If
                    ' Read as an integer count; Null stays Null and no default number of days is
                    ' substituted here.
                    If (dtaReturn.Rows(0)("BRVernichtungnachTagen") Is System.DBNull.Value) Then
                        m_iBRVernichtungnachTagen = SqlInt32.Null
                    Else
                        m_iBRVernichtungnachTagen = CType(dtaReturn.Rows(0)("BRVernichtungnachTagen"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("officedokumentgeloescht") Is System.DBNull.Value) Then
                        m_bOfficedokumentgeloescht = SqlBoolean.Null
                    Else
                        m_bOfficedokumentgeloescht = CType(dtaReturn.Rows(0)("officedokumentgeloescht"), Boolean)
                    End If
                    If (dtaReturn.Rows(0)("fanummer3") Is System.DBNull.Value) Then
                        m_sFanummer3 = SqlString.Null
                    Else
                        m_sFanummer3 = CType(dtaReturn.Rows(0)("fanummer3"), String)
                    End If
                    If (dtaReturn.Rows(0)("vvnr") Is System.DBNull.Value) Then
                        m_sVvnr = SqlString.Null
                    Else
                        m_sVvnr = CType(dtaReturn.Rows(0)("vvnr"), String)
                    End If
                    ' Each name lookup is repeated for the null test and again for the value, one
                    ' branch per column down to bldossier.
                    If (dtaReturn.Rows(0)("AnzeigeStatus") Is System.DBNull.Value) Then
                        m_iAnzeigeStatus = SqlInt32.Null
                    Else
                        m_iAnzeigeStatus = CType(dtaReturn.Rows(0)("AnzeigeStatus"), Int32)
                    End If
                    If (dtaReturn.Rows(0)("bl_scan") Is System.DBNull.Value) Then
                        m_bBl_scan = SqlBoolean.Null
                    Else
                        m_bBl_scan = CType(dtaReturn.Rows(0)("bl_scan"), Boolean)
                    End If
                    ' The last column copied; after it every field mirrors row 0 of the result.
                    If (dtaReturn.Rows(0)("bldossier") Is System.DBNull.Value) Then
                        m_bBldossier = SqlBoolean.Null
                    Else
                        m_bBldossier = CType(dtaReturn.Rows(0)("bldossier"), Boolean)
                    End If
                End If
                ' Returned both in the one-row and in the empty case; the table is created per
                ' call, is not kept by the object and belongs to the caller.
                Return dtaReturn
            End If

        Catch ex As Exception
            ' Wraps a cast error, a server error or the status exception under the
            ' clsDokument::SelectOne message, with the cause kept as InnerException.
            Throw New Exception("clsDokument::SelectOne::Error occured.", ex)
        Finally
            ' Closes only a connection this object opened; the returned DataTable does not need an
            ' open connection.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Close()
            End If
            ' The command is disposed after the Return has already captured the table.
            scmSelectCommand.Dispose()
            ' Disposing the adapter does not dispose or clear the returned DataTable.
            daaSelectAdapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Reads all records from the database.
    ''' </summary>
    ''' <returns>
    ''' <list type="table">
    ''' <item>
    ''' <term>DataTable</term>
    ''' <description>Contains the queried data</description>
    ''' </item>
    ''' </list>
    ''' </returns>
    ''' <remarks>
    ''' <list type="table">
    ''' <listheader>
    ''' <term></term> 
    ''' <description></description>
    ''' </listheader>
    ''' <item>
    ''' <term>Variable "iErrorCode" contains:</term>
    ''' <description>
    ''' <list type="bullet">
    ''' <item>
    ''' <term>0 = Success</term>
    ''' </item>
    ''' <item>
    ''' <term>-1 = Fehler</term>
    ''' </item>
    ''' </list>
    ''' </description>
    ''' </item>
    ''' </list>
    ''' </remarks>
    Public Overrides Function SelectAll() As DataTable
        ' Calls pr_dokument_SelectAll with no input parameters and returns every row it yields in
        ' a new DataTable. Unlike SelectOne it leaves all fields of the object untouched, so it
        ' works on any instance regardless of sDokumentid.
        Dim scmSelectCommand As SqlCommand = New SqlCommand

        scmSelectCommand.CommandText = "dbo.[pr_dokument_SelectAll]"
        scmSelectCommand.CommandType = CommandType.StoredProcedure

        ' A fresh table on every call; repeated calls never accumulate rows into one table.
        Dim dtaReturn As DataTable = New DataTable("dokument")
        ' The adapter wraps the command; the connection assigned on the next line is still used by
        ' Fill.
        Dim daaSelectAdapter As SqlDataAdapter = New SqlDataAdapter(scmSelectCommand)
        scmSelectCommand.Connection = m_scoMainConnection

        Try
            ' The status is the only parameter; no field value is sent.
            scmSelectCommand.Parameters.Add(New SqlParameter("@iErrorCode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, m_iErrorCode))

            ' Same ownership rule as SelectOne: open a locally created connection, otherwise use
            ' the provider's one as it stands.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Open()
            ElseIf m_cpMainConnectionProvider.bIsTransactionPending = True Then
                ' Inside a pending transaction the rows include that transaction's uncommitted
                ' changes.
                scmSelectCommand.Transaction = m_cpMainConnectionProvider.stCurrentTransaction
            End If

            ' Loads the whole result set into memory at once; the output status becomes readable
            ' only after this completes.
            daaSelectAdapter.Fill(dtaReturn)

            ' Read after Fill for the same reason as in SelectOne.
            m_iErrorCode = scmSelectCommand.Parameters("@iErrorCode").Value

            ' A non-zero status discards the already filled table by throwing instead of returning
            ' it.
            If Not (m_iErrorCode.Equals(New SqlInt32(0))) Then
                Throw New Exception("Stored Procedure 'pr_dokument_SelectAll' reported the ErrorCode: " & m_iErrorCode.ToString())
            Else
                ' An empty table with status 0 is returned normally, not treated as an error.
                Return dtaReturn
            End If

        Catch ex As Exception
            ' All failures leave under the clsDokument::SelectAll message with the cause kept as
            ' InnerException.
            Throw New Exception("clsDokument::SelectAll::Error occured.", ex)
        Finally
            ' Runs on every path; a provider-owned connection stays open.
            If (m_bMainConnectionIsCreatedLocal = True) Then
                m_scoMainConnection.Close()
            End If
            ' Frees the command; the returned table stays usable afterwards.
            scmSelectCommand.Dispose()
            ' Disposing the adapter leaves the returned DataTable intact for the caller.
            daaSelectAdapter.Dispose()
        End Try
    End Function
#End Region

#Region " Properties "
    ''' <summary>
    ''' The only property with a check: Null is rejected because the id is the key parameter of four
    ''' procedures. An empty string is not Null and passes; its length is not checked either, so
    ''' anything beyond 22 characters is cut when sent.
    ''' </summary>
    Public Property sDokumentid() As SqlString
        Get
            Return m_sDokumentid
        End Get
        Set(ByVal Value As SqlString)
            ' Throwing before the assignment leaves the previous id in place, so a rejected Null
            ' does not clear the key.
            If (Value.IsNull) Then
                Throw New ArgumentOutOfRangeException("sDokumentid", "sDokumentid can't be NULL")
            End If
            ' Stores the id that Delete, SelectOne and Update will use on their next call.
            m_sDokumentid = Value
        End Set
    End Property

    ''' <summary>
    ''' This and every following property read and write their field directly with no checks; a Null
    ''' value is stored and later sent as NULL by Insert and Update.
    ''' </summary>
    Public Property iMitarbeiternr() As SqlInt32
        Get
            Return m_iMitarbeiternr
        End Get
        Set(ByVal Value As SqlInt32)
            m_iMitarbeiternr = Value
        End Set
    End Property

    Public Property iMitarbeiternr1() As SqlInt32
        Get
            Return m_iMitarbeiternr1
        End Get
        Set(ByVal Value As SqlInt32)
            m_iMitarbeiternr1 = Value
        End Set
    End Property

    Public Property iNrpar00() As SqlInt32
        Get
            Return m_iNrpar00
        End Get
        Set(ByVal Value As SqlInt32)
            m_iNrpar00 = Value
        End Set
    End Property

    ''' <summary>
    ''' No length check here; values longer than 20 characters are cut when sent as VarChar(20).
    ''' </summary>
    Public Property sDokumentidn() As SqlString
        Get
            Return m_sDokumentidn
        End Get
        Set(ByVal Value As SqlString)
            m_sDokumentidn = Value
        End Set
    End Property

    Public Property sDokumentname() As SqlString
        Get
            Return m_sDokumentname
        End Get
        Set(ByVal Value As SqlString)
            m_sDokumentname = Value
        End Set
    End Property

    Public Property iErsteller() As SqlInt32
        Get
            Return m_iErsteller
        End Get
        Set(ByVal Value As SqlInt32)
            m_iErsteller = Value
        End Set
    End Property

    Public Property iErstellerteam() As SqlInt32
        Get
            Return m_iErstellerteam
        End Get
        Set(ByVal Value As SqlInt32)
            m_iErstellerteam = Value
        End Set
    End Property

    ''' <summary>
    ''' Callers can assign a DateTime, which converts to SqlDateTime; DateTime.MinValue, year 1, is
    ''' below the 1753 minimum and throws SqlTypeException during that conversion.
    ''' </summary>
    Public Property daErstelltam() As SqlDateTime
        Get
            Return m_daErstelltam
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daErstelltam = Value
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

    ''' <summary>
    ''' Separate from iMutiererteam further down; each feeds its own parameter and its own column.
    ''' </summary>
    Public Property iMutierertieam() As SqlInt32
        Get
            Return m_iMutierertieam
        End Get
        Set(ByVal Value As SqlInt32)
            m_iMutierertieam = Value
        End Set
    End Property

    Public Property daMutiertam() As SqlDateTime
        Get
            Return m_daMutiertam
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daMutiertam = Value
        End Set
    End Property

    Public Property sSpeicherort() As SqlString
        Get
            Return m_sSpeicherort
        End Get
        Set(ByVal Value As SqlString)
            m_sSpeicherort = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning False is different from assigning SqlBoolean.Null: the first is sent as bit 0, the
    ''' second as NULL.
    ''' </summary>
    Public Property bGesperrt() As SqlBoolean
        Get
            Return m_bGesperrt
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bGesperrt = Value
        End Set
    End Property

    Public Property iGesperrt_durch() As SqlInt32
        Get
            Return m_iGesperrt_durch
        End Get
        Set(ByVal Value As SqlInt32)
            m_iGesperrt_durch = Value
        End Set
    End Property

    Public Property daGesperrtam() As SqlDateTime
        Get
            Return m_daGesperrtam
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daGesperrtam = Value
        End Set
    End Property

    Public Property sBezeichnung() As SqlString
        Get
            Return m_sBezeichnung
        End Get
        Set(ByVal Value As SqlString)
            m_sBezeichnung = Value
        End Set
    End Property

    Public Property sBemerkung() As SqlString
        Get
            Return m_sBemerkung
        End Get
        Set(ByVal Value As SqlString)
            m_sBemerkung = Value
        End Set
    End Property

    Public Property bAuserstuebernahme() As SqlBoolean
        Get
            Return m_bAuserstuebernahme
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bAuserstuebernahme = Value
        End Set
    End Property

    Public Property iDokumenttypnr() As SqlInt32
        Get
            Return m_iDokumenttypnr
        End Get
        Set(ByVal Value As SqlInt32)
            m_iDokumenttypnr = Value
        End Set
    End Property

    Public Property bUnvollstaendig() As SqlBoolean
        Get
            Return m_bUnvollstaendig
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bUnvollstaendig = Value
        End Set
    End Property

    Public Property sBemerkunguvm() As SqlString
        Get
            Return m_sBemerkunguvm
        End Get
        Set(ByVal Value As SqlString)
            m_sBemerkunguvm = Value
        End Set
    End Property

    Public Property bBereit_zur_archivierung() As SqlBoolean
        Get
            Return m_bBereit_zur_archivierung
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bBereit_zur_archivierung = Value
        End Set
    End Property

    Public Property bAusgangsarchiviert() As SqlBoolean
        Get
            Return m_bAusgangsarchiviert
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bAusgangsarchiviert = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this date does not change bAusgangsarchiviert; the class keeps no link between
    ''' related fields, so callers must set each one themselves.
    ''' </summary>
    Public Property daDatum_ausgangsarchivierung() As SqlDateTime
        Get
            Return m_daDatum_ausgangsarchivierung
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daDatum_ausgangsarchivierung = Value
        End Set
    End Property

    Public Property iMa_ausgangsarchivierung() As SqlInt32
        Get
            Return m_iMa_ausgangsarchivierung
        End Get
        Set(ByVal Value As SqlInt32)
            m_iMa_ausgangsarchivierung = Value
        End Set
    End Property

    Public Property bZu_retournieren() As SqlBoolean
        Get
            Return m_bZu_retournieren
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bZu_retournieren = Value
        End Set
    End Property

    Public Property bEingangsarchiviert() As SqlBoolean
        Get
            Return m_bEingangsarchiviert
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bEingangsarchiviert = Value
        End Set
    End Property

    Public Property daDatum_eingangsarchivierung() As SqlDateTime
        Get
            Return m_daDatum_eingangsarchivierung
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daDatum_eingangsarchivierung = Value
        End Set
    End Property

    Public Property iMa_eingangsarchivierung() As SqlInt32
        Get
            Return m_iMa_eingangsarchivierung
        End Get
        Set(ByVal Value As SqlInt32)
            m_iMa_eingangsarchivierung = Value
        End Set
    End Property

    Public Property iStatus_edoka_batch_ausgang() As SqlInt32
        Get
            Return m_iStatus_edoka_batch_ausgang
        End Get
        Set(ByVal Value As SqlInt32)
            m_iStatus_edoka_batch_ausgang = Value
        End Set
    End Property

    Public Property iStatus_edoka_batch_eingang() As SqlInt32
        Get
            Return m_iStatus_edoka_batch_eingang
        End Get
        Set(ByVal Value As SqlInt32)
            m_iStatus_edoka_batch_eingang = Value
        End Set
    End Property

    Public Property sLoeschgrund() As SqlString
        Get
            Return m_sLoeschgrund
        End Get
        Set(ByVal Value As SqlString)
            m_sLoeschgrund = Value
        End Set
    End Property

    Public Property iColdstatus() As SqlInt32
        Get
            Return m_iColdstatus
        End Get
        Set(ByVal Value As SqlInt32)
            m_iColdstatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds up to 1024 characters as sent; anything longer is stored here in full and only cut at
    ''' the parameter.
    ''' </summary>
    Public Property sVersandadresse() As SqlString
        Get
            Return m_sVersandadresse
        End Get
        Set(ByVal Value As SqlString)
            m_sVersandadresse = Value
        End Set
    End Property

    Public Property iBarcodenr() As SqlInt32
        Get
            Return m_iBarcodenr
        End Get
        Set(ByVal Value As SqlInt32)
            m_iBarcodenr = Value
        End Set
    End Property

    Public Property sColddokumentid() As SqlString
        Get
            Return m_sColddokumentid
        End Get
        Set(ByVal Value As SqlString)
            m_sColddokumentid = Value
        End Set
    End Property

    Public Property bAmsdokument() As SqlBoolean
        Get
            Return m_bAmsdokument
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bAmsdokument = Value
        End Set
    End Property

    Public Property iVerantwortlich() As SqlInt32
        Get
            Return m_iVerantwortlich
        End Get
        Set(ByVal Value As SqlInt32)
            m_iVerantwortlich = Value
        End Set
    End Property

    Public Property iZustaendiger() As SqlInt32
        Get
            Return m_iZustaendiger
        End Get
        Set(ByVal Value As SqlInt32)
            m_iZustaendiger = Value
        End Set
    End Property

    Public Property iUnterschriftlinks() As SqlInt32
        Get
            Return m_iUnterschriftlinks
        End Get
        Set(ByVal Value As SqlInt32)
            m_iUnterschriftlinks = Value
        End Set
    End Property

    Public Property iUnterschriftrechts() As SqlInt32
        Get
            Return m_iUnterschriftrechts
        End Get
        Set(ByVal Value As SqlInt32)
            m_iUnterschriftrechts = Value
        End Set
    End Property

    Public Property iPostzustellung() As SqlInt32
        Get
            Return m_iPostzustellung
        End Get
        Set(ByVal Value As SqlInt32)
            m_iPostzustellung = Value
        End Set
    End Property

    Public Property bAktiv() As SqlBoolean
        Get
            Return m_bAktiv
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bAktiv = Value
        End Set
    End Property

    ''' <summary>
    ''' Any Int32 value or Null is accepted; no allowed set of status numbers is enforced here.
    ''' </summary>
    Public Property iStatusnr() As SqlInt32
        Get
            Return m_iStatusnr
        End Get
        Set(ByVal Value As SqlInt32)
            m_iStatusnr = Value
        End Set
    End Property

    Public Property bZustaendig_kube() As SqlBoolean
        Get
            Return m_bZustaendig_kube
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bZustaendig_kube = Value
        End Set
    End Property

    Public Property sZustelladresse() As SqlString
        Get
            Return m_sZustelladresse
        End Get
        Set(ByVal Value As SqlString)
            m_sZustelladresse = Value
        End Set
    End Property

    Public Property bVertraulich() As SqlBoolean
        Get
            Return m_bVertraulich
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bVertraulich = Value
        End Set
    End Property

    ''' <summary>
    ''' Like every SqlDateTime property, assigning Null sends NULL, while a date before 1753 cannot
    ''' be represented and fails on conversion.
    ''' </summary>
    Public Property daErstellungsdatum() As SqlDateTime
        Get
            Return m_daErstellungsdatum
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daErstellungsdatum = Value
        End Set
    End Property

    Public Property daArchivierungsdatum() As SqlDateTime
        Get
            Return m_daArchivierungsdatum
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daArchivierungsdatum = Value
        End Set
    End Property

    Public Property daTermin() As SqlDateTime
        Get
            Return m_daTermin
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daTermin = Value
        End Set
    End Property

    Public Property iMutiererteam() As SqlInt32
        Get
            Return m_iMutiererteam
        End Get
        Set(ByVal Value As SqlInt32)
            m_iMutiererteam = Value
        End Set
    End Property

    Public Property sAnredezustelladresse() As SqlString
        Get
            Return m_sAnredezustelladresse
        End Get
        Set(ByVal Value As SqlString)
            m_sAnredezustelladresse = Value
        End Set
    End Property

    Public Property iDokdurchkubeweitergegeben() As SqlInt32
        Get
            Return m_iDokdurchkubeweitergegeben
        End Get
        Set(ByVal Value As SqlInt32)
            m_iDokdurchkubeweitergegeben = Value
        End Set
    End Property

    Public Property iBck() As SqlInt32
        Get
            Return m_iBck
        End Get
        Set(ByVal Value As SqlInt32)
            m_iBck = Value
        End Set
    End Property

    Public Property iBearbeitungszeit_in_minuten() As SqlInt32
        Get
            Return m_iBearbeitungszeit_in_minuten
        End Get
        Set(ByVal Value As SqlInt32)
            m_iBearbeitungszeit_in_minuten = Value
        End Set
    End Property

    Public Property iMonierung_in_tagen() As SqlInt32
        Get
            Return m_iMonierung_in_tagen
        End Get
        Set(ByVal Value As SqlInt32)
            m_iMonierung_in_tagen = Value
        End Set
    End Property

    Public Property iAufbewahrung_elektronisch() As SqlInt32
        Get
            Return m_iAufbewahrung_elektronisch
        End Get
        Set(ByVal Value As SqlInt32)
            m_iAufbewahrung_elektronisch = Value
        End Set
    End Property

    Public Property iAufbewahrung_phaysisch() As SqlInt32
        Get
            Return m_iAufbewahrung_phaysisch
        End Get
        Set(ByVal Value As SqlInt32)
            m_iAufbewahrung_phaysisch = Value
        End Set
    End Property

    Public Property iIn_edoka_datenbank() As SqlInt32
        Get
            Return m_iIn_edoka_datenbank
        End Get
        Set(ByVal Value As SqlInt32)
            m_iIn_edoka_datenbank = Value
        End Set
    End Property

    Public Property iBearbeitung_nach_abschluss() As SqlInt32
        Get
            Return m_iBearbeitung_nach_abschluss
        End Get
        Set(ByVal Value As SqlInt32)
            m_iBearbeitung_nach_abschluss = Value
        End Set
    End Property

    Public Property sColdfolder() As SqlString
        Get
            Return m_sColdfolder
        End Get
        Set(ByVal Value As SqlString)
            m_sColdfolder = Value
        End Set
    End Property

    Public Property sColdschema() As SqlString
        Get
            Return m_sColdschema
        End Get
        Set(ByVal Value As SqlString)
            m_sColdschema = Value
        End Set
    End Property

    Public Property daErinnerungam() As SqlDateTime
        Get
            Return m_daErinnerungam
        End Get
        Set(ByVal Value As SqlDateTime)
            m_daErinnerungam = Value
        End Set
    End Property

    ''' <summary>
    ''' Sent as VarChar(128), like sFANummer2 and sFanummer3; no check links the three values.
    ''' </summary>
    Public Property sFANummer1() As SqlString
        Get
            Return m_sFANummer1
        End Get
        Set(ByVal Value As SqlString)
            m_sFANummer1 = Value
        End Set
    End Property

    Public Property sFANummer2() As SqlString
        Get
            Return m_sFANummer2
        End Get
        Set(ByVal Value As SqlString)
            m_sFANummer2 = Value
        End Set
    End Property

    Public Property bFapartnerwechsel() As SqlBoolean
        Get
            Return m_bFapartnerwechsel
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bFapartnerwechsel = Value
        End Set
    End Property

    Public Property bFAStatuswechsel() As SqlBoolean
        Get
            Return m_bFAStatuswechsel
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bFAStatuswechsel = Value
        End Set
    End Property

    Public Property bFAVerantwortlicherwechsel() As SqlBoolean
        Get
            Return m_bFAVerantwortlicherwechsel
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bFAVerantwortlicherwechsel = Value
        End Set
    End Property

    ''' <summary>
    ''' Same width as sDokumentid, but Null is allowed here and is sent as NULL.
    ''' </summary>
    Public Property sBedRDokumentid() As SqlString
        Get
            Return m_sBedRDokumentid
        End Get
        Set(ByVal Value As SqlString)
            m_sBedRDokumentid = Value
        End Set
    End Property

    Public Property bBedRRetourniert() As SqlBoolean
        Get
            Return m_bBedRRetourniert
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bBedRRetourniert = Value
        End Set
    End Property

    Public Property iBRVernichtungnachTagen() As SqlInt32
        Get
            Return m_iBRVernichtungnachTagen
        End Get
        Set(ByVal Value As SqlInt32)
            m_iBRVernichtungnachTagen = Value
        End Set
    End Property

    Public Property bOfficedokumentgeloescht() As SqlBoolean
        Get
            Return m_bOfficedokumentgeloescht
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bOfficedokumentgeloescht = Value
        End Set
    End Property

    Public Property sFanummer3() As SqlString
        Get
            Return m_sFanummer3
        End Get
        Set(ByVal Value As SqlString)
            m_sFanummer3 = Value
        End Set
    End Property

    ''' <summary>
    ''' Values longer than 25 characters are cut when sent; nothing in the property warns about it.
    ''' </summary>
    Public Property sVvnr() As SqlString
        Get
            Return m_sVvnr
        End Get
        Set(ByVal Value As SqlString)
            m_sVvnr = Value
        End Set
    End Property

    Public Property iAnzeigeStatus() As SqlInt32
        Get
            Return m_iAnzeigeStatus
        End Get
        Set(ByVal Value As SqlInt32)
            m_iAnzeigeStatus = Value
        End Set
    End Property

    Public Property bBl_scan() As SqlBoolean
        Get
            Return m_bBl_scan
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bBl_scan = Value
        End Set
    End Property

    ''' <summary>
    ''' The last property; like the others it only stores the value, which takes effect in the
    ''' database at the next Insert or Update.
    ''' </summary>
    Public Property bBldossier() As SqlBoolean
        Get
            Return m_bBldossier
        End Get
        Set(ByVal Value As SqlBoolean)
            m_bBldossier = Value
        End Set
    End Property

#End Region 'Properties
End Class
End Namespace
