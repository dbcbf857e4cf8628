' Part of the stand-in for Word and Excel: the PDF export that Office does itself is handed on to LibreOffice headless
' (soffice from Debian's libreoffice-writer-nogui / libreoffice-calc-nogui).
Namespace Microsoft.Office.Interop

    Friend Module Soffice

        ' Paths may come with backslashes (MONO_IOMAP=all); soffice needs them with slashes.
        Private Function UnixPath(p As String) As String
            If Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\", "/")
            Return Path.GetFullPath(p)
        End Function

        ' Like Office: a file that does not exist or cannot be read is not opened.
        Friend Function CheckInput(file As String) As String
            Dim p As String = UnixPath(file)
            If Not IO.File.Exists(p) Then Throw New FileNotFoundException("Datei nicht gefunden: " & file, file)
            Using fs As New FileStream(p, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            End Using
            Return p
        End Function

        Friend Sub ToPdf(input As String, output As String)
            input = CheckInput(input)
            output = UnixPath(output)
            ' Own profile and output folder for each run, so that runs in parallel and runs as root work.
            Dim work As String = Path.Combine(Path.GetTempPath(), "edkb-soffice-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(work)
            Try
                Dim psi As New ProcessStartInfo("soffice", String.Format("-env:UserInstallation=file://{0}/profile --headless --norestore --convert-to pdf --outdir ""{0}/out"" ""{1}""", work, input))
                psi.UseShellExecute = False
                psi.RedirectStandardOutput = True
                psi.RedirectStandardError = True
                Dim msg As New Text.StringBuilder
                Using p As Process = Process.Start(psi)
                    AddHandler p.OutputDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock msg : msg.AppendLine(e.Data) : End SyncLock
                    AddHandler p.ErrorDataReceived, Sub(s, e) If e.Data IsNot Nothing Then SyncLock msg : msg.AppendLine(e.Data) : End SyncLock
                    p.BeginOutputReadLine()
                    p.BeginErrorReadLine()
                    If Not p.WaitForExit(120000) Then
                        p.Kill()
                        Throw New Exception("PDF-Konvertierung abgebrochen (Zeitüberschreitung): " & input)
                    End If
                    p.WaitForExit()
                End Using
                Dim pdf As String = Path.Combine(work, "out", Path.GetFileNameWithoutExtension(input) & ".pdf")
                If Not IO.File.Exists(pdf) Then Throw New Exception("PDF-Konvertierung fehlgeschlagen: " & input & " " & msg.ToString().Trim())
                If IO.File.Exists(output) Then IO.File.Delete(output)
                IO.File.Move(pdf, output)
            Finally
                Try
                    Directory.Delete(work, True)
                Catch
                End Try
            End Try
        End Sub

    End Module

End Namespace
