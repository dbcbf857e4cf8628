' Imports one row of the shared IndexData table into the document database, either by updating an
' existing record (barcode import) or by creating a new one. The source application is always read
' from Herkunftsapplikation.Rows(0)(1), and it steers the id, the document type, the description
' and the flags. The method works through shared class state: Dokumentid, ImportPraefix,
' CurrentTS, Status_Bereit_Zur_Eingangsarchivierung and bckstatussequenz are set here and read by
' the helper calls it makes. Each database write on conn_edoka is wrapped in an OpenConnection and
' CloseConnection(True) pair. Record updates depend on an earlier Insert or SelectOne having
' loaded the record.
Imports BELNEDEX.edokadb

Partial Public Class clsCheckandImport


    ''' <summary>
    ''' Imports one IndexData row and returns True on success. Barcode rows update an existing
    ''' record and return early. All other rows create a new record and return True once it and its
    ''' file are stored.
    ''' </summary>
    Private Function Import_Dokument(ByVal datarow As Integer) As Boolean

        ' The prefix and error message are reset on every call, so values left by a previous row
        ' do not carry over.
        ImportPraefix = "EDKIMP"
        Globals.Fehlermeldung = ""



        ' The flag is cleared before any helper runs, so a True value read near the end can only
        ' come from calls made during this import.
        Status_Bereit_Zur_Eingangsarchivierung = False
        If BarcodeImport = True Then

            ImportPraefix = "EDKIMP"
            ' The Canon number is reset here; it is presumably set again by Get_Praefix further
            ' down for Canon sources.
            ImportPraefix_Canon_Nr = 0
            ' Only a 16-character barcode value is turned directly into an OFFEDK id; other
            ' lengths are looked up. A failed lookup clears Dokumentid and reaches the caller.
            If Len(IndexData.Rows(datarow)(3)) = 16 Then
                Dokumentid = "OFFEDK" + Trim(IndexData.Rows(datarow)(3))


            Else
                Try
                    Dokumentid = get_bcdokumentid(IndexData.Rows(datarow)(3))
                Catch
                    Dokumentid = ""
                    Throw
                End Try

            End If

            ' For Canon sources, Get_Praefix receives the id and the row before the stored name is
            ' built. CurrentTS ends up empty in both branches, so TempDok below carries no
            ' timestamp suffix.
            If Canon_Herkunft(Herkunftsapplikation.Rows(0)(1)) = True Then
                Get_Praefix(Dokumentid, datarow)
                CurrentTS = Microsoft.VisualBasic.Now.ToFileTime
                CurrentTS = ""
            Else
                CurrentTS = ""
            End If
            ' Example: Dokumentid "OFFEDKABCDEFGHIJKLMNOP" with prefix EDKIMP gives TempDok
            ' "EDKIMPABCDEFGHIJKLMNOP". Replace swaps every occurrence of OFFEDK, not only the
            ' leading one.
            Dim TempDok As String = Dokumentid + CurrentTS
            TempDok = TempDok.Replace("OFFEDK", ImportPraefix)
            If Dokument_in_DB_Sichern(TempDok, datarow) = False Then
                Return False


            Else
                Dim DTColdwerte As New DataTable
                ' The existing record is loaded by the untransformed Dokumentid, not by TempDok.
                ' SelectOne must run first so that Update writes back the loaded values together
                ' with the changes.
                Dim dokColdstatus As New BELNEDEX.edokadb.clsDokument()
                dokColdstatus.cpMainConnectionProvider = conn_edoka
                dokColdstatus.sDokumentid = Dokumentid
                dokColdstatus.SelectOne()
                dokColdstatus.daDatum_eingangsarchivierung = Microsoft.VisualBasic.Now
                ' Any failure when setting the batch status is swallowed, and the update continues
                ' without it.
                Try
                    dokColdstatus.iStatus_edoka_batch_eingang = 1
                Catch

                End Try
                ' Failures to open and close the connection are ignored, so only the Update itself
                ' can raise an error to the caller.
                Try
                    conn_edoka.OpenConnection()
                Catch

                End Try

                dokColdstatus.Update()
                Try
                    conn_edoka.CloseConnection(True)
                Catch

                End Try
                ' TempDok, the name the file was stored under, is written as a cold index value,
                ' so the record can be linked to the stored file.
                Update_DokumentColdIndexwert(Dokumentid, 2, 10, TempDok)

                ' Column 21 is written only when it is non-empty and numeric. For Canon sources,
                ' index 11 is written again just below, this time with the Stapelkennung value.
                If IndexData.Rows(datarow)(21) <> "" Then
                    If IsNumeric(IndexData.Rows(datarow)(21)) Then
                        Update_DokumentColdIndexwert(Dokumentid, 2, 11, IndexData.Rows(datarow)(21))
                    End If
                End If

                If Canon_Herkunft(Herkunftsapplikation.Rows(0)(1)) = True Then
                    Update_DokumentColdIndexwert(Dokumentid, 2, 11, IndexData.Rows(datarow)("Stapelkennung"))
                    Update_DokumentColdIndexwert(Dokumentid, 2, 13, IndexData.Rows(datarow)("ersteller"))
                    Update_DokumentColdIndexwert(Dokumentid, 2, 14, IndexData.Rows(datarow)("ersteller"))
                End If

                ' These calls run for every barcode row, Canon or not, and they end with a success
                ' journal entry for the row.
                insert_fa_bcimport(Dokumentid, datarow, IndexData.Rows(datarow)(13))
                Update_FANummer_Barcodeimport(datarow)
                Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), "", IndexData.Rows(datarow)(12), "0", "BarcodeImport erfolgreich", Dokumentid, "")
                ' Reads the status record through the document's iStatusnr. If any value is null
                ' or the lookup fails, the exception is swallowed and the extra journal entry is
                ' skipped. Because Or does not short-circuit in VB, both conditions are always
                ' evaluated.
                Try

                    Dim rs_DokuStatus As New clsDokument_status

                    rs_DokuStatus.cpMainConnectionProvider = conn_edoka
                    rs_DokuStatus.iDokument_statusnr = dokColdstatus.iStatusnr.Value
                    rs_DokuStatus.SelectOne()

                    If dokColdstatus.bAktiv.Value = False Or rs_DokuStatus.iStatus_bezeichnungnr.Value = -3 Then
                        Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), "", IndexData.Rows(datarow)(12), "0", "Dokument bereits gelöscht/aufgehoben", Dokumentid, "")
                    End If

                    rs_DokuStatus.Dispose()

                Catch ex As Exception

                End Try


                ' Only Canon sources get a mehrfachscann entry. Its number comes from get_dbkey,
                ' and CInt throws an OverflowException if the key exceeds the Integer range.
                If Canon_Herkunft(Herkunftsapplikation.Rows(0)(1)) = True Then
                    Dim MFDOK As New BELNEDEX.edokadb.clsMehrfachscann
                    Dim IKey As New BELNEDEX.edokadb.clsMyKey_Tabelle
                    IKey.cpMainConnectionProvider = conn_edoka
                    Dim nkey As Long

                    nkey = IKey.get_dbkey("mehrfachscann")

                    MFDOK.iNreintrag = CInt(nkey)
                    MFDOK.daMutationsdatum = Microsoft.VisualBasic.Now
                    MFDOK.sColddokumentid = TempDok
                    MFDOK.sStapelnr = CStr(IndexData.Rows(datarow)("STAPELKENNUNG"))
                    MFDOK.iStatus = 0
                    MFDOK.daStatusdatum = Microsoft.VisualBasic.Now
                    MFDOK.iMandantnr = 1
                    MFDOK.bAktiv = True
                    MFDOK.daErstellt_am = Microsoft.VisualBasic.Now
                    MFDOK.daMutiert_am = Microsoft.VisualBasic.Now
                    MFDOK.iMutierer = 9999
                    MFDOK.sDokumentid = Dokumentid
                    MFDOK.cpMainConnectionProvider = conn_edoka
                    Try
                        conn_edoka.OpenConnection()
                    Catch ex As Exception

                    End Try

                    ' The close is not wrapped in Try/Catch, unlike the other closes, so a failure
                    ' here reaches the caller; it also runs when the insert fails.
                    Try
                        MFDOK.Insert()
                    Finally
                        conn_edoka.CloseConnection(True)
                    End Try

                    ' A null Bl_scan ends the import with success and leaves Bldossier unchanged.
                    If dokColdstatus.bBl_scan.IsNull Then
                        Return True
                    End If

                    ' When Bl_scan is set, Bldossier is set to match and saved through another
                    ' Update on the same loaded record.
                    If dokColdstatus.bBl_scan.Value = True Then
                        dokColdstatus.bBldossier = True
                        Try
                            conn_edoka.OpenConnection()
                        Catch

                        End Try
                        dokColdstatus.Update()
                        Try
                            conn_edoka.CloseConnection(True)
                        Catch

                        End Try
                    End If

                End If

                ' Non-Canon barcode rows return here, right after the journal and status checks.
                Return True

            End If

        End If

        ' EDKB09, EDKB14 and FinFox take the id from the row's Dokumentid column. FinFox and
        ' EDKB14 generate a key when that value is empty, but EDKB09 keeps an empty value. Every
        ' other source always gets a generated key.
        If Herkunftsapplikation.Rows(0)(1) = "EDKB09" Or Herkunftsapplikation.Rows(0)(1) = "EDKB14" Or Herkunftsapplikation.Rows(0)(1) = "FinFox" Then
            Dokumentid = IndexData.Rows(datarow)("Dokumentid")
            If Herkunftsapplikation.Rows(0)(1) = "FinFox" And Dokumentid = "" Then
                Dokumentid = DivFnkt.Generate_Key
            End If
            If Herkunftsapplikation.Rows(0)(1) = "EDKB14" And Dokumentid = "" Then
                Dokumentid = DivFnkt.Generate_Key
            End If
        Else
            Dokumentid = DivFnkt.Generate_Key 'IDs drehen, beginnend mit OFF.. damit es nicht mit anderem Scanprodukt kollidiert
        End If
        ' Reset for each row. When True, it suppresses saving the first cold index set later on.
        bckstatussequenz = False
        Dim rs_dok As New clsDokumenttyp

        Dim AllowOverwriteByQRCode As Boolean = False
        ' The qrcode value is read from row 0, whatever datarow is. Any exception, such as a
        ' missing column, counts as no QR code.
        Try

            AllowOverwriteByQRCode = IndexData.Rows(0)("qrcode") <> ""

        Catch ex As Exception
            AllowOverwriteByQRCode = False
        End Try

        If Herkunftsapplikation.Rows(0)(1) = "EDKB09" Then
            rs_dok.iDokumenttypnr = CInt(IndexData.Rows(datarow)("Dokumenttypnr"))
        Else

            ' In VB, And binds more tightly than Or, so this reads as "SP" Or (Canon And QR code).
            ' For SP rows the override applies even when there is no QR code.
            If Herkunftsapplikation.Rows(0)(1) = "SP" Or Canon_Herkunft(Herkunftsapplikation.Rows(0)(1)) And AllowOverwriteByQRCode Then
                If AvqSST.edkDokTypOvr Then
                    rs_dok.iDokumenttypnr = CInt(AvqSST.edkDokNr)
                Else
                    rs_dok.iDokumenttypnr = Get_EDOKA_Dokumenttypnr(datarow)
                End If
            Else
                rs_dok.iDokumenttypnr = Get_EDOKA_Dokumenttypnr(datarow)
            End If
        End If
        ' A type number of 0 skips the whole creation path. The function then falls through to its
        ' end and returns the default value, False.
        If rs_dok.iDokumenttypnr.Value <> 0 Then
            rs_dok.cpMainConnectionProvider = conn_edoka


            rs_dok.SelectOne()

            ' bckstatussequenz becomes True when the type is returned without being created, or
            ' when it is both created and returned, the source is not FINFOX or EDKB09, and column
            ' 3 is empty.
            If rs_dok.bDokument_wird_erstellt.Value = True Then
            Else
                If rs_dok.bDokument_wird_retourniert.Value = True Then
                    bckstatussequenz = True
                End If

            End If

            If rs_dok.bDokument_wird_erstellt.Value = True Then


                If rs_dok.bDokument_wird_retourniert.Value = True And UCase(Herkunftsapplikation.Rows(0)(1)) <> "FINFOX" And UCase(Herkunftsapplikation.Rows(0)(1)) <> "EDKB09" Then

                    If IndexData.Rows(datarow)(3) = "" Then
                        bckstatussequenz = True
                    End If
                End If
            End If

            ' The new record starts from fixed defaults: active, ready for archiving, not
            ' input-archived, not locked, and Mitarbeiternr as responsible person, creator and
            ' editor.
            Dim rs_DOK_Neueinträearchivieren As New BELNEDEX.edokadb.clsDokument
            rs_DOK_Neueinträearchivieren.cpMainConnectionProvider = conn_edoka
            rs_DOK_Neueinträearchivieren.sDokumentid = Dokumentid
            rs_DOK_Neueinträearchivieren.bAktiv = True
            rs_DOK_Neueinträearchivieren.bAmsdokument = False
            rs_DOK_Neueinträearchivieren.bAuserstuebernahme = False
            rs_DOK_Neueinträearchivieren.bAusgangsarchiviert = False
            rs_DOK_Neueinträearchivieren.iStatus_edoka_batch_ausgang = Nothing
            rs_DOK_Neueinträearchivieren.daTermin = CDate("01.01.1900")
            rs_DOK_Neueinträearchivieren.bBereit_zur_archivierung = True
            rs_DOK_Neueinträearchivieren.bEingangsarchiviert = False
            rs_DOK_Neueinträearchivieren.bGesperrt = False
            rs_DOK_Neueinträearchivieren.bUnvollstaendig = False
            rs_DOK_Neueinträearchivieren.iBck = 1
            rs_DOK_Neueinträearchivieren.iColdstatus = 0
            rs_DOK_Neueinträearchivieren.iUnterschriftlinks = 0
            rs_DOK_Neueinträearchivieren.iUnterschriftrechts = 0
            rs_DOK_Neueinträearchivieren.iVerantwortlich = Mitarbeiternr
            rs_DOK_Neueinträearchivieren.bVertraulich = False
            rs_DOK_Neueinträearchivieren.sZustelladresse = ""
            rs_DOK_Neueinträearchivieren.sAnredezustelladresse = ""
            rs_DOK_Neueinträearchivieren.iZustaendiger = Mitarbeiternr
            rs_DOK_Neueinträearchivieren.iPostzustellung = 0
            rs_DOK_Neueinträearchivieren.bZustaendig_kube = False
            rs_DOK_Neueinträearchivieren.iMa_ausgangsarchivierung = 0 'kann unterschiedlich sein, je nach Herkunft
            rs_DOK_Neueinträearchivieren.iMa_eingangsarchivierung = 0 'kann unterschiedlich sein, je nach Herkunft
            rs_DOK_Neueinträearchivieren.sBemerkung = ""
            rs_DOK_Neueinträearchivieren.sColddokumentid = ""
            rs_DOK_Neueinträearchivieren.iDokdurchkubeweitergegeben = 0
            rs_DOK_Neueinträearchivieren.sBedRDokumentid = ""
            ' Retention, processing and reminder values, together with the default description,
            ' are copied from the document type that was loaded above.
            rs_DOK_Neueinträearchivieren.iDokumenttypnr = rs_dok.iDokumenttypnr.Value
            rs_DOK_Neueinträearchivieren.bZu_retournieren = rs_dok.bZu_retournieren.Value
            rs_DOK_Neueinträearchivieren.iAufbewahrung_elektronisch = rs_dok.iAufbewahrungsfrist_elektronisch.Value
            rs_DOK_Neueinträearchivieren.iAufbewahrung_phaysisch = rs_dok.iAufbewahrungsfrist_physisch.Value
            rs_DOK_Neueinträearchivieren.iBearbeitung_nach_abschluss = rs_dok.iTage_mutation.Value
            rs_DOK_Neueinträearchivieren.iBearbeitungszeit_in_minuten = rs_dok.iDbearbeitungszeit.Value
            rs_DOK_Neueinträearchivieren.iMonierung_in_tagen = rs_dok.iAnzahl_tage.Value
            rs_DOK_Neueinträearchivieren.sBezeichnung = rs_dok.sBezeichnung.Value

            ' The QR flag is recomputed with the same rule as before the type lookup.
            AllowOverwriteByQRCode = False
            Try

                AllowOverwriteByQRCode = IndexData.Rows(0)("qrcode") <> ""

            Catch ex As Exception
                AllowOverwriteByQRCode = False
            End Try

            ' Mirrors the type selection above. With the override set, the type number comes from
            ' AvqSST and the description from the type. Without it, the type comes from the lookup
            ' and the description from AvqSST.edkDokBezeichnung.
            If Herkunftsapplikation.Rows(0)(1) = "SP" Or Canon_Herkunft(Herkunftsapplikation.Rows(0)(1)) And AllowOverwriteByQRCode Then
                If AvqSST.edkDokTypOvr = False Then
                    rs_DOK_Neueinträearchivieren.sBezeichnung = AvqSST.edkDokBezeichnung
                End If
            End If

            If Herkunftsapplikation.Rows(0)(1) = "BILAOUT" Then
                rs_DOK_Neueinträearchivieren.sBezeichnung = CStr(IndexData.Rows(datarow)("Bezeichnung"))
            End If

            If Herkunftsapplikation.Rows(0)(1) = "VITRUV" Or Herkunftsapplikation.Rows(0)(1) = "DIMENSIONS" Then
                Dim Ergaenzung As String
                Ergaenzung = ""
                If Herkunftsapplikation.Rows(0)(1) = "VITRUV" Then
                    Ergaenzung = " V"
                End If
                If Herkunftsapplikation.Rows(0)(1) = "DIMENSIONS" Then
                    Ergaenzung = " WD"
                End If
                Dim TempBez As String
                ' Example: description "Vertrag", VITRUV, KATASTER "123" and Ort "X" give "Vertrag
                ' V123 X". If the KATASTER column is missing, the Catch builds "Vertrag VX"
                ' instead.
                Try
                    TempBez = rs_DOK_Neueinträearchivieren.sBezeichnung.Value + Ergaenzung + IndexData.Rows(datarow)("KATASTER").ToString + " " + IndexData.Rows(datarow)("Ort").ToString
                Catch
                    TempBez = rs_DOK_Neueinträearchivieren.sBezeichnung.Value + Ergaenzung + IndexData.Rows(datarow)("Ort").ToString
                End Try
                rs_DOK_Neueinträearchivieren.sBezeichnung = TempBez
            End If

            If Herkunftsapplikation.Rows(0)(1) = "IRIS_FORMS_LSV" Then
                Dim TempBez As String
                TempBez = ""
                ' Scans the columns from index 10 onward, and the last value starting with
                ' "LSV-ID" wins. Example: "LSV-ID:12345" has length 12, so Right keeps 12 - 7 = 5
                ' characters, "12345". Values of 7 characters or fewer are kept whole.
                For i As Integer = 10 To IndexData.Columns.Count - 1

                    If Left(IndexData.Rows(datarow)(IndexData.Columns(i).ColumnName), 6) = "LSV-ID" Then
                        TempBez = IndexData.Rows(datarow)(IndexData.Columns(i).ColumnName)
                        If Len(TempBez) > 7 Then
                            TempBez = Right(TempBez, Len(TempBez) - 7)
                        End If
                    End If

                Next
                rs_DOK_Neueinträearchivieren.sBezeichnung = rs_DOK_Neueinträearchivieren.sBezeichnung.Value + " " + TempBez
            End If

            If Herkunftsapplikation.Rows(0)(1) = "EDKB09" Then
                If Herkunftsapplikation.Rows(0)(1) = "EDKB09" Then
                    rs_DOK_Neueinträearchivieren.sBezeichnung = CStr(IndexData.Rows(datarow)("Bezeichnung"))
                End If
                ' EDKB09 compares BLKunde with the number 1, while EDKB14 below compares it with
                ' the string "1". Either way, Bl_scan and Bldossier are set together to the same
                ' value.
                If IndexData.Rows(datarow)("BLKunde") = 1 Then
                    rs_DOK_Neueinträearchivieren.bBl_scan = 1
                    rs_DOK_Neueinträearchivieren.bBldossier = 1
                Else
                    rs_DOK_Neueinträearchivieren.bBl_scan = 0
                    rs_DOK_Neueinträearchivieren.bBldossier = 0
                End If
            End If

            If Herkunftsapplikation.Rows(0)(1) = "EDKB14" Then
                If IndexData.Rows(datarow)("BLKunde") = "1" Then
                    rs_DOK_Neueinträearchivieren.bBl_scan = 1
                    rs_DOK_Neueinträearchivieren.bBldossier = 1
                Else
                    rs_DOK_Neueinträearchivieren.bBl_scan = 0
                    rs_DOK_Neueinträearchivieren.bBldossier = 0
                End If
            End If

            ' CInt throws if column 1 does not hold a number, which aborts the import before the
            ' insert.
            rs_DOK_Neueinträearchivieren.iNrpar00 = CInt(IndexData.Rows(datarow)(1))

            ' An empty column 16 means the current time is used. Otherwise CDate parses the text,
            ' and an unparsable value throws.
            If IndexData.Rows(datarow)(16) = "" Then
                rs_DOK_Neueinträearchivieren.daArchivierungsdatum = Microsoft.VisualBasic.Now
            Else
                rs_DOK_Neueinträearchivieren.daArchivierungsdatum = CDate(IndexData.Rows(datarow)(16))
            End If

            rs_DOK_Neueinträearchivieren.iErsteller = Mitarbeiternr

            rs_DOK_Neueinträearchivieren.iMutierer = rs_DOK_Neueinträearchivieren.iErsteller

            rs_DOK_Neueinträearchivieren.iMitarbeiternr = rs_DOK_Neueinträearchivieren.iErsteller

            rs_DOK_Neueinträearchivieren.daMutiertam = Microsoft.VisualBasic.Now

            If IndexData.Rows(datarow)(16) = "" Then
                rs_DOK_Neueinträearchivieren.daErstelltam = Microsoft.VisualBasic.Now
            Else
                Try

                    rs_DOK_Neueinträearchivieren.daErstelltam = CDate(IndexData.Rows(datarow)(16))
                Catch
                    rs_DOK_Neueinträearchivieren.daErstelltam = Microsoft.VisualBasic.Now
                End Try

            End If
            rs_DOK_Neueinträearchivieren.iMutierertieam = 0 'kann je nach herkunft andere Werte zuweisen
            rs_DOK_Neueinträearchivieren.iErstellerteam = 0 'kann je nach herkunft andere Werte zuweisen
            ' The creation date always equals the archive date chosen above.
            rs_DOK_Neueinträearchivieren.daErstellungsdatum = rs_DOK_Neueinträearchivieren.daArchivierungsdatum.Value
            ' Example: Dokumentid "K1" with column 13 "pdf" gives the name "Imp_K1.pdf".
            rs_DOK_Neueinträearchivieren.sDokumentname = CStr("Imp_" + rs_DOK_Neueinträearchivieren.sDokumentid.Value + "." + IndexData.Rows(datarow)(13))
            rs_DOK_Neueinträearchivieren.iAnzeigeStatus = 0
            ' This open, insert and close sequence has no Try, so any failure reaches the caller.
            ' The Insert has to happen before the folder and schema Update below.
            conn_edoka.OpenConnection()
            rs_DOK_Neueinträearchivieren.Insert()
            conn_edoka.CloseConnection(True)
            Dim ColdDaten As DataTable

            ' Folder and schema are read from row 0 of the Cold_Werte result. Any failure, such as
            ' an empty result, silently skips this Update, and Finally still closes the
            ' connection.
            Try
                ColdDaten = Cold_Werte(rs_DOK_Neueinträearchivieren.iDokumenttypnr.Value)
                rs_DOK_Neueinträearchivieren.sColdfolder = CStr(ColdDaten.Rows(0)(0))
                rs_DOK_Neueinträearchivieren.sColdschema = CStr(ColdDaten.Rows(0)(1))
                conn_edoka.OpenConnection()
                rs_DOK_Neueinträearchivieren.Update()

            Catch

            Finally
                conn_edoka.CloseConnection(True)
            End Try

            Update_FANummer(datarow)
            ' The record is reloaded from the database so that the flag checks below use the
            ' stored values.
            rs_DOK_Neueinträearchivieren.SelectOne()

            If bckstatussequenz = False Then
                COLD_Index_Sichern(1, Dokumentid)
            End If

            ' Index set 2 is saved only for documents to be returned. Column 19 is then written as
            ' value 3 in set 2 and, just below, in set 1.
            If rs_DOK_Neueinträearchivieren.bZu_retournieren.Value = True Then
                COLD_Index_Sichern(2, Dokumentid)
                If IndexData.Rows(datarow)(19) <> "" Then
                    Update_DokumentColdIndexwert(Dokumentid, 2, 3, IndexData.Rows(datarow)(19))
                End If

            End If

            If IndexData.Rows(datarow)(19) <> "" Then
                Update_DokumentColdIndexwert(Dokumentid, 1, 3, IndexData.Rows(datarow)(19))
            End If

            ' The third argument is 1 only for EDKB09 or EDKB14 rows whose blkunde equals 1, and 0
            ' in all other cases. The returned status number is saved by the final Update.
            If Herkunftsapplikation.Rows(0)(1) = "EDKB09" Or Herkunftsapplikation.Rows(0)(1) = "EDKB14" Then
                If IndexData.Rows(datarow)("blkunde") = 1 Then
                    rs_DOK_Neueinträearchivieren.iStatusnr = Dokumentstatus_erstellen_und_Status_Setzen(datarow, True, 1)
                Else
                    rs_DOK_Neueinträearchivieren.iStatusnr = Dokumentstatus_erstellen_und_Status_Setzen(datarow, True, 0)
                End If
            Else
                rs_DOK_Neueinträearchivieren.iStatusnr = Dokumentstatus_erstellen_und_Status_Setzen(datarow, True, 0)
            End If

            ' If the row is not ready for input archiving, the file is stored under Dokumentid.
            ' Otherwise it is stored under ImportPraefix plus the last 16 characters of Dokumentid,
            ' and the ready flag is cleared. A failure to store returns False.
            If Status_Bereit_Zur_Eingangsarchivierung = False Then
                If Dokument_in_DB_Sichern(Dokumentid, datarow, False) = False Then
                    Return False
                End If
            Else
                If Canon_Herkunft(Herkunftsapplikation.Rows(0)(1)) = True Then
                    ' The Canon and non-Canon branches differ only in whether the current
                    ' CurrentTS value is appended to the stored name. Example: prefix EDKIMP and
                    ' Dokumentid "OFFEDKABCDEFGHIJKLMNOP" give "EDKIMPABCDEFGHIJKLMNOP".
                    If Dokument_in_DB_Sichern(ImportPraefix + Microsoft.VisualBasic.Right(Dokumentid, 16) + CurrentTS, datarow, True) = False Then Return False
                    rs_DOK_Neueinträearchivieren.bBereit_zur_archivierung = False
                    insert_fa_bcimport(Dokumentid, datarow, IndexData.Rows(datarow)(13))
                Else
                    If Dokument_in_DB_Sichern(ImportPraefix + Microsoft.VisualBasic.Right(Dokumentid, 16), datarow, True) = False Then Return False
                    rs_DOK_Neueinträearchivieren.bBereit_zur_archivierung = False
                    insert_fa_bcimport(Dokumentid, datarow, IndexData.Rows(datarow)(13))
                End If
            End If

            ' The final Update stores the status number and, for rows ready for input archiving,
            ' the cleared ready flag.
            conn_edoka.OpenConnection()
            rs_DOK_Neueinträearchivieren.Update()
            conn_edoka.CloseConnection(True)
            Return True

        Else
            'Dokumenttyp nicht vorhanden

        End If


    End Function

End Class
