' Decides, for one row of the IndexData table, which partner an imported document belongs to and
' whether it may be imported, writing the resolved partner number back into column 1 of that row.
' Check_Partnerzuordnung tries the sources in a fixed order: a partner number in column 1, then a
' VV number in column 2 (or in column 28 for PMS), then a barcode in column 3, and finally a cost
' centre in column 4. The first path that reaches a verdict jumps to the common exit. The other
' functions each wrap one EDOKA stored procedure, opening conn_edoka before the call and closing
' it in Finally, and they serve the barcode and VV paths. Results reach the rest of the class
' through shared state: Fehler and Journal record each refusal, while BarcodeImport, NoIndexdata
' and BLScan tell later import steps how the row was matched.
Partial Public Class clsCheckandImport

    ''' <summary>
    ''' Returns True when the row may be imported with a known partner, and False otherwise. A path
    ''' that never assigns the result returns the Boolean default False, so a row whose columns 1 to
    ''' 4 are all empty yields False without any journal entry. Each refusal sets Fehler (3 for the
    ''' partner, 4 for the VV number, 5/6/60/61 for the barcode, 6 for the cost centre), writes one
    ''' journal line and jumps to ende_checkpartner.
    ''' </summary>
    Private Function Check_Partnerzuordnung(ByVal datarow As Integer) As Boolean
        '/* Bei Vitruv ist ein Punkt zw. JIT-Kz. u. Partnernr */
        If (Herkunftsapplikation.Rows(0).Item(1) = "VITRUV") Or (Herkunftsapplikation.Rows(0).Item(1) = "DIMENSIONS") Then
            Dim pstringelement As String
            pstringelement = IndexData.Rows(datarow).Item(1).ToString
            ' The cleaned value is written back so that later reads and the SqlInt32 conversion
            ' see only digits. For example, "12.345678" becomes "12345678".
            If pstringelement.IndexOf(".") > -1 Then
                pstringelement = pstringelement.Replace(".", "")
                IndexData.Rows(datarow).Item(1) = pstringelement
            End If
        End If
        Try
            ' The direct partner check runs only when column 1 holds something other than the
            ' special number 91001634 and column 3 has no barcode. If any of these late-bound
            ' comparisons throws, the outer Catch retries with a numeric comparison instead.
            If (IndexData.Rows(datarow).Item(1) <> "") And _
              (IndexData.Rows(datarow).Item(1) <> "91001634") And _
              (IndexData.Rows(datarow).Item(3) = "") Then
                Dim clsPartner_ As New edokadb.clsPartner
                'Die Partnernummer überprüfen
                Try
                    With clsPartner_
                        .cpMainConnectionProvider = conn_edoka
                        Try
                            ' The conversion fails for non-numeric text or for values outside the
                            ' Int32 range. That case is logged as a missing partner (Fehler 3),
                            ' not as a failed check.
                            .iNRPAR00 = New SqlTypes.SqlInt32(IndexData.Rows(datarow).Item(1))
                        Catch objexcept As Exception
                            Fehler = 3
                            Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(1), "", "", Fehler, "Partnerzuordnung Partner: " + IndexData.Rows(datarow).Item(1) + " in EDOKA nicht vorhanden.", "", "")
                            Check_Partnerzuordnung = False
                            GoTo ende_checkpartner
                        End Try
                        ' SelectOne looks the partner up by iNRPAR00 and overwrites the shared
                        ' TmpTable. An empty result means EDOKA does not know the number, while a
                        ' hit accepts the row and leaves column 1 unchanged.
                        TmpTable = .SelectOne
                        If TmpTable.Rows.Count = 0 Then
                            Fehler = 3
                            Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(1), "", "", Fehler, "Partnerzuordnung Partner: " + IndexData.Rows(datarow).Item(1) + " in EDOKA nicht vorhanden.", "", "")
                            Check_Partnerzuordnung = False
                            GoTo ende_checkpartner
                        End If
                        Check_Partnerzuordnung = True
                        GoTo ende_checkpartner
                    End With
                Catch ex As Exception
                    ' Any other failure during the lookup is logged with the exception text. The
                    ' result is left unassigned, so the function returns False.
                    Fehler = 3
                    Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(1), "", "", Fehler, "Partnerzuordnung Partner: " + IndexData.Rows(datarow).Item(1) + " konnte nicht geprüft werden. " + ex.Message, "", "")
                    GoTo ende_checkpartner
                Finally
                    ' Finally disposes the partner object on every exit, including the GoTo jumps
                    ' out of the Try.
                    clsPartner_.Dispose()
                End Try
            End If
        Catch
            ' This fallback runs when the string comparisons above throw, and it compares column 1
            ' with 0 instead of with an empty string. The lookup mirrors the one above, except
            ' that a conversion error is not logged separately.
            If (IndexData.Rows(datarow).Item(1) <> 0) And _
               (IndexData.Rows(datarow).Item(3) = "") Then
                Dim clsPartner_ As New edokadb.clsPartner
                'Die Partnernummer überprüfen
                Try
                    With clsPartner_
                        .cpMainConnectionProvider = conn_edoka
                        .iNRPAR00 = New SqlTypes.SqlInt32(IndexData.Rows(datarow).Item(1))
                        TmpTable = .SelectOne
                        If TmpTable.Rows.Count = 0 Then
                            Fehler = 3
                            Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(1), "", "", Fehler, "Partnerzuordnung Partner: " + IndexData.Rows(datarow).Item(1) + " in EDOKA nicht vorhanden.", "", "")
                            Check_Partnerzuordnung = False
                            GoTo ende_checkpartner
                        End If
                        Check_Partnerzuordnung = True
                        GoTo ende_checkpartner
                    End With
                Catch
                Finally
                    ' The empty Catch above swallows lookup errors. After disposal, control then
                    ' falls through to the VV, barcode and cost-centre checks with the result
                    ' still unassigned.
                    clsPartner_.Dispose()
                End Try
            End If

        End Try
        '      '/* Neue Indexfelder auf nicht leer überprüfen */
        If (IndexData.Rows(datarow).Item(2) <> "") Or (IndexData.Rows(datarow).Item(1) = "91001634") Then
            Dim clsVV_ As New edokadb.clsVV
            '      'Die VV-Nr überprüfen
            '      'Erst einmal Zahlen aus dem String rausklauben.
            Dim tmpVVNR As String = ""
            Dim tmpvNr_PMS() As String
            Dim tmpNrpar00 As Integer
            ' The VV path is reached when column 2 holds a VV number or column 1 holds 91001634,
            ' provided no earlier check has already returned.
            If Herkunftsapplikation.Rows(0).Item(1) = "PMS" Then
                tmpVVNR = ""
                tmpvNr_PMS = CStr(IndexData.Rows(datarow).Item(28)).Split(";"c)
                ' For PMS, column 28 must split at ';' into exactly two parts, and the second part
                ' without dots is used. For example, "x;12.345" gives "12345", while "a;b;c"
                ' leaves the VV number empty.
                If tmpvNr_PMS.Length = 2 Then
                    tmpVVNR = tmpvNr_PMS(1)
                    tmpVVNR = Replace(tmpVVNR, ".", "")
                End If

            Else
                Dim i As Integer
                ' Other sources keep only the digits of column 2, in their original order. For
                ' example, "VV 12-345" gives "12345"; an empty value runs no iterations.
                For i = 1 To Len(IndexData.Rows(datarow).Item(2))
                    If Mid(IndexData.Rows(datarow).Item(2), i, 1) = "0" Or
                       Mid(IndexData.Rows(datarow).Item(2), i, 1) = "1" Or
                       Mid(IndexData.Rows(datarow).Item(2), i, 1) = "2" Or
                       Mid(IndexData.Rows(datarow).Item(2), i, 1) = "3" Or
                       Mid(IndexData.Rows(datarow).Item(2), i, 1) = "4" Or
                       Mid(IndexData.Rows(datarow).Item(2), i, 1) = "5" Or
                       Mid(IndexData.Rows(datarow).Item(2), i, 1) = "6" Or
                       Mid(IndexData.Rows(datarow).Item(2), i, 1) = "7" Or
                       Mid(IndexData.Rows(datarow).Item(2), i, 1) = "8" Or
                       Mid(IndexData.Rows(datarow).Item(2), i, 1) = "9" Then
                        tmpVVNR = tmpVVNR & Mid(IndexData.Rows(datarow).Item(2), i, 1)
                    End If
                Next i
            End If

ernoch0:    'Auf 12 Stellen mit 0 auffüllen
            ' Zeros are prepended one at a time until the text is 12 characters long, so "12345"
            ' becomes "000000012345". Longer values stay unchanged, and an empty value becomes
            ' twelve zeros, which still passes IsNumeric and is looked up.
            If Len(tmpVVNR) < 12 Then
                tmpVVNR = "0" & tmpVVNR
                GoTo ernoch0
            End If

            Try
                '        'Wenn numerisch, VV-Nummer prüfen.
                If IsNumeric(tmpVVNR) Then
                    '          '          'Partnernummer abrufen
                    tmpNrpar00 = Get_VVPartner(tmpVVNR)
                End If
                ' tmpNrpar00 stays 0 when the VV number is not numeric, or when Get_VVPartner
                ' finds nothing or fails. A value of 0 counts as no VV relation.
                If tmpNrpar00 = 0 And IndexData.Rows(datarow).Item(1) <> "91001634" Then
                    Fehler = 4
                    Journal.Insert_Journal(datarow, "", "", "", Fehler, "Partnerzuordnung über VV-NR: " + IndexData.Rows(datarow).Item(2) + " Keine VV-Beziehung in EDOKA vorhanden.", "", "")
                    Check_Partnerzuordnung = False
                    GoTo ende_checkpartner
                End If
                ' Only rows carrying 91001634 accept a missing VV relation; they return True with
                ' column 1 left as it is.
                If tmpNrpar00 = 0 And IndexData.Rows(datarow).Item(1) = "91001634" Then
                    Check_Partnerzuordnung = True
                    GoTo ende_checkpartner
                End If
                'Jetzt nur gefundene Partnernummer zuweisen
                IndexData.Rows(datarow).Item(1) = (tmpNrpar00)
                ' Column 1 now holds the partner found through the VV number, replacing any
                ' earlier value, including 91001634.
                Check_Partnerzuordnung = True
                GoTo ende_checkpartner
            Catch ex As Exception
                ' The error is logged as Fehler 4 and the result stays unassigned, so the caller
                ' gets False.
                Fehler = 4
                Journal.Insert_Journal(datarow, "", "", "", Fehler, "Partnerzuordnung über VV-NR: " + IndexData.Rows(datarow).Item(2) + " konnte nicht geprüft werden. " + ex.Message, "", "")
                GoTo ende_checkpartner
            Finally
                clsVV_.Dispose()
            End Try
        End If

        '/* Falls Runterfall auf Tatsächlichen Import entscheiden */
        BarcodeImport = False
        ' BarcodeImport is reset for every row and set as soon as column 3 has a barcode, even if
        ' the barcode check below then fails.
        If IndexData.Rows(datarow).Item(3) <> "" Then
            BarcodeImport = True
        End If

        Dim Dokumentid As String = ""
        If IndexData.Rows(datarow).Item(3) <> "" Then
            ' A 16-character barcode becomes a document id directly, by prefixing "OFFEDK" to the
            ' trimmed barcode. Other lengths go through get_bcdokumentid. Its Integer parameter
            ' makes a non-numeric barcode throw at the call; the empty Catch swallows that, and
            ' Dokumentid stays empty for the lookup below.
            If Len(IndexData.Rows(datarow).Item(3)) = 16 Then
                Dokumentid = "OFFEDK" & Trim(IndexData.Rows(datarow).Item(3))
            Else
                Try
                    Dokumentid = get_bcdokumentid(IndexData.Rows(datarow).Item(3))
                Catch
                End Try

            End If

            '/* Patch 3.8 cr NKI-190 */
            Dim clsDokument_ As New edokadb.clsDokument '22.04.2009
            Try
                'Erstmal überprüfen ob es die Dokumentid in EDOKA gibt
                With clsDokument_
                    .cpMainConnectionProvider = conn_edoka
                    .sDokumentid = New SqlTypes.SqlString(Dokumentid)
                    TmpTable = .SelectOne
                    ' If no document record exists under this id, the row is refused with Fehler
                    ' 5.
                    If TmpTable.Rows.Count = 0 Then
                        Fehler = 5
                        Journal.Insert_Journal(datarow, "", "", "", Fehler, "Partnerzuordung über BarcodeID: " + IndexData.Rows(datarow).Item(3) + " Dokument in EDOKA nicht vorhanden.", "", "")
                        Check_Partnerzuordnung = False
                        GoTo ende_checkpartner
                    Else
                        'Dokumentwerte überprüfen und wenn möglich Coldindex-Indexdaten neu schreiben.
                        'Herkunftsapplikation:  lies Dokumentwerte
                        If Not Check_Dokumentwert(IndexData.Rows(datarow).Item(3), datarow, Dokumentid) Then
                            'Erstmal versuchen, aus Coldindex runterzuschreiben.
                            Try
                                ' When the document's values do not pass, korr_coldindex is run
                                ' once and Check_Dokumentwert is repeated. A failed correction
                                ' gives Fehler 6, a failed second check gives Fehler 60, and an
                                ' exception anywhere in this sequence gives Fehler 61.
                                If Not korr_coldindex(Dokumentid) Then
                                    'Kann doch nicht geändert werden. Also Fehler, aus der Nummer geht nicht herauszufinden
                                    Fehler = 6
                                    Journal.Insert_Journal(datarow, "", "", "", Fehler, "Dokument kann nicht importiert werden - keine Dokumentwerte: " + IndexData.Rows(datarow).Item(3) + ".", "", "")
                                    Check_Partnerzuordnung = False
                                    GoTo ende_checkpartner
                                Else
                                    ' This success note is journaled with Fehler unchanged, so it
                                    ' carries whatever value Fehler already held.
                                    Journal.Insert_Journal(datarow, "", "", "", Fehler, "Dokumentwerte wurden hinzugefügt: " + IndexData.Rows(datarow).Item(3) + ".", "", "")
                                    'nochmal versuchen:
                                    If Not Check_Dokumentwert(IndexData.Rows(datarow).Item(3), datarow, Dokumentid) Then
                                        Fehler = 60
                                        Journal.Insert_Journal(datarow, "", "", "", Fehler, "Dokument kann nicht importiert werden - keine Dokumentwerte: " + IndexData.Rows(datarow).Item(3) + ".", "", "")
                                        Check_Partnerzuordnung = False
                                        GoTo ende_checkpartner
                                    End If
                                End If
                            Catch ex As Exception
                                Fehler = 61
                                Journal.Insert_Journal(datarow, "", "", "", Fehler, "Fehler bei Prüfung der Dokumentwerte: " + IndexData.Rows(datarow).Item(3) + ".", "", "")
                                Check_Partnerzuordnung = False
                                GoTo ende_checkpartner
                            End Try
                        End If

                        ' On success, column 1 takes the partner number held by the document
                        ' object, so a valid barcode overrides any number given in the row.
                        IndexData.Rows(datarow).Item(1) = .iNrpar00.Value
                        BarcodeImport = True
                        Check_Partnerzuordnung = True
                        GoTo ende_checkpartner

                    End If
                End With
            Catch ex As Exception
                ' A failing lookup is logged as Fehler 5 but does not jump to the exit. Control
                ' continues to the cost-centre check with the result unassigned.
                Fehler = 5
                Journal.Insert_Journal(datarow, "", "", "", Fehler, "Partnerzuordung über BarcodeID: " + IndexData.Rows(datarow).Item(3) + " konnte nicht geprüft werden. " + ex.Message, "", "")
            Finally
                clsDokument_.Dispose()
            End Try
        End If

        '/* Patch 3.8 cr NKI-195 Implementierung Kostenstelle */
        If IndexData.Rows(datarow).Item(4) <> "" Then
            ' Any value in column 4 that reaches this point is refused with Fehler 6 and False;
            ' the journal text states that assignment by cost centre is not available.
            Fehler = 6
            Journal.Insert_Journal(datarow, "", "", "", Fehler, "Partnerzuordnung über KST ist noch nicht implementiert.", "", "")
            Check_Partnerzuordnung = False
            GoTo ende_checkpartner
        End If
ende_checkpartner:
        ' This is the single exit for every GoTo. It returns the value assigned to the function
        ' name, or False if no path assigned one.
        Return Check_Partnerzuordnung
    End Function

    Private Function Check_Dokumentwert(ByVal barcodenr As String, ByVal datarow As Integer, ByVal DOKUMENTID As String) As Boolean

        NoIndexdata = False
        Dim cmdDokumentwert As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim tblCheckDokumentwert As DataTable = New DataTable
        Dim daDokumentwert As New SqlClient.SqlDataAdapter(cmdDokumentwert)
        Dim drCheckDokumentwert As DataRow

        With cmdDokumentwert
            .CommandText = "dbo.sp_edoka_import_get_coldindexwert"
            .CommandType = CommandType.StoredProcedure
            .Connection = conn_edoka.scoDBConnection

            ' @Dokumentid takes the 22-character id built by the caller. @indextyp and
            ' @coldindexfeld are passed as fixed values, and @wert returns up to 255 characters.
            .Parameters.Add(New SqlClient.SqlParameter("@Dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, DOKUMENTID))
            .Parameters.Add(New SqlClient.SqlParameter("@indextyp", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, 2))
            .Parameters.Add(New SqlClient.SqlParameter("@coldindexfeld", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, 10))
            .Parameters.Add(New SqlClient.SqlParameter("@wert", SqlDbType.VarChar, 255, ParameterDirection.Output, _
                                                      True, 10, 0, "", DataRowVersion.[Proposed], 0))
            Try
                conn_edoka.OpenConnection()

                .ExecuteNonQuery()

                ' The output is read as text, so a DBNull result becomes "" and is handled by the
                ' second case.
                Dim sCheckDokumentwert As String = .Parameters("@wert").Value.ToString
                Select Case sCheckDokumentwert
                    ' "-1" sets NoIndexdata and clears BLScan. For sources accepted by
                    ' Canon_Herkunft, the result equals the document's bBl_scan flag; other
                    ' sources are refused with Fehler 204.
                    Case "-1"
                        'Fall No Indexdata
                        'Prüfen ob Import erlaubt ist
                        NoIndexdata = True
                        BLScan = False
                        If Canon_Herkunft(Herkunftsapplikation.Rows(0).Item(1)) = True Then
                            Dim clsDokument_ As New edokadb.clsDokument
                            clsDokument_.cpMainConnectionProvider = conn_edoka
                            clsDokument_.sDokumentid = New SqlTypes.SqlString(DOKUMENTID)
                            clsDokument_.SelectOne()
                            If clsDokument_.bBl_scan = True Then
                                BLScan = True
                                Check_Dokumentwert = True
                                Exit Function
                            Else
                                Check_Dokumentwert = False
                                Exit Function
                            End If
                        Else
                            Fehler = 204
                            Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(11), "", IndexData.Rows(datarow).Item(12), "204", "Barcodeimport:Dokument kann nicht importiert werden, da keine Indexwerte für den Import vorhanden sind.", "OFFEDK" & barcodenr, "")
                            Check_Dokumentwert = False
                            Exit Function
                        End If
                    ' An empty value is accepted for Canon_Herkunft sources. Here BLScan is only
                    ' raised when the flag is set, never cleared, so it keeps its earlier value
                    ' otherwise. For other sources no branch assigns a result, so False is
                    ' returned without a journal entry.
                    Case ""
                        'Fall No Indexdata
                        If Canon_Herkunft(Herkunftsapplikation.Rows(0).Item(1)) = True Then
                            Dim clsDokument_ As New edokadb.clsDokument
                            clsDokument_.cpMainConnectionProvider = conn_edoka
                            clsDokument_.sDokumentid = New SqlTypes.SqlString(DOKUMENTID)
                            clsDokument_.SelectOne()
                            If clsDokument_.bBl_scan = True Then
                                BLScan = True
                            End If

                            Check_Dokumentwert = True
                            Exit Function
                        End If
                    ' Any other value is accepted for Canon_Herkunft sources, with BLScan raised
                    ' from the document flag as above. Every other source is refused with Fehler
                    ' 205.
                    Case Else
                        'Standardfall. Wert vorhenden 
                        'UNZULÄSSIG, DA KEINE INDEXWERTE VORHANDEN
                        'Wert zurückgeben
                        'Prüfen ob import erlaubt ob Datum überschritten usw.
                        If Canon_Herkunft(Herkunftsapplikation.Rows(0).Item(1)) = True Then
                            Dim clsDokument_ As New edokadb.clsDokument
                            clsDokument_.cpMainConnectionProvider = conn_edoka
                            clsDokument_.sDokumentid = New SqlTypes.SqlString(DOKUMENTID)
                            clsDokument_.SelectOne()
                            If clsDokument_.bBl_scan = True Then
                                BLScan = True
                            End If
                            Check_Dokumentwert = True
                            Exit Function
                        Else
                            Fehler = 205
                            Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(11), "", IndexData.Rows(datarow).Item(12), "205", "Barcodeimport:Ein Dokument wurde bereits importiert oder eingescant.", "OFFEDK" & barcodenr, "")
                            Check_Dokumentwert = False
                            Exit Function

                        End If
                End Select
            Catch ex As Exception
                ' An exception is only printed, and the result stays unassigned. The caller
                ' therefore sees False and goes on to try korr_coldindex.
                PrintOut("clsCheckandImport.Check_Dokumentwert()" & ex.Message, EventLogEntryType.Error)
            Finally
                ' Finally also runs after each Exit Function above, so the connection is closed
                ' and the command, adapter and table are disposed on every path.
                conn_edoka.CloseConnection(True)
                .Dispose()
                daDokumentwert.Dispose()
                tblCheckDokumentwert.Dispose()
            End Try
        End With

    End Function

    Private Function get_bcdokumentid(ByVal BCKNr As Integer) As String

        Dim cmdDokumentwert As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim tblCheckDokumentwert As DataTable = New DataTable
        Dim daDokumentwert As New SqlClient.SqlDataAdapter(cmdDokumentwert)
        Dim drCheckDokumentwert As DataRow

        With cmdDokumentwert
            .CommandText = "dbo.SP_Edoka_Import_get_dokid_BCK"
            .CommandType = CommandType.StoredProcedure
            .Connection = conn_edoka.scoDBConnection

            ' The Integer parameter means that the caller's text barcode is converted at the call
            ' site, so a non-numeric barcode throws before this function runs.
            .Parameters.Add(New SqlClient.SqlParameter("@bcknr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, BCKNr))
            .Parameters.Add(New SqlClient.SqlParameter("@dokid", SqlDbType.VarChar, 22, ParameterDirection.Output, _
                                                      True, 10, 0, "", DataRowVersion.[Proposed], 0))
            Try
                conn_edoka.OpenConnection()

                .ExecuteNonQuery()

                get_bcdokumentid = .Parameters("@dokid").Value
            Catch ex As Exception
                PrintOut("clsCheckandImport.get_bcdokumentid()" & ex.Message, EventLogEntryType.Error)
                get_bcdokumentid = ""
            Finally
                conn_edoka.CloseConnection(True)
                .Dispose()
                daDokumentwert.Dispose()
                tblCheckDokumentwert.Dispose()
            End Try
        End With

    End Function

    '/* CR 187 Im Falle, dass Indexdaten in Coldindex, jedoch nicht in Attributs, hier abfangen. */
    Private Function korr_coldindex(ByVal dokumentid As String) As Boolean

        ' Success means only that the stored procedure ran without an exception. Errors are
        ' neither printed nor rethrown; they simply produce False, which the caller logs as Fehler
        ' 6 or 61.
        Dim cmdCorrDokumentwert As SqlClient.SqlCommand = New SqlClient.SqlCommand
        Dim tblCorrCheckDokumentwert As DataTable = New DataTable
        Dim daCorrDokumentwert As New SqlClient.SqlDataAdapter(cmdCorrDokumentwert)

        With cmdCorrDokumentwert
            .CommandText = "dbo.SP_korrektur_insert_coldindex"
            .CommandType = CommandType.StoredProcedure
            .Connection = conn_edoka.scoDBConnection

            .Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumentid))

            Try
                '/* Fügt Coldindex-Indexdaten in Attributs zwischen. */
                conn_edoka.OpenConnection()

                .ExecuteNonQuery()

                korr_coldindex = True
            Catch ex As Exception
                korr_coldindex = False
            Finally
                conn_edoka.CloseConnection(True)
                .Dispose()
                daCorrDokumentwert.Dispose()
                tblCorrCheckDokumentwert.Dispose()
            End Try
        End With

    End Function

    ''' <summary>
    ''' Looks up the partner number for a VV number. The caller passes the 12-digit, zero-padded
    ''' text it built, and the parameter allows 16 characters.
    ''' </summary>
    Private Function Get_VVPartner(ByVal nevvg00 As String) As Integer

        Dim cmdVVPartner As New SqlClient.SqlCommand
        Dim tblCheckVVPartner As DataTable = New DataTable
        Dim daVVPartner As New SqlClient.SqlDataAdapter(cmdVVPartner)

        With cmdVVPartner
            .CommandText = "dbo.SP_Edoka_Import_get_vvPartner"
            .CommandType = CommandType.StoredProcedure
            .Connection = conn_edoka.scoDBConnection

            .Parameters.Add(New SqlClient.SqlParameter("@nevvg00", SqlDbType.VarChar, 16, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, nevvg00))
            .Parameters.Add(New SqlClient.SqlParameter("@nrpar00", SqlDbType.Int, 4, ParameterDirection.Output, _
                                                      True, 10, 0, "", DataRowVersion.[Proposed], 0))
            Try
                conn_edoka.OpenConnection()

                .ExecuteNonQuery()

                'Return VV-Parnter
                Get_VVPartner = .Parameters("@nrpar00").Value
            Catch ex As Exception
                PrintOut("clsCheckandImport.Get_VVParnter()" & ex.Message, EventLogEntryType.Error)
            Finally
                ' The connection is closed and the command objects are disposed whether or not the
                ' lookup succeeded.
                conn_edoka.CloseConnection(True)
                .Dispose()
                daVVPartner.Dispose()
                tblCheckVVPartner.Dispose()
            End Try
        End With

    End Function

End Class
