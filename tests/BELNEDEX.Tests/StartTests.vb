' Alle BELNEDEX-Tests starten die exe, die denselben Eingangsordner überwacht: nacheinander ausführen.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Startet BELNEDEX.exe (EDKB08) wie die Benutzer, unter Mono mit laufenden Stand-ins, und liest die
''' Ereignisprotokoll-Dateien (MONO_EVENTLOG_TYPE=local:&lt;Ordner&gt;).
''' </summary>
Public Class StartTests

    ''' <summary>
    ''' The tests' output folder. Starten runs the exe from here and uses it as the working
    ''' directory, so the exe's relative files (configuration, schema files) are found next to the
    ''' test assembly.
    ''' </summary>
    Private Shared ReadOnly Ordner As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Creates the event-log folder and the three /tmp/edkb08 folders first, because the exe
    ''' watches the input folder from its start; CreateDirectory does nothing for a folder that
    ''' already exists. Returns right after the start without waiting, so the caller owns the
    ''' process and must stop or dispose it.
    ''' </summary>
    Public Shared Function Starten(ByVal evt As String) As Process
        For Each d As String In {evt, "/tmp/edkb08/input", "/tmp/edkb08/temp", "/tmp/edkb08/sik"}
            Directory.CreateDirectory(d)
        Next
        ' The exe path is wrapped in quotes so that a folder name with spaces still reaches mono
        ' as one argument.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Ordner, "BELNEDEX.exe") & """")
        psi.WorkingDirectory = Ordner
        psi.UseShellExecute = False
        ' Standard input is redirected because Ausfuehren stops the exe by writing an empty line
        ' to it.
        psi.RedirectStandardInput = True
        ' MONO_IOMAP=all makes Mono resolve file paths case-insensitively and accept backslash
        ' separators.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        ' Each run writes its event log as files into its own folder evt, which Protokoll and
        ' Warten read back.
        psi.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & evt
        Return Process.Start(psi)
    End Function

    ''' <summary>Alle Einträge in der Reihenfolge ihrer Nummern.</summary>
    Public Shared Function Protokoll(ByVal evt As String) As String
        ' Sorts by the number in the file name rather than by string, so 10.log follows 9.log
        ' instead of 1.log. CInt throws on a non-numeric name, so every .log file anywhere below
        ' evt must be named by its number. If there are no log files, the result is an empty
        ' string.
        Dim dateien = Directory.GetFiles(evt, "*.log", SearchOption.AllDirectories).OrderBy(Function(f) CInt(Path.GetFileNameWithoutExtension(f)))
        Return String.Join(vbLf, dateien.Select(Function(f) File.ReadAllText(f)))
    End Function

    ''' <summary>
    ''' Rereads the whole log every 250 ms until text appears, so 60 seconds means roughly 240 polls
    ''' at most. On timeout it returns False instead of failing, and the caller decides what to
    ''' assert.
    ''' </summary>
    Public Shared Function Warten(ByVal evt As String, ByVal text As String, ByVal sekunden As Integer) As Boolean
        Dim bis As Date = Now.AddSeconds(sekunden)
        While Now < bis
            If Protokoll(evt).Contains(text) Then Return True
            Threading.Thread.Sleep(250)
        End While
        Return False
    End Function

    ''' <summary>
    ''' Startet die exe, wartet, bis sie den Eingangsordner überwacht, führt arbeit (mit dem Protokollordner) aus und
    ''' beendet sie mit Return. Gibt ihr Ereignisprotokoll zurück.
    ''' </summary>
    Public Shared Function Ausfuehren(ByVal arbeit As Action(Of String)) As String
        ' A fresh folder per run, so a wait text left by an earlier run can never satisfy Warten.
        Dim evt As String = NeuerOrdner()
        Using p As Process = Starten(evt)
            Try
                ' Work may only start once the watcher is ready. On failure, the assertion message
                ' is the log read so far.
                Assert.True(Warten(evt, "Event-Handler initialisiert", 60), Protokoll(evt))
                arbeit(evt)
                ' The empty line is the Return key press that ends the exe.
                p.StandardInput.WriteLine()
                Assert.True(p.WaitForExit(30000))
            Finally
                ' Runs even when an assertion above failed, so no exe keeps watching the shared
                ' input folder while the next test runs.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
        ' The log is read only after the exe has exited or been killed, so its last entries are
        ' included. The folder is then removed.
        Dim log As String = Protokoll(evt)
        Directory.Delete(evt, True)
        Return log
    End Function

    ''' <summary>Wartet bis zu 120 s, bis der Job der Indexdatei ind beendet ist oder ein Eintrag zu ihr wie ende lautet; gibt die Jobnummer zurück.</summary>
    Public Shared Function Jobende(ByVal evt As String, ByVal ind As String, Optional ByVal ende As String = "-") As Integer
        ' The deadline is fixed once; each query below is checked against it.
        Dim bis As Date = Now.AddSeconds(120)
        Do
            ' AND binds tighter than OR. A row qualifies either when the file's "Start der
            ' Verarbeitung" entry belongs to a job with Ende_TS set, or when any entry for the
            ' file matches ende with LIKE. With the default "-", which has no wildcard, the second
            ' branch matches only a status text that is exactly "-".
            Dim t As DataTable = Sql("EDOKA_Journale", "select e.Import_JobNr from import_eintrag e join import_job j on j.Import_JobNr = e.Import_JobNr where e.Dateiname = @p0 " &
                "and (e.Statustext = 'Start der Verarbeitung' and j.Ende_TS is not null or e.Statustext like @p1)", ind, ende)
            ' Returns the job number of the first row. There is no ORDER BY, so if several rows
            ' qualify, which one is returned is up to the database.
            If t.Rows.Count > 0 Then Return CInt(t.Rows(0)(0))
            ' Fails only after a query has come back empty past the deadline; the message carries
            ' the event log for diagnosis.
            Assert.True(Now < bis, "Job nicht beendet: " & Protokoll(evt))
            Threading.Thread.Sleep(500)
        Loop
    End Function

    ''' <summary>
    ''' Runs the mariadb command-line client against the local database over TCP and requires exit
    ''' code 0. The SQL is passed inside double quotes on the command line, so it must not contain a
    ''' double quote itself.
    ''' </summary>
    Private Shared Sub Mariadb(ByVal sql As String)
        Dim psi As New ProcessStartInfo("mariadb", "--protocol=TCP -h 127.0.0.1 -P 33306 -u edoka -pedoka edoka -e """ & sql & """")
        psi.UseShellExecute = False
        Using p As Process = Process.Start(psi)
            ' No timeout: the test blocks until the client ends.
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    Private Shared Function NeuerOrdner() As String
        ' Only builds a unique name. Starten creates the folder.
        Return Path.Combine(Path.GetTempPath(), "edkb08-evt-" & Guid.NewGuid.ToString("N"))
    End Function

    <Fact>
    Public Sub Startet_mit_Parametern_und_endet_mit_Return()
        ' The work does nothing, so this checks only the start-up and shutdown entries.
        Dim log As String = Ausfuehren(Sub(evt) Return)
        Assert.Contains("Start EDKB08", log)
        Assert.Contains("Parameter aus der Datenbank geladen", log)
        Assert.Contains("Überwachtes Verzeichnis: /tmp/edkb08/input/", log)
        Assert.Contains("E-Mail OK: edkb08-ok@bank.example", log)
        Assert.Contains("E-Mail NOK:edkb08-nok@bank.example", log)
        Assert.Contains("EDKB08 gestoppt", log)
    End Sub

    <Fact>
    Public Sub Ohne_Parameterzeile_bricht_ab()
        Dim evt As String = NeuerOrdner()
        ' Copies the parameter rows into a side table and empties the original, so the exe starts
        ' without any parameter row.
        Mariadb("CREATE TABLE edkb08_parameter_sik AS SELECT * FROM edkb08_parameter; DELETE FROM edkb08_parameter;")
        Try
            Using p As Process = Starten(evt)
                ' No Return is written here. The exe has to end on its own within 60 seconds after
                ' failing to find its parameters.
                Assert.True(p.WaitForExit(60000))
            End Using
        Finally
            ' In Finally, so the rows come back even if the wait fails. The other tests need them.
            Mariadb("INSERT INTO edkb08_parameter SELECT * FROM edkb08_parameter_sik; DROP TABLE edkb08_parameter_sik;")
        End Try
        Dim log As String = Protokoll(evt)
        Assert.Contains("Keine Parameter für EDKB08 in der Tabelle edkb08_parameter gefunden", log)
        Assert.Contains("Verarbeitung abgebrochen", log)
        ' Shows the exe stopped before its watcher was set up.
        Assert.DoesNotContain("Event-Handler initialisiert", log)
        Directory.Delete(evt, True)
    End Sub

End Class

''' <summary>Abfrage über System.Data.SqlClient gegen den SQL-Server-Stand-in (Verbindung wie edokaconn.cfg, Datenbank db).</summary>
Public Module Datenbank
    Public Function Sql(ByVal db As String, ByVal text As String, ByVal ParamArray werte() As Object) As DataTable
        Dim cs As String = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "edokaconn.cfg"))(0).Replace("Initial Catalog=EDOKA;", "Initial Catalog=" & db & ";")
        Using c As New Data.SqlClient.SqlConnection(cs), cmd As New Data.SqlClient.SqlCommand(text, c), da As New Data.SqlClient.SqlDataAdapter(cmd)
            For i As Integer = 0 To werte.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, werte(i))
            Next
            Dim t As New DataTable
            da.Fill(t)
            Return t
        End Using
    End Function
End Module
