' Imports one batch of index rows into the EDOKA archive and, for SP batches or Canon batches with
' a qrcode, runs an AVQ interface step for each row. CheckandImport walks IndexData row by row.
' For the AVQ batches it parses the qrcode key:value list, may swap the partner using a person
' list file, and lets the shared AvqSST object prepare the row and decide where it goes. It then
' saves the import data, calls Checkdata and may call SendData. Other batches go straight to
' Save_ImportDaten and Checkdata. Checkdata validates the function code through Check_Funktion,
' which stores it in Fnkt, runs partner, document-data and lookup checks, then dispatches ADD,
' DEL, UPD or REPL; most failures surface through the shared Fehler value and journal entries.
' EDKB09 batches end with a count that compares confirmed letters against documents found in the
' archive.
Imports BELNEDEX.edokadb
Imports System.Data.SqlClient
Imports System.IO
Imports BELNEDEX.Avaloq

Partial Public Class clsCheckandImport

    ''' <summary>
    ''' Backing field of IndexData; each row is one document, read both by column name and by
    ''' position (column 0 is the function code, columns 12 and 22 drive the document lookup, and
    ''' column 12 also names the scan file).
    ''' </summary>
    Private m_indexdata As DataTable
    Private TmpTable As DataTable

    ''' <summary>
    ''' Function code of the current row, set by Check_Funktion and cleared to "" for an unknown
    ''' code so that the ADD and REPL branches in Checkdata cannot match.
    ''' </summary>
    Private Fnkt As String = ""
    ''' <summary>
    ''' While True, Checkdata ends the row on a failed partner check but lets it continue after a
    ''' failed Check_Dokumentdaten or a failed lookup through column 22.
    ''' </summary>
    Private BarcodeImport As Boolean = False

    Private Status_Bereit_Zur_Eingangsarchivierung As Boolean = False

    Private bckstatussequenz As Boolean = False

    ''' <summary>
    ''' One SST instance serves every row of the batch; Prepare overwrites its state for each row,
    ''' so BPNr, edkDokNr, hasErrors and the Deliver flags must be read before the next row starts.
    ''' </summary>
    Private AvqSST As New SST
    ''' <summary>
    ''' Document id written into journal entries; assigned in the BL-scan ADD path of Checkdata and,
    ''' being a field, keeps its last value across rows.
    ''' </summary>
    Private Dokumentid As String
    Private dokumenttypnr As Integer

    Private general_ds As New DataSet

    Private DokumentArchiviert As Boolean

    Public Property IndexData() As DataTable
        Get
            Return m_indexdata
        End Get
        Set(ByVal Value As DataTable)
            m_indexdata = Value
        End Set
    End Property

    Public Function CheckandImport() As Boolean

        Dim i As Integer
        Dim sbnr As String = ""
        ' Reset once per batch; Checkdata and the helpers overwrite it on failure and do not reset
        ' it between rows.
        Fehler = 0

        Dim herkunftcanon As Boolean = False

        ' Only row 0 decides whether the batch counts as Canon-coded; if reading or comparing the
        ' value throws, for example when the column is absent, it counts as not coded.
        Try
            herkunftcanon = IndexData.Rows(0)("qrcode") <> ""
        Catch ex As Exception
            herkunftcanon = False
        End Try

        ' And binds tighter than Or, so this reads "SP" Or (Canon origin And qrcode present);
        ' neither operator short-circuits, so Canon_Herkunft is called even for SP batches.
        If Herkunftsapplikation.Rows(0)(1) = "SP" Or Canon_Herkunft(Herkunftsapplikation.Rows(0)(1)) And herkunftcanon Then

            ' DataTable is a reference type, so temp_indexdaten points at the same rows and sees
            ' the partnernr changes made below.
            temp_indexdaten = Me.IndexData

            Dim partnernr_canon As String
            Dim docs_to_import As String
            Dim partnernr_add As String
            Dim doktypnr_add As String
            Dim send_edk_add As String
            Dim send_avq_add As String
            Dim pers_update As String
            Dim edoc_doknr As String
            Dim embed_person_nr As String

            ' Begin Aufruf SST

            For i = 0 To Me.IndexData.Rows.Count - 1

                ' Each of these column reads falls back to "" when it throws, such as for an
                ' absent column or a DBNull that cannot be turned into a String.
                Try
                    docs_to_import = IndexData.Rows(i).Item("qrcode")
                Catch ex As Exception
                    docs_to_import = ""
                End Try


                Try
                    partnernr_canon = IndexData.Rows(i).Item("partnernr")

                Catch ex As Exception
                    partnernr_canon = ""
                End Try

                Try
                    doktypnr_add = IndexData.Rows(i).Item("EDK_DOKTYP")
                Catch ex As Exception
                    doktypnr_add = ""
                End Try

                Try
                    send_edk_add = IndexData.Rows(i).Item("send_edk")
                Catch ex As Exception
                    send_edk_add = ""
                End Try

                Try
                    send_avq_add = IndexData.Rows(i).Item("send_avq")
                Catch ex As Exception
                    send_avq_add = ""
                End Try

                partnernr_add = ""
                pers_update = ""

                edoc_doknr = ""
                embed_person_nr = ""


                ' The placeholder with empty values is removed; a qrcode that is exactly this text
                ' becomes "" and skips the parsing below.
                If (Not (docs_to_import.IndexOf("dms_id:;bp_nr:;attr1:") = -1)) Then
                    docs_to_import = docs_to_import.Replace("dms_id:;bp_nr:;attr1:", "")
                End If


                If Not (docs_to_import = "") Then

                    ' Example: "bp_nr:7;pers_nr:45;edk_doknr:D1" gives partnernr_add "7",
                    ' embed_person_nr "45" and edoc_doknr "D1"; other keys are ignored, and a
                    ' repeated key keeps its last value.
                    Dim arr_semicolon_divided() As String = docs_to_import.Split(";")
                    Dim arr_doc_divided() As String

                    For j = 0 To arr_semicolon_divided.Length - 1
                        arr_doc_divided = arr_semicolon_divided(j).Split(":")

                        Select Case arr_doc_divided(0)
                            Case "bp_nr"
                                'Kundennr
                                partnernr_add = arr_doc_divided(1)

                            Case "pers_nr"
                                embed_person_nr = arr_doc_divided(1)


                            Case "edk_doknr"
                                edoc_doknr = arr_doc_divided(1)

                        End Select

                    Next

                    If (Not (edoc_doknr = "")) Then


                        ' The list file is read with legacy Input, one field at a time; if any
                        ' entry equals edoc_doknr, the embedded person number replaces partnernr
                        ' and pers_update marks the journal text. File number 22 is fixed, so it
                        ' must not already be open.
                        Dim f1 As String = DivFnkt.ApplicationPath() + "\SP_DoktypPerson.txt"

                        FileOpen(22, f1, OpenMode.Input)

                        Dim pers As String
                        Do Until EOF(22) = True
                            Input(22, pers)
                            If (pers = edoc_doknr) Then
                                Me.IndexData.Rows(i).Item("partnernr") = embed_person_nr
                                pers_update = " / Person aus QRCode verwendet"
                            End If

                        Loop
                        FileClose(22)

                    End If

                End If

                PrintOut("Applikation: SP - Aus XML - partnernr: " + partnernr_canon + " - edk_doktyp: " + doktypnr_add + " - qrcode: " + docs_to_import)

                PrintOut("Vor AVQ")

                ' Prepare gets the partner exactly as read from the row, before any replacement
                ' above, and the qrcode with the placeholder removed.
                AvqSST.Prepare(partnernr_canon, doktypnr_add, docs_to_import, send_edk_add, send_avq_add)

                PrintOut("Nach AVQ")
                If AvqSST.hasErrors Then
                    PrintOut("AVA hat Fehler")
                End If

                ' A row that arrived without a partner gets either the QR person number, when the
                ' type list matched, or the partner returned by SST, written by position into
                ' column 1; a row that had a partner keeps it unless the list matched above.
                If (partnernr_canon = "") Then
                    If (Not (embed_person_nr = "") And Not (pers_update = "")) Then
                        Me.IndexData.Rows(i).Item("partnernr") = embed_person_nr
                    Else
                        Me.IndexData.Rows(i).Item(1) = AvqSST.BPNr
                    End If
                End If

                PrintOut("Applikation: SP - Aus AVQ-SST - ind-partnernr: " + partnernr_canon + " - avq-partnernr: " + AvqSST.BPNr + " - edk_doktyp: " + AvqSST.edkDokNr)

                ' Saved for every row, whether or not the row is later delivered to EDOKA.
                Save_ImportDaten(i)

                ' Import in DMS
                If (AvqSST.DeliverToEDK) Then
                    Checkdata(True, i, pers_update)
                Else
                    Journal.Insert_Journal("", "", "", "", "", "Applikation: SP - Dokument soll nicht in Edoka importiert werden. BP-Nr: " + AvqSST.BPNr, "", "")
                End If

                Dim doknr As String

                ' Without a document type from SST, "EDKB08" is used, and only for the override
                ' lookup.
                If (AvqSST.edkDokNr Is Nothing) Then
                    doknr = "EDKB08"
                Else
                    doknr = AvqSST.edkDokNr
                End If

                ' Sending needs SST to ask for AVQ delivery and the type to be absent from the
                ' override file; And evaluates Uebersteuerung_AVQSend even when DeliverToAVQ is
                ' False, so that file is read for every row.
                If (AvqSST.DeliverToAVQ And Not Uebersteuerung_AVQSend(doknr)) Then
                    If Not AvqSST.hasErrors Then
                        AvqSST.SendData()
                    Else
                        Journal.Insert_Journal("", "", "", "", "", "Applikation: SP - konnte nicht korrekt an Avaloq gesendet werden.", "", "")
                    End If
                Else
                    Journal.Insert_Journal("", "", "", "", "", "Applikation: SP - Dokument-Daten sollen nicht an Avaloq gesendet werden.", "", "")
                End If
            Next

        Else

            ' Batches without the AVQ step skip SST entirely: each row is saved, then checked and
            ' imported.
            temp_indexdaten = Me.IndexData

            For i = 0 To Me.IndexData.Rows.Count - 1
                Save_ImportDaten(i)
                Checkdata(True, i)
            Next
        End If

        ' Prüfung, ob vorliegende Daten/Dokumente (SBNr) ordnungsgemäss in EDOKA importiert wurden (für Jobrep).

        Try
            ' Reconciliation for EDKB09 batches; any exception in this block is caught below and
            ' journaled as "could not be checked".
            If Herkunftsapplikation.Rows(0)(1) = "EDKB09" Then
                Dim dokumentwert2 As String

                Dim clsedoka As New edokadb.clsDokument
                Dim clsedex_sb As New edokadb.clsEdex_sb_serienbrief()

                Dim anz_sb_bestaetigt As Integer = 0
                Dim anz_sb_importiert As Integer = 0

                Dim dt_ergebnis As DataTable = New DataTable


                dokumentwert2 = Me.IndexData.Rows(0).Item("Dokumentwert2").ToString
                ' sbnr is a String, so this stores "0", which stays in place when no number is
                ' found.
                sbnr = 0

                ' Dokumentwert2 of row 0 is read as "prefix;number", and the number is taken only
                ' when ";" sits at index 2 or later: "ab;123" gives "123", while ";123" or "a;123"
                ' keep "0".
                If dokumentwert2.IndexOf(";") > 1 Then
                    sbnr = dokumentwert2.Split(";")(1)
                End If

                clsedex_sb.iSerienbriefnr = sbnr
                clsedex_sb.cpMainConnectionProvider = Globals.conn_edoka
                clsedex_sb.SelectOne()

                ' Reading .Value throws when the stored count is null, which ends in the Catch
                ' below.
                anz_sb_bestaetigt = clsedex_sb.iBestaetigt.Value


                ' Counts rows whose dokumentid is found in the document table; each row is looked
                ' up on its own, so a duplicated id in the batch is counted twice.
                For i = 0 To Me.IndexData.Rows.Count - 1

                    clsedoka.sDokumentid = CStr(Me.IndexData.Rows(i).Item("dokumentid"))
                    clsedoka.cpMainConnectionProvider = Globals.conn_edoka
                    dt_ergebnis.Rows.Clear()
                    dt_ergebnis = clsedoka.SelectOne()
                    If (Not (dt_ergebnis.Rows.Count = 0)) Then
                        anz_sb_importiert = anz_sb_importiert + 1
                    End If

                Next

                ' A mismatch is journaled and also mailed; equal counts are only journaled.
                If (anz_sb_bestaetigt <> anz_sb_importiert) Then
                    Journal.Insert_Journal("", "", "", "", "", "EDKB08: Dok-Import fehlerhaft SBNr " + sbnr + " Bestaetigt: " + anz_sb_bestaetigt.ToString() + " Importiert: " + anz_sb_importiert.ToString(), "", "")

                    send_mail("archiv@bank.example", "EDKB08 NOK: Import fehlerhaft", "Dok-Import fehlerhaft" + " SBNr " + sbnr + " Bestaetigt: " + anz_sb_bestaetigt.ToString() + " Importiert: " + anz_sb_importiert.ToString())
                Else
                    Journal.Insert_Journal("", "", "", "", "", "EDKB08: Dok-Import erfolgreich SBNr " + sbnr + " Bestaetigt: " + anz_sb_bestaetigt.ToString() + " Importiert: " + anz_sb_importiert.ToString(), "", "")
                End If


                clsedoka.Dispose()
                clsedex_sb.Dispose()
                dt_ergebnis.Dispose()
            End If
        Catch

            Journal.Insert_Journal("", "", "", "", "", "EDKB09: SBNr " + sbnr + " konnte nicht geprüft werden.", "", "")
        End Try


    End Function


    ''' <summary>
    ''' Returns True when any line of Uebersteuerung_AVQSend.txt equals doktypnr exactly, with case
    ''' and spaces significant. The reader opens before the Try, so a missing file raises to the
    ''' caller instead of being journaled. The last loop pass compares Nothing, which VB treats as
    ''' "", so an empty doktypnr would match.
    ''' </summary>
    Public Function Uebersteuerung_AVQSend(ByVal doktypnr As String) As Boolean

        Uebersteuerung_AVQSend = False

        Dim f1 As StreamReader = My.Computer.FileSystem.OpenTextFileReader(DivFnkt.ApplicationPath() + "Uebersteuerung_AVQSend.txt")

        Try
            Dim lesezeile As String
            Do
                lesezeile = f1.ReadLine()
                If lesezeile = doktypnr Then
                    Uebersteuerung_AVQSend = True
                End If
            Loop Until lesezeile Is Nothing

        Catch ex As Exception
            Journal.Insert_Journal("", "", "", "", "", "Prüfung auf Uebersteuerung_AVQ-Send fehlerhaft" + ex.Message, "", "")
        Finally
            f1.Close()
        End Try

        If (Uebersteuerung_AVQSend = True) Then
            PrintOut("Übersteuerung AVQ-Send DokTyp-Nr: " + doktypnr)
            Journal.Insert_Journal("", "", "", "", "", "Uebersteuerung_AVQ-Send: " + doktypnr, "", "")
        End If

        Return Uebersteuerung_AVQSend

    End Function

    Private Function send_mail(ByVal empfaenger As String, ByVal Subject As String, ByVal Inhalt As String) As Boolean

        Dim Com1 As New SqlCommand
        Dim Res1 As New DataTable
        Dim Adapt1 As New SqlDataAdapter(Com1)

        Com1.CommandText = "dbo.sp_sendmail"
        Com1.CommandType = CommandType.StoredProcedure
        Com1.Connection = conn_edoka.scoDBConnection

        ' Parameters
        Com1.Parameters.Add(New SqlParameter("@email", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, empfaenger))

        Com1.Parameters.Add(New SqlParameter("@betreff", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Subject))
        Com1.Parameters.Add(New SqlParameter("@meldung", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Inhalt))
        Com1.Parameters.Add(New SqlParameter("@errorcode", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))


        ' SP
        Try

            Adapt1.Fill(Res1)
            send_mail = True
            ' Result-Code analysieren
            If Com1.Parameters("@errorcode").Value <> 0 Then
                PrintLog("Mail konnte nicht versandt werden. " + Com1.Parameters("@errorcode").Value, EventLogEntryType.Warning)
                send_mail = False
            End If

        Catch ex As Exception

            PrintLog("Mail konnte nicht versandt werden." + ex.Message, EventLogEntryType.Warning)
            send_mail = False
        Finally
            Com1.Dispose()
            Adapt1.Dispose()
            Res1.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Polls the clock every 10 ms until the target time computed from Seconds with DateAdd has
    ''' passed; zero or a negative value returns almost at once.
    ''' </summary>
    Public Sub IntSleep(ByVal Seconds As Double)
        Dim dtDate As Date
        dtDate = DateAdd(DateInterval.Second, Seconds, Now)

        While Now < dtDate
            System.Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Validates one IndexData row and carries out its function; Exit Function and the end of the
    ''' body return the default False.
    ''' </summary>
    Private Function Checkdata(ByVal DokImport As Boolean, ByVal datarow As Integer, Optional ByVal PersUpdate As String = "") As Boolean

        BLScan = False
        NoIndexdata = False
        ' Set again by Check_Partnerzuordnung for a barcode row, so no flag carries over from a row
        ' that stopped early.
        BarcodeImport = False
        ' An unknown function code ends the row with Fehler 1 before any other check, and the row
        ' gets no pause.
        If Check_Funktion(UCase(IndexData.Rows(datarow).Item(0))) = False Then
            Fehler = 1
            Journal.Insert_Journal((datarow), "", "", "", Fehler, "Ungültige Funktion: " + IndexData.Rows(datarow).Item(0), "", "")
            Return False
        Else

            ' VB's And does not short-circuit, so Check_Partnerzuordnung runs for every valid
            ' function, but only ADD acts on its result. A failed check creates the partner in
            ' EDOKA unless the row is a barcode row; a failed creation gives Fehler 7.
            If Fnkt = "ADD" And Check_Partnerzuordnung(datarow) = False Then
                If BarcodeImport Then
                    Exit Function
                End If
                If Not (Check_EDOKA_Partner_Erfassen(datarow)) Then
                    Fehler = 7
                    Journal.Insert_Journal((datarow), "", "", "", Fehler, "Erfassung des EDOKA-Partners ist fehlgeschlagen: " + IndexData.Rows(datarow).Item(5), "", "")
                    Return False
                End If
            End If

            ' Check_Dokumentdaten also runs for every function; a failure ends non-barcode rows
            ' but lets barcode rows go on.
            If (Fnkt = "ADD" Or Fnkt = "REPL") And Check_Dokumentdaten(datarow) = False Then
                If BarcodeImport Then

                Else

                    Exit Function
                End If
            End If
            ' When column 22 is filled, the document is looked up with mode 1 and a barcode row
            ' continues even if it is not found; otherwise mode 2 uses column 12, and a failure
            ' always ends the row.
            If Fnkt = "UPD" Or Fnkt = "DEL" Or Fnkt = "REPL" Then
                If Not IndexData.Rows(datarow).Item(22) = "" Then
                    If Not get_edoka_dokument(1, IndexData.Rows(datarow).Item(22), datarow) And Not BarcodeImport Then
                        Return False
                    End If
                Else
                    If Not get_edoka_dokument(2, IndexData.Rows(datarow).Item(12), datarow) Then
                        Return False
                    End If
                End If
            End If

            If DokImport = True Then
                Mitarbeiternr = Get_EDOKA_Mitarbeiter(datarow)

                ' Dispatch matches the upper-cased code again, so lower-case input reaches the
                ' same branches.
                Select Case UCase(IndexData.Rows(datarow).Item(0))
                    Case "ADD"
                        Try


                            ' BLScan was cleared at the top, so it is True here only if one of the
                            ' calls made since then set it; only Canon-origin batches take this
                            ' path.
                            If (Canon_Herkunft(Herkunftsapplikation.Rows(0)(1)) And BLScan) Then

                                ' A 16-character value in column 3 becomes the id by prefixing
                                ' "OFFEDK"; any other length is resolved through get_bcdokumentid.
                                If Len(IndexData.Rows(datarow).Item(3)) = 16 Then
                                    Dokumentid = "OFFEDK" + Trim(IndexData.Rows(datarow).Item(3))

                                Else
                                    Try
                                        ' If the lookup throws, Dokumentid is cleared and the row
                                        ' ends in the Catch below.
                                        Dokumentid = get_bcdokumentid(IndexData.Rows(datarow).Item(3))
                                    Catch
                                        Dokumentid = ""
                                        Throw
                                    End Try

                                End If


                                Dim internid As String


                                ' Appending the current UTC file time, counted in 100 ns ticks,
                                ' gives each call its own scan id even for the same document.
                                internid = Dokumentid + Now.ToFileTimeUtc.ToString


                                ' Its result is not checked; blscan_verarbeiten journals its own
                                ' failures.
                                blscan_verarbeiten(Dokumentid, internid, 0, datarow)

                                Dim objdokument As New edokadb.clsDokument

                                objdokument.cpMainConnectionProvider = Globals.conn_edoka
                                objdokument.sDokumentid = Dokumentid
                                objdokument.SelectOne()
                                ' After the scan is recorded, the document's BL-scan flag is
                                ' cleared and saved; a failure is journaled with -17 but leaves
                                ' Fehler unchanged.
                                objdokument.bBl_scan = False
                                Try
                                    ' blscan_verarbeiten opens the connection and does not close
                                    ' it, so this open may find it already open; its error is
                                    ' ignored and Update runs either way.
                                    Try
                                        conn_edoka.OpenConnection()
                                    Catch

                                    End Try

                                    objdokument.Update()

                                    conn_edoka.CloseConnection(True)



                                Catch ex As Exception
                                    Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(1), IndexData.Rows(datarow).Item(11), IndexData.Rows(datarow).Item(12), "-17", "BL-Scan-Kennzeichen konnte nicht zurückgesetzt werden: " + ex.Message, Dokumentid, "")
                                End Try

                            Else

                                ' Only a successful import is journaled here; a failure journals its own error.
                                If Import_Dokument(datarow) Then
                                    Insert_Dokumentwerte(datarow)

                                    Journal.Insert_Journal((datarow), IndexData.Rows(datarow).Item(1), IndexData.Rows(datarow).Item(11), IndexData.Rows(datarow).Item(12), "0", "Dokument erfolgreich importiert" + PersUpdate, Dokumentid, "")
                                End If

                            End If

                            ' Skipped when the ADD path throws; the reset at the start of the next
                            ' Checkdata call covers that case.
                            BarcodeImport = False


                        Catch ex As Exception
                            ' Any exception in the ADD path, including a failed get_bcdokumentid
                            ' or a missing STAPELKENNUNG column, ends here with Fehler -17.
                            Fehler = -17
                            Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(1), IndexData.Rows(datarow).Item(11), IndexData.Rows(datarow).Item(12), "-17", "Fehler beim Dokumentimport: " + ex.Message, Dokumentid, "")
                        End Try
                    Case "DEL"
                        Delete_Dokument(datarow)
                    Case "UPD"
                        Update_Dokumentwerte(datarow)
                    Case "REPL"
                        Replace_Dokument(datarow)
                End Select

            End If

            ' Rows that stop early through Return or Exit Function skip this pause.
            IntSleep(0.5)
        End If

    End Function

    Private Function blscan_verarbeiten(ByVal bl_dokumentid As String, ByVal scandokumentid As String, ByVal ersteller As Integer, ByVal datarow As Integer) As Integer

        Dim Command1 As New SqlCommand
        Dim res1 As New DataTable
        Dim adapter1 As New SqlDataAdapter(Command1)
        Dim nreintrag As Integer


        Command1.CommandText = "dbo.sp_insert_blscan"
        Command1.CommandType = CommandType.StoredProcedure

        Command1.Connection = conn_edoka.scoDBConnection

        Command1.Parameters.Add(New SqlParameter("@Dokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, bl_dokumentid))
        Command1.Parameters.Add(New SqlParameter("@scandokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, scandokumentid))
        ' ersteller is an Integer passed through a VarChar parameter, so it is sent as text.
        Command1.Parameters.Add(New SqlParameter("@ersteller", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, ersteller))
        Command1.Parameters.Add(New SqlParameter("@filename", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.IndexData.Rows(datarow).Item(12)))
        ' These parameter reads sit outside the Try, so a missing column raises to the caller; in
        ' Checkdata that is the ADD Catch.
        Command1.Parameters.Add(New SqlParameter("@stapelnr", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Me.IndexData.Rows(datarow).Item("STAPELKENNUNG")))
        Command1.Parameters.Add(New SqlParameter("@nreintrag", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))

        Try

            conn_edoka.OpenConnection()
            Command1.ExecuteNonQuery()

            nreintrag = Command1.Parameters("@nreintrag").Value

            DivFnkt.Save_blscan_To_DB(nreintrag, Params.Inputverzeichnis + Me.IndexData.Rows(datarow).Item(12))
        Catch ex As Exception
            Fehler = 900
            Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(1), IndexData.Rows(datarow).Item(11), IndexData.Rows(datarow).Item(12), "-17", "Eintrag BL-Scan konnte nicht erstellt werden: " + ex.Message, bl_dokumentid, "")
        End Try


    End Function

    ''' <summary>
    ''' Accepts ADD, DEL, REPL and UPD in any case. Me. is needed because the parameter shares the
    ''' field's name. The stored value keeps the caller's casing, which is why Checkdata passes it
    ''' upper-cased.
    ''' </summary>
    Private Function Check_Funktion(ByVal Fnkt As String) As Boolean

        Me.Fnkt = Fnkt

        Select Case UCase(Fnkt)
            Case "ADD"
                Return True
            Case "DEL"
                Return True
            Case "REPL"
                Return True
            Case "UPD"
                Return True


            Case Else
                Me.Fnkt = ""
                Return False
        End Select
    End Function

End Class
