''' <summary>
''' Issue 9: UPD-, DEL- und REPL-Zeilen und der Barcode-Import gegen Dokumente, die zuvor mit einer ADD-Datei
''' importiert oder in db/edoka/40_belnedex_aenderungen.sql angelegt wurden. Jede Indexdatei geht an eine neu
''' gestartete EDKB08; gelesen wird, was im Archiv und im Journal steht. UPD- und DEL-Zeilen nennen Typ, Datei und Format:
''' Checkdata prüft die Dokumentdaten jeder Zeile (And ohne Kurzschluss). Der Canon-Ursprung IRIS_FORMS_EDK kommt aus 50_.
''' </summary>
Public Class AenderungTests

    ''' <summary>
    ''' Folder shared by every test in this class. Documents and then the index file are written
    ''' here inside StartTests.Ausfuehren, and the journal entries are read once StartTests.Jobende
    ''' reports the job for that index path.
    ''' </summary>
    Private Const Eingang As String = "/tmp/edkb08/input/"
    ''' <summary>
    ''' The barcode test expects this prepared document to take the scanned content. The copy it
    ''' gets has an ID that matches it from the seventh character on.
    ''' </summary>
    Private Const BCK As String = "OFFEDK0002023BCK000001"   ' Barcode-Kleber 4712001, noch nicht eingescannt

    ''' <summary>
    ''' Each document's bytes include its own file name, so contents differ per file and can be
    ''' compared byte for byte with doks. For example, "a1_1.pdf" becomes the ASCII text "%PDF-1.4
    ''' a1_1.pdf" plus LF.
    ''' </summary>
    Private Shared Function Inhalt(ByVal datei As String) As Byte()
        Return Text.Encoding.ASCII.GetBytes("%PDF-1.4 " & datei & vbLf)
    End Function

    ''' <summary>Eine kommagetrennte Zeile aus Paaren Spaltennummer, Wert.</summary>
    Private Shared Function Zeile(ByVal ParamArray paare() As Object) As String
        ' There are 27 slots, for columns 0 to 26. Slots that are not named stay Nothing, and
        ' String.Join writes them as empty fields, so the line always has 26 commas. For example,
        ' Zeile(0, "ADD", 12, "x") gives "ADD", eleven empty fields, then "x" in field 12.
        Dim f(26) As String
        For i As Integer = 0 To paare.Length - 1 Step 2
            ' Arguments are read as column, value pairs. An odd count, or a column above 26,
            ' throws IndexOutOfRangeException. Integer values such as 100001 become "100001"
            ' through CStr.
            f(CInt(paare(i))) = CStr(paare(i + 1))
        Next
        Return String.Join(",", f)
    End Function

    ''' <summary>
    ''' Startet die exe, legt die genannten Dokumente {0}_N.pdf und dann die Indexdatei ab ({0} = name), wartet auf
    ''' das Jobende und beendet die exe. Gibt die Einträge des Jobs zurück.
    ''' </summary>
    Private Shared Function Verarbeiten(ByVal name As String, ByVal ParamArray zeilen() As String) As DataTable
        ' {0} in each line becomes the test name, so file names in the index match the documents
        ' written below. Lines are joined with LF, and a final LF is added.
        Dim ind As String = String.Join(vbLf, zeilen.Select(Function(z) String.Format(z, name))) & vbLf
        ' A random six-character suffix keeps index files apart when one test calls Verarbeiten
        ' several times with the same name, for example ADD and then UPD.
        Dim datei As String = name & "_" & Guid.NewGuid.ToString("N").Substring(0, 6) & ".ind"
        Dim t As DataTable = Nothing
        StartTests.Ausfuehren(
            Sub(evt)
                ' Only names of the form name_digits.pdf are found and written. "{0}_fehlt.pdf"
                ' and "{0}_weg.pdf" therefore never exist in the folder, and those rows meet a
                ' missing document.
                For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(ind, name & "_\d+\.pdf")
                    File.WriteAllBytes(Eingang & m.Value, Inhalt(m.Value))
                Next
                ' The index file is written last, so every document it names is already in the
                ' folder.
                File.WriteAllText(Eingang & datei, ind)
                ' Ordering by Import_Eintragnr keeps the rows in journal order. The REPL test
                ' compares these numbers directly.
                t = Sql("EDOKA_Journale", "select * from import_eintrag where Import_JobNr = @p0 order by Import_Eintragnr", StartTests.Jobende(evt, Eingang & datei))
            End Sub)
        Return t
    End Function

    Private Shared Function Dok(ByVal id As String) As DataRow
        ' Rows(0) throws if the document ID is unknown, which also fails the test.
        Return Sql("EDOKA", "select * from dokument where dokumentid = @p0", id).Rows(0)
    End Function

    Private Shared Function Cold(ByVal id As String, ByVal indextyp As Integer) As DataRow
        ' Returns Nothing when the document has no row of this index type. It throws if there is
        ' more than one.
        Return Sql("EDOKA", "select * from dokumentcoldindexwert where dokumentid = @p0 and indextyp = @p1", id, indextyp).Rows.Cast(Of DataRow).SingleOrDefault()
    End Function

    ''' <summary>Der eine Eintrag mit diesem Text (und Dokument), ohne Fehlerstatus.</summary>
    Private Shared Function Eintrag(ByVal e As DataTable, ByVal text As String, Optional ByVal id As String = Nothing) As DataRow
        ' Single fails on zero or several matches, so this also asserts that exactly one such
        ' entry exists. Passing an id narrows the match to that document.
        Dim r As DataRow = e.Rows.Cast(Of DataRow).Single(Function(x) CStr(x("Statustext")) = text AndAlso (id Is Nothing OrElse CStr(x("EDOKA_Dokumentid")) = id))
        Assert.Equal("0", CStr(r("Status")))
        Return r
    End Function

    Private Shared Function Importiert(ByVal e As DataTable, ByVal datei As String) As String
        ' Returns the document ID assigned to the file. It fails unless exactly one success entry
        ' names that file.
        Return CStr(e.Rows.Cast(Of DataRow).Single(Function(x) CStr(x("Statustext")) = "Dokument erfolgreich importiert" AndAlso CStr(x("Dateiname")) = datei)("EDOKA_Dokumentid"))
    End Function

    Private Shared Function Fehlerhaft(ByVal e As DataTable) As Integer
        ' The job number is taken from the first entry, so the table must not be empty. Feherhaft
        ' is read as stored in import_job.
        Return CInt(Sql("EDOKA_Journale", "select Feherhaft from import_job where Import_JobNr = @p0", e.Rows(0)("Import_JobNr")).Rows(0)(0))
    End Function

    ''' <summary>Wie nach der Archivierung: eingangsarchiviert, das Archivdokument im COLD-Index (Feld 10).</summary>
    Private Shared Sub Archivieren(ByVal ParamArray ids() As String)
        For Each id As String In ids
            ' The join only touches documents that have COLD index rows. NRSTA00 becomes "COLD"
            ' plus the ID, for example "COLDa1b2", which the DEL and REPL tests expect back in
            ' coldupdate and in the Alt index.
            Sql("EDOKA", "update dokument d join dokumentcoldindexwert c on c.dokumentid = d.dokumentid " &
                "set d.eingangsarchiviert = 1, c.NRSTA00 = concat('COLD', d.dokumentid) where d.dokumentid = @p0", id)
        Next
    End Sub

    Private Shared Function Neu() As String
        ' The result is "a" plus twelve hex digits. It is unique per test, so file names and
        ' report matches never collide with other tests.
        Return "a" & Guid.NewGuid.ToString("N").Substring(0, 12)
    End Function

    <Fact>
    Public Sub UPD_aendert_Werte_und_COLD_Index_des_ueber_Spalte_12_gefundenen_Dokuments()
        Dim n As String = Neu()
        ' The ADD import creates the document. Its ID is then used to check what the later UPD
        ' changes.
        Dim id As String = Importiert(Verarbeiten(n, Zeile(0, "ADD", 1, 100001, 11, "KONTOAUSZUG", 12, "{0}_1.pdf", 13, "PDF", 16, "2024-05-02", 17, "FinFox", 19, "OE 1")), n & "_1.pdf")
        ' In this line, "TG1234" in column 14 is expected to set ersteller to 1234. The date in
        ' column 16 is expected in archivierungsdatum and in DMSTA01 of index types 1 and 2.
        Dim e As DataTable = Verarbeiten(n, Zeile(0, "UPD", 1, 100001, 11, "KONTOAUSZUG", 12, "{0}_1.pdf", 13, "PDF", 14, "TG1234", 16, "2024-06-30", 17, "FinFox", 18, "REF-9",
                                                  19, "OE 2", 23, "Huber", 24, "KST 7", 25, "F-123", 26, "Betrag;200.00"))
        Eintrag(e, "Update Dokumentwerte", id)
        Assert.Equal(0, Fehlerhaft(e))
        Dim d As DataRow = Dok(id)
        Assert.Equal(New Date(2024, 6, 30), CDate(d("archivierungsdatum")))
        Assert.Equal(1234, CInt(d("ersteller")))
        ' FANummer1 holds the application, FANummer2 the file name, and fanummer3 "application:
        ' reference" from columns 17 and 18.
        Assert.Equal({"FinFox", n & "_1.pdf", "FinFox: REF-9"}, {CStr(d("FANummer1")), CStr(d("FANummer2")), CStr(d("fanummer3"))})
        Assert.Equal({"OE 2", "2024-06-30"}, {CStr(Cold(id, 1)("NAVVG00")), CStr(Cold(id, 1)("DMSTA01"))})
        Assert.Equal("2024-06-30", CStr(Cold(id, 2)("DMSTA01")))
        Dim werte As DataTable = Sql("EDOKA", "select wert from dokument_information where dokumentid = @p0 order by vorlagenfeldnr", id)
        ' The values are ordered by vorlagenfeldnr. Column 25 ends up as AVQ_AUTH_EXTL_REF, column
        ' 24 as the receiver KST, and column 23 as the receiver MA.
        Assert.Equal({"AVQ_AUTH_EXTL_REF;F-123", "Betrag;200.00", "Empfänger KST;KST 7", "Empfänger MA;Huber", "Applikation;FinFox"},
                     werte.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        ' Ein ungültiges Datum bricht das Update ab und wird als Fehler journalisiert.
        e = Verarbeiten(n, Zeile(0, "UPD", 1, 100001, 11, "KONTOAUSZUG", 12, "{0}_1.pdf", 13, "PDF", 16, "2024-13-45", 17, "FinFox"))
        ' Month 13 makes the date invalid. No update entry must appear, and the job counts one
        ' faulty row.
        Assert.Empty(e.Select("Statustext = 'Update Dokumentwerte'"))
        Assert.Equal(1, Fehlerhaft(e))
    End Sub

    <Fact>
    Public Sub DEL_loescht_ein_nicht_archiviertes_Dokument()
        Dim n As String = Neu()
        Dim id As String = Importiert(Verarbeiten(n, Zeile(0, "ADD", 1, 100002, 11, "KORRESPONDENZ", 12, "{0}_1.pdf", 13, "PDF", 17, "IMP_CSV")), n & "_1.pdf")
        ' Column 22 carries the EDOKA document ID that the row is aimed at.
        Dim e As DataTable = Verarbeiten(n, Zeile(0, "DEL", 1, 100002, 11, "KORRESPONDENZ", 12, "{0}_1.pdf", 13, "PDF", 17, "IMP_CSV", 22, id))
        Eintrag(e, "Dokument gelöscht.", id)
        Assert.Equal(0, Fehlerhaft(e))
        Dim d As DataRow = Dok(id)
        Assert.False(CBool(d("aktiv")))
        ' Here 9999 is expected as the mutierer of the deletion.
        Assert.Equal({0, 9999}, {CInt(d("AnzeigeStatus")), CInt(d("mutierer"))})
        Assert.Equal("*** Dokument durch EDKB08 gelöscht.", CStr(d("loeschgrund")))
        ' The document was never archived, so no coldupdate row is written. Compare the archived
        ' case below.
        Assert.Empty(Sql("EDOKA", "select * from coldupdate where dokumentid = @p0", id).Rows)
    End Sub

    <Fact>
    Public Sub DEL_archiviert_loescht_oder_hebt_auf_und_meldet_dem_Archiv_Alt()
        Dim n As String = Neu()
        Dim add As DataTable = Verarbeiten(n, Zeile(0, "ADD", 1, 100001, 11, "KONTOAUSZUG", 12, "{0}_1.pdf", 13, "PDF", 17, "IMP_CSV"),
                                              Zeile(0, "ADD", 1, 100001, 11, "VERTRAG", 12, "{0}_2.pdf", 13, "PDF", 17, "IMP_CSV"))
        Dim geloescht As String = Importiert(add, n & "_1.pdf"), vertrag As String = Importiert(add, n & "_2.pdf")
        Archivieren(geloescht, vertrag)
        ' These rows carry no partner in column 1. The documents are named only by column 22 and
        ' by type, file and format.
        Dim e As DataTable = Verarbeiten(n, Zeile(0, "DEL", 11, "KONTOAUSZUG", 12, "{0}_1.pdf", 13, "PDF", 17, "IMP_CSV", 22, geloescht),
                                            Zeile(0, "DEL", 11, "VERTRAG", 12, "{0}_2.pdf", 13, "PDF", 17, "IMP_CSV", 22, vertrag))
        Assert.Equal(0, Fehlerhaft(e))
        Eintrag(e, "Dokument gelöscht.", geloescht)
        Eintrag(e, "Dokument aufgehoben.", vertrag)
        Assert.False(CBool(Dok(geloescht)("aktiv")))
        ' The archived KONTOAUSZUG is deactivated, with AnzeigeStatus 1. The VERTRAG below stays
        ' active and only changes status.
        Assert.Equal(1, CInt(Dok(geloescht)("AnzeigeStatus")))
        Dim v As DataRow = Dok(vertrag)
        Assert.True(CBool(v("aktiv")))
        ' The new status of the VERTRAG has the bezeichnung -3, and exactly one statushistory row
        ' records it.
        Assert.Equal(-3, CInt(Sql("EDOKA", "select status_bezeichnungnr from dokument_status where dokument_statusnr = @p0", v("statusnr")).Rows(0)(0)))
        Assert.Single(Sql("EDOKA", "select * from statushistory where dokumentid = @p0 and status = @p1", vertrag, v("statusnr")).Rows)
        For Each id As String In {geloescht, vertrag}
            Dim u As DataRow = Sql("EDOKA", "select * from coldupdate where dokumentid = @p0", id).Rows.Cast(Of DataRow).Single()
            ' Each archived document gets one coldupdate row. It sets field 7 of index type 1 to
            ' "Alt" on its COLD ID, as written by Archivieren.
            Assert.Equal({"COLD" & id, "1", "7", "Alt"}, {CStr(u("colddokumentid")), CStr(u("indextyp")), CStr(u("feldnr")), CStr(u("neuerwert"))})
        Next
    End Sub

    <Fact>
    Public Sub REPL_ersetzt_Inhalt_und_Werte_und_behaelt_den_archivierten_Index_als_Alt()
        Dim n As String = Neu()
        Dim id As String = Importiert(Verarbeiten(n, Zeile(0, "ADD", 1, 100001, 11, "KONTOAUSZUG", 12, "{0}_1.pdf", 13, "PDF", 17, "IMP_CSV", 19, "OE 1")), n & "_1.pdf")
        Archivieren(id)
        ' The row names {0}_2.pdf, so the stored content must switch from the _1 file to the _2
        ' file.
        Dim e As DataTable = Verarbeiten(n, Zeile(0, "REPL", 1, 100001, 11, "KONTOAUSZUG", 12, "{0}_2.pdf", 13, "PDF", 17, "IMP_CSV", 19, "OE 2", 22, id))
        ' The value update must be journalled before the replacement.
        Assert.True(Eintrag(e, "Update Dokumentwerte", id)("Import_Eintragnr") < Eintrag(e, "Dokument ersetzt", id)("Import_Eintragnr"))
        Assert.Equal(0, Fehlerhaft(e))
        Dim bytes As Byte() = CType(Sql("EDOKA", "select dokument from doks where dokumentid = @p0", id).Rows(0)(0), Byte())
        Assert.Equal(Inhalt(n & "_2.pdf"), bytes)
        Dim d As DataRow = Dok(id)
        Assert.Equal({n & "_2.pdf", ""}, {CStr(d("dokumentname")), CStr(d("colddokumentid"))})
        ' After replacement the document is expected to be ready for archiving again and no longer
        ' marked as archived on entry.
        Assert.True(CBool(d("bereit_zur_archivierung")) And Not CBool(d("eingangsarchiviert")))
        ' Index type 3 keeps the previously archived values marked "Alt". Index type 1 carries the
        ' new values from this REPL row.
        Dim alt As DataRow = Cold(id, 3), aktuell As DataRow = Cold(id, 1)
        Assert.Equal({"Alt", "OE 1", "COLD" & id}, {CStr(alt("BESTA00")), CStr(alt("NAVVG00")), CStr(alt("NRSTA00"))})
        Assert.Equal({"", "OE 2"}, {CStr(aktuell("BESTA00")), CStr(aktuell("NAVVG00"))})
    End Sub

    <Fact>
    Public Sub Barcodeimport_fuellt_das_vorbereitete_BCK_Dokument()
        Dim n As String = Neu()
        ' This index is XML rather than CSV. It carries barcode 4712001 and origin IRIS_FORMS_EDK,
        ' and {0} still names the document and the batch ID.
        Dim e As DataTable = Verarbeiten(n, "<?xml version=""1.0"" standalone=""yes""?><Indexdaten><Index><Funktion>ADD</Funktion>" &
            "<Barcode>4712001</Barcode><Dokumenttypnr>SCAN</Dokumenttypnr><Dateiname>{0}_1.pdf</Dateiname><Dateiformat>PDF</Dateiformat>" &
            "<Herkunftsapplikation>IRIS_FORMS_EDK</Herkunftsapplikation><Stapelkennung>ST-{0}</Stapelkennung><ersteller>SCAN01</ersteller></Index></Indexdaten>")
        Eintrag(e, "Dokumentwerte wurden hinzugefügt: 4712001.")
        Eintrag(e, "BarcodeImport erfolgreich", BCK)
        ' The partner 100002 comes from the prepared BCK document, not from the index, which names
        ' none.
        Assert.Equal("100002", CStr(Eintrag(e, "Dokument erfolgreich importiert", BCK)("Partnernr")))
        Assert.Equal(0, Fehlerhaft(e))
        ' NRSTA00 of index type 2 holds the ID of the copy, and doks stores the scanned content
        ' under that ID.
        Dim kopie As String = CStr(Cold(BCK, 2)("NRSTA00"))
        Assert.Equal(BCK.Substring(6), kopie.Substring(6))
        Assert.Equal("ST-" & n, CStr(Cold(BCK, 2)("BEGSF00")))
        Dim bytes As Byte() = CType(Sql("EDOKA", "select dokument from doks where dokumentid = @p0", kopie).Rows(0)(0), Byte())
        Assert.Equal(Inhalt(n & "_1.pdf"), bytes)
        Dim d As DataRow = Dok(BCK)
        ' The file name is expected in FANummer2, as with ADD imports.
        Assert.Equal({"1", n & "_1.pdf"}, {CStr(d("status_edoka_batch_eingang")), CStr(d("FANummer2"))})
        Assert.False(IsDBNull(d("datum_eingangsarchivierung")))
        Dim bc As DataRow = Sql("EDOKA", "select * from fa_bcimport where dokumentid = @p0", BCK).Rows(0)
        Assert.Equal({n & "_1.pdf", "PDF", kopie}, {CStr(bc("dateiname")), CStr(bc("dateiformat")), CStr(bc("canonid"))})
        Dim mf As DataRow = Sql("EDOKA", "select * from mehrfachscann where dokumentid = @p0", BCK).Rows(0)
        Assert.Equal({kopie, "ST-" & n}, {CStr(mf("colddokumentid")), CStr(mf("stapelnr"))})
        Assert.Single(Sql("EDOKA", "select * from dokument_information where dokumentid = @p0 and wert = 'Applikation;IRIS_FORMS_EDK'", BCK).Rows)
    End Sub

    <Fact>
    Public Sub Unbekanntes_Dokument_wird_journalisiert_und_der_Rest_der_Datei_laeuft()
        Dim n As String = Neu()
        Dim e As DataTable = Verarbeiten(n, Zeile(0, "UPD", 12, "{0}_fehlt.pdf", 17, "IMP_CSV"),
                                            Zeile(0, "DEL", 12, "{0}_weg.pdf", 17, "IMP_CSV", 22, "OFFEDK0000000000000000"),
                                            Zeile(0, "ADD", 1, 100001, 11, "KONTOAUSZUG", 12, "{0}_1.pdf", 13, "PDF", 17, "IMP_CSV"))
        For Each datei As String In {"_fehlt.pdf", "_weg.pdf"}
            ' A missing document is journalled with status 200, and the remaining rows of the file
            ' are still processed.
            Assert.Single(e.Select("Status = '200' and Statustext = 'Dokument: " & n & datei & " konnte in EDOKA nicht gefunden werden.'"))
        Next
        Assert.Equal(100001, CInt(Dok(Importiert(e, n & "_1.pdf"))("nrpar00")))
        ' For this job, Feherhaft is expected to read 1.
        Assert.Equal(1, Fehlerhaft(e))
    End Sub

End Class
