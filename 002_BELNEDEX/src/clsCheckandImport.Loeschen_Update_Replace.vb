' Deletes, lifts, replaces and updates EDOKA documents for one row of the import index table
' IndexData, and queues "Alt" updates for their archive (cold) index entries. Dokument_Loeschen
' chooses between a plain delete, lifting, and delete followed by cold updates, using
' ist_archiviert and get_status. The cold path reads rows with get_coldindex_and_statusnr and
' hands them to insert_coldupdate_status, which calls Insert_ColdUpdate at most once per index
' type. Replace_Dokument stores the new file, resets the document's archive flags and then runs
' Update_Dokumentwerte, which writes the row's columns into document fields, cold index values and
' extra document values. All commands share conn_edoka, and outcomes are journaled against the row
' number.
Imports system.IO
Imports BELNEDEX.edokadb

Partial Public Class clsCheckandImport

    ''' <summary>
    ''' Returns True when the document was deleted or lifted, and False, with Fehler 201 journaled,
    ''' when the status lookup refuses. A document whose ist_archiviert result is 0 is deleted
    ''' outright. Otherwise get_status decides: -3 lifts the document without deleting it, 0
    ''' refuses, -2 deletes with anzeigestatus 0, and any other value deletes with anzeigestatus 1
    ''' and then queues the archive updates. Database errors from the delete are rethrown wrapped,
    ''' so no journal entry is written for them.
    ''' </summary>
    Private Function Dokument_Loeschen(ByVal dokumentid As String, ByVal datarow As Integer) As Boolean
        Dim status As Integer
        status = ist_archiviert(dokumentid)
        If status = 0 Then
            Dim sqlcmdDeleteDokument As New SqlClient.SqlCommand
            sqlcmdDeleteDokument.CommandText = "dbo.SP_Dokument_delete"
            sqlcmdDeleteDokument.CommandType = CommandType.StoredProcedure
            ' The command runs on the shared connection, so the connection is opened right before
            ' execution and closed in Finally even when the procedure fails.
            sqlcmdDeleteDokument.Connection = conn_edoka.scoDBConnection
            conn_edoka.OpenConnection()
            Try
                sqlcmdDeleteDokument.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumentid))
                sqlcmdDeleteDokument.Parameters.Add(New SqlClient.SqlParameter("@mitarbeiter", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Mitarbeiternr))
                sqlcmdDeleteDokument.Parameters.Add(New SqlClient.SqlParameter("@loeschgrund", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, "*** Dokument durch EDKB08 gelöscht."))
                sqlcmdDeleteDokument.Parameters.Add(New SqlClient.SqlParameter("@anzeigestatus", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, 0))
                sqlcmdDeleteDokument.ExecuteNonQuery()
            Catch ex As Exception
                Throw New Exception("Dokument_Information_Wert::" & sqlcmdDeleteDokument.CommandText & "::Error occured." & ex.Message, ex)
            Finally
                sqlcmdDeleteDokument.Dispose()
                conn_edoka.CloseConnection(True)
            End Try
            ' Column 1 of the index row and the file name in column 12 identify the entry; "0" is
            ' the journal's success code.
            Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), "", IndexData.Rows(datarow)(12), "0", "Dokument gelöscht.", dokumentid, "")
            Return True
        Else
            ' get_status also returns 0 when its procedure call fails, so a failed lookup ends in
            ' the 201 refusal below rather than in an exception.
            status = get_status(dokumentid)
            If status = -3 Then
                ' set_aufgehoben records the lifted status and queues the "Alt" cold updates; the
                ' document itself is not deleted on this path.
                set_aufgehoben(dokumentid)
                Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), "", IndexData.Rows(datarow)(12), "0", "Dokument aufgehoben.", dokumentid, "")
            ElseIf status = 0 Then
                Fehler = 201
                Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), "", IndexData.Rows(datarow)(12), 201, "Dokument konnte nicht gelöscht werden.", dokumentid, "")
                Return False
            Else
                Dim sqlcmdDeleteDokument As New SqlClient.SqlCommand
                sqlcmdDeleteDokument.CommandText = "dbo.SP_Dokument_delete"
                sqlcmdDeleteDokument.CommandType = CommandType.StoredProcedure
                sqlcmdDeleteDokument.Connection = conn_edoka.scoDBConnection
                conn_edoka.OpenConnection()
                Try
                    sqlcmdDeleteDokument.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumentid))
                    sqlcmdDeleteDokument.Parameters.Add(New SqlClient.SqlParameter("@mitarbeiter", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Mitarbeiternr))
                    sqlcmdDeleteDokument.Parameters.Add(New SqlClient.SqlParameter("@loeschgrund", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, "*** Dokument durch EDKB08 gelöscht."))
                    ' Worked example: a get_status result of -2 deletes with anzeigestatus 0, the
                    ' same as the non-archived case, while a result of 5 or -1 sends anzeigestatus
                    ' 1.
                    If status = -2 Then
                        sqlcmdDeleteDokument.Parameters.Add(New SqlClient.SqlParameter("@anzeigestatus", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, 0))
                    Else
                        sqlcmdDeleteDokument.Parameters.Add(New SqlClient.SqlParameter("@anzeigestatus", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, 1))
                    End If
                    sqlcmdDeleteDokument.ExecuteNonQuery()
                Catch ex As Exception
                    Throw New Exception("Dokument_Information_Wert::" & sqlcmdDeleteDokument.CommandText & "::Error occured." & ex.Message, ex)
                Finally
                    sqlcmdDeleteDokument.Dispose()
                    conn_edoka.CloseConnection(True)
                End Try
                Dim dt As DataTable
                ' With aufheben and reaktivieren both False, this only reads the index rows
                ' and never writes a status. The rows are then used to queue "Alt" updates for
                ' the archive copies, once the document is deleted.
                dt = get_coldindex_and_statusnr(dokumentid, False, False)
                insert_coldupdate_status(dt, dokumentid, "Alt")
                dt.Dispose()
                Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), "", IndexData.Rows(datarow)(12), "0", "Dokument gelöscht.", dokumentid, "")
            End If
            Return True
        End If
    End Function

    Private Function get_status(ByVal dokumentid As String) As Integer
        Dim findcmd As New SqlClient.SqlCommand
        Dim dt As New DataTable
        Dim da As New SqlClient.SqlDataAdapter(findcmd)
        findcmd.CommandText = "dbo.SP_Edoka_Import_Get_Status"
        findcmd.CommandType = CommandType.StoredProcedure
        findcmd.Connection = conn_edoka.scoDBConnection
        findcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumentid))
        findcmd.Parameters.Add(New SqlClient.SqlParameter("@status", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))
        findcmd.Parameters.Add(New SqlClient.SqlParameter("@aufheben", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))
        Try
            conn_edoka.OpenConnection()
            findcmd.ExecuteNonQuery()
            ' The output value arrives as an Object and is converted implicitly to Integer on
            ' return.
            Return findcmd.Parameters("@aufheben").Value
        Catch ex As Exception
            PrintOut("clsCheckandImport.get_status()" & ex.Message, EventLogEntryType.Error)
            Return 0
        Finally
            conn_edoka.CloseConnection(True)
            findcmd.Dispose()
            da.Dispose()
            dt.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' get_coldindex_and_statusnr runs first with aufheben True, so the new status is recorded in
    ''' history and on the document before the cold updates are queued from the same rows. If the
    ''' procedure returns no matching index rows, nothing is queued.
    ''' </summary>
    Public Sub set_aufgehoben(ByVal dokumentid As String)
        Dim ColdIndexData As DataTable = get_coldindex_and_statusnr(dokumentid, True, False)
        insert_coldupdate_status(ColdIndexData, dokumentid, "Alt")
        ColdIndexData.Dispose()
    End Sub

    ''' <summary>
    ''' Reads the document's cold index rows and its lifting status from
    ''' sp_get_coldindex_and_aufhebungsstatus, and returns the rows for the caller to dispose. When
    ''' the status is non-zero and aufheben or reaktivieren is True, it also writes that status into
    ''' the history and onto the document row, together with the mutation date and user. With both
    ''' flags False it only reads. Errors are rethrown wrapped with the procedure name.
    ''' </summary>
    Public Function get_coldindex_and_statusnr(ByVal dokumentid As String, ByVal aufheben As Boolean, Optional ByVal reaktivieren As Boolean = False) As DataTable
        Dim findcmd As New SqlClient.SqlCommand
        Dim status As Integer
        Dim dt As New DataTable
        Dim da As New SqlClient.SqlDataAdapter(findcmd)
        findcmd.CommandText = "dbo.sp_get_coldindex_and_aufhebungsstatus"
        findcmd.CommandType = CommandType.StoredProcedure
        findcmd.Connection = conn_edoka.scoDBConnection
        Try
            findcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumentid))
            findcmd.Parameters.Add(New SqlClient.SqlParameter("@reaktivieren", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, reaktivieren))
            findcmd.Parameters.Add(New SqlClient.SqlParameter("@aufhebungsstatus", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))
            ' SqlDataAdapter.Fill opens the closed connection itself and closes it afterwards.
            ' Output parameters are populated only once the result set has been read, which is why
            ' the status is read after Fill.
            da.Fill(dt)
            status = findcmd.Parameters("@aufhebungsstatus").Value
            ' And binds tighter than Or, so this means status <> 0 And (aufheben Or reaktivieren).
            ' For example, status 4 with aufheben True writes the status, while status 0 never
            ' writes, whatever the flags.
            If status <> 0 And aufheben Or status <> 0 And reaktivieren Then
                'status in der Historie nachführen.
                insert_history_status(status, dokumentid, Mitarbeiternr, Now)
                Dim Schreiben As New edokadb.clsDokument
                Schreiben.cpMainConnectionProvider = conn_edoka
                Schreiben.sDokumentid = dokumentid
                Schreiben.SelectOne()
                Schreiben.iStatusnr = status
                conn_edoka.OpenConnection()
                Schreiben.daMutiertam = Now
                Schreiben.iMutierer = Mitarbeiternr
                Schreiben.Update()
                conn_edoka.CloseConnection(True)
                Schreiben.Dispose()
            End If
            Return dt
        Catch ex As Exception
            Throw New Exception("Dokument_Information_Wert::" & findcmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            findcmd.Dispose()
            da.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' For index type 1 and then index type 2, finds the first row of that type whose
    ''' cold_indexfeldnr is 10 and whose wert is not empty. For that row it queues one cold update
    ''' that sets field 7 to "Alt", using the wert as the cold document id. For example, rows (1, 3,
    ''' "X"), (1, 10, "4711"), (2, 10, ""), (2, 10, "99") give Insert_ColdUpdate(dokumentid, "4711",
    ''' 1, 7, "Alt") and Insert_ColdUpdate(dokumentid, "99", 2, 7, "Alt"). A type without such a
    ''' row, or an empty table, queues nothing for that type.
    ''' </summary>
    Public Sub insert_coldupdate_status(ByVal dt As DataTable, ByVal dokumentid As String, ByVal neuerstatus As String)
        Dim x As Integer
        Dim index_ueberprueft As Integer
        Dim index_istnummer As String
        index_ueberprueft = 1
        index_istnummer = ""
        For x = 0 To dt.Rows.Count - 1
            If dt.Rows(x)("indextyp") = index_ueberprueft Then
                If dt.Rows(x)("cold_indexfeldnr") = 10 And dt.Rows(x)("wert") <> "" Then
                    index_istnummer = dt.Rows(x)("wert")
                End If
                If index_istnummer <> "" Then
                    Insert_ColdUpdate(dokumentid, index_istnummer, index_ueberprueft, 7, "Alt")
                    ' Exit For limits each index type to one update, even when several rows carry
                    ' field 10.
                    Exit For
                End If
            End If
        Next
        ' The found value is reset so that a type-1 match cannot carry over into the type-2
        ' search.
        index_ueberprueft = 2
        index_istnummer = ""
        For x = 0 To dt.Rows.Count - 1
            If dt.Rows(x)("indextyp") = index_ueberprueft Then
                If dt.Rows(x)("cold_indexfeldnr") = 10 And dt.Rows(x)("wert") <> "" Then
                    index_istnummer = dt.Rows(x)("wert")
                End If
                If index_istnummer <> "" Then
                    Insert_ColdUpdate(dokumentid, index_istnummer, index_ueberprueft, 7, "Alt")
                    Exit For
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Queues one change of a cold index field through SP_Archiv_insert_coldupdate and returns
    ''' whatever rows the procedure selects; the callers in this class ignore that table. Errors are
    ''' rethrown wrapped, and the connection is closed in Finally in every case.
    ''' </summary>
    Public Function Insert_ColdUpdate(ByVal dokumentid As String, ByVal colddokumentid As String, ByVal indextyp As Integer, ByVal feldnr As Integer, ByVal wert As String) As DataTable
        Dim execcmd As New SqlClient.SqlCommand
        execcmd.CommandText = "dbo.SP_Archiv_insert_coldupdate"
        execcmd.CommandType = CommandType.StoredProcedure
        Dim dt As New DataTable
        conn_edoka.OpenConnection()
        Dim da As New SqlClient.SqlDataAdapter(execcmd)
        execcmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumentid))
        execcmd.Parameters.Add(New SqlClient.SqlParameter("@colddokumentid", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, colddokumentid))
        execcmd.Parameters.Add(New SqlClient.SqlParameter("@indextyp", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, indextyp))
        execcmd.Parameters.Add(New SqlClient.SqlParameter("@feldnr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, feldnr))
        execcmd.Parameters.Add(New SqlClient.SqlParameter("@neuerwert", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, wert))
        execcmd.Connection = conn_edoka.scoDBConnection
        Try
            da.Fill(dt)
            Return dt
        Catch ex As Exception
            Throw New Exception("Dokumenterstellung::Generic_Select::" & execcmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            execcmd.Dispose()
            da.Dispose()
            conn_edoka.CloseConnection(True)
        End Try
    End Function

    ''' <summary>
    ''' Writes the success journal entry only when dokumentwerte_update succeeds; that method
    ''' journals its own failures with code -17.
    ''' </summary>
    Private Function Update_Dokumentwerte(ByVal datarow As Integer) As Boolean
        If dokumentwerte_update(datarow) Then Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), IndexData.Rows(datarow)(11), IndexData.Rows(datarow)(12), "0", "Update Dokumentwerte", Dokumentid, "")
    End Function

    ''' <summary>
    ''' False, with the error journaled, when the document or one of its values cannot be written.
    ''' </summary>
    Private Function dokumentwerte_update(ByVal datarow As Integer) As Boolean
        ' Works on the class field Dokumentid rather than on a parameter, so that field must
        ' already hold the target document. An error part-way through does not undo the document
        ' row update made earlier here.
        Try
            Dim dokclass As New edokadb.clsDokument
            dokclass.cpMainConnectionProvider = conn_edoka
            dokclass.sDokumentid = Dokumentid
            dokclass.SelectOne()

            ' Column 16 is parsed with CDate, which follows the current culture; an unparseable
            ' date throws and ends in the -17 catch.
            If IndexData.Rows(datarow)(16) <> "" Then dokclass.daArchivierungsdatum = CDate(IndexData.Rows(datarow)(16))
            ' Only the presence of a value in column 14 matters: the creator is set to the
            ' importing Mitarbeiternr, not to the column's value.
            If IndexData.Rows(datarow)(14) <> "" Then dokclass.iErsteller = Mitarbeiternr
            conn_edoka.OpenConnection()
            dokclass.Update()
            conn_edoka.CloseConnection(True)
            dokclass.Dispose()

            Update_FANummer(datarow)
            If IndexData.Rows(datarow)(19) <> "" Then 'Empfänger ORG-Einheit
                ' The arguments are document id, cold index type, field number and value; here
                ' that is type 1, field 3.
                Update_DokumentColdIndexwert(Dokumentid, 1, 3, IndexData.Rows(datarow)(19))
            End If

            If IndexData.Rows(datarow)(16) <> "" Then 'Ausgangsdatum
                ' The outgoing date goes to field 5 of both index types, 1 and 2.
                Update_DokumentColdIndexwert(Dokumentid, 1, 5, IndexData.Rows(datarow)(16))
                Update_DokumentColdIndexwert(Dokumentid, 2, 5, IndexData.Rows(datarow)(16))
            End If

            If IndexData.Rows(datarow)(17) <> "" Then
                ' Free values are stored as "label;value" text under a fixed negative code per
                ' column. For example, column 17 holding "XYZ" is stored as "Applikation;XYZ"
                ' under -90000.
                Dokumentwert_Sichern("Applikation;" + IndexData.Rows(datarow)(17), -90000)
            End If

            If IndexData.Rows(datarow)(21) <> "" Then
                ' A numeric reference goes to cold index type 1, field 11; any other text is kept
                ' as a document value under -90001.
                If IsNumeric(IndexData.Rows(datarow)(21)) Then
                    Update_DokumentColdIndexwert(Dokumentid, 1, 11, IndexData.Rows(datarow)(21))
                Else
                    Dokumentwert_Sichern("Archivref.;" + IndexData.Rows(datarow)(21), -90001)
                End If
            End If

            If IndexData.Rows(datarow)(23) <> "" Then
                Dokumentwert_Sichern("Empfänger MA;" + IndexData.Rows(datarow)(23), -90002)
            End If

            If IndexData.Rows(datarow)(24) <> "" Then
                Dokumentwert_Sichern("Empfänger KST;" + IndexData.Rows(datarow)(24), -90003)
            End If

            ' Column 25 is a form number when row 0, column 1 of Herkunftsapplikation is FINFOX,
            ' compared case-insensitively through UCase, and a recipient number otherwise.
            If UCase(Herkunftsapplikation.Rows(0)(1)) = "FINFOX" And IndexData.Rows(datarow)(25) <> "" Then 'Formularnummer
                update_dokument_formularnr(Dokumentid, IndexData.Rows(datarow)(25))
            ElseIf IndexData.Rows(datarow)(25) <> "" Then 'Empfängernummer INT
                Dokumentwert_Sichern("Empfänger NL;" + IndexData.Rows(datarow)(25), -90004)
            End If

            'allfällige unlimitierte indexfelder speichern
            For i As Integer = 26 To 45
                ' Column i is saved as it is, under code -90005 - (i - 25), so column 26 gives
                ' -90006 and column 45 gives -90025. The inner Try swallows each error, for
                ' example from a table with fewer columns, so one bad field does not stop the
                ' remaining ones.
                Try
                    If IndexData.Rows(datarow)(i) <> "" Then Dokumentwert_Sichern(IndexData.Rows(datarow)(i), -90005 - (i - 25))
                Catch : End Try
            Next
            Return True

        Catch ex As Exception
            ' Fehler -17 and the journal entry report the failure; the exception itself is not
            ' rethrown.
            Fehler = -17
            Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), IndexData.Rows(datarow)(11), IndexData.Rows(datarow)(12), "-17", "Fehler beim Update der Dokumentwerte: " + ex.Message, Dokumentid, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Replaces the stored file of Dokumentid with the file named in column 12 under
    ''' Params.Inputverzeichnis, then resets the document for archiving and refreshes its values. A
    ''' failed save sets Fehler 115 and journals it, and the method then continues with the document
    ''' update.
    ''' </summary>
    Private Function Replace_Dokument(ByVal datarow As Integer) As Integer
        Dim status As Integer = ist_archiviert(Dokumentid)

        If Not DivFnkt.Save_To_DB(Dokumentid, Params.Inputverzeichnis + IndexData.Rows(datarow)(12), False) Then
            Fehler = 115
            Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), IndexData.Rows(datarow)(13), IndexData.Rows(datarow)(12), 115, "Datei konnte nicht in die EDOKA-Datenbank gespeichert werden.", "", "")
        End If

        Dim dokclass As New edokadb.clsDokument()
        dokclass.sDokumentid = Dokumentid : dokclass.cpMainConnectionProvider = conn_edoka : dokclass.SelectOne()
        ' The connection is closed after SelectOne, ignoring any error, before the status helper
        ' runs.
        Try : conn_edoka.CloseConnection(True) : Catch : End Try

        dokclass.sDokumentname = CStr(IndexData.Rows(datarow)(12))
        ' The result of Dokumentstatus_erstellen_und_Status_Setzen becomes the document's new
        ' status number.
        dokclass.iStatusnr = Dokumentstatus_erstellen_und_Status_Setzen(datarow, False, 0)
        ' Marking the document ready while clearing both archived flags and the cold document id
        ' makes the new content count as not yet archived.
        dokclass.bBereit_zur_archivierung = True
        dokclass.bAusgangsarchiviert = False
        dokclass.bEingangsarchiviert = False
        dokclass.sColddokumentid = ""
        conn_edoka.OpenConnection()
        dokclass.Update() : conn_edoka.CloseConnection(True) : dokclass.Dispose()

        ' When DokumentArchiviert is set, copy_indexdata is called with "Alt" before the new
        ' values are written.
        If DokumentArchiviert Then copy_indexdata(Dokumentid, "Alt")

        Update_Dokumentwerte(datarow)
        ' The "Dokument ersetzt" entry is written whether or not the value update succeeded.
        Journal.Insert_Journal(datarow, IndexData.Rows(datarow)(1), IndexData.Rows(datarow)(11), IndexData.Rows(datarow)(12), "0", "Dokument ersetzt", Dokumentid, "")
    End Function
End Class
