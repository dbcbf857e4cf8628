' Stands in for the OnBase integration layer that EDKB02DMS posts its documents to (setting Entrypoint_IL).
' HTTP on loopback, prefix from the first argument (default http://127.0.0.1:18080/). Takes the POSTed JSON
' (dokumentTyp, dokumentDatum, dateiTyp, bpNummer, personNummer, dokumentDatei as Base64, attributes), checks
' it, stores the decoded document as <n>.<dateiTyp> and its fields (all but the Base64 body) as <n>.json in
' ${EDKB_RUN:-/tmp/edkb-standins}/onbase, and answers with the document handle n. Bad input gets HTTP 400.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module OnBase

    Private Ablage As String

    Sub Main(ByVal args() As String)
        Dim prefix As String = "http://127.0.0.1:18080/"
        If args.Length > 0 Then prefix = args(0)
        If Not prefix.EndsWith("/") Then prefix &= "/"

        Dim run As String = Environment.GetEnvironmentVariable("EDKB_RUN")
        If String.IsNullOrEmpty(run) Then run = "/tmp/edkb-standins"
        Ablage = Path.Combine(run, "onbase")
        Directory.CreateDirectory(Ablage)

        Dim listener As New HttpListener
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("OnBase-Stand-in hört auf " & prefix & ", Ablage " & Ablage)

        ' One request after the other, so the handle numbers cannot collide.
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Verarbeiten(ctx)
            Catch ex As Exception
                Console.WriteLine("Fehler: " & ex.Message)
                Try
                    Antworten(ctx, 500, "text/plain", "Fehler: " & ex.Message)
                Catch
                End Try
            End Try
        Loop
    End Sub

    Private Sub Verarbeiten(ByVal ctx As HttpListenerContext)
        If ctx.Request.HttpMethod <> "POST" Then
            Antworten(ctx, 405, "text/plain", "Nur POST mit einem Dokument als JSON")
            Return
        End If

        Dim body As String
        Using reader As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
            body = reader.ReadToEnd()
        End Using

        Dim doc As JObject
        Try
            ' Dates stay text, as they were sent.
            Dim jr As New JsonTextReader(New StringReader(body))
            jr.DateParseHandling = DateParseHandling.None
            doc = JObject.Load(jr)
        Catch ex As Exception
            Fehler(ctx, "Ungültiges JSON: " & ex.Message)
            Return
        End Try

        For Each feld As String In New String() {"dokumentTyp", "dokumentDatum", "dateiTyp", "bpNummer", "personNummer", "dokumentDatei"}
            If doc(feld) Is Nothing OrElse doc(feld).Type <> JTokenType.String Then
                Fehler(ctx, "Feld fehlt oder ist kein Text: " & feld)
                Return
            End If
        Next
        For Each feld As String In New String() {"dokumentTyp", "dateiTyp", "dokumentDatei"}
            If CStr(doc(feld)) = "" Then
                Fehler(ctx, "Feld ist leer: " & feld)
                Return
            End If
        Next

        Dim dateityp As String = CStr(doc("dateiTyp")).ToLowerInvariant()
        For Each c As Char In dateityp
            If Not Char.IsLetterOrDigit(c) Then
                Fehler(ctx, "Ungültiger dateiTyp: " & CStr(doc("dateiTyp")))
                Return
            End If
        Next

        Dim attribute As JToken = doc("attributes")
        If attribute IsNot Nothing AndAlso attribute.Type <> JTokenType.Null Then
            If attribute.Type <> JTokenType.Array Then
                Fehler(ctx, "attributes ist keine Liste")
                Return
            End If
            For Each a As JToken In attribute
                If a.Type <> JTokenType.Object OrElse a("fieldname") Is Nothing OrElse a("fieldname").Type <> JTokenType.String Then
                    Fehler(ctx, "Attribut ohne fieldname: " & a.ToString(Formatting.None))
                    Return
                End If
            Next
        End If

        Dim bytes() As Byte
        Try
            bytes = Convert.FromBase64String(CStr(doc("dokumentDatei")))
        Catch ex As FormatException
            Fehler(ctx, "dokumentDatei ist kein gültiges Base64: " & ex.Message)
            Return
        End Try

        Dim n As Integer = NaechsteNummer()
        File.WriteAllBytes(Path.Combine(Ablage, n & "." & dateityp), bytes)
        doc.Remove("dokumentDatei")
        doc("dokumentHandle") = n
        doc("groesse") = bytes.Length
        File.WriteAllText(Path.Combine(Ablage, n & ".json"), doc.ToString(Formatting.Indented))

        Dim antwort As New JObject
        antwort("dokumentHandle") = n
        antwort("status") = "gespeichert"
        antwort("dateiTyp") = CStr(doc("dateiTyp"))
        antwort("groesse") = bytes.Length
        Antworten(ctx, 200, "application/json", antwort.ToString(Formatting.None))
        Console.WriteLine("Dokument " & n & " gespeichert: " & CStr(doc("dokumentTyp")) & ", " & dateityp & ", " & bytes.Length & " Bytes")
    End Sub

    ' The handles go on from the highest number already stored, also across restarts.
    Private Function NaechsteNummer() As Integer
        Dim max As Integer = 0
        For Each f As String In Directory.GetFiles(Ablage)
            Dim n As Integer
            If Integer.TryParse(Path.GetFileNameWithoutExtension(f), n) AndAlso n > max Then max = n
        Next
        Return max + 1
    End Function

    Private Sub Fehler(ByVal ctx As HttpListenerContext, ByVal meldung As String)
        Console.WriteLine("Abgewiesen: " & meldung)
        Antworten(ctx, 400, "text/plain", meldung)
    End Sub

    Private Sub Antworten(ByVal ctx As HttpListenerContext, ByVal code As Integer, ByVal typ As String, ByVal text As String)
        Dim daten() As Byte = Encoding.UTF8.GetBytes(text)
        ctx.Response.StatusCode = code
        ctx.Response.ContentType = typ & "; charset=utf-8"
        ctx.Response.ContentLength64 = daten.Length
        ctx.Response.OutputStream.Write(daten, 0, daten.Length)
        ctx.Response.OutputStream.Close()
    End Sub

End Module
