''' <summary>
''' Issue 10: XML-Indexdateien (Canon mit Präfix und BL-Scan, LSV, eine nicht wohlgeformte), SP mit QR-Code und Avaloq,
''' die Serienbrief-Prüfung von EDKB09 mit Mail. Jeder Test startet die exe, legt Dokumente und Indexdateien in den
''' Eingangsordner und liest Archiv, Journal, die Aufzeichnung des Avaloq-Stand-ins und den Mail-Ausgang.
''' Ursprünge, Dokumenttypen und Serienbriefe aus db/edoka/50_belnedex_xml_canon_sp.sql.
''' </summary>
Public Class XmlCanonSpTests

    ''' <summary>
    ''' Ends with a slash because file names are appended directly. It must match the input folder
    ''' that Starten creates.
    ''' </summary>
    Private Const Eingang As String = "/tmp/edkb08/input/"
    ''' <summary>
    ''' The output folder, where TabStruktur_Delimited_Import.xml is read by Index.
    ''' </summary>
    Private Shared ReadOnly Ordner As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>Ereignisprotokoll des letzten Laufs.</summary>
    Private Shared Letztes As String

    ''' <summary>Startet die exe, legt die Dokumente ({0}_n.pdf) ab und dann die Indexdateien ({0}_n.ind) einzeln, jede erst, wenn
    ''' der Job der vorigen beendet ist (oder der Eintrag ende geschrieben), beendet die exe. Gibt den Namen {0} zurück.</summary>
    Private Shared Function Verarbeiten(ByVal dokumente As Integer, ByVal inds() As String, Optional ByVal ende As String = "-") As String
        ' "x" plus 12 hex digits of a new GUID gives a prefix unique to the run. It names every
        ' file written and is the LIKE key by which Journal and Importiert find only this run's
        ' rows.
        Dim name As String = "x" & Guid.NewGuid.ToString("N").Substring(0, 12)
        ' Kept for tests that inspect the event log itself, such as the mail check in the EDKB09
        ' test.
        Letztes = StartTests.Ausfuehren(
            Sub(evt)
                ' All PDFs are written before any index file, so each document exists by the time
                ' an index line names it. The content "%PDF-1.4 <name> <i>" plus a line feed is
                ' what Inhalt compares stored bytes against.
                For i As Integer = 1 To dokumente
                    File.WriteAllText(Eingang & name & "_" & i & ".pdf", "%PDF-1.4 " & name & " " & i & vbLf)
                Next
                For i As Integer = 1 To inds.Length
                    ' String.Format puts name into every {0} of the template, for example
                    ' "{0}_1.pdf" becomes "x…_1.pdf". A literal brace in a template would
                    ' therefore break the format. Index files are numbered from 1.
                    File.WriteAllText(Eingang & name & "_" & i & ".ind", String.Format(inds(i - 1), name))
                    ' Blocks until the job for this index file has finished, or an entry matching
                    ' ende appears, before the next file is dropped.
                    StartTests.Jobende(evt, Eingang & name & "_" & i & ".ind", ende)
                    Threading.Thread.Sleep(1000) ' bis die Überwachung wieder eingeschaltet ist
                Next
            End Sub)
        Return name
    End Function

    ''' <summary>Die Journaleinträge zu den Indexdateien eines Laufs (Statustext), in ihrer Reihenfolge.</summary>
    Private Shared Function Journal(ByVal name As String) As String()
        ' Returns the entries of every job that has any entry for one of this run's .ind files, in
        ' entry order, including the entries about the PDFs within those jobs. For a name x1a2…,
        ' the pattern is "/tmp/edkb08/input/x1a2…_%.ind".
        Return Sql("EDOKA_Journale", "select e.Statustext from import_eintrag e where e.Import_JobNr in (select f.Import_JobNr from import_eintrag f " &
            "where f.Dateiname like @p0) order by e.Import_Eintragnr", Eingang & name & "_%.ind").Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
    End Function

    Private Shared Function Importiert(ByVal name As String) As DataRow()
        ' Matches Dateiname from its start, without a folder, so only entries that store the bare
        ' file name are found. Ordering by Dateiname gives _1, _2, _3 for up to nine files; _10
        ' would sort before _2. Both tables' columns come back, and are read by name.
        Return Sql("EDOKA_Journale", "select e.*, d.* from import_eintrag e join edoka.dokument d on d.dokumentid = e.EDOKA_Dokumentid " &
            "where e.Statustext like 'Dokument erfolgreich importiert%' and e.Dateiname like @p0 order by e.Dateiname", name & "_%").Rows.Cast(Of DataRow).ToArray()
    End Function

    ''' <summary>Eine Zeile der kommagetrennten Indexdatei: Paare (Feldnummer, Wert), die übrigen der 37 Felder leer.</summary>
    Private Shared Function Zeile(ByVal ParamArray p() As Object) As String
        ' 37 slots, for fields 0 to 36. Pairs are (field number, value). For example, Zeile(0,
        ' "ADD", 1, "100001") gives "ADD,100001" followed by 35 commas. A field number outside
        ' 0–36, or an odd count of arguments, throws.
        Dim f(36) As String
        For k As Integer = 0 To p.Length - 1 Step 2
            f(CInt(p(k))) = CStr(p(k + 1))
        Next
        ' Unset slots are Nothing and become empty strings, so the line always has 36 commas.
        Return String.Join(",", f.Select(Function(x) If(x, "")))
    End Function

    ''' <summary>Ein XML-Element Index mit den Paaren (Name, Wert); mit alle:=True jede Spalte von TabStruktur_Delimited_Import.xml.</summary>
    Private Shared Function Index(ByVal alle As Boolean, ByVal ParamArray p() As String) As XElement
        Dim werte As New Dictionary(Of String, String)
        ' With alle, every column of the import schema's first table is present first with an
        ' empty value. Pairs given afterwards overwrite those values.
        If alle Then
            Dim ds As New DataSet
            ds.ReadXml(Path.Combine(Ordner, "TabStruktur_Delimited_Import.xml"))
            For Each c As DataColumn In ds.Tables(0).Columns
                werte(c.ColumnName) = ""
            Next
        End If
        For k As Integer = 0 To p.Length - 1 Step 2
            werte(p(k)) = p(k + 1)
        Next
        ' Each key becomes an element name, so keys must be valid XML names; "LSV-ID" is valid.
        Return New XElement("Index", werte.Select(Function(w) New XElement(w.Key, w.Value)))
    End Function

    Private Shared Function Xml(ByVal ParamArray inhalt() As XElement) As String
        ' XElement.ToString indents the content and escapes special characters. The declaration
        ' names utf-8, which is what File.WriteAllText writes by default.
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & New XElement("Indexdaten", inhalt).ToString()
    End Function

    ''' <summary>Ein Dokument, das auf seinen Scan wartet (Barcode-Kleber), mit leerem COLD-Index 2; gibt den Barcode zurück.</summary>
    Private Shared Function Vorbereitet(ByVal blScan As Integer) As String
        ' The last 15 digits of the current tick count plus the blScan digit, so 16 characters.
        ' The two calls in the Canon test still differ in their last digit even within the same
        ' tick.
        Dim barcode As String = Right(DateTime.Now.Ticks.ToString(), 15) & blScan
        ' Creates a document waiting for its scan, with the bl_scan flag from blScan, and a COLD
        ' index row of type 2 whose NRSTA00 is empty. The Canon test expects the import to fill
        ' that value. Both inserts share @p0.
        Sql("EDOKA", "insert into dokument (dokumentid, nrpar00, dokumenttypnr, bezeichnung, aktiv, bck, bl_scan, bldossier) values (@p0, 100001, 5001, 'Kontoauszug', 1, 1, @p1, 0); " &
            "insert into dokumentcoldindexwert (indextyp, mandantnr, dokumentid, NRSTA00, aktiv) values (2, 1, @p0, '', 1)", "OFFEDK" & barcode, blScan)
        Return barcode
    End Function

    ''' <summary>Gespeicherte Bytes als Text.</summary>
    Private Shared Function Inhalt(ByVal bytes As Object) As String
        ' Drops the line feed that Verarbeiten appended, so the result equals "%PDF-1.4 <name>
        ' <i>". A DBNull value fails the cast.
        Return Text.Encoding.ASCII.GetString(CType(bytes, Byte())).TrimEnd(ChrW(10))
    End Function

    <Fact>
    Public Sub Canon_XML_mit_Praefix_und_BL_Scan()
        ' bc1 is prepared without the scan flag and bc2 with bl_scan set, so the two index files
        ' go down different paths.
        Dim bc1 As String = Vorbereitet(0), bc2 As String = Vorbereitet(1)
        Dim name As String = Verarbeiten(2, {
            Xml(Index(False, "Funktion", "ADD", "Barcode", bc1, "Dokumenttypnr", "FORMULAR", "Dateiname", "{0}_1.pdf", "Dateiformat", "PDF",
                      "Herkunftsapplikation", "IRIS_FORMS", "Stapelkennung", "ST-0815", "ersteller", "scan01")),
            Xml(Index(False, "Funktion", "ADD", "Barcode", bc2, "Dokumenttypnr", "FORMULAR", "Dateiname", "{0}_2.pdf", "Dateiformat", "PDF",
                      "Herkunftsapplikation", "IRIS_FORMS_DMS", "Stapelkennung", "ST-0816", "ersteller", "scan02"))})
        ' Präfix: die Kopie des Scans unter CAN001 + Barcode, im COLD-Index 2 vermerkt mit Stapel und Scanner
        Dim e As DataRow = Importiert(name).Single()
        ' The import is booked on the prepared document, with the partner taken from its row.
        Assert.Equal({"OFFEDK" & bc1, "100001", "1"}, {CStr(e("EDOKA_Dokumentid")), CStr(e("Partnernr")), CStr(e("status_edoka_batch_eingang"))})
        Assert.Contains("BarcodeImport erfolgreich", Journal(name))
        ' The scan's bytes are stored under CAN001 plus the barcode.
        Assert.Equal("%PDF-1.4 " & name & " 1", Inhalt(Sql("EDOKA", "select dokument from doks where dokumentid = @p0", "CAN001" & bc1).Rows(0)(0)))
        Dim cold As DataRow = Sql("EDOKA", "select * from dokumentcoldindexwert where dokumentid = @p0 and indextyp = 2", "OFFEDK" & bc1).Rows(0)
        Assert.Equal({"CAN001" & bc1, "ST-0815", "scan01"}, {CStr(cold("NRSTA00")), CStr(cold("BEGSF00")), CStr(cold("BERES03"))})
        ' BL-Scan: Eintrag in bl_scan mit der Datei, das bl_scan-Kennzeichen des Dokuments gelöscht
        Dim bl As DataRow = Sql("EDOKA", "select * from bl_scan where dokumentid = @p0", "OFFEDK" & bc2).Rows.Cast(Of DataRow).Single()
        Assert.Equal({name & "_2.pdf", "ST-0816", "0"}, {CStr(bl("filename")), CStr(bl("stapelnr")), CStr(bl("ersteller"))})
        ' Only the start is checked, so whatever follows the document id in scandokumentid is left
        ' open.
        Assert.StartsWith("OFFEDK" & bc2, CStr(bl("scandokumentid")))
        Assert.Equal("%PDF-1.4 " & name & " 2", Inhalt(bl("scan")))
        ' The prepared document's scan flag is cleared after the scan is taken over.
        Assert.False(CBool(Sql("EDOKA", "select bl_scan from dokument where dokumentid = @p0", "OFFEDK" & bc2).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub LSV_XML_wird_auf_edkb08struktur_abgebildet_und_importiert()
        Dim felder As New List(Of String) From {"Funktion", "ADD", "partnernr", "100002", "Dokumenttypnr", "LSV", "Dateiname", "{0}_1.pdf",
            "Dateiformat", "PDF", "TGNummer", "TG1234", "Datum", "2024-06-03", "Herkunftsapplikation", "IRIS_FORMS_LSV", "Referenz", "R-77",
            "Benutzer", "lsv01", "Stapelkennung", "ST-LSV", "LSV-ID", "4711", "IBAN", "CH9300762011623852957"}
        ' Adds Feld13 to Feld33, 21 more pairs with values W13 to W33.
        For i As Integer = 13 To 33
            felder.AddRange({"Feld" & i, "W" & i})
        Next
        Dim name As String = Verarbeiten(1, {Xml(Index(False, felder.ToArray()))})
        Dim d As DataRow = Importiert(name).Single()
        ' The expected values are: mitarbeiternr 1234 from TGNummer TG1234, the description built
        ' from LSV-ID, and fanummer3 built from the application and the reference.
        Assert.Equal({"100002", "5201", "1234", "Lastschriftverfahren 4711", "IRIS_FORMS_LSV: R-77"},
                     {CStr(d("nrpar00")), CStr(d("dokumenttypnr")), CStr(d("mitarbeiternr")), CStr(d("bezeichnung")), CStr(d("fanummer3"))})
        Dim werte As String() = Sql("EDOKA", "select wert from dokument_information where dokumentid = @p0", CStr(d("dokumentid"))).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
        ' 26 "name;value" rows are expected. Herkunftsapplikation is expected to be stored as
        ' "Applikation" and Benutzer as "ersteller".
        Assert.Equal(26, werte.Length)
        Assert.Contains("Applikation;IRIS_FORMS_LSV", werte)
        Assert.Contains("LSV-ID;4711", werte)
        Assert.Contains("Feld33;W33", werte)
        Assert.Contains("ersteller;lsv01", werte)
        Dim cold As DataRow = Sql("EDOKA", "select * from dokumentcoldindexwert where dokumentid = @p0 and indextyp = 2", CStr(d("dokumentid"))).Rows(0)
        ' The COLD index of type 2 gets the batch identifier and the user.
        Assert.Equal({"ST-LSV", "lsv01"}, {CStr(cold("BEGSF00")), CStr(cold("BERES03"))})
    End Sub

    <Fact>
    Public Sub SP_mit_QR_Code_geht_an_EDOKA_und_Avaloq()
        ' Kopf (2 Spalten) vor den Indexzeilen: die erste Tabelle mit mehr als 20 Spalten zählt; "&" erst im zweiten Leseversuch
        Dim inhalt As String = Xml(New XElement("Kopf", New XElement("Absender", "SP"), New XElement("Anzahl", "3")),
            Index(True, "Funktion", "ADD", "Kurzbezeichnung", "Meier AMP Co, ""Zuerich""", "Dokumenttypnr", "SP_FORMULAR", "Dateiname", "{0}_1.pdf", "Dateiformat", "PDF",
                  "Herkunftsapplikation", "SP", "qrcode", "dms_id:{0};bp_nr:100001;edk_doknr:5101", "send_edk", "1", "send_avq", "1"),
            Index(True, "Funktion", "ADD", "Dokumenttypnr", "SP_FORMULAR", "Dateiname", "{0}_2.pdf", "Dateiformat", "PDF", "Herkunftsapplikation", "SP",
                  "qrcode", "dms_id:{0};bp_nr:100002;pers_nr:100004;edk_doknr:5102", "send_edk", "1", "send_avq", "1"),
            Index(True, "Funktion", "ADD", "partnernr", "100001", "Dokumenttypnr", "SP_FORMULAR", "Dateiname", "{0}_3.pdf", "Dateiformat", "PDF",
                  "Herkunftsapplikation", "SP", "qrcode", "dms_id:{0};bp_nr:100001;edk_doknr:5103", "send_edk", "1", "send_avq", "1"))
        ' XElement escapes "&", so the placeholder AMP is swapped for a raw ampersand only after
        ' serialization; the file really contains an unescaped "&". The quotes in Kurzbezeichnung
        ' stay literal. The {0} placeholders in file names and QR codes are filled later by
        ' Verarbeiten.
        Dim name As String = Verarbeiten(3, {inhalt.Replace("AMP", "&")})
        ' Ordered by file name, so the rows belong to _1, _2, _3.
        Dim e As DataRow() = Importiert(name)
        Assert.Equal({"Dokument erfolgreich importiert", "Dokument erfolgreich importiert / Person aus QRCode verwendet", "Dokument erfolgreich importiert"},
                     e.Select(Function(r) CStr(r("Statustext"))))
        ' The second row takes partner 100004 from pers_nr in its QR code instead of its bp_nr.
        Assert.Equal({100001, 100004, 100001}, e.Select(Function(r) CInt(r("nrpar00"))))
        ' Each document type comes from edk_doknr in its QR code.
        Assert.Equal({5101, 5102, 5103}, e.Select(Function(r) CInt(r("dokumenttypnr"))))
        Assert.Equal({"SP-Formular", "Personendokument", "Kundenauftrag"}, e.Select(Function(r) CStr(r("bezeichnung"))))
        ' Field 6 of the stored index data holds the decoded ampersand and the quotes.
        Assert.Contains("6: Meier & Co, ""Zuerich"" ", CStr(e(0)("Indexdaten")))
        For Each r As DataRow In e
            Dim id As String = CStr(r("dokumentid"))
            ' The archive copy is stored under "EDKIMP" plus the last 16 characters of the
            ' document id.
            Assert.Single(Sql("EDOKA", "select * from doks where dokumentid = @p0", "EDKIMP" & Right(id, 16)).Rows)
            Assert.Single(Sql("EDOKA", "select * from dokument_status where dokumenitid = @p0 and status_bezeichnungnr = 11", id).Rows)
        Next
        Dim j As String() = Journal(name)
        ' Two of the three documents are sent. Document type 5103 is overridden so that it is not
        ' sent, which gives the single "nicht an Avaloq" entry.
        Assert.Equal(2, j.Where(Function(t) t.StartsWith("Applikation: SP - Dokument-Daten an Avaloq gesendet.")).Count())
        Assert.Contains("Uebersteuerung_AVQ-Send: 5103", j)
        Assert.Single(j.Where(Function(t) t = "Applikation: SP - Dokument-Daten sollen nicht an Avaloq gesendet werden."))
        ' If() replaces only Nothing, so an unset variable falls back to the default while an
        ' empty one does not.
        Dim run As String = If(Environment.GetEnvironmentVariable("EDKB_RUN"), "/tmp/edkb-standins")
        ' Only lines containing this run's name count, so entries from other runs in the shared
        ' recording are ignored.
        Dim avq As String() = File.ReadAllLines(Path.Combine(run, "avaloq", "empfangen.txt")).Where(Function(l) l.Contains(name)).ToArray()
        Assert.Equal(2, avq.Length)
        ' The QR code's colon arrives percent-encoded. The case-insensitive comparison accepts
        ' either %3a or %3A.
        Assert.StartsWith("bp_nr=100001&edk_doknr=5101&bezeichnung=SP-Formular&qrcode=dms_id%3a" & name, avq(0), StringComparison.OrdinalIgnoreCase)
        Assert.StartsWith("bp_nr=100002&edk_doknr=5102&", avq(1))
    End Sub

    <Fact>
    Public Sub EDKB09_Serienbrief_wird_gezaehlt_und_eine_Abweichung_gemailt()
        ' A unique document id stem; rows 1 to 4 append their own digit.
        Dim id As String = "OFFEDK9" & Right(DateTime.Now.Ticks.ToString(), 14)
        ' Mails created up to two seconds before this line still count.
        Dim start As Date = Now.AddSeconds(-2)
        ' Two CSV index files. Field 27 names the series letter (9001 or 9002) and field 30 the BL
        ' flag. The last row refers to _9.pdf, which is never written, because only three PDFs are
        ' created.
        Dim name As String = Verarbeiten(3, {
            Zeile(0, "ADD", 1, "100001", 11, "5301", 12, "{0}_1.pdf", 13, "PDF", 17, "EDKB09", 22, id & "1", 27, "SB;9001;Zins", 29, "Zinsanpassung", 30, "0") & vbLf &
            Zeile(0, "ADD", 1, "100002", 11, "5301", 12, "{0}_2.pdf", 13, "PDF", 17, "EDKB09", 22, id & "2", 27, "SB;9001;Zins", 29, "Zinsanpassung", 30, "1") & vbLf,
            Zeile(0, "ADD", 1, "100001", 11, "5301", 12, "{0}_3.pdf", 13, "PDF", 17, "EDKB09", 22, id & "3", 27, "SB;9002;Geb", 29, "Gebühren", 30, "0") & vbLf &
            Zeile(0, "ADD", 1, "100002", 11, "5301", 12, "{0}_9.pdf", 13, "PDF", 17, "EDKB09", 22, id & "4", 27, "SB;9002;Geb", 29, "Gebühren", 30, "0") & vbLf})
        ' The row with the missing PDF is not imported.
        Assert.Equal({id & "1", id & "2", id & "3"}, Importiert(name).Select(Function(r) CStr(r("dokumentid"))))
        ' Der Brief an den BL-Kunden (Feld 30) hat die BL-Statusfolge, steht auf ihrem Status vom Typ 3 und hat die Historie bis dorthin.
        Assert.Equal(3, Sql("EDOKA", "select * from dokument_status where dokumenitid = @p0", id & "2").Rows.Count)
        ' The document's current status points at a status row of type 3.
        Assert.Equal(3, CInt(Sql("EDOKA", "select s.status_bezeichnungnr from dokument d join dokument_status s on s.dokument_statusnr = d.statusnr where d.dokumentid = @p0", id & "2").Rows(0)(0)))
        Assert.Equal(2, Sql("EDOKA", "select * from statushistory where dokumentid = @p0", id & "2").Rows.Count)
        Dim j As String() = Journal(name)
        ' The missing PDF is journaled by name.
        Assert.Contains("Datei : " & name & "_9.pdf ist nicht vorhanden", j)
        ' Series letter 9001 is confirmed twice and imported twice, so it counts as successful.
        Assert.Contains("EDKB08: Dok-Import erfolgreich SBNr 9001 Bestaetigt: 2 Importiert: 2", j)
        ' Series letter 9002 is confirmed twice but imported only once, which is the deviation
        ' that triggers the mail.
        Assert.Contains("EDKB08: Dok-Import fehlerhaft SBNr 9002 Bestaetigt: 2 Importiert: 1", j)
        ' Exactly one mail since start. Single fails on zero mails or on more than one.
        Dim mail As DataRow = Sql("EDOKA", "select * from mail_outbox where erstellt_am >= @p0", start).Rows.Cast(Of DataRow).Single()
        Assert.Equal({"archiv@bank.example", "EDKB08 NOK: Import fehlerhaft", "Dok-Import fehlerhaft SBNr 9002 Bestaetigt: 2 Importiert: 1"},
                     {CStr(mail("email")), CStr(mail("betreff")), CStr(mail("meldung"))})
        ' The run's log must not show a failed mail delivery.
        Assert.DoesNotContain("Mail konnte nicht versandt werden", Letztes)
    End Sub

    <Fact>
    Public Sub Canon_Zeile_bekommt_den_Status_vom_Typ_11_nach_ihrem_eigenen_QR_Code()
        ' Both rows are identical except that the second one carries its own QR code in field 33.
        Dim name As String = Verarbeiten(2, {
            Zeile(0, "ADD", 1, "100001", 11, "LSV", 12, "{0}_1.pdf", 13, "PDF", 17, "IRIS_FORMS_LSV") & vbLf &
            Zeile(0, "ADD", 1, "100001", 11, "LSV", 12, "{0}_2.pdf", 13, "PDF", 17, "IRIS_FORMS_LSV", 33, "QR-{0}") & vbLf})
        ' FANummer2 holds the PDF file name. The first document gets no status row of type 11, the
        ' second gets exactly one.
        Assert.Equal({0, 1}, {1, 2}.Select(Function(i) Sql("EDOKA", "select * from dokument d join dokument_status s on s.dokumenitid = d.dokumentid " &
            "where d.FANummer2 = @p0 and s.status_bezeichnungnr = 11", name & "_" & i & ".pdf").Rows.Count))
    End Sub

    <Fact>
    Public Sub Nicht_wohlgeformtes_XML_wird_journalisiert()
        ' Der Job wird abgeschlossen: die Datei zählt keine Datensätze.
        Dim name As String = Verarbeiten(0, {"<?xml version=""1.0""?>" & vbLf & "<Indexdaten><Index><Funktion>ADD</Funktion></Indexdaten>" & vbLf})
        ' The missing </Index> makes the file not well-formed, and exactly one read error is
        ' journaled.
        Assert.Single(Journal(name).Where(Function(t) t.StartsWith("Fehler beim einlesen der XML-Datei:")))
        Assert.Contains("Total Index-Datensätze: 0", Journal(name))
    End Sub

End Class
