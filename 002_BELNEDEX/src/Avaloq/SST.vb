Imports System.Collections.Specialized
Imports System.Net
Imports BELNEDEX.edokadb

Namespace Avaloq
    ''' <summary>
    ''' Schnittstelle zu Avaloq für Dokumente der Applikation SP. Prepare bestimmt aus der Indexzeile
    ''' und dem QR-Code (key:value;…, z.B. bp_nr:4711;edk_doknr:123) den Partner, den EDOKA-Dokumenttyp
    ''' und die Zustellwege; SendData übergibt die Dokumentdaten an Avaloq (Adresse Params.AvaloqAdresse).
    ''' </summary>
    Public Class SST

        Public Property hasErrors As Boolean
        Public Property BPNr As String = ""
        Public Property edkDokNr As String
        Public Property edkDokTypOvr As Boolean
        Public Property edkDokBezeichnung As String = ""
        Public Property DeliverToEDK As Boolean
        Public Property DeliverToAVQ As Boolean

        Private m_qrcode As String = ""

        ''' <summary>
        ''' BPNr: bp_nr aus dem QR-Code, sonst partnernr. edkDokNr: edk_doknr aus dem QR-Code, sonst
        ''' doktypnr (EDK_DOKTYP), sonst Nothing. edkDokTypOvr ist True, wenn der QR-Code einen in EDOKA
        ''' vorhandenen Dokumenttyp nennt; edkDokBezeichnung ist die Bezeichnung von edkDokNr aus den
        ''' EDOKA-Dokumenttypen. send_edk leer heisst nach EDOKA liefern, send_avq leer heisst nicht an Avaloq.
        ''' </summary>
        Public Sub Prepare(ByVal partnernr As String, ByVal doktypnr As String, ByVal qrcode As String, ByVal send_edk As String, ByVal send_avq As String)
            hasErrors = False
            BPNr = partnernr
            edkDokNr = Nothing
            edkDokTypOvr = False
            edkDokBezeichnung = ""
            m_qrcode = qrcode
            DeliverToEDK = Zustellen(send_edk, True)
            DeliverToAVQ = Zustellen(send_avq, False)

            Dim qrdoknr As String = ""
            For Each teil As String In qrcode.Split(";"c)
                Dim kv() As String = teil.Split(":"c)
                If kv.Length = 2 Then
                    If kv(0) = "bp_nr" And kv(1) <> "" Then BPNr = kv(1)
                    If kv(0) = "edk_doknr" Then qrdoknr = kv(1)
                End If
            Next

            If qrdoknr <> "" Then
                edkDokNr = qrdoknr
            ElseIf doktypnr <> "" Then
                edkDokNr = doktypnr
            End If

            If Not edkDokNr Is Nothing Then
                Dim doktyp As New clsDokumenttyp
                Try
                    doktyp.cpMainConnectionProvider = conn_edoka
                    doktyp.iDokumenttypnr = CInt(edkDokNr)
                    If doktyp.SelectOne().Rows.Count > 0 Then
                        edkDokBezeichnung = If(doktyp.sBezeichnung.IsNull, "", doktyp.sBezeichnung.Value)
                        edkDokTypOvr = (qrdoknr <> "")
                    Else
                        hasErrors = True
                        PrintOut("Avaloq-SST: Dokumenttyp " & edkDokNr & " ist in EDOKA nicht vorhanden", EventLogEntryType.Warning)
                    End If
                Catch ex As Exception
                    hasErrors = True
                    PrintOut("Avaloq-SST: Dokumenttyp " & edkDokNr & " konnte nicht gelesen werden: " & ex.Message, EventLogEntryType.Warning)
                Finally
                    doktyp.Dispose()
                End Try
            End If

            If DeliverToAVQ And BPNr = "" Then
                hasErrors = True
            End If
        End Sub

        ''' <summary>
        ''' Sendet BP-Nr, Dokumenttyp, Bezeichnung und QR-Code als Formular-POST und journalisiert das Ergebnis.
        ''' </summary>
        Public Function SendData() As Boolean
            Dim wc As New WebClient
            Try
                Dim werte As New NameValueCollection
                werte.Add("bp_nr", BPNr)
                werte.Add("edk_doknr", edkDokNr)
                werte.Add("bezeichnung", edkDokBezeichnung)
                werte.Add("qrcode", m_qrcode)
                Dim antwort() As Byte = wc.UploadValues(Params.AvaloqAdresse, "POST", werte)
                Journal.Insert_Journal("", BPNr, "", "", "", "Applikation: SP - Dokument-Daten an Avaloq gesendet. BP-Nr: " & BPNr & " Antwort: " & Text.Encoding.UTF8.GetString(antwort), "", "")
                Return True
            Catch ex As Exception
                hasErrors = True
                Journal.Insert_Journal("", BPNr, "", "", "-1", "Applikation: SP - Senden an Avaloq fehlgeschlagen: " & ex.Message, "", "")
                Return False
            Finally
                wc.Dispose()
            End Try
        End Function

        Private Function Zustellen(ByVal wert As String, ByVal vorgabe As Boolean) As Boolean
            Select Case UCase(Trim(wert))
                Case ""
                    Return vorgabe
                Case "1", "TRUE", "J", "JA", "Y", "YES"
                    Return True
                Case Else
                    Return False
            End Select
        End Function

    End Class
End Namespace
