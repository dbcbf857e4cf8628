Imports EDKB02_DMS
Imports Microsoft.Office.Interop

Public Class StartTests

    <Fact>
    Public Sub GetParams_liest_die_Einstellungen_aus_der_Konfiguration()
        ' Reload drops values that TestDienst.Starten put into the shared Default settings, so the
        ' asserts below see the configuration file's own values.
        EDKB02_DMS.My.MySettings.Default.Reload()
        Dim p As New clsParams
        p.get_params()
        Assert.Equal("http://127.0.0.1:18080/dokument", p.EntryPoint_IL)
        Assert.Equal(30, p.BCK_TimerInterval)
        Assert.Equal(45, p.Document_Timerinterval)
        ' AsOffice is expected with semicolons on both ends, exactly as configured.
        Assert.Equal(";3001;", p.AsOffice)
        Assert.Equal("3002", p.ExcelDokTyp)
        Assert.True(p.DeleteTempFiles)
        Assert.Equal(3, p.Loglevel)
        Assert.Contains("Initial Catalog=EDOKA_DokTypMapping", p.Connectionstring_DokTypMapping)
    End Sub

    <Fact>
    Public Sub BCK_Dummy_mit_und_ohne_Barcode()
        Dim d As TestDienst = TestDienst.Starten()
        Dim temp As String = TestDienst.My_Settings.TempDir

        ' With a barcode, the dummy PDF carries the EDOKA barcode heading and a Barcode-Kleber
        ' line, and pdftotext reads it back from TempDir.
        Assert.True(d.Create_BCK_Dummy("DUMMY1", "BC4711"))
        Dim text As String = PdfText(Path.Combine(temp, "DUMMY1.pdf"))
        Assert.Contains("EDOKA-Barcode-Dokument - noch nicht eingescannt", text)
        Assert.Contains("Dokument-ID: DUMMY1", text)
        Assert.Contains("Barcode-Kleber: BC4711", text)

        ' An empty barcode switches to the conditionally returnable heading and leaves the barcode
        ' line out.
        Assert.True(d.Create_BCK_Dummy("DUMMY2", ""))
        text = PdfText(Path.Combine(temp, "DUMMY2.pdf"))
        Assert.Contains("Bedingt retournierbares-Dokument - nicht eingescannt", text)
        Assert.Contains("Dokument-ID: DUMMY2", text)
        Assert.DoesNotContain("Barcode-Kleber", text)
    End Sub

    <Fact>
    Public Sub Word_und_Excel_werden_zu_PDF()
        Dim d As TestDienst = TestDienst.Starten()
        Dim ordner As String = TestDienst.My_Settings.TempDirOffice
        Dim felder = GetType(EDKB02DMSIL)
        ' The non-public instance fields w and x of EDKB02DMSIL get fresh Word and Excel
        ' applications by reflection before the conversions run on this instance.
        felder.GetField("w", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(d, New Word.Application)
        felder.GetField("x", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(d, New Excel.Application)

        ' OfficeDatei writes brief.txt and lets soffice turn it into brief.docx in the same
        ' folder.
        Dim docx As String = OfficeDatei(ordner, "brief", "Sehr geehrte Kundin", "docx")
        Assert.True(d.Convert_Word(docx, Path.Combine(ordner, "brief.pdf")))
        Assert.Contains("Sehr geehrte Kundin", PdfText(Path.Combine(ordner, "brief.pdf")))

        ' The CSV line becomes a sheet with Betrag and 1234, and only the number is looked for in
        ' the PDF.
        Dim xlsx As String = OfficeDatei(ordner, "tabelle", "Betrag;1234" & vbLf, "xlsx")
        Assert.True(d.Convert_Excel(xlsx, Path.Combine(ordner, "tabelle.pdf")))
        Assert.Contains("1234", PdfText(Path.Combine(ordner, "tabelle.pdf")))

        ' A missing source file must give False rather than an exception.
        Assert.False(d.Convert_Word(Path.Combine(ordner, "fehlt.docx"), Path.Combine(ordner, "fehlt.pdf")))
    End Sub
End Class
