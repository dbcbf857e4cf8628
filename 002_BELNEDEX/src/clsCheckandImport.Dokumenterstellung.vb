' Builds EDOKA document records during an import run. It creates a conditional-return document
' from an index row and writes its status history. It also stores COLD archive settings and index
' values, and files FA numbers, barcode-import rows and the document file itself through stored
' procedures. Each helper reads the current import row from IndexData by row number and the source
' application from the first row of Herkunftsapplikation. Several helpers also read or set the
' shared fields Dokumentid and dokumenttypnr, so those fields must hold the right values before
' such a helper runs. Most helpers wrap database failures in a new exception naming the procedure,
' while Get_Praefix and Get_EDOKA_Dokumenttypnr log them through PrintOut instead.
Imports BELNEDEX.edokadb

Partial Class clsCheckandImport

    ''' <summary>
    ''' Creates the conditional-return companion of an imported document. It starts from the source
    ''' document's stored record, swaps in the id from column Dokumentidbdr and the linked return
    ''' document type, and inserts the record. It then sets the status and COLD index values and
    ''' stores the record again. conn_edoka is opened and closed around each Insert and Update
    ''' rather than held open.
    ''' </summary>
    Private Sub Insert_Bedingte_Retournierung(ByVal datarow As Integer)

        Dim Bedingterdtyp As New BELNEDEX.edokadb.clsDokumenttyp

        Dim NDokument As New BELNEDEX.edokadb.clsDokument

        Bedingterdtyp.cpMainConnectionProvider = conn_edoka
        NDokument.cpMainConnectionProvider = conn_edoka

        ' This first lookup loads the row's own document type only to read which type is
        ' configured for its conditional return.
        Bedingterdtyp.iDokumenttypnr = New SqlTypes.SqlInt32(CInt(IndexData.Rows(datarow).Item("Dokumenttypnr")))

        Bedingterdtyp.SelectOne()

        ' The second lookup reloads Bedingterdtyp with that linked type, so from here on its name
        ' and destruction period belong to the return type; a null link makes .Value throw.
        Bedingterdtyp.iDokumenttypnr = New SqlTypes.SqlInt32(Bedingterdtyp.iDoktypbedingteretournierung.Value)

        Bedingterdtyp.SelectOne()

        NDokument.sDokumentid = New SqlTypes.SqlString(CStr(IndexData.Rows(datarow).Item("Dokumentid")))
        ' Loading the source document fills NDokument with its stored values, and every field not
        ' overwritten below is carried into the new record.
        NDokument.SelectOne()

        NDokument.sDokumentid = New SqlTypes.SqlString(CStr(IndexData.Rows(datarow).Item("DokumentidBdr")))

        NDokument.iDokumenttypnr = New SqlTypes.SqlInt32(Bedingterdtyp.iDokumenttypnr.Value)
        NDokument.sDokumentid = New SqlTypes.SqlString(CStr(IndexData.Rows(datarow).Item("Dokumentidbdr")))
        NDokument.iPostzustellung = New SqlTypes.SqlInt32(0)
        NDokument.iUnterschriftlinks = New SqlTypes.SqlInt32(0)
        NDokument.iUnterschriftrechts = New SqlTypes.SqlInt32(0)
        NDokument.sBezeichnung = New SqlTypes.SqlString(Bedingterdtyp.sBezeichnung.Value)
        NDokument.sBemerkung = New SqlTypes.SqlString("")
        NDokument.bGesperrt = New SqlTypes.SqlBoolean(False)
        NDokument.bVertraulich = New SqlTypes.SqlBoolean(False)
        NDokument.sBedRDokumentid = New SqlTypes.SqlString("")
        NDokument.sDokumentname = New SqlTypes.SqlString("")
        ' The days until destruction come from the return type, not from the source document.
        NDokument.iBRVernichtungnachTagen = New SqlTypes.SqlInt32(Bedingterdtyp.iTagebisvernichtungbedingteretournierung.Value)

        NDokument.sBedRDokumentid = New SqlTypes.SqlString(CStr(IndexData.Rows(datarow).Item("Dokumentidbdr")))
        NDokument.bBedRRetourniert = New SqlTypes.SqlBoolean(False)

        ' Me.dokumenttypnr must be set before Generic_Select(114), which passes that field, not an
        ' argument, to sp_archiv_getschema_doc. Row 0 of the result supplies the COLD folder in
        ' column 0 and the schema in column 1, so an empty result throws here.
        Me.dokumenttypnr = NDokument.iDokumenttypnr.Value

        Dim valuetable As DataTable = Generic_Select(114)

        NDokument.sColdfolder = New SqlTypes.SqlString(CStr(valuetable.Rows(0).Item(0)))
        NDokument.sColdschema = New SqlTypes.SqlString(CStr(valuetable.Rows(0).Item(1)))

        NDokument.iAnzeigeStatus = New SqlTypes.SqlInt32(0)

        ' From here Me.Dokumentid holds the new id, which the status and COLD index helpers below
        ' work on.
        Me.Dokumentid = CStr(IndexData.Rows(datarow).Item("Dokumentidbdr"))

        conn_edoka.OpenConnection()

        NDokument.Insert()

        conn_edoka.CloseConnection(True)

        ' After Insert, the record is reselected by its new id so the following Update starts from
        ' what the database holds.
        NDokument.sDokumentid = New SqlTypes.SqlString(Dokumentid)

        NDokument.cpMainConnectionProvider = conn_edoka
        NDokument.SelectOne()


        ' Creates the status rows for the new document and writes their history. The returned
        ' status number, or 0 if no status qualifies, becomes the document's current status.
        NDokument.iStatusnr = New SqlTypes.SqlInt32(Dokumentstatus_erstellen_und_Status_Setzen(Me.Dokumentid, True))

        conn_edoka.OpenConnection()

        NDokument.Update()

        conn_edoka.CloseConnection(True)

        Me.Dokumentid = CStr(IndexData.Rows(datarow).Item("Dokumentidbdr"))

        ' Index type 2 is handed to SP_Dokument_Cold_Index for the new id.
        COLD_Index_Sichern(2, Dokumentid)

        ' Column 19 holds an optional extra COLD index value; an empty string skips it.
        If IndexData.Rows(datarow).Item(19) <> "" Then

            Update_DokumentColdIndexwert(Me.Dokumentid, 1, 3, CStr(IndexData.Rows(datarow).Item(19)))

        End If

        conn_edoka.OpenConnection()

        NDokument.Update()

        conn_edoka.CloseConnection(True)

    End Sub

    ''' <summary>
    ''' Optionally creates the status sequence for a document. It then writes history entries for
    ''' the statuses up to and including the first code 3 (barcode document captured) or code 11
    ''' (ready for inbound archiving), and returns that status row's number. If the sequence has
    ''' neither code, no history is written and 0 is returned.
    ''' </summary>
    Private Function Dokumentstatus_erstellen_und_Status_Setzen(ByVal dokumentid As String, ByVal erstellen As Boolean, Optional ByVal BLKunde As Integer = 0) As Integer

        Dim eingangsarchiv_statusnr As Integer

        Dim dtstatus As DataTable

        Dim i As Integer

        ' History timestamps start five seconds in the past and advance one second per entry, so
        ' each written status gets a distinct, ordered time. For example, three entries get
        ' now-5s, now-4s and now-3s.
        Dim dtanlage As Date = DateAdd(DateInterval.Second, -5, Now)

        Dim Additional_Status_in_History_Criteria As Boolean = False

        If erstellen Then

            Create_Dokumentstatus(dokumentid)

        End If

        ' Get_Dokumentstatus takes no document id, so the shared field is set first.
        Me.Dokumentid = dokumentid

        dtstatus = Get_Dokumentstatus(0)

        For i = 0 To dtstatus.Rows.Count - 1

            ' Column 2 holds the status code; a non-numeric value makes Integer.Parse throw.
            Select Case Integer.Parse(dtstatus.Rows(i).Item(2).ToString)

                Case 3 'Barcodedokument erfasst
                    Additional_Status_in_History_Criteria = True

                Case 11 'Bereit zur Eingangsarchivierung

                    Additional_Status_in_History_Criteria = True
                    ' Code 11 also raises the instance flag
                    ' Status_Bereit_Zur_Eingangsarchivierung, which nothing here resets.
                    Me.Status_Bereit_Zur_Eingangsarchivierung = True

                Case Else

            End Select

        Next

        ' In the second pass, rows are written in table order until the first code 3 or 11,
        ' inclusive. For example, codes 1, 3, 5 write history for the rows with 1 and 3 and return
        ' column 0 of the code-3 row.
        If Additional_Status_in_History_Criteria Then

            For i = 0 To dtstatus.Rows.Count - 1

                insert_history_status(CInt(dtstatus.Rows(i).Item(0)), dokumentid, Globals.Mitarbeiternr, dtanlage)

                dtanlage = DateAdd(DateInterval.Second, 1, dtanlage)

                'Wenn nur Barcodekopie dann break beim eintrag Barcodedokument erfasst ist letzter eintrag
                If dtstatus.Rows(i).Item(2) = 3 Or dtstatus.Rows(i).Item(2) = 11 Then

                    eingangsarchiv_statusnr = dtstatus.Rows(i).Item(0)

                    Exit For

                End If

            Next

        End If

        Return eingangsarchiv_statusnr

    End Function

    Private Function Get_Praefix(ByVal dokumentid As String, ByVal datarow As Integer) As DataTable
        '15.01.09 - Neue Funktion zum Ermitteln des Canonwertes
        Dim sqlcmd As New SqlClient.SqlCommand

        Dim data_praefix As New System.Data.DataTable

        Dim ds As New SqlClient.SqlDataAdapter(sqlcmd)

        sqlcmd.CommandText = "dbo.sp_import_check_canonid"
        sqlcmd.CommandType = CommandType.StoredProcedure
        sqlcmd.Connection = conn_edoka.scoDBConnection

        Dim User As String = ""

        ' Any failure reading the ersteller column, such as a missing column or a DBNull that
        ' cannot convert to String, falls back to an empty user.
        Try
            User = IndexData.Rows(datarow)("ersteller")
        Catch ex As Exception
            User = ""
        End Try

        Dim stapelkennung As String = ""
        Try
            stapelkennung = IndexData.Rows(datarow)("Stapelkennung")
        Catch ex As Exception
            stapelkennung = ""
        End Try

        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, dokumentid))
        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@canonid", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, ""))
        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@scanuser", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, User))
        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@stapelnr", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, stapelkennung))
        ' @wert is the only output parameter; its value is read after ExecuteNonQuery.
        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@wert", Data.SqlDbType.VarChar, 225, ParameterDirection.Output, True, 10, 0, "", Data.DataRowVersion.Proposed, ""))

        Try

            conn_edoka.OpenConnection()

            sqlcmd.ExecuteNonQuery()

            Globals.ImportPraefix = sqlcmd.Parameters("@wert").Value

        Catch ex As Exception

            ' Failures are logged, not rethrown, so Globals.ImportPraefix keeps whatever value it
            ' had before.
            PrintOut("clsCheckandImport.dbo.sp_import_check_canonid: " & ex.Message, EventLogEntryType.Error)

        Finally

            conn_edoka.CloseConnection(True)
            sqlcmd.Dispose()
            ds.Dispose()
            data_praefix.Dispose()

        End Try

    End Function

    Private Function Create_Dokumentstatus(ByVal dokumentid As String) As DataTable

        Dim sqlcmd As New SqlClient.SqlCommand

        Dim data_acl_doc As New System.Data.DataTable

        Dim ds As New SqlClient.SqlDataAdapter(sqlcmd)

        sqlcmd.CommandText = "dbo.sp_dokumentberabeigung_status_erstellen"
        sqlcmd.CommandType = CommandType.StoredProcedure
        sqlcmd.Connection = conn_edoka.scoDBConnection

        Try

            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", Data.SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, dokumentid))

            If Not bckstatussequenz Then
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@bck", Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, 0))
            Else
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@bck", Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, 1))
            End If

            ' Fill opens the connection itself if it is closed, so no explicit OpenConnection is
            ' needed here.
            ds.Fill(data_acl_doc)

            Return data_acl_doc

        Catch ex As Exception

            Throw New Exception("Dokument_Information_Wert::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)

        Finally

            conn_edoka.CloseConnection(True)

            sqlcmd.Dispose()
            ds.Dispose()

        End Try

    End Function



    ''' <summary>
    ''' Runs a stored procedure chosen by typ, and only 114 is defined: sp_archiv_getschema_doc,
    ''' keyed by the shared field dokumenttypnr. Any other typ leaves the command text empty, so
    ''' Fill fails and the wrapped exception is thrown.
    ''' </summary>
    Private Function Generic_Select(ByVal typ As Integer) As DataTable

        Dim sqlcmd As New SqlClient.SqlCommand

        Select Case typ

            Case 114
                sqlcmd.CommandText = "sp_archiv_getschema_doc"

        End Select

        sqlcmd.CommandType = CommandType.StoredProcedure

        Dim data_doktyp As New System.Data.DataTable

        Dim ds As New SqlClient.SqlDataAdapter(sqlcmd)

        sqlcmd.Connection = conn_edoka.scoDBConnection

        Try

            Select Case typ

                Case 114

                    sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumenttypnr", Data.SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, dokumenttypnr))

            End Select

            ds.Fill(data_doktyp)

            Return data_doktyp

        Catch ex As Exception

            Throw New Exception("Dokumenterstellung::Generic_Select::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)

        Finally

            sqlcmd.Dispose()

            ds.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Registers the imported file with sp_edoka_import_insert_fa_bcimport. It passes the file name
    ''' from column 12, the given format, and a canon id that stays empty unless the source
    ''' application qualifies.
    ''' </summary>
    Private Function insert_fa_bcimport(ByVal dokumentid As String, ByVal datarow As Integer, ByVal dateiformat As String) As DataTable

        Dim sqlcmd As New SqlClient.SqlCommand
        sqlcmd.CommandText = "dbo.sp_edoka_import_insert_fa_bcimport"
        sqlcmd.CommandType = CommandType.StoredProcedure

        Dim dtdata As New System.Data.DataTable

        Dim ds As New SqlClient.SqlDataAdapter(sqlcmd)

        Try

            Dim canonid As String = ""

            ' Canon_Herkunft decides, from column 1 of the first Herkunftsapplikation row, whether
            ' a canon id is built.
            If Canon_Herkunft(Herkunftsapplikation.Rows(0).Item(1)) Then

                ' The id is ImportPraefix, then the last 16 characters of dokumentid (the whole id
                ' if shorter), then CurrentTS. For example, a 22-character id contributes its
                ' characters 7 to 22.
                canonid = ImportPraefix & Right(dokumentid, 16) & CurrentTS
            End If

            sqlcmd.Connection = conn_edoka.scoDBConnection
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", Data.SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, dokumentid))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dateiname", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, IndexData.Rows(datarow).Item(12)))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dateiformat", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, dateiformat))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@canonid", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, canonid))
            ds.Fill(dtdata)

            Return dtdata

        Catch ex As Exception

            Throw New Exception("Dokumenterstellung::Generic_Select::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)

        Finally

            sqlcmd.Dispose()
            ds.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Stores FA numbers for the document in the shared Dokumentid field rather than a parameter.
    ''' Number 1 is the source application value, number 2 is the file name from column 12, and
    ''' number 3 is a label and value pair from columns 17 and 18.
    ''' </summary>
    Private Function Update_FANummer(ByVal datarow As Integer) As DataTable

        Dim sqlcmd As New SqlClient.SqlCommand
        sqlcmd.CommandText = "sp_edoka_import_update_fanummer"
        sqlcmd.CommandType = CommandType.StoredProcedure
        Dim dtdata As New System.Data.DataTable
        Dim ds As New SqlClient.SqlDataAdapter(sqlcmd)

        Try

            sqlcmd.Connection = conn_edoka.scoDBConnection
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, Dokumentid))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@fanummer1", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, Herkunftsapplikation.Rows(0).Item(1)))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@fanummer2", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, IndexData.Rows(datarow).Item(12)))

            ' An empty column 18 sends an empty number 3; otherwise columns 17 and 18 are joined,
            ' so 'Kunde' and '123' give 'Kunde: 123'.
            If IndexData.Rows(datarow)(18) = "" Then
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@fanummer3", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, ""))
            Else
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@fanummer3", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, IndexData.Rows(datarow)(17) + ": " + IndexData.Rows(datarow)(18)))
            End If

            ds.Fill(dtdata)

            Return dtdata

        Catch ex As Exception

            Throw New Exception("Dokumenterstellung::Generic_Select::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)

        Finally

            sqlcmd.Dispose()
            ds.Dispose()

        End Try

    End Function
    ''' <summary>
    ''' Same as Update_FANummer for barcode imports, except that FA number 1 is always sent empty.
    ''' </summary>
    Private Function Update_FANummer_Barcodeimport(ByVal datarow As Integer) As DataTable

        Dim sqlcmd As New SqlClient.SqlCommand
        sqlcmd.CommandText = "sp_edoka_import_update_fanummer"
        sqlcmd.CommandType = CommandType.StoredProcedure

        Dim dtdata As New System.Data.DataTable

        Dim ds As New SqlClient.SqlDataAdapter(sqlcmd)

        Try

            sqlcmd.Connection = conn_edoka.scoDBConnection
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, Dokumentid))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@fanummer1", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, ""))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@fanummer2", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, IndexData.Rows(datarow).Item(12)))

            If IndexData.Rows(datarow)(18) = "" Then
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@fanummer3", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, ""))
            Else
                sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@fanummer3", Data.SqlDbType.VarChar, 225, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, IndexData.Rows(datarow)(17) + ": " + IndexData.Rows(datarow)(18)))
            End If

            ds.Fill(dtdata)

            Return dtdata

        Catch ex As Exception

            Throw New Exception("Dokumenterstellung::Generic_Select::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)

        Finally

            sqlcmd.Dispose()
            ds.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' Saves the input file, Inputverzeichnis followed by the file name from column 12 with no
    ''' separator added, under the document id. On failure it sets Fehler to 115 and journals the
    ''' row's columns 1, 13 and 12 before returning False.
    ''' </summary>
    Private Function Dokument_in_DB_Sichern(ByVal dokumentid As String, ByVal datarow As Integer) As Boolean
        If Not DivFnkt.Save_To_DB(dokumentid, Params.Inputverzeichnis + IndexData.Rows(datarow).Item(12), False) Then
            Fehler = 115
            Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(1), IndexData.Rows(datarow).Item(13), IndexData.Rows(datarow).Item(12), 115, "Datei konnte nicht in die EDOKA-Datenbank gespeichert werden.", "", "")
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' This overload is chosen by passing a third argument. It always calls Save_To_DB with True,
    ''' whatever value BarcodeDokument holds, and otherwise matches the two-argument version.
    ''' </summary>
    Private Function Dokument_in_DB_Sichern(ByVal dokumentid As String, ByVal datarow As Integer, ByVal BarcodeDokument As Boolean) As Boolean
        If Not DivFnkt.Save_To_DB(dokumentid, Params.Inputverzeichnis + IndexData.Rows(datarow).Item(12), True) Then
            Fehler = 115
            Journal.Insert_Journal(datarow, IndexData.Rows(datarow).Item(1), IndexData.Rows(datarow).Item(13), IndexData.Rows(datarow).Item(12), 115, "Datei konnte nicht in die EDOKA-Datenbank gespeichert werden.", "", "")
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Maps the source document type in column 11 and the source application id to an EDOKA
    ''' document type number through an output parameter. The application id is column 0 of the
    ''' first Herkunftsapplikation row. Callers get 0 in two cases: when no mapping exists, which
    ''' also sets Fehler to 116 and writes a journal entry, and when the call fails, which is only
    ''' logged.
    ''' </summary>
    Private Function Get_EDOKA_Dokumenttypnr(ByVal datarow As Integer) As Integer

        Dim sqlcmd As New SqlClient.SqlCommand

        Dim data_praefix As New System.Data.DataTable

        Dim ds As New SqlClient.SqlDataAdapter(sqlcmd)

        sqlcmd.CommandText = "dbo.SP_Edoka_Import_Get_EDOKA_Dokumenttyp"
        sqlcmd.CommandType = CommandType.StoredProcedure
        sqlcmd.Connection = conn_edoka.scoDBConnection


        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@fadokumenttyp", Data.SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, IndexData.Rows(datarow).Item(11)))
        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@applid", Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, Herkunftsapplikation.Rows(0).Item(0)))
        sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@edokadokumenttyp", Data.SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", Data.DataRowVersion.Proposed, 0))

        Try

            conn_edoka.OpenConnection()

            sqlcmd.ExecuteNonQuery()

            If sqlcmd.Parameters("@edokadokumenttyp").Value = 0 Then

                'kein Dokumenttyp definiert

                Fehler = 116

                Journal.Insert_Journal(datarow, "", "", "", Fehler, "Dokumenttyp: " + IndexData.Rows(datarow).Item(11) + " ist nicht definiert.", "", "")

                Return 0

            Else

                Return sqlcmd.Parameters("@edokadokumenttyp").Value

            End If

        Catch ex As Exception

            PrintOut("clsCheckandImport.Get_EDOKA_Dokumenttypnr()" & ex.Message, EventLogEntryType.Error)

            Return 0

        Finally

            conn_edoka.CloseConnection(True)
            sqlcmd.Dispose()
            ds.Dispose()
            data_praefix.Dispose()

        End Try

    End Function

    ''' <param name="dokumenttypnr">dokumenttyp</param>
    Private Function Cold_Werte(ByVal dokumenttypnr As Integer) As DataTable

        ' Runs the same schema lookup as Generic_Select(114), but for the type number passed in,
        ' leaving the shared dokumenttypnr untouched. Errors are wrapped and rethrown.
        Dim sqlcmd As New SqlClient.SqlCommand
        sqlcmd.CommandText = "sp_archiv_getschema_doc"
        sqlcmd.CommandType = CommandType.StoredProcedure
        Dim dtdata As New System.Data.DataTable
        Dim ds As New SqlClient.SqlDataAdapter(sqlcmd)

        Try

            sqlcmd.Connection = conn_edoka.scoDBConnection
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumenttypnr", Data.SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, dokumenttypnr))
            ds.Fill(dtdata)

            Return dtdata

        Catch ex As Exception

            Throw New Exception("Dokumenterstellung::Generic_Select::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)

        Finally

            sqlcmd.Dispose()
            ds.Dispose()

        End Try

    End Function

    'Frei verwendbare Funktionen

    Public Function COLD_Index_Sichern(ByVal indextyp As Integer, ByVal dokumentid As String) As DataTable

        ' Calls SP_Dokument_Cold_Index for a document and index type;
        ' Insert_Bedingte_Retournierung passes 2. It depends only on its arguments and conn_edoka,
        ' and errors are wrapped with the procedure name and rethrown.
        Dim sqlcmd As New SqlClient.SqlCommand
        sqlcmd.CommandText = "dbo.SP_Dokument_Cold_Index"
        sqlcmd.CommandType = CommandType.StoredProcedure

        Dim dtdata As New System.Data.DataTable

        Dim ds As New SqlClient.SqlDataAdapter(sqlcmd)

        sqlcmd.Connection = conn_edoka.scoDBConnection

        Try

            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", Data.SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, dokumentid))
            sqlcmd.Parameters.Add(New SqlClient.SqlParameter("@indextyp", Data.SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", Data.DataRowVersion.Proposed, indextyp))
            ds.Fill(dtdata)

            Return dtdata

        Catch ex As Exception

            Throw New Exception("Dokumenterstellung::Generic_Select::" & sqlcmd.CommandText & "::Error occured." & ex.Message, ex)

        Finally

            sqlcmd.Dispose()
            ds.Dispose()

        End Try

    End Function

End Class
