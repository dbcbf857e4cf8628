Imports System.Data.SqlClient
Imports EDKB02_DMS
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

' The tests share My.Settings (TestDienst.Setze) and the seeded rows, so none of them runs in parallel.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The BCK pass (issue 5) through the service class: placeholder PDFs for the two seeded BCK documents
''' (db/edoka/20_onbase.sql), sent to the OnBase stand-in, journaled and status updated.
''' </summary>
<Collection("Dienst")>
Public Class BckTests

    Const BCK1 As String = "EDKB02BCK0000000000001"   ' Barcode 4711001, Status 3 -> 4 (102 -> 103)
    Const BCK2 As String = "EDKB02BCK0000000000002"   ' ohne Barcode, Status 11 -> 6 (202 -> 203)

    ''' <summary>
    ''' Every test starts with this call because all tests share these two rows.
    ''' </summary>
    Private Sub Zuruecksetzen()
        OnBaseProbe.Zuruecksetzen(BCK1, 102)
        OnBaseProbe.Zuruecksetzen(BCK2, 202)
    End Sub

    <Fact>
    Public Sub Platzhalter_PDF_und_JSON_gehen_an_den_Stand_in()
        Zuruecksetzen()
        Dim d As TestDienst = TestDienst.Starten()
        Dim temp As String = TestDienst.My_Settings.TempDir
        ' Runs one BCK pass directly, without waiting for the timer.
        d.BCKTimer_Elapsed(Nothing, Nothing)

        ' The placeholder PDFs are written to TempDir under the document id.
        Dim text As String = PdfText(Path.Combine(temp, BCK1 & ".pdf"))
        Assert.Contains("EDOKA-Barcode-Dokument - noch nicht eingescannt", text)
        Assert.Contains("Dokument-ID: " & BCK1, text)
        Assert.Contains("Barcode-Kleber: 4711001", text)
        text = PdfText(Path.Combine(temp, BCK2 & ".pdf"))
        Assert.Contains("Bedingt retournierbares-Dokument - nicht eingescannt", text)
        Assert.Contains("Dokument-ID: " & BCK2, text)
        Assert.DoesNotContain("Barcode-Kleber", text)

        For Each id As String In New String() {BCK1, BCK2}
            Dim pdf() As Byte = File.ReadAllBytes(Path.Combine(temp, id & ".pdf"))
            Dim kopie As JObject = OnBaseProbe.JsonLesen(Path.Combine(temp, id & ".json"))
            ' The JSON copy kept in TempDir carries the PDF as Base64 in dokumentDatei.
            Assert.Equal(Convert.ToBase64String(pdf), CStr(kopie("dokumentDatei")))

            Dim journal As DataTable = OnBaseProbe.Journal(id)
            Assert.Equal(1, journal.Rows.Count)
            Assert.Equal("0", CStr(journal.Rows(0)("status")))
            ' The bytes stored by the receiving service equal the local PDF.
            Assert.Equal(pdf, File.ReadAllBytes(OnBaseProbe.Datei(id, "pdf")))
            Dim felder As JObject = OnBaseProbe.Gesendet(id)
            Assert.Equal("EDOKA BCK Platzhalter", CStr(felder("dokumentTyp")))
            Assert.Equal("PDF", CStr(felder("dateiTyp")))
            Assert.Empty(CType(felder("attributes"), JArray))
        Next
        Assert.Equal("100001", CStr(OnBaseProbe.Gesendet(BCK1)("bpNummer")))
        Assert.Equal("2024-03-01", CStr(OnBaseProbe.Gesendet(BCK1)("dokumentDatum")))
    End Sub

    <Fact>
    Public Sub Status_nach_update_status_und_beim_naechsten_Lauf_nicht_mehr_pendent()
        Zuruecksetzen()
        Dim d As TestDienst = TestDienst.Starten()
        d.BCKTimer_Elapsed(Nothing, Nothing)

        ' Status 102 goes to 103 and 202 goes to 203, as noted on the constants.
        Assert.Equal(103, OnBaseProbe.Statusnr(BCK1))
        Assert.Equal(203, OnBaseProbe.Statusnr(BCK2))
        Assert.Equal(New Integer() {103}, OnBaseProbe.Historie(BCK1))
        Assert.Equal(New Integer() {203}, OnBaseProbe.Historie(BCK2))

        Dim pendent As DataTable = OnBaseProbe.Db().Get_Pendente_BCK()
        ' DataTable.Select filters the pending list in memory for the two ids.
        Assert.Empty(pendent.Select("dokumentid in ('" & BCK1 & "','" & BCK2 & "')"))
        ' A second pass must not journal these documents again.
        d.BCKTimer_Elapsed(Nothing, Nothing)
        Assert.Equal(1, OnBaseProbe.Journal(BCK1).Rows.Count)
        Assert.Equal(1, OnBaseProbe.Journal(BCK2).Rows.Count)
    End Sub

    <Fact>
    Public Sub Ohne_SendOnBase_DEMO_im_Journal_und_nichts_beim_Stand_in()
        Zuruecksetzen()
        Dim vorher As Integer = OnBaseProbe.AnzahlAbgelegt()
        ' SendOnBase is set to 0. The journal then holds "DEMO:" plus the id, the JSON is still
        ' written, nothing is stored by the receiving service, and the status still advances.
        Dim d As TestDienst = TestDienst.Starten("SendOnBase", "0")
        d.BCKTimer_Elapsed(Nothing, Nothing)

        For Each id As String In New String() {BCK1, BCK2}
            Dim journal As DataTable = OnBaseProbe.Journal(id)
            Assert.Equal(1, journal.Rows.Count)
            Assert.Equal("DEMO:" & id, CStr(journal.Rows(0)("response")))
            Assert.True(File.Exists(Path.Combine(TestDienst.My_Settings.TempDir, id & ".json")))
        Next
        Assert.Equal(vorher, OnBaseProbe.AnzahlAbgelegt())
        Assert.Equal(103, OnBaseProbe.Statusnr(BCK1))
    End Sub

    <Fact>
    Public Sub Fehler_ausserhalb_der_Zeilen_im_Archivlauf_gibt_die_Timer_wieder_frei()
        Zuruecksetzen()
        Dim d As TestDienst = TestDienst.Starten()
        ' the temp cleanup at the start of the archive pass fails
        Directory.Delete(TestDienst.My_Settings.TempDirOffice)
        ' With TempDirOffice gone, the archive pass fails before it reaches any document.
        d.DokumentTimer_Elapsed(Nothing, Nothing)
        Directory.CreateDirectory(TestDienst.My_Settings.TempDirOffice)
        ' The following BCK pass still runs and journals, which shows the earlier failure released
        ' the timers.
        d.BCKTimer_Elapsed(Nothing, Nothing)
        Assert.Equal(1, OnBaseProbe.Journal(BCK1).Rows.Count)
    End Sub

    <Fact>
    Public Sub Stand_in_verweigert_Fehlerstatus_im_Journal_und_Mail()
        Zuruecksetzen()
        Dim vorher As Integer = OnBaseProbe.AnzahlAbgelegt()
        Dim absender As String = "bck-" & Guid.NewGuid.ToString("N") & "@localhost"
        ' The entry point goes to a port on the local machine where the request fails. A unique
        ' sender lets this test find only its own mails.
        Dim d As TestDienst = TestDienst.Starten("Entrypoint_IL", "http://127.0.0.1:1/dokument", "Sender", absender)
        d.BCKTimer_Elapsed(Nothing, Nothing)

        For Each id As String In New String() {BCK1, BCK2}
            Dim journal As DataTable = OnBaseProbe.Journal(id)
            Assert.Equal(1, journal.Rows.Count)
            ' Status "1" marks a failed transfer. The response then holds a non-empty text.
            Assert.Equal("1", CStr(journal.Rows(0)("status")))
            Assert.NotEqual("", CStr(journal.Rows(0)("response")))
        Next
        ' A failed transfer leaves the status unchanged, and both documents stay pending.
        Assert.Equal(102, OnBaseProbe.Statusnr(BCK1))
        Assert.Equal(vorher, OnBaseProbe.AnzahlAbgelegt())
        Assert.Equal(2, OnBaseProbe.Db().Get_Pendente_BCK().Select("dokumentid in ('" & BCK1 & "','" & BCK2 & "')").Length)

        ' one mail per failed document, from Sender to Recipient (the SMTP stand-in keeps each as a file)
        For Each id As String In New String() {BCK1, BCK2}
            ' The subject is matched in the encoded form the mail file contains.
            Dim post As List(Of String) = Mails(absender, "Dokument nicht nach OnBase =C3=BCbergeben: " & id)
            Assert.Equal(1, post.Count)
            Assert.Contains("To: edoka-support@localhost", post(0))
        Next
    End Sub
End Class

''' <summary>
''' Reads what the OnBase stand-in stored (${EDKB_RUN:-/tmp/edkb-standins}/onbase/&lt;handle&gt;.*) and the
''' archive rows through the SQL Server stand-in. The handle of a document comes from its journaled answer.
''' </summary>
Friend Class OnBaseProbe

    ''' <summary>
    ''' Uses EDKB_RUN, or the default folder when the variable is unset or empty.
    ''' </summary>
    Shared ReadOnly Property Ablage As String
        Get
            Dim run As String = Environment.GetEnvironmentVariable("EDKB_RUN")
            If String.IsNullOrEmpty(run) Then run = "/tmp/edkb-standins"
            Return Path.Combine(run, "onbase")
        End Get
    End Property

    ''' <summary>
    ''' Creates a new clsdb on each call, with the EDOKA connection string from the test settings.
    ''' </summary>
    Shared Function Db() As clsdb
        Dim c As New clsdb
        c.Connectionstring = TestDienst.My_Settings.Connectionstring_EDOKA
        Return c
    End Function

    Shared Function Abfrage(sql As String, ParamArray werte() As Object) As DataTable
        Using cn As New SqlConnection(TestDienst.My_Settings.Connectionstring_EDOKA)
            Dim cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To werte.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, werte(i))
            Next
            Dim dt As New DataTable
            Call New SqlDataAdapter(cmd).Fill(dt)
            Return dt
        End Using
    End Function

    Shared Sub SqlAusfuehren(sql As String, ParamArray werte() As Object)
        Using cn As New SqlConnection(TestDienst.My_Settings.Connectionstring_EDOKA)
            ' ExecuteNonQuery needs an open connection, unlike Fill above.
            cn.Open()
            Dim cmd As New SqlCommand(sql, cn)
            For i As Integer = 0 To werte.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, werte(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Puts a seeded document back to pending: no answer, no history, no form values, its first status.</summary>
    Shared Sub Zuruecksetzen(id As String, statusnr As Integer)
        ' Deleting the journal first makes Journal counts and Handle start from nothing for this
        ' document.
        SqlAusfuehren("DELETE FROM onbase_journal WHERE dokumentid = @p0", id)
        SqlAusfuehren("DELETE FROM statushistory WHERE dokumentid = @p0", id)
        SqlAusfuehren("DELETE FROM onbase_attribut WHERE dokumentid = @p0", id)
        SqlAusfuehren("UPDATE dokument SET statusnr = @p1 WHERE dokumentid = @p0", id, statusnr)
    End Sub

    Shared Function Journal(id As String) As DataTable
        ' Oldest row first, so tests read the first answer at Rows(0).
        Return Abfrage("SELECT response, status FROM onbase_journal WHERE dokumentid = @p0 ORDER BY journalnr", id)
    End Function

    Shared Function Statusnr(id As String) As Integer
        ' Rows(0) throws if the document does not exist.
        Return CInt(Abfrage("SELECT statusnr FROM dokument WHERE dokumentid = @p0", id).Rows(0)(0))
    End Function

    Shared Function Historie(id As String) As Integer()
        Dim l As New List(Of Integer)
        For Each r As DataRow In Abfrage("SELECT status FROM statushistory WHERE dokumentid = @p0 ORDER BY statushistorynr", id).Rows
            l.Add(CInt(r(0)))
        Next
        Return l.ToArray()
    End Function

    ''' <summary>The stand-in's handle from the document's successful answer.</summary>
    Shared Function Handle(id As String) As Integer
        ' Failed rows are skipped, and the first row with status "0" wins. A response of
        ' {"dokumentHandle": 17} makes Datei(id, "pdf") return <Ablage>/17.pdf.
        For Each r As DataRow In Journal(id).Rows
            If CStr(r("status")) = "0" Then Return CInt(JObject.Parse(CStr(r("response")))("dokumentHandle"))
        Next
        Throw New Exception("Keine erfolgreiche Übergabe im Journal: " & id)
    End Function

    Shared Function Datei(id As String, endung As String) As String
        Return Path.Combine(Ablage, Handle(id) & "." & endung)
    End Function

    ''' <summary>The fields the stand-in stored for the document (all but the Base64 body).</summary>
    Shared Function Gesendet(id As String) As JObject
        Return JsonLesen(Datei(id, "json"))
    End Function

    Shared Function JsonLesen(datei As String) As JObject
        Dim jr As New JsonTextReader(New StringReader(File.ReadAllText(datei)))
        ' Date-like values stay plain strings, so CStr returns them exactly as they were sent
        ' rather than as a reformatted DateTime.
        jr.DateParseHandling = DateParseHandling.None
        Return JObject.Load(jr)
    End Function

    Shared Function AnzahlAbgelegt() As Integer
        ' Counts every stored file. Tests use it only as a before/after comparison, and a missing
        ' folder counts as zero.
        If Not Directory.Exists(Ablage) Then Return 0
        Return Directory.GetFiles(Ablage).Length
    End Function

    ''' <summary>A seed file from db/edoka/seed, found upwards from the test's folder.</summary>
    Shared Function Seed(name As String) As String
        ' Walks from the test output folder up through each parent until db/edoka/seed/<name>
        ' exists, and throws once past the root.
        Dim dir As New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do While dir IsNot Nothing
            Dim f As String = Path.Combine(dir.FullName, "db", "edoka", "seed", name)
            If File.Exists(f) Then Return f
            dir = dir.Parent
        Loop
        Throw New FileNotFoundException("Seed-Datei nicht gefunden: " & name)
    End Function
End Class
