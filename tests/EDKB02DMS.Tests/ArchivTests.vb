Imports Newtonsoft.Json.Linq

''' <summary>
''' Two archive passes (issue 6) through the service class over the seeded archive documents
''' (db/edoka/20_onbase.sql): the first sends, the second must send nothing again. Each test checks one case.
''' </summary>
Public Class ArchivLauf
    ''' <summary>
    ''' The whole log file after both passes, for the tests that look for logged ids.
    ''' </summary>
    Public ReadOnly Log As String

    ''' <summary>
    ''' As an xUnit class fixture this runs once for all tests of ArchivTests. Document i is reset
    ''' to status i*100+202: Id(1) gets 302, Id(2) gets 402, up to Id(7) with 902.
    ''' </summary>
    Public Sub New()
        For i As Integer = 1 To 7
            OnBaseProbe.Zuruecksetzen(ArchivTests.Id(i), i * 100 + 202)
        Next
        Dim d As TestDienst = TestDienst.Starten()
        Dim logdatei As String = TestDienst.My_Settings.Logfile
        ' The timer handler is called directly, twice in a row. The second call must find nothing
        ' left to send.
        d.DokumentTimer_Elapsed(Nothing, Nothing)
        d.DokumentTimer_Elapsed(Nothing, Nothing)
        ' The log is read only after both passes.
        Log = File.ReadAllText(logdatei)
    End Sub
End Class

''' <summary>
''' Sharing the "Dienst" collection with BckTests keeps these tests from running alongside tests
''' that change the same settings and rows.
''' </summary>
<Collection("Dienst")>
Public Class ArchivTests
    Implements IClassFixture(Of ArchivLauf)

    Private ReadOnly Lauf As ArchivLauf

    Public Sub New(lauf As ArchivLauf)
        Me.Lauf = lauf
    End Sub

    ''' <summary>EDKB02ARC000000000000i: 1 fehlt.pdf (no bytes), 2 .docx, 3 .xlsx, 4 .pdf, 5 .jpg, 6 .docx type 3001, 7 form type 3002.</summary>
    Friend Shared Function Id(i As Integer) As String
        ' For i from 1 to 9 this gives a 22-character id, the same length as the BCK ids.
        Return "EDKB02ARC000000000000" & i
    End Function

    <Fact>
    Public Sub Word_docx_kommt_als_PDF_mit_seinem_Text()
        Assert.Equal("PDF", CStr(OnBaseProbe.Gesendet(Id(2))("dateiTyp")))
        Assert.Equal("EDOKA Korrespondenz", CStr(OnBaseProbe.Gesendet(Id(2))("dokumentTyp")))
        ' The converted PDF must still carry the document's text.
        Assert.Contains("EDOKA Archivbrief Nummer 4711", PdfText(OnBaseProbe.Datei(Id(2), "pdf")))
    End Sub

    <Fact>
    Public Sub Excel_xlsx_kommt_als_PDF_mit_seinem_Text()
        Assert.Equal("PDF", CStr(OnBaseProbe.Gesendet(Id(3))("dateiTyp")))
        Assert.Contains("EDOKA Tabellenzeile Schrauben", PdfText(OnBaseProbe.Datei(Id(3), "pdf")))
    End Sub

    <Fact>
    Public Sub OfficeFormat_Typ_geht_im_eigenen_Format()
        Assert.Equal("DOCX", CStr(OnBaseProbe.Gesendet(Id(6))("dateiTyp")))
        ' A type configured to keep its own format arrives byte-identical to its seed file.
        Assert.Equal(File.ReadAllBytes(OnBaseProbe.Seed("archiv_vertrag.docx")), File.ReadAllBytes(OnBaseProbe.Datei(Id(6), "docx")))
    End Sub

    <Fact>
    Public Sub PDF_und_JPG_gehen_unveraendert()
        Assert.Equal("PDF", CStr(OnBaseProbe.Gesendet(Id(4))("dateiTyp")))
        Assert.Equal(File.ReadAllBytes(OnBaseProbe.Seed("archiv_beleg.pdf")), File.ReadAllBytes(OnBaseProbe.Datei(Id(4), "pdf")))
        Assert.Equal("JPG", CStr(OnBaseProbe.Gesendet(Id(5))("dateiTyp")))
        Assert.Equal(File.ReadAllBytes(OnBaseProbe.Seed("archiv_bild.jpg")), File.ReadAllBytes(OnBaseProbe.Datei(Id(5), "jpg")))
    End Sub

    <Fact>
    Public Sub Formular_Zellwerte_als_Attribute()
        Dim felder As JObject = OnBaseProbe.Gesendet(Id(7))
        Assert.Equal("PDF", CStr(felder("dateiTyp")))
        Dim attribute As New Dictionary(Of String, String)
        ' Collects the attributes by name; a repeated field name keeps its last value.
        For Each a As JToken In CType(felder("attributes"), JArray)
            attribute(CStr(a("fieldname"))) = CStr(a("fieldvalue"))
        Next
        Assert.Equal("Muster AG Zuerich", attribute("Kundenname"))
        Assert.Equal("1250", attribute("Betrag"))
        Assert.Contains("Muster AG Zuerich", PdfText(OnBaseProbe.Datei(Id(7), "pdf")))
    End Sub

    <Fact>
    Public Sub Status_nachgefuehrt_und_nicht_nochmals_gesendet()
        ' Status 3 -> first row with 4 or 5, status 11 -> row with 6 (see the seed).
        Dim erwartet As New Dictionary(Of Integer, Integer) From {{2, 403}, {3, 503}, {4, 603}, {5, 703}, {6, 803}, {7, 903}}
        ' Each expected status is the reset status plus one, for example Id(2) goes from 402 to
        ' 403. A single history entry and a single journal row show the second pass sent nothing
        ' again.
        For Each e As KeyValuePair(Of Integer, Integer) In erwartet
            Assert.Equal(e.Value, OnBaseProbe.Statusnr(Id(e.Key)))
            Assert.Equal(New Integer() {e.Value}, OnBaseProbe.Historie(Id(e.Key)))
            Assert.Equal(1, OnBaseProbe.Journal(Id(e.Key)).Rows.Count)
        Next
    End Sub

    <Fact>
    Public Sub Fehlende_Bytes_uebersprungen_geloggt_und_die_anderen_gehen()
        ' Id(1) comes first in the list of documents to transfer.
        Assert.Equal(0, OnBaseProbe.Journal(Id(1)).Rows.Count)
        ' The document without bytes keeps its reset status of 302.
        Assert.Equal(302, OnBaseProbe.Statusnr(Id(1)))
        ' Its id is written to the service log.
        Assert.Contains(Id(1), Lauf.Log)
        For i As Integer = 2 To 7
            ' The documents after the failed one were still sent successfully.
            Assert.Equal("0", CStr(OnBaseProbe.Journal(Id(i)).Rows(0)("status")))
        Next
    End Sub
End Class
