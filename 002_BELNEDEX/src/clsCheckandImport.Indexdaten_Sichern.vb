' Archives a document's index rows in the edoka database and stores a copy of each imported row
' and its input file in the journal database. copy_indexdata moves a document's current (indextyp
' 1) and old (indextyp 2) rows to higher type numbers, then hands blanked copies of them to
' DokumentColdIndexWert_Insert, which writes them back as fresh type 1 and 2 rows. The other
' methods look documents up and update them through stored procedures on the shared
' Globals.conn_edoka connection, opening it before each call and closing it in a Finally. Results
' and lookups reach the rest of the class through the members general_ds, IndexData, Dokumentid
' and DokumentArchiviert.
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports BELNEDEX.edokadb

Partial Public Class clsCheckandImport

    ''' <summary>
    ''' Moves the document's flagged type 1 and 2 rows up to free type numbers with the new Status,
    ''' and inserts their copies as new type 1 and 2 rows. The update has to finish before
    ''' DokumentColdIndexWert_Insert runs.
    ''' </summary>
    Private Sub copy_indexdata(ByVal dokument_id As String, ByVal Status As String)
        Dim dokumentcoldindexwert_adapter As SqlClient.SqlDataAdapter
        Dim dokumentcoldindexwert_adapter_ohne_kriterien As SqlClient.SqlDataAdapter
        Dim maxwert_adapter As SqlClient.SqlDataAdapter

        Dim i As Integer

        Dim dokumentcoldindexwert_ds As System.Data.DataSet

        Dim ist_aktuell As Integer = 0
        Dim ist_alt As Integer = 0
        Dim maxwert As Integer = 0

        'Adapters bilden
        dokumentcoldindexwert_adapter = New SqlClient.SqlDataAdapter("select * from dokumentcoldindexwert where (indextyp=1 or indextyp=2) and dokumentid=@dokumentid", Globals.sConnectionString_edoka)
        ' Two adapters read only the type 1 and 2 rows, one reads every row of the document, and
        ' one reads the largest indextyp. A Nothing document id is sent as an empty string.
        dokumentcoldindexwert_adapter.SelectCommand.Parameters.Add("@dokumentid", SqlDbType.VarChar, 22).Value = If(dokument_id, "")
        dokumentcoldindexwert_adapter_ohne_kriterien = New SqlClient.SqlDataAdapter("select * from dokumentcoldindexwert where dokumentid=@dokumentid", Globals.sConnectionString_edoka)
        dokumentcoldindexwert_adapter_ohne_kriterien.SelectCommand.Parameters.Add("@dokumentid", SqlDbType.VarChar, 22).Value = If(dokument_id, "")
        maxwert_adapter = New SqlClient.SqlDataAdapter("select max(indextyp) from dokumentcoldindexwert where dokumentid=@dokumentid", Globals.sConnectionString_edoka)
        maxwert_adapter.SelectCommand.Parameters.Add("@dokumentid", SqlDbType.VarChar, 22).Value = If(dokument_id, "")

        'Dokumentcoldindexwert-DataSet bilden.
        dokumentcoldindexwert_ds = New DataSet

        'DataSets appenden
        general_ds.Clear()

        ' The same query fills two tables. Tables(0) is changed and written back, and Tables(1)
        ' becomes the source of the inserted copies.
        dokumentcoldindexwert_adapter.Fill(dokumentcoldindexwert_ds, "Dokumentcoldindexwert")
        ' general_ds is a class-level DataSet cleared just above, so after this call it holds all
        ' of the document's rows as they were before any change.
        dokumentcoldindexwert_adapter_ohne_kriterien.Fill(general_ds, "Dokumentcoldindexwert")

        dokumentcoldindexwert_adapter.Fill(dokumentcoldindexwert_ds, "DokumentcoldindexwertNeu")
        maxwert_adapter.Fill(dokumentcoldindexwert_ds, "Maxwert")

        ' The max() query returns a single row with one column, which becomes Tables(2) after the
        ' two earlier fills.
        maxwert = dokumentcoldindexwert_ds.Tables(2).Rows(0).Item(0)
        ' The floor of 2 keeps renumbered rows above the live types. With max 5, rows go to 6 and
        ' 7; with max 1, they go to 3 and 4.
        If maxwert < 2 Then
            maxwert = 2
        End If

        'precheck ob Eintrag für "aktuell" oder "alt" vorhanden war
        'Aktuell
        ist_aktuell = 0
        ist_alt = 0

        ' A type is flagged only when one of its rows has BESTA00 set to "Aktuell" or "Alt"; rows
        ' with a null status are ignored here.
        For i = 0 To dokumentcoldindexwert_ds.Tables(0).Rows.Count - 1
            If dokumentcoldindexwert_ds.Tables(0).Rows(i)("BESTA00") IsNot System.DBNull.Value Then
                If dokumentcoldindexwert_ds.Tables(0).Rows(i)("BESTA00") = "Aktuell" Or dokumentcoldindexwert_ds.Tables(0).Rows(i)("BESTA00") = "Alt" Then
                    If dokumentcoldindexwert_ds.Tables(0).Rows(i)("indextyp") = 1 Then
                        ist_aktuell = 1
                    End If
                    If dokumentcoldindexwert_ds.Tables(0).Rows(i)("indextyp") = 2 Then
                        ist_alt = 1
                    End If
                End If
            End If
        Next

        ' Rows of a flagged type get a new indextyp and take the passed Status. A row moved from 1
        ' to maxwert+1 no longer matches 2, so it is moved only once.
        For i = 0 To dokumentcoldindexwert_ds.Tables(0).Rows.Count - 1
            If dokumentcoldindexwert_ds.Tables(0).Rows(i)("BESTA00") IsNot System.DBNull.Value Then
                If ist_aktuell = 1 And dokumentcoldindexwert_ds.Tables(0).Rows(i)("indextyp") = 1 Then
                    dokumentcoldindexwert_ds.Tables(0).Rows(i)("indextyp") = maxwert + 1
                    dokumentcoldindexwert_ds.Tables(0).Rows(i)("BESTA00") = Status
                End If
                If ist_alt = 1 And dokumentcoldindexwert_ds.Tables(0).Rows(i)("indextyp") = 2 Then
                    dokumentcoldindexwert_ds.Tables(0).Rows(i)("indextyp") = maxwert + 2
                    dokumentcoldindexwert_ds.Tables(0).Rows(i)("BESTA00") = Status
                End If
            End If
        Next

        ' On the copy rows of flagged types, BESTA00, DMSTA01 and NRDOC00 are set to empty strings
        ' when the row at the same index in Tables(0) has a non-null value.
        For i = 0 To dokumentcoldindexwert_ds.Tables(1).Rows.Count - 1
            If dokumentcoldindexwert_ds.Tables(0).Rows(i)("BESTA00") IsNot System.DBNull.Value Then
                If ist_aktuell = 1 And dokumentcoldindexwert_ds.Tables(1).Rows(i)("indextyp") = 1 Then
                    dokumentcoldindexwert_ds.Tables(1).Rows(i)("BESTA00") = ""
                End If
                If ist_alt = 1 And dokumentcoldindexwert_ds.Tables(1).Rows(i)("indextyp") = 2 Then
                    dokumentcoldindexwert_ds.Tables(1).Rows(i)("BESTA00") = ""
                End If
            End If
            If dokumentcoldindexwert_ds.Tables(0).Rows(i)("DMSTA01") IsNot System.DBNull.Value Then
                If ist_aktuell = 1 And dokumentcoldindexwert_ds.Tables(1).Rows(i)("indextyp") = 1 Then
                    dokumentcoldindexwert_ds.Tables(1).Rows(i)("DMSTA01") = ""
                End If
                If ist_alt = 1 And dokumentcoldindexwert_ds.Tables(1).Rows(i)("indextyp") = 2 Then
                    dokumentcoldindexwert_ds.Tables(1).Rows(i)("DMSTA01") = ""
                End If
            End If
            If dokumentcoldindexwert_ds.Tables(0).Rows(i)("NRDOC00") IsNot System.DBNull.Value Then
                If ist_aktuell = 1 And dokumentcoldindexwert_ds.Tables(1).Rows(i)("indextyp") = 1 Then
                    dokumentcoldindexwert_ds.Tables(1).Rows(i)("NRDOC00") = ""
                End If
                If ist_alt = 1 And dokumentcoldindexwert_ds.Tables(1).Rows(i)("indextyp") = 2 Then
                    dokumentcoldindexwert_ds.Tables(1).Rows(i)("NRDOC00") = ""
                End If
            End If
        Next


        'TmpDS neu in DB updaten
        Dim toupd_builder As System.Data.SqlClient.SqlCommandBuilder

        ' The command builder derives the UPDATE statement from the adapter's select, so only rows
        ' changed in Tables(0) are written back.
        toupd_builder = New SqlClient.SqlCommandBuilder(dokumentcoldindexwert_adapter)
        ' Changes to Tables(1) are not written by this call. Its rows reach the database only
        ' through DokumentColdIndexWert_Insert.
        dokumentcoldindexwert_adapter.Update(dokumentcoldindexwert_ds, "Dokumentcoldindexwert")

        'Neue Daten einfügen
        Me.DokumentColdIndexWert_Insert(dokumentcoldindexwert_ds.Tables(1), ist_aktuell, ist_alt)

        dokumentcoldindexwert_adapter.Dispose()
        dokumentcoldindexwert_adapter_ohne_kriterien.Dispose()
        maxwert_adapter.Dispose()
    End Sub

    ''' <summary>
    ''' Inserts, one row at a time, each row of dtOrg whose type is 1 or 2 and flagged by the
    ''' caller. The row gets a fresh creation date, change date and current user.
    ''' </summary>
    Private Sub DokumentColdIndexWert_Insert(ByVal dtOrg As DataTable, ByVal ist_aktuell As Integer, ByVal ist_alt As Integer)
        Dim i As Integer
        Dim dokumentcoldindexwert As New clsDokumentcoldindexwert
        Dim wert As String
        Dim spaltenname(12) As String
        Dim j As Integer

        ' The data class inserts through the shared edoka connection, which is opened and closed
        ' below around each insert.
        dokumentcoldindexwert.cpMainConnectionProvider = Globals.conn_edoka

        ' These 13 index columns are copied by name. The Select Case below maps each name to the
        ' matching property of the data class.
        spaltenname(0) = "NRPAR00"
        spaltenname(1) = "BKPAR00"
        spaltenname(2) = "NAVVG00"
        spaltenname(3) = "BEBEZ00"
        spaltenname(4) = "DMSTA01"
        spaltenname(5) = "BEDAT00"
        spaltenname(6) = "BESTA00"
        spaltenname(7) = "BEORT00"
        spaltenname(8) = "NRDOC00"
        spaltenname(9) = "NRSTA00"
        spaltenname(10) = "BEGSF00"
        spaltenname(11) = "BEUSR00"
        spaltenname(12) = "BERES03"

        ' One data object is reused for all rows. Every field set below is assigned again for each
        ' row, so values do not carry over from one row to the next.
        For i = 0 To dtOrg.Rows.Count - 1
            ' The same flag test as in copy_indexdata, so a type that was not archived is not
            ' inserted again.
            If (ist_aktuell = 1 And dtOrg.Rows(i).Item("indextyp") = 1) Or (ist_alt = 1 And dtOrg.Rows(i).Item("indextyp") = 2) Then
                ' The column at position 1 supplies the index type, unlike the other fields, which
                ' are read by column name.
                dokumentcoldindexwert.iIndextyp = New SqlInt32(CInt(dtOrg.Rows(i).Item(1)))
                dokumentcoldindexwert.iMandantnr = New SqlInt32(CInt(dtOrg.Rows(i).Item("mandantnr")))
                dokumentcoldindexwert.bAktiv = New SqlBoolean(CBool(dtOrg.Rows(i).Item("aktiv")))
                dokumentcoldindexwert.daErstellt_am = New SqlDateTime(Now)
                dokumentcoldindexwert.daMutiert_am = New SqlDateTime(Now)
                dokumentcoldindexwert.iMutierer = New SqlInt32(Globals.Mitarbeiternr)
                dokumentcoldindexwert.sDokumentid = New SqlString(CStr(dtOrg.Rows(i).Item("dokumentid")))

                For j = 0 To 12
                    ' A DBNull column is stored as an empty string rather than as a null.
                    If dtOrg.Rows(i).Item(spaltenname(j)) IsNot System.DBNull.Value Then
                        wert = dtOrg.Rows(i).Item(spaltenname(j))
                    Else
                        wert = ""
                    End If

                    Select Case spaltenname(j)
                        Case spaltenname(0) : dokumentcoldindexwert.sNRPAR00 = New SqlString(wert)
                        Case spaltenname(1) : dokumentcoldindexwert.sBKPAR00 = New SqlString(wert)
                        Case spaltenname(2) : dokumentcoldindexwert.sNAVVG00 = New SqlString(wert)
                        Case spaltenname(3) : dokumentcoldindexwert.sBEBEZ00 = New SqlString(wert)
                        Case spaltenname(4) : dokumentcoldindexwert.sDMSTA01 = New SqlString(wert)
                        Case spaltenname(5) : dokumentcoldindexwert.sBEDAT00 = New SqlString(wert)
                        Case spaltenname(6) : dokumentcoldindexwert.sBESTA00 = New SqlString(wert)
                        Case spaltenname(7) : dokumentcoldindexwert.sBEORT00 = New SqlString(wert)
                        Case spaltenname(8) : dokumentcoldindexwert.sNRDOC00 = New SqlString(wert)
                        Case spaltenname(9) : dokumentcoldindexwert.sNRSTA00 = New SqlString(wert)
                        Case spaltenname(10) : dokumentcoldindexwert.sBEGSF00 = New SqlString(wert)
                        Case spaltenname(11) : dokumentcoldindexwert.sBEUSR00 = New SqlString(wert)
                        Case spaltenname(12) : dokumentcoldindexwert.sBERES03 = New SqlString(wert)
                    End Select

                Next
                ' The connection is closed in the Finally even when Insert throws, so a failed row
                ' does not leave it open. The exception still ends the loop.
                Globals.conn_edoka.OpenConnection()
                Try
                    dokumentcoldindexwert.Insert()
                Finally
                    Globals.conn_edoka.CloseConnection(True)
                End Try

            End If
        Next

        dokumentcoldindexwert.Dispose()
    End Sub

    ''' <summary>
    ''' Sets the form number of a document through the stored procedure
    ''' sp_update_dokument_formularnr.
    ''' </summary>
    Private Sub update_dokument_formularnr(ByVal dokument_id As String, ByVal formularnr As String)
        Dim update_formularnr_cmd As SqlClient.SqlCommand
        Dim update_formularnr_adapter As SqlClient.SqlDataAdapter

        update_formularnr_cmd = New System.Data.SqlClient.SqlCommand
        update_formularnr_adapter = New SqlClient.SqlDataAdapter(update_formularnr_cmd)

        update_formularnr_cmd.CommandText = "dbo.sp_update_dokument_formularnr"
        update_formularnr_cmd.CommandType = CommandType.StoredProcedure
        update_formularnr_cmd.Connection = Globals.conn_edoka.scoDBConnection

        Try
            update_formularnr_cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokument_id))
            update_formularnr_cmd.Parameters.Add(New SqlClient.SqlParameter("@formularnr", SqlDbType.VarChar, 50, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, formularnr))

            ' The connection is opened inside the Try, so the Finally closes it even if the
            ' parameters or the call fail.
            Globals.conn_edoka.OpenConnection()
            update_formularnr_cmd.ExecuteNonQuery()

        Finally
            Globals.conn_edoka.CloseConnection(True)
            update_formularnr_cmd.Dispose()
        End Try
    End Sub

    Private Function ist_archiviert(ByVal dokument_id As String) As Integer
        Dim log_cmd As SqlClient.SqlCommand
        Dim log_ds As System.Data.DataTable
        Dim log_adapter As SqlClient.SqlDataAdapter

        log_cmd = New System.Data.SqlClient.SqlCommand
        log_ds = New System.Data.DataTable
        log_adapter = New SqlClient.SqlDataAdapter(log_cmd)

        log_cmd.CommandText = "dbo.sp_dokument_bereits_archiviert"
        log_cmd.CommandType = CommandType.StoredProcedure
        log_cmd.Connection = Globals.conn_edoka.scoDBConnection

        Try
            log_cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokument_id))
            ' Output parameters are filled by the procedure. @bdrarchiviert is requested but its
            ' value is not read.
            log_cmd.Parameters.Add(New SqlClient.SqlParameter("@istarchiviert", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))
            log_cmd.Parameters.Add(New SqlClient.SqlParameter("@bdrarchiviert", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))

            ' Fill opens the connection itself when it is closed and runs the procedure. The
            ' output values can be read only after it returns.
            log_adapter.Fill(log_ds)

            ist_archiviert = log_cmd.Parameters("@istarchiviert").Value
            DokumentArchiviert = log_cmd.Parameters("@istarchiviert").Value
        Catch ex As Exception
            ' Failures are rethrown with the procedure name in the message, and the original
            ' exception is kept as the inner exception.
            Throw New Exception("Dokument_Information_Wert::" & log_cmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            log_cmd.Dispose()
            log_adapter.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Finds the edoka document id for a search value and function code. On success it stores the
    ''' id in Dokumentid and returns True; otherwise it returns False.
    ''' </summary>
    Private Function get_edoka_dokument(ByVal fnkt As Integer, ByVal wert As String, ByVal datarow_nr As Integer) As Boolean
        Dim dokument_cmd As SqlClient.SqlCommand
        Dim dokument_ds As System.Data.DataTable
        Dim dokument_adapter As SqlClient.SqlDataAdapter

        dokument_cmd = New System.Data.SqlClient.SqlCommand
        dokument_ds = New System.Data.DataTable
        dokument_adapter = New SqlClient.SqlDataAdapter(dokument_cmd)

        dokument_cmd.CommandText = "dbo.SP_Edoka_Import_Get_EDOKA_Dokument"
        dokument_cmd.CommandType = CommandType.StoredProcedure
        dokument_cmd.Connection = Globals.conn_edoka.scoDBConnection
        dokument_cmd.Parameters.Add(New SqlClient.SqlParameter("@fnkt", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, fnkt))
        dokument_cmd.Parameters.Add(New SqlClient.SqlParameter("@wert", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, wert))
        dokument_cmd.Parameters.Add(New SqlClient.SqlParameter("@edoka_dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, ""))

        Try
            Globals.conn_edoka.OpenConnection()
            dokument_cmd.ExecuteNonQuery()

            ' An empty id means nothing was found. The error is logged in the journal with error
            ' 200, the row number and column 12 of the import row.
            If dokument_cmd.Parameters("@edoka_dokumentid").Value = "" Then
                Globals.Fehler = 200
                Globals.Journal.Insert_Journal(CStr(datarow_nr), "", "", "", CStr(Globals.Fehler), CStr("Dokument: " + IndexData.Rows(datarow_nr)(12) + " konnte in EDOKA nicht gefunden werden."), "", "")
                Return False
            End If
            ' The procedure returns "-16" when several documents match, which is logged with error
            ' 201.
            If dokument_cmd.Parameters("@edoka_dokumentid").Value = "-16" Then
                Globals.Fehler = 201
                Globals.Journal.Insert_Journal(CStr(datarow_nr), "", "", "", CStr(Globals.Fehler), CStr("Dokument: " + IndexData.Rows(datarow_nr)(12) + " mehrfach in EDOKA vorhanden"), "", "")
                Return False
            End If

            Dokumentid = dokument_cmd.Parameters("@edoka_dokumentid").Value
            Return True
        Catch ex As Exception
            ' Exceptions are logged and turned into False instead of being rethrown, so callers
            ' see lookup errors and missing documents the same way.
            Globals.PrintOut("clsCheckandImport.get_edoka_dokument()" & ex.Message, EventLogEntryType.Error)
            Return False
        Finally
            Globals.conn_edoka.CloseConnection(True)
            dokument_cmd.Dispose()
            dokument_adapter.Dispose()
            dokument_ds.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Saves one import row to the journal database: its index data as XML text and the raw bytes
    ''' of its input file.
    ''' </summary>
    Private Sub Save_ImportDaten(ByVal datarow_nr As Integer)
        Dim BlobFile As String
        Dim BlobFile2 As String
        Dim blob() As Byte
        Dim Dummy As String = "" 'Dummy für getDOS-Fehler 

        Dim cnn As SqlClient.SqlConnection
        Dim dataadapter As SqlClient.SqlDataAdapter
        Dim import_ds As DataSet
        Dim Statement As String
        Dim indexdata_ds As New DataSet
        Dim indexdata_zeile As DataTable

        ' Clone copies only the table structure, so the temporary table holds just the one
        ' imported row.
        indexdata_zeile = IndexData.Clone
        indexdata_zeile.Rows.Clear()
        ' Str puts a leading space before positive numbers, which LTrim removes. For journal 42
        ' and row 3 the file name is "42_3_Indexdata.xml".
        BlobFile2 = LTrim(Str(Globals.Journal.JournalNr)) & "_" & LTrim(Str(datarow_nr)) & "_Indexdata.xml"
        indexdata_zeile.ImportRow(IndexData.Rows(datarow_nr))
        indexdata_ds.Tables.Add(indexdata_zeile)
        ' The XML is written to the temp folder only so it can be read back as text. The file is
        ' deleted again right after.
        indexdata_ds.WriteXml(Globals.Params.TempPfad & BlobFile2)
        indexdata_zeile.Rows.Clear()
        indexdata_ds.Tables.Clear()
        indexdata_zeile.Dispose()
        indexdata_ds.Dispose()

        BlobFile = ""

        FileOpen(15, Globals.Params.TempPfad & BlobFile2, OpenMode.Input)
        ' The file is read line by line, and each line end is added back.
        While Not EOF(15)
            Dummy = LineInput(15)
            BlobFile = BlobFile & Dummy & vbNewLine
        End While
        FileClose(15)

        ' Failures to reset the attributes or to delete the temp file are ignored, because the XML
        ' text has already been read.
        Try
            File.SetAttributes(Globals.Params.TempPfad & BlobFile2, FileAttributes.Normal)
        Catch
        End Try
        Try
            File.Delete(Globals.Params.TempPfad & BlobFile2)
        Catch
        End Try

        Try
            ' import_data_nr = -1 matches no row here. The select loads the table schema, so the
            ' command builder can generate the INSERT.
            Statement = "Select * from Import_Daten where import_data_nr = -1"
            cnn = New SqlClient.SqlConnection
            dataadapter = New SqlClient.SqlDataAdapter(Statement, Globals.sConnectionString_journale)
            Dim cb As New SqlClient.SqlCommandBuilder(dataadapter)

            import_ds = New System.Data.DataSet
            ' If the input file cannot be opened, the exception goes to the outer Catch. There it
            ' is logged, and nothing is saved.
            Dim stream As FileStream = New FileStream(CStr(Globals.Params.Inputverzeichnis + IndexData.Rows(datarow_nr).Item("Dateiname")), FileMode.Open, FileAccess.Read)
            ' The buffer is sized to the file length. For a 1000-byte file the upper bound is 999.
            ReDim blob(stream.Length - 1)
            Try
                stream.Read(blob, 0, stream.Length)
                stream.Close()
                cnn.ConnectionString = Globals.sConnectionString_journale
                cnn.Open()
                dataadapter.Fill(import_ds, "docs")
                ' Columns are set by position: 1 is the journal number, 2 the row number, 3 the
                ' XML text, 4 the file bytes, and 5 and 7 are zero.
                If import_ds.Tables(0).Rows.Count = 0 Then
                    Dim dr As DataRow
                    dr = import_ds.Tables(0).NewRow()
                    dr(1) = Globals.Journal.JournalNr
                    dr(2) = datarow_nr
                    dr(3) = BlobFile
                    dr(4) = blob
                    dr(5) = 0
                    dr(7) = 0
                    import_ds.Tables(0).Rows.Add(dr)
                    ' The new row is inserted through the builder's INSERT command. Errors here
                    ' are logged by the inner Catch and are not passed on.
                    dataadapter.Update(import_ds, "docs")
                End If
            Catch Ex As Exception
                Globals.PrintOut("clsCheckandImport.Save_ImportDaten()" & Ex.Message, EventLogEntryType.Error)
            End Try
            ' The connection is closed whether or not the inner block failed, since the inner
            ' Catch handles those errors.
            stream = Nothing
            import_ds = Nothing
            dataadapter = Nothing
            cnn.Close()
            cnn = Nothing
        Catch ex As Exception
            Globals.PrintOut("clsCheckandImport.Save_ImportDaten()" & ex.Message, EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Calls the stored procedure sp_edoka_import_send_deleted_mail with the recipient and the
    ''' document id.
    ''' </summary>
    Private Sub send_deleted_mail(ByVal empfaenger As String, ByVal dokument_id As String)
        Dim send_deleted_mail_cmd As SqlClient.SqlCommand
        Dim send_deleted_mail_ds As DataTable
        Dim send_deleted_mail_adapter As SqlClient.SqlDataAdapter

        send_deleted_mail_cmd = New System.Data.SqlClient.SqlCommand
        send_deleted_mail_ds = New DataTable
        send_deleted_mail_adapter = New SqlClient.SqlDataAdapter(send_deleted_mail_cmd)

        send_deleted_mail_cmd.CommandText = "dbo.sp_edoka_import_send_deleted_mail"
        send_deleted_mail_cmd.CommandType = CommandType.StoredProcedure
        send_deleted_mail_cmd.Connection = Globals.conn_edoka.scoDBConnection

        Try
            send_deleted_mail_cmd.Parameters.Add(New SqlClient.SqlParameter("@empfaenger", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, empfaenger))
            send_deleted_mail_cmd.Parameters.Add(New SqlClient.SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokument_id))

            Globals.conn_edoka.OpenConnection()
            send_deleted_mail_cmd.ExecuteNonQuery()
        Catch ex As Exception
            ' Errors are wrapped with the procedure name, and the connection is still closed in
            ' the Finally.
            Throw New Exception("Dokument_Information_Wert::" & send_deleted_mail_cmd.CommandText & "::Error occured." & ex.Message, ex)
        Finally
            Globals.conn_edoka.CloseConnection(True)
            send_deleted_mail_cmd.Dispose()
            send_deleted_mail_adapter.Dispose()
        End Try
    End Sub


End Class
