''' <summary>
''' Issue 8: eine kommagetrennte Indexdatei mit ADD-Zeilen und ihre Dokumente werden in den Eingangsordner der
''' laufenden EDKB08 gelegt; gelesen wird, was im Archiv, im Journal und in den Ordnern steht. Jeder Test nimmt
''' eigene Dateinamen, Ursprünge aus db/edoka/30_belnedex_import.sql (IMP_CSV, IMP_TXT, IMP_XML).
''' </summary>
Public Class ImportTests

    ''' <summary>
    ''' Documents and index files go here, and the processed index file is found here afterwards
    ''' with a 14-digit suffix.
    ''' </summary>
    Private Const Eingang As String = "/tmp/edkb08/input/"
    ''' <summary>
    ''' Reports are looked up here and compared with their copies in /tmp/edkb08/dto.
    ''' </summary>
    Private Const Temp As String = "/tmp/edkb08/temp/"

    ''' <summary>Ergebnis einer Verarbeitung: Job, Name der Indexdatei (ohne .ind), Inhalte der Dokumente.</summary>
    Private Class Lauf
        ''' <summary>
        ''' Dokumente maps each file name to the bytes written, for comparison with doks and
        ''' import_daten. Ind keeps the exact index bytes for the Indexdatei check.
        ''' </summary>
        Public Job As Integer, Name As String, Ind As Byte(), Dokumente As New Dictionary(Of String, Byte())
    End Class

    ''' <summary>Startet die exe, legt die Dokumente und dann die Indexdatei ab ({0} = Name), wartet auf das Jobende, beendet sie.</summary>
    Private Shared Function Verarbeiten(ByVal anzahlDokumente As Integer, ByVal ParamArray zeilen() As String) As Lauf
        ' "t" plus twelve hex digits gives each run its own file names and lets Bericht find its
        ' report among those of other tests.
        Dim l As New Lauf With {.Name = "t" & Guid.NewGuid.ToString("N").Substring(0, 12)}
        StartTests.Ausfuehren(
            Sub(evt)
                For i As Integer = 1 To anzahlDokumente
                    ' Content includes the name and the number, so every document's bytes are
                    ' distinct.
                    l.Dokumente(l.Name & "_" & i & ".pdf") = Text.Encoding.ASCII.GetBytes("%PDF-1.4 " & l.Name & " " & i & vbLf)
                    File.WriteAllBytes(Eingang & l.Name & "_" & i & ".pdf", l.Dokumente(l.Name & "_" & i & ".pdf"))
                Next
                ' UTF-8 bytes are kept because the job stores the index unchanged and the test
                ' compares it byte for byte, including "Zürich".
                l.Ind = Text.Encoding.UTF8.GetBytes(String.Join(vbLf, zeilen.Select(Function(z) String.Format(z, l.Name))) & vbLf)
                ' The index file is written after all documents, so each document it names exists.
                File.WriteAllBytes(Eingang & l.Name & ".ind", l.Ind)
                l.Job = StartTests.Jobende(evt, Eingang & l.Name & ".ind")
            End Sub)
        Return l
    End Function

    Private Shared Function Eintraege(ByVal l As Lauf) As DataTable
        Return Sql("EDOKA_Journale", "select * from import_eintrag where Import_JobNr = @p0 order by Import_Eintragnr", l.Job)
    End Function

    Private Shared Function Importiert(ByVal l As Lauf) As DataRow()
        ' The DataTable filter's like with "_*" limits rows to this run, and the rows are sorted
        ' by Dateiname. As a string sort this gives _1, _2, _3, but "_10" would come before "_2".
        Return Eintraege(l).Select("Statustext = 'Dokument erfolgreich importiert' and Dateiname like '" & l.Name & "_*'", "Dateiname")
    End Function

    ''' <summary>Das Dokument mit Status (Typ 3), Statushistorie, COLD-Index und Bytes in doks; gibt die Dokumentzeile zurück.</summary>
    Private Shared Function Dokument(ByVal l As Lauf, ByVal e As DataRow) As DataRow
        Dim id As String = CStr(e("EDOKA_Dokumentid"))
        Dim d As DataTable = Sql("EDOKA", "select d.*, s.status_bezeichnungnr from dokument d join dokument_status s on s.dokument_statusnr = d.statusnr where d.dokumentid = @p0", id)
        Assert.Equal(1, d.Rows.Count)
        ' Each imported document must have status bezeichnung 3 and two statushistory rows.
        Assert.Equal(3, CInt(d.Rows(0)("status_bezeichnungnr")))
        Assert.Equal(2, Sql("EDOKA", "select * from statushistory where dokumentid = @p0", id).Rows.Count)
        Dim cold As DataTable = Sql("EDOKA", "select * from dokumentcoldindexwert where dokumentid = @p0 and indextyp = 1", id)
        ' The partner number must match between the document and its COLD index of type 1.
        Assert.Equal(CStr(d.Rows(0)("nrpar00")), CStr(cold.Rows(0)("NRPAR00")))
        Assert.Single(Sql("EDOKA", "select * from dokument_information where dokumentid = @p0 and wert like 'Applikation;IMP_%'", id).Rows)
        Dim bytes As Byte() = CType(Sql("EDOKA", "select dokument from doks where dokumentid = @p0", id).Rows(0)(0), Byte())
        ' Throws KeyNotFoundException if the entry names a file this run did not write.
        Dim datei As Byte() = l.Dokumente(CStr(e("Dateiname")))
        Assert.Equal(datei, bytes)
        Return d.Rows(0)
    End Function

    ''' <summary>Der Bericht im Format des Ursprungs in TempPfad, der die Indexdatei nennt, und seine Kopie durch den DTO-Befehl.</summary>
    Private Shared Function Bericht(ByVal l As Lauf, ByVal appl As String, ByVal endung As String) As String
        ' Several runs share the folder, so the report is chosen by the index file name in its
        ' text. FirstOrDefault yields Nothing when none matches, which the next assert catches.
        Dim f As String = Directory.GetFiles(Temp, appl & "_*_EDKB08_Log." & endung).FirstOrDefault(Function(x) File.ReadAllText(x).Contains(l.Name & ".ind"))
        Assert.NotNull(f)
        Assert.Equal(File.ReadAllText(f), File.ReadAllText("/tmp/edkb08/dto/" & Path.GetFileName(f)))
        Return File.ReadAllText(f)
    End Function

    <Fact>
    Public Sub Drei_ADD_Zeilen_werden_importiert_journalisiert_und_berichtet()
        ' The third row has no partner number but "VV 12-345" in column 2. It is expected to
        ' resolve to partner 100003.
        Dim l As Lauf = Verarbeiten(3,
            "ADD,100001,,,,,,,,,,KONTOAUSZUG,{0}_1.pdf,PDF,TG1234,,2024-05-02,IMP_CSV,REF-1,OE 17,,4711,,Meier,KST 100,NL Zürich,Betrag;100.00",
            "ADD,100002,,,,,,,,,,KORRESPONDENZ,{0}_2.pdf,PDF,,,,IMP_CSV",
            "ADD,,VV 12-345,,,,,,,,,KONTOAUSZUG,{0}_3.pdf,PDF,,,,IMP_CSV")
        Dim e As DataRow() = Importiert(l)
        Assert.Equal(3, e.Length)
        Assert.All(e, Sub(x) Assert.Equal("801", CStr(x("Applikationsnr"))))
        Dim d As DataRow() = e.Select(Function(x) Dokument(l, x)).ToArray()
        Assert.Equal({100001, 100002, 100003}, d.Select(Function(x) CInt(x("nrpar00"))))
        ' KONTOAUSZUG maps to 5001 and KORRESPONDENZ to 5002.
        Assert.Equal({5001, 5002, 5001}, d.Select(Function(x) CInt(x("dokumenttypnr"))))
        ' "TG1234" in column 14 gives 1234. Rows without it get 9999.
        Assert.Equal({1234, 9999, 9999}, d.Select(Function(x) CInt(x("mitarbeiternr"))))
        Assert.Equal(New Date(2024, 5, 2), CDate(d(0)("erstellungsdatum")))
        Assert.Equal("IMP_CSV: REF-1", CStr(d(0)("fanummer3")))
        Dim werte As DataTable = Sql("EDOKA", "select wert from dokument_information where dokumentid = @p0 order by vorlagenfeldnr", CStr(d(0)("dokumentid")))
        Assert.Equal({"Betrag;100.00", "Empfänger NL;NL Zürich", "Empfänger KST;KST 100", "Empfänger MA;Meier", "Applikation;IMP_CSV"},
                     werte.Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
        Dim cold As DataRow = Sql("EDOKA", "select * from dokumentcoldindexwert where dokumentid = @p0 and indextyp = 1", CStr(d(0)("dokumentid"))).Rows(0)
        ' "Muster AG" is not in the row, so it comes from partner 100001. OE 17 is column 19, and
        ' 4711 is column 21.
        Assert.Equal({"Muster AG", "OE 17", "4711"}, {CStr(cold("BKPAR00")), CStr(cold("NAVVG00")), CStr(cold("BEGSF00"))})

        Dim job As DataRow = Sql("EDOKA_Journale", "select * from import_job where Import_JobNr = @p0", l.Job).Rows(0)
        Assert.False(IsDBNull(job("Ende_TS")))
        Assert.Equal(801, CInt(job("ApplikationNr")))
        Assert.Equal(l.Ind, CType(job("Indexdatei"), Byte()))
        Assert.Equal(0, CInt(job("Feherhaft")))
        Dim daten As DataTable = Sql("EDOKA_Journale", "select * from import_daten where Import_Jobnr = @p0 order by RecordNo", l.Job)
        ' RecordNo counts the index rows from 0.
        Assert.Equal({0, 1, 2}, daten.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("RecordNo"))))
        Assert.Contains(l.Name & "_2.pdf", CStr(daten.Rows(1)("Indexdaten")))
        Assert.Equal(l.Dokumente(l.Name & "_2.pdf"), CType(daten.Rows(1)("daten"), Byte()))

        Assert.False(File.Exists(Eingang & l.Name & ".ind"))
        ' The index file is no longer under its own name. One copy remains with a 14-digit suffix.
        Assert.Single(Directory.GetFiles(Eingang, l.Name & ".ind.*").Where(Function(f) Text.RegularExpressions.Regex.IsMatch(f, "\.ind\.\d{14}$")))
        Dim csv As String = Bericht(l, "IMP_CSV", "csv")
        Assert.Contains("Import_JobNr;TS;RecordNo;Partnernr;Dateityp;Dateiname;Status;Statustext;EDOKA_Dokumentid;", csv)
        ' The report row is semicolon-separated and has status 0.
        Assert.Contains(";100003;KONTOAUSZUG;" & l.Name & "_3.pdf;0;Dokument erfolgreich importiert;" & CStr(d(2)("dokumentid")) & ";", csv)
    End Sub

    <Fact>
    Public Sub Unbekannte_Funktion_wird_journalisiert_und_die_anderen_importiert()
        Dim l As Lauf = Verarbeiten(3,
            "XYZ,100001,,,,,,,,,,KONTOAUSZUG,{0}_1.pdf,PDF,,,,IMP_TXT",
            "ADD,100002,,,,,,,,,,KORRESPONDENZ,{0}_2.pdf,PDF,,,,IMP_TXT",
            "ADD,100002,,,,,,,,,,KORRESPONDENZ,{0}_3.pdf,PDF,,,,IMP_TXT,,,,A-12")
        Dim f As DataRow = Eintraege(l).Select("Statustext = 'Ungültige Funktion: XYZ'").Single()
        ' The unknown function is journalled on record 0 with status 1.
        Assert.Equal({"0", "1"}, {CStr(f("RecordNo")), CStr(f("Status"))})
        f = Eintraege(l).Select("Statustext = 'Archivreferenz: A-12 ist nicht numerisch'").Single()
        ' Column 21 must be numeric. "A-12" is rejected with status 12, and the row is not
        ' imported.
        Assert.Equal({"2", "12"}, {CStr(f("RecordNo")), CStr(f("Status"))})
        Dim e As DataRow = Importiert(l).Single()
        Assert.Equal(l.Name & "_2.pdf", CStr(e("Dateiname")))
        Assert.Equal(100002, CInt(Dokument(l, e)("nrpar00")))
        Assert.Equal(1, CInt(Sql("EDOKA_Journale", "select Feherhaft from import_job where Import_JobNr = @p0", l.Job).Rows(0)(0)))
        Dim txt As String = Bericht(l, "IMP_TXT", "txt")
        Assert.Contains("""Ungültige Funktion: XYZ"";", txt)
        Assert.Contains("""Dokument erfolgreich importiert"";""" & CStr(e("EDOKA_Dokumentid")) & """;", txt)
    End Sub

    <Fact>
    Public Sub Unbekannter_Partner_eroeffnet_den_Interessenten()
        Dim l As Lauf = Verarbeiten(1,
            "ADD,4711999,,,,Neukunde Erika,Muster,Erika,Hauptgasse 3,4000,Basel,KORRESPONDENZ,{0}_1.pdf,PDF,,,,IMP_XML")
        Dim j As DataTable = Eintraege(l)
        ' The partner is unknown, so status 3 is journalled and a new partner is opened.
        Assert.Single(j.Select("Status = '3' and Statustext = 'Partnerzuordnung Partner: 4711999 in EDOKA nicht vorhanden.'"))
        Dim neu As Integer = CInt(j.Select("Statustext = 'EDOKA-Partner eröffnet.'").Single()("Partnernr"))
        Dim p As DataRow = Sql("EDOKA", "select * from partner where NRPAR00 = @p0", neu).Rows(0)
        ' The name comes from column 5. Columns 6 and 7 are joined with a space, as are columns 9
        ' and 10. Column 8 is taken as is.
        Assert.Equal({"Neukunde Erika", "Muster Erika", "Hauptgasse 3", "4000 Basel"},
                     {CStr(p("BKPAR00")), CStr(p("TXADZ011")), CStr(p("TXADZ021")), CStr(p("TXADZ031"))})
        Dim e As DataRow = Importiert(l).Single()
        Assert.Equal(neu, CInt(e("Partnernr")))
        Assert.Equal(neu, CInt(Dokument(l, e)("nrpar00")))
        Dim xml As New DataSet
        ' The XML report is read through DataSet. Its first table holds the journal entries.
        xml.ReadXml(New StringReader(Bericht(l, "IMP_XML", "xml")))
        Assert.Contains(xml.Tables(0).Rows.Cast(Of DataRow), Function(r) CStr(r("Statustext")) = "EDOKA-Partner eröffnet." AndAlso CStr(r("Partnernr")) = neu.ToString)
    End Sub

    <Fact>
    Public Sub Nach_einem_unbekannten_Barcode_wird_die_VV_Zeile_als_eigenes_Dokument_importiert()
        Dim l As Lauf = Verarbeiten(3,
            "ADD,100001,,,,,,,,,,KONTOAUSZUG,{0}_1.pdf,PDF,,,,IMP_CSV",
            "ADD,,,9999999999999999,,,,,,,,KONTOAUSZUG,{0}_2.pdf,PDF,,,,IMP_CSV",
            "ADD,,VV 12-345,,,,,,,,,KONTOAUSZUG,{0}_3.pdf,PDF,,,,IMP_CSV")
        Dim e As DataRow() = Importiert(l)
        Assert.Equal({l.Name & "_1.pdf", l.Name & "_3.pdf"}, e.Select(Function(x) CStr(x("Dateiname"))))
        Assert.Equal(100003, CInt(Dokument(l, e(1))("nrpar00")))
    End Sub

    <Fact>
    Public Sub UVM_speichert_die_externe_Referenz_aus_Spalte_23()
        ' With origin UVM, column 23 is stored as the external reference.
        Dim l As Lauf = Verarbeiten(1, "ADD,100001,,,,,,,,,,KORRESPONDENZ,{0}_1.pdf,PDF,,,,UVM,,,,,,AVQ-REF-1")
        Dim id As String = CStr(Importiert(l).Single()("EDOKA_Dokumentid"))
        Assert.Contains("AVQ_AUTH_EXTL_REF;AVQ-REF-1", Sql("EDOKA", "select wert from dokument_information where dokumentid = @p0", id).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))))
    End Sub

End Class
