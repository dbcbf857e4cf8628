' Runs as a console program that watches the input directory named in the parameters and imports
' index files ending in .ind. Main loads the parameters, sets up the FileSystemWatcher and then
' blocks on Console.ReadLine. Each Created event for an .ind file calls Verarbeiten with events
' switched off. Verarbeiten rescans the directory in passes; for each file it parses the file,
' checks and imports the records, writes journal entries and calls Logdatei_Erstellen, which may
' build a report and hand it to Send_DTO. The module fields and the shared Journal and
' Herkunftsapplikation objects carry state between these steps.
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.IO
Imports BELNEDEX.edokadb

Module Main
    ' Main-Subprozedur für das Windows-Dienst-Modul
    Dim Watch_Directory As String
    ''' <summary>
    ''' Created unconfigured; Init_Filewatcher gives it a path, which is only known after the
    ''' parameters are loaded.
    ''' </summary>
    Dim FileWatch As New IO.FileSystemWatcher
    Dim indexdata As DataTable

    Private WithEvents JournalTimer As New Timers.Timer

    Public Sub Main()
        PrintOut("Start EDKB08")
        ' Timer starten, 1 Stunde
        JournalTimer.Interval = 60 * 60 * 1000 ' 1 Stunde
        JournalTimer.Enabled = True


        ' Parameter aus Datenbankverbindung laden
        If Not Params.Loadparameters Then
            PrintOut(Params.Meldung)
            PrintOut("Verarbeitung abgebrochen")
            Exit Sub
        End If


        ' Must be set before Init_Filewatcher, which assigns this value to FileWatch.Path.
        Watch_Directory = Params.Inputverzeichnis
        PrintOut(Params.Meldung)
        PrintOut("Parameter:")
        PrintOut("Überwachtes Verzeichnis: " & Params.Inputverzeichnis)
        PrintOut("E-Mail OK: " & Params.MailAdresseOK)
        PrintOut("E-Mail NOK:" & Params.MailAdresseNOK)

        Dim dbconn As New DB_Connection()
        ' Start watching
        If Not Init_Filewatcher() Then
            PrintOut("Verarbeitung gestoppt", EventLogEntryType.Error)
        End If

        If Not Start_Watching() Then
            PrintOut("Verarbeitung gestoppt", EventLogEntryType.Error)
            Exit Sub
        End If
        PrintOut("")
        PrintOut("Return-Taste betätigen, um EDKB08 zu stoppen")
        ' Blocking here keeps the process alive; watcher events are handled on other threads until
        ' Return is pressed and Main ends.
        Console.ReadLine()
        PrintOut("EDKB08 gestoppt")
    End Sub
    ''' <summary>
    ''' Repeats passes until a scan finds no .ind file. Each pass opens a journal, processes every
    ''' file found, closes the journal and rescans, so files that arrive during a pass are taken in
    ''' the next one. Example: a first pass with two files closes its journal; the second pass finds
    ''' none, deletes the journal it just opened and leaves.
    ''' </summary>
    Private Sub Verarbeiten()
        Dim loop1 As Boolean = True
        ' fc grows once per pass, so all files found in the same scan are printed with the same
        ' number.
        Dim fc As Integer = 0 ' Zähler IND-Dateien

        While loop1
            fc = fc + 1

            ' Neuen Journal-Satz anlegen
            Journal.Open_Journal()

            Dim Indexparser As New clsIndexData
            Dim dirinfo As New IO.DirectoryInfo(Watch_Directory)

            ' IND-Dateien bestimmen
            ' 20071129 Neufassung sammelt alle INDs ein
            ' Verarbeitung pro Datei im schleifenkonstrukt
            Dim fileinfo() As IO.FileInfo = dirinfo.GetFiles("*.ind")

            If fileinfo.Length = 0 Then
                loop1 = False
                ' Keine EDOKA-IND-Date mehr. Journaleinträge löschen 
                Indexparser = Nothing
                fileinfo = Nothing
                Journal.Delete_Entry()
                Exit Sub
            End If

            Dim ff As IO.FileInfo
            For Each ff In fileinfo
                Journal.Insert_Journal("", "", "", ff.FullName, "", "Start der Verarbeitung", "", "")
                PrintOut("File-Nr " & fc & ": " & ff.FullName)
                Indexparser.IndexFileName = ff.FullName
                ' A file that cannot be read counts no records.
                indexdata = New DataTable
                If Indexparser.getindexdata() Then
                    ' grob prüfen ob Herkunftsapplikation verfügbar

                    indexdata = Indexparser.Indexdata
                    Dim cai As New clsCheckandImport
                    cai.IndexData = indexdata
                    If cai.Herkunftsapplikationen_auslesen Then

                        Journal.Update_Journal()

                        ' Kontrollieren und Daten einmelden
                        cai.CheckandImport()

                        ' Objekt freigeben
                        cai = Nothing
                    End If
                End If
                Journal.Insert_Journal("", "", "", ff.FullName, "", "Total Index-Datensätze: " & LTrim(Str(indexdata.Rows.Count)), "", "")
                Journal.Insert_Journal("", "", "", ff.FullName, "", "Verarbeitung abgeschlossen.", "", "")
                ' Runs after every file, whether or not the import ran, and reads whatever row
                ' Herkunftsapplikation holds at that point.
                Logdatei_Erstellen()
            Next
            Indexparser = Nothing
            fileinfo = Nothing
            Journal.Close_Journal()

        End While

    End Sub
    Private Sub Logdatei_Erstellen()

        Try
            ' All settings come from row 0; if the table is empty or a value can't be compared,
            ' the exception is caught below and only logged.
            If Herkunftsapplikation.Rows(0).Item("log_per_mail") = False And Herkunftsapplikation.Rows(0).Item("log_mit_dto") = False Then
                Exit Sub ' kein Logfile erzeugen
            End If
            ' Mail_Periodizitaet 0 means a report after every job; the path returned here is not
            ' used further in this method.
            If Herkunftsapplikation.Rows(0).Item("log_per_mail") = True And Herkunftsapplikation.Rows(0).Item("Mail_Periodizitaet") = 0 Then ' Bei jedem Auftrag abschicken
                ' Versendeaufruf start
                Journal.Print_Log(Herkunftsapplikation.Rows(0).Item(0), Herkunftsapplikation.Rows(0).Item(1), Herkunftsapplikation.Rows(0).Item("outputformat"))
            End If
            ' With log_per_mail (period 0) and log_mit_dto both set, Print_Log runs twice and
            ' writes two report files; a failed report passes an empty path to Send_DTO.
            If Herkunftsapplikation.Rows(0).Item("log_mit_dto") = True Then
                Send_DTO(Journal.Print_Log(Herkunftsapplikation.Rows(0).Item(0), Herkunftsapplikation.Rows(0).Item(1), Herkunftsapplikation.Rows(0).Item("outputformat")))
            End If

        Catch ex As Exception
            PrintOut("Fehler beim Erstellen der Logdatei: " & ex.Message, EventLogEntryType.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Column 3 of the application row is a command template with %1 replaced by the report path.
    ''' It is written to dtotransfer.cmd in TempPfad, run hidden, and waited for. Each call
    ''' overwrites that command file, and errors go to the event log.
    ''' </summary>
    Private Sub Send_DTO(ByVal filename As String)
        Try

            Dim cmdstring As String
            cmdstring = Herkunftsapplikation.Rows(0).Item(3)
            cmdstring = cmdstring.Replace("%1", filename)
            Dim datei2 As New StreamWriter(New FileStream(Params.TempPfad & "dtotransfer.cmd", FileMode.Create))
            datei2.WriteLine(cmdstring)
            datei2.Flush()
            datei2.Close()
            ' Waiting means the next index file is not processed until the transfer command has
            ' finished.
            Shell(Params.TempPfad & "dtotransfer.cmd", vbHide, True)

        Catch ex As Exception
            PrintOut("Fehler beim DTO-Transfer: " & ex.Message, EventLogEntryType.Error)
        End Try
    End Sub


    Private Function Init_Filewatcher() As Boolean
        Try
            FileWatch.Path = Watch_Directory
            FileWatch.IncludeSubdirectories = False
            ' All names pass the watcher; OnFileEvent itself selects .ind files.
            FileWatch.Filter = "*.*"
            Init_Filewatcher = True
        Catch ex As Exception
            PrintOut("Fehler bei der Initialisierung des Filewacherobjekts auf " & Watch_Directory)
            Init_Filewatcher = False
        End Try
    End Function
    Private Function Start_Watching() As Boolean
        Try
            AddHandler FileWatch.Created, New System.IO.FileSystemEventHandler(AddressOf OnFileEvent)
            FileWatch.EnableRaisingEvents = True
            PrintOut("Event-Handler initialisiert")
            Start_Watching = True
        Catch ex As Exception
            PrintOut("Fehler bei der Event-Initialisierung")
            Start_Watching = False
        End Try
    End Function

    Private Sub OnFileEvent(ByVal source As Object, ByVal e As FileSystemEventArgs)
        ' Compares the last four characters case-insensitively: "a.ind" and "A.IND" match,
        ' "a.index" does not.
        If UCase(Right(e.FullPath, 4)) = ".IND" Then
            PrintOut("Neue Datei " & e.FullPath)
            ' IND gefunden
            ' Filewatch ausstellen
            FileWatch.EnableRaisingEvents = False
            Verarbeiten()
            ' Filewatch wieder einschalten
            FileWatch.EnableRaisingEvents = True
        End If

    End Sub

End Module
