' Runs as a Windows service that uses two timers to take pending documents from a database, turn
' each one into a file and post it as JSON to a web endpoint. The BCK timer builds placeholder
' PDFs for rows from Get_Pendente_BCK. The document timer fetches stored files, converts Word and
' Excel files to PDF through Office automation unless their type number is listed in AsOffice, and
' copies all other files as they are. Both paths then share one sequence: ConvertFileToBase64
' fills Base64_File, Create_OnBase_Datastream builds JsonString from it and database metadata,
' Transfer_Onbase posts it, and update_status writes a follow-up status. These steps hand data
' over through instance fields rather than arguments, so the shared EventStopped flag keeps the
' two passes from running at the same time.
Imports System.IO
Imports System.Net
Imports System.Drawing
Imports Microsoft.Office.Interop
Imports Syncfusion.Pdf
Imports Syncfusion.Pdf.Graphics
Imports Newtonsoft.Json


Public Class EDKB02DMSIL
    Inherits System.ServiceProcess.ServiceBase


    Private components As System.ComponentModel.IContainer
    Dim StopThread As Boolean = False
    ''' <summary>
    ''' Drives BCK_Verarbeitung passes; OnStart sets its interval from a value in seconds.
    ''' </summary>
    Private WithEvents BCK_Timer As New System.Timers.Timer()
    ''' <summary>
    ''' Drives Archivierung_Verarbeitung passes and shares the busy flag with BCK_Timer.
    ''' </summary>
    Private WithEvents Dokument_Timer As New System.Timers.Timer()
    Dim Watch_Directory As String
    Dim FileWatch As New System.IO.FileSystemWatcher
    ''' <summary>
    ''' Busy flag for a processing pass; both timer handlers check and set it under Sperre and clear
    ''' it in their Finally blocks.
    ''' </summary>
    Dim EventStopped As Boolean = False
    ''' <summary>
    ''' Lock object that makes the check and the set of EventStopped one step.
    ''' </summary>
    Dim Sperre As New Object

    Dim db As New clsdb


    ''' <summary>
    ''' Base64 text of the file being sent; the processing loops write it and
    ''' Create_OnBase_Datastream reads it.
    ''' </summary>
    Dim Base64_File As String
    ''' <summary>
    ''' JSON payload that Create_OnBase_Datastream builds and Transfer_Onbase posts; the loops clear
    ''' it before each build and test it afterwards.
    ''' </summary>
    Dim JsonString As String
    ''' <summary>
    ''' Extension of the current document's stored name, as GetDocType returns it, without any
    ''' change of case.
    ''' </summary>
    Dim mimetype As String
    ''' <summary>
    ''' Path of the file to send for the current row.
    ''' </summary>
    Dim OutputFile As String

    ''' <summary>
    ''' "0" or "1", set by the most recent SendRequest call; Transfer_Onbase reads it right after
    ''' the request.
    ''' </summary>
    Dim SendError As String = ""

    ''' <summary>
    ''' Set once in OnStart; while it is False, PDebug writes nothing at all.
    ''' </summary>
    Dim debug As Boolean = False
    Dim logfile As String = ""

    ''' <summary>
    ''' When False, Transfer_Onbase only writes the JSON file and journals a "DEMO:" status instead
    ''' of posting.
    ''' </summary>
    Dim sendtoonbase As Boolean = False
    ''' <summary>
    ''' When False, documents are still sent, but update_status and update_dokument are not called.
    ''' </summary>
    Dim updateedoka As Boolean = False

    ''' <summary>
    ''' File type sent as dateiTyp: BCK passes set "PDF", and Convert_Doc sets it for each document.
    ''' </summary>
    Dim OnBaseFiletype As String = ""

    ''' <summary>
    ''' Word instance for the current archive pass; Convert_Word may replace it after a failure.
    ''' </summary>
    Dim w As Word.Application
    ''' <summary>
    ''' Excel instance for the current archive pass; Convert_Excel may replace it after a failure.
    ''' </summary>
    Dim x As Excel.Application

    ''' <summary>
    ''' Filled by get_params in OnStart; the timer handlers overwrite Loglevel and Debug from
    ''' My.Settings on every tick.
    ''' </summary>
    Dim Parameters As New clsParams
    ''' <summary>
    ''' Watchdog for Convert_Word and Convert_Excel: armed with 40 seconds before a file is opened
    ''' and disabled after the export.
    ''' </summary>
    Private WithEvents WordTimer As New System.Timers.Timer()
    Private WithEvents ExcelTimer As New System.Timers.Timer()

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' The main entry point for the process
    <MTAThread()> _
    Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase

        ' More than one NT Service may run within the same process. To add
        ' another service to this process, change the following line to
        ' create a second service object. For example,
        '
        '   ServicesToRun = New System.ServiceProcess.ServiceBase () {New Service1, New Service2}
        '
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New EDKB02DMSIL}

        ' Hands the service object to the service control manager; Run blocks until the service
        ' stops.
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EDKB02DMSIL))
        '' EDKB02DMSIL
        Me.ServiceName = "EDKB02DMSIL"
    End Sub

    ''' <summary>
    ''' Loads the parameters, starts both timers and configures db. Any exception is logged and
    ''' mailed but then swallowed, so the service still reports that it started.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        ' Add code here to start your service. This method should set things
        ' in motion so your service can do its work.


        Try
            ' Must run first, because every line below reads from Parameters.
            Parameters.get_params()

            '''''''''''''' BCK Document''

            BCK_Timer.Interval = Parameters.BCK_TimerInterval * 1000  ' Check all Timerintervals
            ' Parameters hold seconds and timer intervals are in milliseconds, so a value of 30
            ' becomes 30000 here, as on the line above.
            Dokument_Timer.Interval = Parameters.Document_Timerinterval * 1000  ' Check all Timerintervals


            ' Setting Enabled to True already starts the timer; Start sets the same property
            ' again.
            BCK_Timer.Enabled = True
            BCK_Timer.Start()

            Dokument_Timer.Enabled = True
            Dokument_Timer.Start()

            ''''''''''''''''''''
            debug = (Parameters.Debug = "1")

            logfile = Parameters.LogFilename


            ' A flag is on only for the exact string "1"; "0", "true" or an empty string all turn
            ' it off.
            sendtoonbase = (Parameters.SendToOnBase = "1")
            updateedoka = (Parameters.updateedoka = "1")


            ' The database object receives its connections and logging settings here, before it is
            ' first used in a pass.
            db.Connectionstring = Parameters.Connectionstring_EDOKA
            db.Connectionstring_DokTypMapping = Parameters.Connectionstring_DokTypMapping
            db.Debug = Parameters.Debug
            db.Logfile = Parameters.LogFilename

            ' Registers the PDF library license before Create_BCK_Dummy creates any PdfDocument.
            Syncfusion.Licensing.SyncfusionLicenseProvider.RegisterLicense("YOUR-SYNCFUSION-LICENSE-KEY")


        Catch ex As Exception
            PDebug(ex.Message)
            send_mail(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Empty: the timers are not stopped here, and a pass that is running is not waited for.
    ''' </summary>
    Protected Overrides Sub OnStop()

    End Sub


    ''' <summary>
    ''' Runs one BCK pass for each tick, on the thread the timer raises Elapsed on.
    ''' </summary>
    Public Sub BCKTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles BCK_Timer.Elapsed

        ' Both timers share this one flag, checked and set under one lock, so a BCK run and an
        ' archive run never overlap. A tick that finds the flag set is dropped, not queued, and the
        ' next tick tries again. The flag is cleared even when the pass throws.
        SyncLock Sperre
            If EventStopped = True Then Exit Sub
            EventStopped = True
        End SyncLock
        Try
            ' Copies the log level into Parameters on every tick, and PDebug reads it there to
            ' filter file output.
            Parameters.Loglevel = My.Settings.LogLevel
            Parameters.Debug = My.Settings.Debug

            BCK_Verarbeitung()
        Finally
            EventStopped = False
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same lock and flag as BCKTimer_Elapsed, so only one of the two passes runs at any
    ''' moment.
    ''' </summary>
    Public Sub DokumentTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles Dokument_Timer.Elapsed

        SyncLock Sperre
            If EventStopped = True Then Exit Sub
            EventStopped = True
        End SyncLock
        Try
            Parameters.Loglevel = My.Settings.LogLevel
            Parameters.Debug = My.Settings.Debug

            Archivierung_Verarbeitung()
        Finally
            EventStopped = False
        End Try

    End Sub


    ''' <summary>
    ''' Fills the mail script template from the settings, writes it to SendMailPath &amp;
    ''' SendMailFile, and runs powershell.exe with SendMailCmd followed by that path.
    ''' </summary>
    Public Function send_mail(ErrorText As String)

        Dim ps As String
        ps = My.Settings.SendMail_PS
        ps = ps.Replace("&sender&", My.Settings.Sender)
        ps = ps.Replace("&recipient&", My.Settings.Recipient)
        Dim body As String = ErrorText
        If body IsNot Nothing Then
            ' Quotes, apostrophes, backticks and dollar signs are removed so the text cannot close
            ' a quoted string in the script or be expanded as a variable. A null body makes
            ' Replace remove &body& entirely.
            body = body.Replace("""", "").Replace("'", "").Replace("`", "").Replace("$", "")
        End If
        ps = ps.Replace("&body&", body)

        ' The same script file is overwritten on every call, so each call waits for PowerShell to
        ' finish before the next one can replace the script.
        Dim writer As New StreamWriter(My.Settings.SendMailPath & My.Settings.SendMailFile)
        writer.Write(ps)
        writer.Close()

        ps = My.Settings.SendMailCmd
        ' SendMailCmd is joined directly to the path, so it must end with whatever separator or
        ' switch comes before the script path.
        ps = ps & My.Settings.SendMailPath & My.Settings.SendMailFile
        PDebug("Mailversand: " & ps)
        Process.Start("powershell.exe", ps).WaitForExit()


    End Function

    ''' <summary>
    ''' Empties the top level of TempDir and TempDirOffice when DeleteTempFiles is set;
    ''' subdirectories are left untouched.
    ''' </summary>
    Public Sub deleteTempFiles()

        ''''''''''''': Cleaning Tempfiles  '''''''''''''''''''''''''''''

        If Parameters.DeleteTempFiles = True Then

            Dim files As String()
            Dim file As String

            files = Directory.GetFiles(Parameters.TempDir, "*.*", SearchOption.TopDirectoryOnly)

            For Each file In files
                Try
                    ' A file that is still open raises here and is skipped without notice; the
                    ' next pass tries it again.
                    IO.File.Delete(file)
                Catch
                End Try
            Next
            files = Directory.GetFiles(Parameters.TempDirOffice, "*.*", SearchOption.TopDirectoryOnly)

            For Each file In files
                Try
                    IO.File.Delete(file)
                Catch
                End Try
            Next

        End If


    End Sub

    ''' <summary>
    ''' Sends one placeholder PDF for each pending BCK row, then records the follow-up status when
    ''' updateedoka is on.
    ''' </summary>
    Public Sub BCK_Verarbeitung()

        Try
            PDebug("BCK verarbeiten")

            deleteTempFiles()


            ''''''''''''''''''''''''''''''''''''''''''''''''

            Dim dt As DataTable
            ' Set once before the loop, since every placeholder is a PDF and
            ' Create_OnBase_Datastream reads this field.
            OnBaseFiletype = "PDF"

            dt = db.Get_Pendente_BCK()

            For Each Row As DataRow In dt.Rows

                ' Must match the path Create_BCK_Dummy saves to, TempDir\<dokumentid>.pdf.
                OutputFile = Parameters.TempDir + "\" + Row("dokumentid") + ".pdf"
                PDebug("Generiertes PDF: " & OutputFile)

                ' If the placeholder cannot be written, the row is skipped with only a log entry.
                If Create_BCK_Dummy(Row("dokumentid"), Row("barcodenr")) = True Then
                    PDebug("Base-64 Convert", 2)
                    Base64_File = ConvertFileToBase64(OutputFile)
                    JsonString = ""

                    PDebug("Create OnBase-Daten", 2)
                    Create_OnBase_Datastream(Row("dokumentid"))
                    PDebug(JsonString, 3)
                    If JsonString <> "" Then
                        ' The status is updated only after a successful transfer; a failed
                        ' transfer sends a mail and does not call update_status.
                        If Transfer_Onbase(Row("dokumentid")) = True Then

                            If updateedoka = True Then
                                PDebug("Update EDOKA-Datenbank", 2)
                                Dim Status As Integer = update_status(Row("dokumentid"))

                                db.update_dokument(Status, Row("dokumentid"))
                            End If
                        Else
                            send_mail("Dokument nicht nach OnBase übergeben: " + Row("dokumentid"))
                        End If


                    End If
                End If


            Next

            PDebug("BCK verarbeiten ende")
        Catch ex As Exception
            ' One Try surrounds the whole loop, so an exception on any row ends the pass, and the
            ' remaining rows wait for the next tick.
            PDebug(ex.Message)


            send_mail(ex.Message)


        End Try

    End Sub

    ''' <summary>
    ''' Converts and sends every document from Get_Archivdokumente, using one Word and one Excel
    ''' instance for the whole pass.
    ''' </summary>
    Public Sub Archivierung_Verarbeitung()

        ' A new Word and Excel instance is created for every pass; the Finally block below quits
        ' them.
        w = New Word.Application
        x = New Excel.Application

        '''''''''''''''''''Do not Alert to prevent stopping in macro processing ''''''''''''''''''''''''
        w.DisplayAlerts = Word.WdAlertLevel.wdAlertsNone
        x.DisplayAlerts = False

        ' Word and Excel are quit even when the pass fails outside the per-row Try.
        Try
            PDebug("Standard verarbeiten")

            deleteTempFiles()

            Dim dt As DataTable
            Dim ds As DataTable

            dt = db.Get_Archivdokumente()

            For Each Row As DataRow In dt.Rows

                ' Per-row Try: a failing document, including one whose Get_Dokument result has no
                ' rows, is mailed and the loop moves on to the next one.
                Try

                    ds = db.Get_Dokument(Row("dokumentid"))

                    ' Documents of the ExcelDokTyp type are first downloaded to TempDirOffice and
                    ' passed to clsexcel.Get_Excel_Values; Convert_Doc later downloads the same
                    ' file again.
                    If ds.Rows(0)("dokumenttypnr") = Parameters.ExcelDokTyp Then
                        '''''''''''''''''''Userform processing ''''''''''''''''''''''''
                        Dim xl As clsexcel = New clsexcel(Parameters.ExcelCSV)
                        xl.Connectionstring = Parameters.Connectionstring_EDOKA
                        xl.dokumenttypnr = Parameters.ExcelDokTyp
                        xl.CSVPath = Parameters.ExcelCSV


                        mimetype = GetDocType(ds.Rows(0)("dokumentname"))
                        PDebug(mimetype, 2)

                        Dim dfile As String = Parameters.TempDirOffice + "\" + Row("dokumentid") + "." + mimetype
                        ' An existing copy is deleted, and 500 ms pass before Get_From_DB writes
                        ' the new one.
                        If File.Exists(dfile) Then
                            File.Delete(dfile)
                            System.Threading.Thread.Sleep(500)
                        End If

                        db.Get_From_DB(Row("dokumentid"), dfile)

                        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''

                        xl.Excelfile = dfile
                        xl.Get_Excel_Values(Row("dokumentid"))
                    End If

                    ' Convert_Doc returns the path to send, or Nothing on an exception; in VB,
                    ' Nothing compares equal to "", so the row is then not sent.
                    Dim Docfile As String = Convert_Doc(Row("dokumentid"))

                    If Docfile <> "" Then

                        PDebug("Base-64 Convert", 2)
                        Base64_File = ConvertFileToBase64(Docfile)
                        JsonString = ""

                        PDebug("Create OnBase-Daten", 2)
                        Create_OnBase_Datastream(Row("dokumentid"))
                        If JsonString <> "" Then
                            PDebug(JsonString, 3)

                            If Transfer_Onbase(Row("dokumentid")) = True Then

                                If updateedoka = True Then

                                    PDebug("Update EDOKA-Datenbank", 2)
                                    Dim Status As Integer = update_status(Row("dokumentid"))

                                    db.update_dokument(Status, Row("dokumentid"))
                                End If
                            Else
                                send_mail("Dokument nicht nach OnBase übergeben: " + Row("dokumentid"))
                            End If


                        End If

                    End If
                Catch ex As Exception

                    send_mail(ex.Message)
                End Try


            Next

        Catch ex As Exception
            PDebug(ex.Message)
            send_mail(ex.Message)
        Finally
            ' Quits whichever instances w and x point to now, which can be new ones that
            ' Convert_Word or Convert_Excel created after a failure.
            w.Quit(SaveChanges:=False)
            x.Quit()
        End Try

        Try

            If Not w Is Nothing Then
                ' Drops the runtime's reference to the Word COM object, so the quit instance is no
                ' longer held by this process.
                System.Runtime.InteropServices.Marshal.ReleaseComObject(w)
            End If
            'Release com object
            w = Nothing

        Catch ex As Exception
        End Try
        Try

            If Not x Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(x)
            End If

            'Release com object
            x = Nothing

        Catch ex As Exception
        End Try
        Try
            ' Forces a collection so that any COM wrappers still waiting for finalization are
            ' released.
            GC.Collect()
        Catch ex As Exception
            PDebug("GC.Collect: " & ex.Message)
        End Try

        ' When KillCmd is set, it is started as a program after each pass; an empty value skips
        ' this step.
        If Parameters.KillCmd <> "" Then
            Process.Start(Parameters.KillCmd)
        End If

        PDebug("Standard verarbeiten ende")

    End Sub


    ''' <summary>
    ''' Writes TempDir\&lt;Dokumentid&gt;.pdf as a one-page notice and returns False instead of
    ''' throwing if anything fails.
    ''' </summary>
    Public Function Create_BCK_Dummy(Dokumentid As String, barcodenr As String) As Boolean

        Try

            Dim mdoc As New PdfDocument()

            Dim page As PdfPageBase = mdoc.Pages.Add()
            Dim graphics As PdfGraphics = page.Graphics
            'Creates a font for the text
            Dim font As PdfFont = New PdfStandardFont(PdfFontFamily.Helvetica, 20)


            ' With no barcode, the page has two lines at y = 0 and 50; with a barcode, a third
            ' line at y = 75 shows it, all in 20-point Helvetica.
            If barcodenr = "" Then
                graphics.DrawString("Bedingt retournierbares-Dokument - nicht eingescannt", font, PdfBrushes.Black, New PointF(0, 0))
                graphics.DrawString("Dokument-ID: " & Dokumentid, font, PdfBrushes.Black, New PointF(0, 50))
            Else
                graphics.DrawString("EDOKA-Barcode-Dokument - noch nicht eingescannt", font, PdfBrushes.Black, New PointF(0, 0))
                graphics.DrawString("Dokument-ID: " & Dokumentid, font, PdfBrushes.Black, New PointF(0, 50))
                graphics.DrawString("Barcode-Kleber: " & barcodenr, font, PdfBrushes.Black, New PointF(0, 75))

            End If
            'Saves the document
            mdoc.Save(Parameters.TempDir & "\" & Dokumentid & ".pdf")
            'Closes the document
            mdoc.Close(True)

            PDebug("Dummy-PDF erfolgreich erstellt: " & Parameters.TempDir & "\" & Dokumentid & ".pdf", 3)

            Create_BCK_Dummy = True
        Catch ex As Exception

            PDebug("Dummy-PDF konnte nicht erstellt werden")
            Create_BCK_Dummy = False

        End Try

    End Function

    ''' <summary>
    ''' Chooses a follow-up status from the document's status history, records it with
    ''' insert_history_status and returns its dokument_statusnr.
    ''' </summary>
    Public Function update_status(dokumentid As String) As Integer
        Dim hist As DataTable
        ' Angezeigter Status
        hist = db.Get_Status(dokumentid)

        ' Rows are checked in the order Get_Status returns them. Example: rows (bezeichnung 3,
        ' statusnr 101) and (bezeichnung 5, statusnr 105) give i = 0 a match on 3, the inner scan
        ' finds 5 at j = 1, and 105 is inserted and returned.
        For i = 0 To hist.Rows.Count - 1
            If hist.Rows(i)("status_bezeichnungnr") = 3 Then

                '''''''''' Ablauftag abgelaufen '''''''''''''''''''''''
                For j = 0 To hist.Rows.Count - 1

                    ' The inner scan always starts at the top of the table, so the first row with
                    ' 4 or 5 wins, even if it comes before the row with 3.
                    If hist.Rows(j)("status_bezeichnungnr") = 4 Or hist.Rows(j)("status_bezeichnungnr") = 5 Then

                        db.insert_history_status(hist.Rows(j)("dokument_statusnr"), dokumentid)

                        Return hist.Rows(j)("dokument_statusnr")

                    End If
                Next

            End If
            ' A 11 pairs with the first 6 in the same way; if no pair is found, the function ends
            ' without Return and yields 0.
            If hist.Rows(i)("status_bezeichnungnr") = 11 Then


                '''''''''' Ablauftag abgelaufen '''''''''''''''''''''''
                For j = 0 To hist.Rows.Count - 1

                    If hist.Rows(j)("status_bezeichnungnr") = 6 Then

                        db.insert_history_status(hist.Rows(j)("dokument_statusnr"), dokumentid)

                        Return hist.Rows(j)("dokument_statusnr")

                    End If
                Next

            End If

        Next

    End Function

    ''' <summary>
    ''' Builds JsonString from the first row of table 0 (type, partner, person, date), one attribute
    ''' for each row of table 1, and the fields Base64_File and OnBaseFiletype, which callers must
    ''' set first.
    ''' </summary>
    Private Sub Create_OnBase_Datastream(dokumentid As String)

        Dim ds As DataSet = db.Get_OnBase_Datastream(dokumentid)

        Dim onbasedoc As New OnBaseDokument

        ' An empty table 0 makes Rows(0) throw here, and the exception goes to the caller's Try.
        onbasedoc.dokumentTyp = ds.Tables(0).Rows(0)("Dokumenttyp")
        onbasedoc.bpNummer = ds.Tables(0).Rows(0)("BPNummer")
        onbasedoc.personNummer = ds.Tables(0).Rows(0)("PersonNummer")

        onbasedoc.dokumentDatei = Base64_File
        onbasedoc.dokumentDatum = ds.Tables(0).Rows(0)("Dokumentdatum")
        ' Uppercased, so a type of "docx" set by Convert_Doc is sent as "DOCX".
        onbasedoc.dateiTyp = UCase(OnBaseFiletype)

        Dim attribs As New List(Of attribute)

        For Each rows As DataRow In ds.Tables(1).Rows
            Dim attrib As New attribute

            attrib.fieldname = rows("fieldname")
            attrib.fieldvalue = rows("fieldvalue")
            attribs.Add(attrib)
        Next

        onbasedoc.attributes = attribs

        JsonString = JsonConvert.SerializeObject(onbasedoc, Formatting.Indented)


    End Sub

    ''' <summary>
    ''' Returns the file's bytes as Base64, or an empty string if the file does not exist; for
    ''' example, the three bytes "abc" become "YWJj".
    ''' </summary>
    Function ConvertFileToBase64(fileName As String) As String
        Dim fileData As String = ""

        If My.Computer.FileSystem.FileExists(fileName) Then
            Using ts As New FileStream(fileName, FileMode.Open)
                ' CInt(ts.Length) limits files to Int32 range; a larger length makes the
                ' conversion throw.
                fileData = Convert.ToBase64String(New BinaryReader(ts).ReadBytes(CInt(ts.Length)))
                ts.Close()
            End Using
        End If

        Return fileData
    End Function

    ''' <summary>
    ''' Posts JsonString to EntryPoint_IL, or only simulates the post when sendtoonbase is off. In
    ''' both cases it writes TempDir\&lt;dokumentid&gt;.json and journals the result through
    ''' Update_EDOKA_IL_Status.
    ''' </summary>
    Public Function Transfer_Onbase(dokumentid As String) As Boolean

        '''''''''''''''''''''''''''''''''

        Try

            PDebug("Transfer OnBase", 2)
            If sendtoonbase = True Then
                PDebug("OnBase", 3)

                ' A malformed EntryPoint_IL makes the Uri constructor throw, and the Catch below
                ' turns that into False.
                Dim ep_IL_Post As New Uri(Parameters.EntryPoint_IL)

                ' SendRequest sets the SendError field as a side effect, and the check below
                ' depends on it. The response text, or the exception message, is journaled in both
                ' cases.
                Dim returned_response As String = SendRequest(ep_IL_Post, System.Text.Encoding.UTF8.GetBytes(JsonString), "application/json", "POST")

                PDebug("IL-Response", 3)
                PDebug(returned_response)

                PDebug("JSON-Datei: " & Parameters.TempDir & "\" & dokumentid & ".json", 2)
                File.WriteAllText(Parameters.TempDir & "\" & dokumentid & ".json", JsonString)

                PDebug("Status in EDOKA-Journal nachführen", 2)
                db.Update_EDOKA_IL_Status(dokumentid, returned_response, SendError)

                ''''''''''''' Return Integration Layer Errorstatus '''''''''
                If SendError = "1" Then
                    Return False
                End If


                Return True
            Else
                ' Demo branch: nothing is posted, the journal gets "DEMO:" followed by the id and
                ' error "0", and the function reports success.
                PDebug("Kein OnBase-Transfer")
                PDebug("JSON-Datei: " & Parameters.TempDir & "\" & dokumentid & ".json")
                File.WriteAllText(Parameters.TempDir & "\" & dokumentid & ".json", JsonString)

                db.Update_EDOKA_IL_Status(dokumentid, "DEMO:" & dokumentid, "0")

            End If
            ' Only the demo branch reaches this point; the send branch has already returned above.
            PDebug("Ende Transfer OnBase")
            Return True

        Catch
            Return False
        End Try


    End Function


    ''' <summary>
    ''' Sends jsonDataBytes with the given method and content type and returns the response body.
    ''' ContentLength is set before the request stream is opened. A non-success HTTP status makes
    ''' GetResponse throw, so that case also ends in the Catch, with SendError "1" and the exception
    ''' text as the result.
    ''' </summary>
    Private Function SendRequest(ByVal uri As Uri, ByVal jsonDataBytes As Byte(), ByVal contentType As String, ByVal method As String) As String

        Dim req As WebRequest = WebRequest.Create(uri)
        Dim Antwort As String

        req.ContentLength = jsonDataBytes.Length
        req.ContentType = contentType
        req.Method = method

        Try

            Using stream = req.GetRequestStream()
                stream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
                stream.Close()

                Using responseStream As Stream = req.GetResponse.GetResponseStream
                    Using reader As New StreamReader(responseStream)
                        Antwort = reader.ReadToEnd()
                    End Using
                End Using
            End Using
            SendError = "0"
            Return Antwort

        Catch ex As Exception
            SendError = "1"
            Return ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Points FileWatch at Watch_Directory; an empty or missing directory makes setting Path throw,
    ''' which returns False.
    ''' </summary>
    Private Function Init_Filewatcher() As Boolean

        Try
            FileWatch.Path = Watch_Directory
            FileWatch.IncludeSubdirectories = False
            FileWatch.Filter = "*.*"
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Attaches the created and renamed handlers before turning on event raising, so no early event
    ''' goes unhandled.
    ''' </summary>
    Private Function Start_Watching() As Boolean
        Try
            AddHandler FileWatch.Created, AddressOf OnFileEvent
            AddHandler FileWatch.Renamed, AddressOf OnFileEventRename

            FileWatch.EnableRaisingEvents = True
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub OnFileEvent(ByVal source As Object, ByVal e As System.IO.FileSystemEventArgs)

        If EventStopped = False Then
            ' Right(..., 4) compares the last four characters case-insensitively, so "a.ind"
            ' matches while "a.indx" does not.
            If UCase(Right(e.FullPath, 4)) = ".IND" Or UCase(Right(e.FullPath, 4)) = ".XML" Then

                FileWatch.EnableRaisingEvents = False
                'wird nur für den ersten aufrufenden Prozess ausgeführt
                EventStopped = True

                FileWatch.EnableRaisingEvents = True

            End If
        End If

    End Sub

    Private Sub OnFileEventRename(ByVal source As Object, ByVal e As System.IO.RenamedEventArgs)

    End Sub


    ''' <summary>
    ''' Downloads the document to TempDirOffice, then converts it to PDF in TempDir or copies it
    ''' there, and sets OnBaseFiletype to match. Returns the path of the file to send, "" when a
    ''' conversion fails, or Nothing on an exception.
    ''' </summary>
    Function Convert_Doc(dokumentid As String) As String
        Try
            PDebug("Start Convert Doc", 2)
            Dim ds As DataTable = db.Get_Dokument(dokumentid)


            PDebug("Dok Read OK", 2)

            mimetype = GetDocType(ds.Rows(0)("dokumentname"))
            PDebug(mimetype, 2)

            Dim ifile As String = Parameters.TempDirOffice & "\" & dokumentid & "." & mimetype
            If File.Exists(ifile) Then
                File.Delete(ifile)
                System.Threading.Thread.Sleep(500)
            End If


            db.Get_From_DB(dokumentid, ifile)

            OutputFile = ""

            Select Case UCase(mimetype)
                Case "DOC", "DOCX", "DOCM", "DOT", "DOTM", "DOTX"

                    OutputFile = Parameters.TempDir & "\" & dokumentid & ".pdf"

                    ' AsOffice is searched for the type number wrapped in semicolons, so it needs
                    ' a semicolon at both ends. Example: with ";12;40;", type 40 matches ";40;"
                    ' and the Word file is copied as it is, while type 4 finds no ";4;" and is
                    ' converted.
                    If Parameters.AsOffice.IndexOf(";" & ds.Rows(0)("dokumenttypnr").ToString & ";") > -1 Then
                        OutputFile = Parameters.TempDir & "\" & dokumentid & "." & mimetype
                        OnBaseFiletype = mimetype
                        FileSystem.FileCopy(ifile, OutputFile)
                        PDebug("Datei kopieren: " & (ifile & " nach " & OutputFile), 2)
                        Return OutputFile

                    Else

                        PDebug("Word-Dokument konvertieren: " & (ifile & " nach " & OutputFile), 2)

                        OnBaseFiletype = "PDF"
                        If Convert_Word(ifile, OutputFile) = True Then
                            Return OutputFile

                        Else
                            Return ""

                        End If
                    End If

                Case "XLS", "XLSX", "XLSM", "XLT", "XLTX", "XLTM"  '''''''''''Konvertierung in PDF 
                    OutputFile = Parameters.TempDir & "\" & dokumentid & ".pdf"
                    If Parameters.AsOffice.IndexOf(";" & ds.Rows(0)("dokumenttypnr").ToString & ";") > -1 Then
                        OutputFile = Parameters.TempDir & "\" & dokumentid & "." & mimetype
                        OnBaseFiletype = mimetype
                        FileSystem.FileCopy(ifile, OutputFile)
                        PDebug("Datei kopieren: " & (ifile & " nach " & OutputFile), 2)
                        Return OutputFile

                    Else

                        PDebug("Excel-Dokument konvertieren: " & (ifile & " nach " & OutputFile), 2)

                        OnBaseFiletype = "PDF"
                        If Convert_Excel(ifile, OutputFile) = True Then
                            Return OutputFile

                        Else
                            Return ""

                        End If
                    End If


                ' PDF, JPG, TIF and all other extensions are copied unchanged; OnBaseFiletype
                ' keeps the stored case of the extension.
                Case "PDF", "JPG", "TIF"
                    OutputFile = Parameters.TempDir & "\" & dokumentid & "." & mimetype
                    OnBaseFiletype = mimetype

                    FileSystem.FileCopy(ifile, OutputFile)
                    PDebug("Datei kopieren: " & (ifile & " nach " & OutputFile), 2)
                    Return OutputFile
                Case Else
                    ' No Conversion Value

                    OutputFile = Parameters.TempDir & "\" & dokumentid & "." & mimetype
                    OnBaseFiletype = mimetype

                    FileSystem.FileCopy(ifile, OutputFile)
                    PDebug("Datei kopieren: " & (ifile & " nach " & OutputFile), 2)
                    Return OutputFile
            End Select



        Catch ex As Exception

            ' After this the function ends without Return, so it yields Nothing.
            PDebug(ex.Message)

        End Try

    End Function


    ''' <summary>
    ''' Kills every process named winword that the service can see, then disables itself, so it
    ''' fires once each time it is armed.
    ''' </summary>
    Public Sub WordTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles WordTimer.Elapsed

        Dim processes As Process() = Process.GetProcessesByName("winword")
        For Each p As Process In processes
            p.Kill()
        Next
        WordTimer.Enabled = False
    End Sub
    ''' <summary>
    ''' Same as the Word watchdog, for processes named excel.
    ''' </summary>
    Public Sub ExcelTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles ExcelTimer.Elapsed

        Dim processes As Process() = Process.GetProcessesByName("excel")
        For Each p As Process In processes
            p.Kill()
        Next
        ExcelTimer.Enabled = False
    End Sub

    ''' <summary>
    ''' Exports one Word file to PDF with the shared instance w. If the guard kills Word, the
    ''' pending COM call fails, and the Catch then creates a new instance for the rest of the pass.
    ''' </summary>
    Public Function Convert_Word(filename As String, outputfile As String) As Boolean
        '''''''''''''''''' Word Guard'''''''''''''''''''''''''''
        WordTimer.Interval = 40000
        WordTimer.Enabled = True

        Try
            Dim doc As Word.Document = w.Documents.Open(filename)
            doc.ExportAsFixedFormat(outputfile, Word.WdExportFormat.wdExportFormatPDF)
            doc.Close(False)
            ' closes the Document object

            WordTimer.Enabled = False


            System.Threading.Thread.Sleep(1000)

            Return True

        Catch ex As Exception
            PDebug("Fehler::Convert Word: " & ex.Message)
            '''' RESET ''''
            ' The guard stays off for the new instance, and the old one is quit and released.
            WordTimer.Enabled = False
            Try
                w.Quit(SaveChanges:=False)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(w)
            Catch
            End Try
            Try
                w = Nothing
            Catch
            End Try
            Try
                'creates COM object for word application
                w = New Word.Application
            Catch
            End Try

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Exports one workbook to PDF with the shared instance x, using the same guard and reset
    ''' scheme as Convert_Word.
    ''' </summary>
    Public Function Convert_Excel(filename As String, outputfile As String) As Boolean
        '''''''''''''''''' Excel Guard'''''''''''''''''''''''''''
        ExcelTimer.Interval = 40000
        ExcelTimer.Enabled = True

        Try
            ' Leftover workbooks are closed without saving before the new file opens; the export
            ' then works on ActiveWorkbook.
            If x.Workbooks.Count > 0 Then 'checks to see if any WorkBooks exist
                Dim count As Integer = x.Workbooks.Count

                For idx As Integer = 1 To count
                    x.Workbooks.Item(idx).Close(False)  ' close the current WorkBook

                Next idx

            End If

            x.Workbooks.Open(filename)
            x.ActiveWorkbook.ExportAsFixedFormat(Excel.XlFixedFormatType.xlTypePDF, outputfile, Excel.XlFixedFormatQuality.xlQualityStandard)
            x.ActiveWorkbook.Close(False)
            ' closes the WorkBook object

            ExcelTimer.Enabled = False


            System.Threading.Thread.Sleep(1000)

            Return True

        Catch ex As Exception
            PDebug("Fehler::Convert Excel: " & ex.Message)
            '''' RESET ''''
            ' The guard stays off for the new instance, and the old one is quit and released.
            ExcelTimer.Enabled = False
            Try
                x.Quit()
                System.Runtime.InteropServices.Marshal.ReleaseComObject(x)
            Catch
            End Try
            Try
                x = Nothing
            Catch
            End Try
            Try
                'creates COM object for excel application
                x = New Excel.Application
            Catch
            End Try

            Return False

        End Try

    End Function

    ''' <summary>
    ''' Returns the text after the last dot: "report.v2.docx" gives "docx", and a name without a dot
    ''' is returned whole.
    ''' </summary>
    Public Function GetDocType(Filename As String) As String
        Dim s() As String
        s = Split(Filename, ".")
        Return s(UBound(s))
    End Function

    ''' <summary>
    ''' Adds a timestamp and writes the line to the console when debug is on, and appends it to
    ''' logfile when loglevel is not above Parameters.Loglevel. File number 1 is opened and closed
    ''' on every call, and write errors are ignored.
    ''' </summary>
    Public Sub PDebug(istring As String, Optional loglevel As Integer = 1)
        istring = Now.ToString("u") & " - " & istring
        If debug = True Then
            Console.WriteLine(istring) '''''''''''''''' Debug ''

            If logfile <> "" Then
                Try
                    If loglevel <= Parameters.Loglevel Then ' only log loglevel or lower
                        FileOpen(1, logfile, OpenMode.Append)
                        WriteLine(1, istring)
                    End If
                Catch
                Finally
                    FileClose(1)
                End Try
            End If

        End If
    End Sub


End Class
