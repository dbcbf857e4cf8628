' Writes a DataTable as a report file under Params.TempPfad and returns its path, or an empty
' string after logging an error. Create_Report first builds the path in the shared filename field
' and adds the extension for the requested format. Only then does it call a writer, because
' Extract_CSV and Extract_TXT read that field instead of taking a path parameter.
Imports System.IO

Public Class Export
    ''' <summary>
    ''' Holds the path of the report being built; each Create_Report call replaces it before a
    ''' writer reads it.
    ''' </summary>
    Dim filename As String
    Public Function Create_Report(ByVal dt As DataTable, ByVal format As String, ByVal Applikation As String) As String
        Try
            ' filename erzeugen
            filename = Params.TempPfad & Applikation & "_" & Strings.Format(Now(), "yyyyMMddHHmmss") & "_EDKB08_Log"
            ' Upper-casing makes "csv" and "CSV" equivalent; a format that matches no case returns
            ' the name without an extension.
            Select Case UCase(format)
                Case "PDF"
                    ' für späteren Einbau
                    filename = filename & ".pdf"
                Case "XLS"
                    filename = filename & ".xls"
                Case "DOC"
                    filename = filename & ".doc"

                Case "CSV"
                    filename = filename & ".csv"
                    Extract_CSV(dt)
                Case "TXT"
                    filename = filename & ".txt"
                    Extract_TXT(dt)
                Case "XML"
                    filename = filename & ".xml"
                    Dim ds As New DataSet
                    ' A copy is added because a DataTable can belong to only one DataSet, and
                    ' Print_Log has already placed its table in one.
                    ds.Tables.Add(dt.Copy)
                    ds.WriteXml(filename)
                    ds.Dispose()
               

            End Select

            Return filename

        Catch ex As Exception
            PrintOut("Fehler Crystal:" & ex.Message, EventLogEntryType.Error)
            Return ""
        End Try

    End Function
    Private Sub Extract_CSV(ByVal dt As DataTable)
        Dim tmpstr As String
        Dim i As Integer
        Dim j As Integer

        ' FileMode.Create truncates an existing file of that name.
        Dim filestream As New FileStream(filename, FileMode.Create)

        ' jetzt Werte schreiben
        Dim strhTextFile As IO.TextWriter = New StreamWriter(filestream)


        tmpstr = ""
        For j = 0 To dt.Columns.Count - 1
            ' Every name is followed by ";", so each line, header and data alike, ends in a
            ' separator.
            tmpstr = tmpstr & dt.Columns(j).ColumnName & ";"
        Next j

        strhTextFile.WriteLine(tmpstr)
        tmpstr = ""
        For i = 0 To dt.Rows.Count - 1
            For j = 0 To dt.Columns.Count - 1
                Try
                    ' CStr throws on DBNull, so null fields are written as empty. A value with ";", a
                    ' quote or a line break is enclosed in double quotes, its quotes doubled.
                    Dim wert As String = CStr(dt.Rows(i).Item(j))
                    If wert.IndexOfAny(New Char() {";"c, """"c, ControlChars.Cr, ControlChars.Lf}) >= 0 Then wert = """" & wert.Replace("""", """""") & """"
                    tmpstr = tmpstr & wert & ";"
                Catch
                    ' Writing only the separator keeps later values under their column headers.
                    tmpstr = tmpstr & ";"
                End Try
            Next j
            strhTextFile.WriteLine(tmpstr)
            tmpstr = ""
        Next i
        strhTextFile.Flush()
        strhTextFile.Close()


        
    End Sub
    Private Sub Extract_TXT(ByVal dt As DataTable)
        Dim tmpstr As String
        Dim i As Integer
        Dim j As Integer

        Dim filestream As New FileStream(filename, FileMode.Create)

        ' jetzt Werte schreiben
        Dim strhTextFile As IO.TextWriter = New StreamWriter(filestream)


        tmpstr = ""
        For j = 0 To dt.Columns.Count - 1
            ' Unlike the CSV writer, every name and value is enclosed in quotes whatever it
            ' contains.
            tmpstr = tmpstr & """" & dt.Columns(j).ColumnName & """" & ";"
        Next j

        strhTextFile.WriteLine(tmpstr)
        tmpstr = ""
        For i = 0 To dt.Rows.Count - 1
            For j = 0 To dt.Columns.Count - 1
                Try
                    tmpstr = tmpstr & """" & CStr(dt.Rows(i).Item(j)) & """" & ";"
                Catch
                    tmpstr = tmpstr & """"";"
                End Try
            Next j
            strhTextFile.WriteLine(tmpstr)
            tmpstr = ""
        Next i
        strhTextFile.Flush()
        strhTextFile.Close()

    End Sub

End Class
