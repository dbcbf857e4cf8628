' Stands in for Avaloq, the bank's core system, as BELNEDEX (EDKB08) reaches it through BELNEDEX.Avaloq.SST.SendData
' (parameter AvaloqAdresse). HTTP on loopback, prefix from the first argument (default http://127.0.0.1:18081/).
' Takes the form POST (bp_nr, edk_doknr, bezeichnung, qrcode), checks that bp_nr is there, and appends the body as
' received, one line per request, to ${EDKB_RUN:-/tmp/edkb-standins}/avaloq/empfangen.txt. Answers "OK <n>", the
' request's line number; bad input gets HTTP 400.
Module Avaloq

    Sub Main(ByVal args() As String)
        Dim prefix As String = "http://127.0.0.1:18081/"
        If args.Length > 0 Then prefix = args(0)
        If Not prefix.EndsWith("/") Then prefix &= "/"

        Dim run As String = Environment.GetEnvironmentVariable("EDKB_RUN")
        If String.IsNullOrEmpty(run) Then run = "/tmp/edkb-standins"
        Dim ablage As String = Path.Combine(run, "avaloq")
        Directory.CreateDirectory(ablage)
        Dim datei As String = Path.Combine(ablage, "empfangen.txt")

        Dim listener As New HttpListener
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("Avaloq-Stand-in hört auf " & prefix & ", Ablage " & datei)

        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Dim body As String
                Using reader As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                    body = reader.ReadToEnd()
                End Using
                If ctx.Request.HttpMethod <> "POST" Then
                    Antworten(ctx, 405, "Nur POST mit den Dokumentdaten")
                ElseIf String.IsNullOrEmpty(Feld(body, "bp_nr")) Then
                    Antworten(ctx, 400, "bp_nr fehlt")
                Else
                    File.AppendAllText(datei, body.Replace(vbCr, "").Replace(vbLf, "") & vbLf)
                    Antworten(ctx, 200, "OK " & File.ReadAllLines(datei).Length)
                End If
            Catch ex As Exception
                Console.WriteLine("Fehler: " & ex.Message)
                Try
                    Antworten(ctx, 500, "Fehler: " & ex.Message)
                Catch
                End Try
            End Try
        Loop
    End Sub

    Private Function Feld(ByVal body As String, ByVal name As String) As String
        For Each teil As String In body.Split("&"c)
            Dim kv() As String = teil.Split("="c)
            If kv.Length = 2 AndAlso kv(0) = name Then Return WebUtility.UrlDecode(kv(1))
        Next
        Return ""
    End Function

    Private Sub Antworten(ByVal ctx As HttpListenerContext, ByVal status As Integer, ByVal text As String)
        Dim daten() As Byte = Encoding.UTF8.GetBytes(text)
        ctx.Response.StatusCode = status
        ctx.Response.ContentType = "text/plain; charset=utf-8"
        ctx.Response.ContentLength64 = daten.Length
        ctx.Response.OutputStream.Write(daten, 0, daten.Length)
        ctx.Response.Close()
    End Sub

End Module
