' Checks rows of the shared IndexData table before import and creates the EDOKA records they need,
' using the shared conn_edoka connection and stored procedures. Herkunftsapplikationen_auslesen
' has to run before Check_Dokumentdaten, because it fills the shared Herkunftsapplikation table
' that the document-type check reads from its first row. Most failed checks set the shared Fehler
' code and write a Journal entry keyed by the row index, and BarcodeImport relaxes the format and
' type checks. Check_EDOKA_Partner_Erfassen draws a new key, inserts a partner from the row's
' address columns and writes the new number back into column 1 of that row.
Imports EDKB08_GSF.pbgsf
Imports System.Data.SqlClient
Partial Public Class clsCheckandImport


    Private Function Check_EDOKA_Partner_Erfassen(ByVal datarow As Integer) As Boolean

        ' Both helpers are disposed in the Finally block, whichever way the method ends.
        Dim mykeytabelle As New BELNEDEX.edokadb.clsMyKey_Tabelle
        Dim partnerclass As New BELNEDEX.edokadb.clsPartner

        Try

            If IndexData.Rows(datarow)(5) = "" And IndexData.Rows(datarow)(6) = "" And IndexData.Rows(datarow)(8) = "" And IndexData.Rows(datarow)(9) = "" And IndexData.Rows(datarow)(10) = "" Then
                Return False
            End If

            ' Column 5 becomes sBKPAR00, so a row with it empty returns False here before any key
            ' is drawn or any journal entry is written.
            If IndexData.Rows(datarow)(5) = "" Then
                Return False
            End If

            mykeytabelle.cpMainConnectionProvider = conn_edoka
            ' The number drawn here becomes the partner's iNRPAR00 and is later written back into
            ' the row.
            Dim neuanlagenr As Long = mykeytabelle.get_dbkey("Interessent")

            partnerclass.cpMainConnectionProvider = conn_edoka
            partnerclass.sBKPAR00 = CStr(IndexData.Rows(datarow)(5))
            partnerclass.sBEBAN012 = CStr(IndexData.Rows(datarow)(10))
            partnerclass.sTXADZ012 = ""
            partnerclass.sTXADZ022 = CStr(IndexData.Rows(datarow)(7))
            partnerclass.sTXADZ032 = CStr(IndexData.Rows(datarow)(6))
            partnerclass.sTXADZ042 = ""
            partnerclass.sTXADZ052 = CStr(IndexData.Rows(datarow)(8))
            partnerclass.sTXADZ062 = ""
            partnerclass.sTXADZ072 = CStr(IndexData.Rows(datarow)(9))

            partnerclass.sTXADZ011 = ""
            partnerclass.sTXADZ021 = ""
            partnerclass.sBEBAN011 = ""

            partnerclass.sTXADZ011 = CStr(IndexData.Rows(datarow)(6) + " " + IndexData.Rows(datarow)(7))
            partnerclass.sTXADZ021 = CStr(IndexData.Rows(datarow)(8))
            partnerclass.sTXADZ031 = CStr(IndexData.Rows(datarow)(9) + " " + IndexData.Rows(datarow)(10))
            partnerclass.sTXADZ041 = ""
            partnerclass.sTXADZ051 = ""
            partnerclass.sTXADZ061 = ""
            partnerclass.sTXADZ071 = ""

            partnerclass.iNRFOG012 = mitarbeiternr

            partnerclass.sTSMUT00 = Now
            partnerclass.sNRADR00 = ""

            partnerclass.iNRPAR00 = neuanlagenr

            ' The connection is opened only for the insert, and the Finally block closes it on
            ' success and on error.
            conn_edoka.OpenConnection()
            partnerclass.Insert()

            'Datarow
            IndexData.Rows(datarow)(1) = partnerclass.iNRPAR00.Value


            ' Column 1 now holds the new partner number, so later steps that read this row use it;
            ' column 12 is the same value checked as a file name under the input directory.
            Journal.Insert_Journal(datarow, partnerclass.iNRPAR00.Value.ToString, "", IndexData.Rows(datarow)(12), "0", "EDOKA-Partner eröffnet.", "", "")

            Return True

        Catch ex As Exception

            ' If the error came before iNRPAR00 was assigned, the number is still null and an
            ' empty string is logged instead.
            Journal.Insert_Journal(datarow, If(partnerclass.iNRPAR00.IsNull, "", partnerclass.iNRPAR00.Value.ToString), "", IndexData.Rows(datarow)(12), "0", "EDOKA-Partner nicht eröffnet." + ex.Message, "", "")

            Return False

        Finally
            conn_edoka.CloseConnection(True)
            mykeytabelle.Dispose()
            partnerclass.Dispose()
        End Try


    End Function
    ''' <summary>
    ''' Checks run in this order: file format, file existence, document type, archive reference. The
    ''' first failure sets Fehler, writes a journal entry and returns False.
    ''' </summary>
    Private Function Check_Dokumentdaten(ByVal datarow As Integer) As Boolean

        'Check File format

        If UCase(IndexData.Rows(datarow)(13)) <> "DOC" And UCase(IndexData.Rows(datarow)(13)) <> "XLS" And UCase(IndexData.Rows(datarow)(13)) <> "PDF" And UCase(IndexData.Rows(datarow)(13)) <> "TIF" And UCase(IndexData.Rows(datarow)(13)) <> "JPG" And UCase(IndexData.Rows(datarow)(13)) <> "" Then
            ' With BarcodeImport set, an unknown extension is accepted and checking goes on; an
            ' empty extension is always accepted.
            If Not BarcodeImport Then
                Fehler = 9
                Journal.Insert_Journal(datarow, "", "", "", Fehler, "Ungültiges Dateiformat: " + IndexData.Rows(datarow)(13), "", "")
                Return False
            End If
        End If

        'Check if File exist
        If Not IO.File.Exists(Params.Inputverzeichnis + IndexData.Rows(datarow)(12)) Then
            Fehler = 10
            Journal.Insert_Journal(datarow, "", "", "", Fehler, "Datei : " + IndexData.Rows(datarow)(12) + " ist nicht vorhanden", "", "")
            Return False
        End If


        'Check Dokumenttyp

        If Herkunftsapplikation.Rows(0)(1) <> "EDKB09" Then
            ' Applications other than EDKB09 must have the row's document type (column 11)
            ' registered for their application id (Herkunftsapplikation row 0, column 0).
            Dim mycmd As New SqlCommand
            Dim mydt As New DataTable
            Dim myda As New SqlDataAdapter(mycmd)
            mycmd.CommandText = "dbo.SP_Edoka_Import_Check_Dokumenttyp"
            mycmd.CommandType = CommandType.StoredProcedure
            mycmd.Connection = conn_edoka.scoDBConnection
            mycmd.Parameters.Add(New SqlParameter("@Dokumenttyp", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, IndexData.Rows(datarow)(11)))
            mycmd.Parameters.Add(New SqlParameter("@applid", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, Herkunftsapplikation.Rows(0)(0)))
            ' The procedure reports through this output parameter, and a value of 0 means the type
            ' is not defined.
            mycmd.Parameters.Add(New SqlParameter("@DoktypIO", SqlDbType.Int, 4, ParameterDirection.Output, True, 10, 0, "", DataRowVersion.Proposed, 0))
            Try
                conn_edoka.OpenConnection()
                mycmd.ExecuteNonQuery()

                If mycmd.Parameters.Item("@doktypio").Value = 0 Then
                    ' A barcode import lets an undefined document type through instead of failing
                    ' with Fehler 11.
                    If Not BarcodeImport Then
                        Fehler = 11
                        Journal.Insert_Journal(datarow, "", "", "", Fehler, "Dokumenttyp: " + IndexData.Rows(datarow)(11) + " ist nicht definiert.", "", "")
                        Return False
                    Else
                        Check_Dokumentdaten = True
                    End If
                Else
                    Check_Dokumentdaten = True
                End If

            Catch ex As Exception
                ' A database error is only printed, so the result stays False, with Fehler
                ' unchanged and no journal entry, unless the archive check below returns first.
                PrintOut("clsCheckandImport.Check_Dokumentdaten()" + ex.Message, EventLogEntryType.Error)
            Finally
                conn_edoka.CloseConnection(True)
                mycmd.Dispose()
                myda.Dispose()
                mydt.Dispose()
            End Try
        Else
            Check_Dokumentdaten = True
        End If


        'Check Archivreferenz
        If IndexData.Rows(datarow)(21) <> "" Then
            ' Each character must lie between "0" and "9", so "0042" passes while "-1", "12.5" or
            ' "1 2" fail with Fehler 12.
            If Not Check_For_Numeric_Format(IndexData.Rows(datarow)(21), True) Then
                Fehler = 12
                Journal.Insert_Journal(datarow, "", "", "", Fehler, "Archivreferenz: " + IndexData.Rows(datarow)(21) + " ist nicht numerisch", "", "")
                Return False
            End If
        End If

    End Function

    Private Function Check_For_Numeric_Format(ByVal wert As String, ByVal allownothing As Boolean) As Boolean
        Dim i As Integer
        Dim anzahl As Integer
        ' allownothing decides whether an empty value counts as numeric.
        If wert = "" Then
            If allownothing Then
                Return True
            Else
                Return False
            End If
        Else
            anzahl = Len(wert)
            wert = LCase(wert)
            ' The loop stops at the first character outside "0" to "9"; for "12a" that happens at
            ' i = 3 and the result is False.
            For i = 1 To anzahl
                If Mid(wert, i, 1) < "0" Or Mid(wert, i, 1) > "9" Then
                    Return False
                End If
            Next
            Return True
        End If
    End Function

    ''' <summary>
    ''' Stores the message as both subject and value of one active note (notiznr 0) for the given
    ''' document.
    ''' </summary>
    Private Sub Insert_Note(ByVal dokumentid As String, ByVal meldung As String)
        Dim mycmd As New SqlCommand
        mycmd.CommandText = "dbo.SP_Dokument_Notizen"
        mycmd.CommandType = CommandType.StoredProcedure
        mycmd.Connection = conn_edoka.scoDBConnection
        ' Unlike the other methods, this one opens and closes the connection's own SqlConnection
        ' directly rather than going through conn_edoka.
        mycmd.Connection.Open()
        Try
            mycmd.Parameters.Add(New SqlParameter("@dokumentid", SqlDbType.VarChar, 22, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, dokumentid))
            mycmd.Parameters.Add(New SqlParameter("@notiznr", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, 0))
            mycmd.Parameters.Add(New SqlParameter("@betreff", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, meldung))
            mycmd.Parameters.Add(New SqlParameter("@value", SqlDbType.VarChar, 1024, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, meldung))
            mycmd.Parameters.Add(New SqlParameter("@aktiv", SqlDbType.Int, 4, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, 1))
            mycmd.ExecuteNonQuery()

        Catch ex As Exception
            ' Errors are rethrown with the procedure name added, so the caller decides how to
            ' report them.
            Throw New Exception("Dokument_Information_Wert::" + mycmd.CommandText + "::Error occured." + ex.Message, ex)
        Finally
            mycmd.Connection.Close()
            mycmd.Dispose()
        End Try
    End Sub

    Public Function Herkunftsapplikationen_auslesen() As Boolean

        ' Rows are tried in order and the first row that resolves wins; each failed row along the
        ' way adds its own Fehler 110 journal entry.
        For i As Integer = 0 To IndexData.Rows.Count - 1
            If Get_Herkunftsapplikation(i) Then
                Return True
            End If
        Next
        ' Reached only when no row resolved; this journal entry has an empty row reference because
        ' it belongs to no single row.
        Fehler = 100
        Journal.Insert_Journal("", "", "", "", Fehler, "Herkunftsapplikation kann nicht zugeordnet werden", "", "")
        Return False

    End Function

    Private Function Get_Herkunftsapplikation(ByVal i As Integer) As Boolean

        Dim mycmd As New SqlCommand
        Dim mydt As New DataTable
        Dim myda As New SqlDataAdapter(mycmd)
        mycmd.CommandText = "dbo.SP_Edoka_Import_Get_Herkunftsapplikation"
        mycmd.CommandType = CommandType.StoredProcedure
        mycmd.Connection = conn_edoka.scoDBConnection

        Try
            ' The named column "Dokumenttypnr" is used when reading it succeeds; if reading it
            ' throws, the Catch falls back to column 11.
            mycmd.Parameters.Add(New SqlParameter("@Dokumenttyp", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, IndexData.Rows(i)("Dokumenttypnr")))

        Catch
            mycmd.Parameters.Add(New SqlParameter("@Dokumenttyp", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, IndexData.Rows(i)(11)))

        End Try
        mycmd.Parameters.Add(New SqlParameter("@InputAppl", SqlDbType.VarChar, 255, ParameterDirection.Input, True, 10, 0, "", DataRowVersion.Proposed, IndexData.Rows(i)("Herkunftsapplikation")))


        Try

            myda.Fill(mydt)

            ' An empty result means the pair of document type and input application is unknown.
            If mydt.Rows.Count = 0 Then
                Fehler = 110
                Journal.Insert_Journal(i, "", "", "", Fehler, "Herkunftsapplikation: " + IndexData.Rows(i)(11) + " ist nicht definiert.", "", "")
                Return False
            Else
                ' The returned table becomes the shared Herkunftsapplikation that the later checks
                ' read.
                Herkunftsapplikation = mydt
                Return True
            End If

        Catch ex As Exception
            ' On a database error the function returns its default False after printing, and the
            ' caller then moves on to the next row.
            PrintOut("clsCheckandImport.Get_herkunfstapplikation()" + ex.Message, EventLogEntryType.Error)
        Finally
            mycmd.Dispose()
            myda.Dispose()
            mydt.Dispose()
        End Try

    End Function
End Class
