Imports EDKB02_DMS

''' <summary>
''' Starts the service class as the service host does (OnStart), with settings of the test's own.
''' </summary>
Public Class TestDienst
    Inherits EDKB02DMSIL

    ''' <summary>
    ''' Sets the given settings, creates the temp folders and calls OnStart. The timers get an hour,
    ''' so the test runs each pass itself through the timer handlers.
    ''' </summary>
    Public Shared Function Starten(ParamArray settings() As String) As TestDienst
        EDKB02_DMS.My.MySettings.Default.Reload()
        Dim basis As String = Path.Combine(Path.GetTempPath(), "edkb02test-" & Guid.NewGuid.ToString("N"))
        Setze("TempDir", Path.Combine(basis, "temp"))
        Setze("TempDirOffice", Path.Combine(basis, "office"))
        Setze("Logfile", Path.Combine(basis, "edkb02dms.log"))
        Setze("SendMailPath", basis & "/")
        Setze("BCK_Intervall", "3600")
        Setze("Dokument_Intervall", "3600")
        Setze("ExcelCSV", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ExcelFelder.csv"))
        For i As Integer = 0 To settings.Length - 2 Step 2
            Setze(settings(i), settings(i + 1))
        Next
        Directory.CreateDirectory(My_Settings.TempDir)
        Directory.CreateDirectory(My_Settings.TempDirOffice)
        Dim d As New TestDienst
        d.OnStart(New String() {})
        Return d
    End Function

    Public Shared Sub Setze(name As String, wert As String)
        EDKB02_DMS.My.MySettings.Default(name) = wert
    End Sub

    Friend Shared ReadOnly Property My_Settings As EDKB02_DMS.My.MySettings
        Get
            Return EDKB02_DMS.My.MySettings.Default
        End Get
    End Property
End Class

Public Module Werkzeuge
    ''' <summary>
    ''' Runs a program of the machine and returns what it printed.
    ''' </summary>
    Public Function Ausfuehren(programm As String, argumente As String) As String
        Dim psi As New ProcessStartInfo(programm, argumente)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        Using p As Process = Process.Start(psi)
            Dim text As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return text
        End Using
    End Function

    ''' <summary>
    ''' The mails from the given sender that the SMTP stand-in received and whose text holds the given
    ''' line (quoted-printable, as PowerShell sends it). Waits up to 60 s for the first one.
    ''' </summary>
    Public Function Mails(absender As String, zeile As String) As List(Of String)
        Dim run As String = Environment.GetEnvironmentVariable("EDKB_RUN")
        If String.IsNullOrEmpty(run) Then run = "/tmp/edkb-standins"
        Dim gefunden As New List(Of String)
        For i As Integer = 1 To 120
            gefunden.Clear()
            For Each f As String In Directory.GetFiles(Path.Combine(run, "mail", "new"))
                Dim text As String = File.ReadAllText(f)
                If text.Contains("From: " & absender) And text.Contains(zeile) Then gefunden.Add(text)
            Next
            If gefunden.Count > 0 And i > 6 Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Return gefunden
    End Function

    Public Function PdfText(datei As String) As String
        Return Ausfuehren("pdftotext", """" & datei & """ -")
    End Function

    ''' <summary>
    ''' Makes a .docx or .xlsx with the given text through LibreOffice (from .txt or .csv).
    ''' </summary>
    Public Function OfficeDatei(ordner As String, name As String, text As String, ziel As String) As String
        Dim quelle As String = Path.Combine(ordner, name & If(ziel = "xlsx", ".csv", ".txt"))
        File.WriteAllText(quelle, text)
        Ausfuehren("soffice", "-env:UserInstallation=file://" & ordner & "/lo --headless --convert-to " & ziel & " --outdir """ & ordner & """ """ & quelle & """")
        Return Path.Combine(ordner, name & "." & ziel)
    End Function
End Module
