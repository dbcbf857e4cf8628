' Reads an index file, either XML or comma-separated text, into the DataTable held in Indexdata.
' getindexdata first copies the raw file into the import_job row of the current journal number,
' then picks a reader from the file's first field. XML goes to xmlinput. Otherwise
' Datentabelle_Erstellen builds an empty table from a template, and each line is split by
' SplitDelimitedLine and appended by Insert_Into_DB. XML from sources that Canon_Herkunft accepts
' is remapped onto a template column layout. After every attempt, getindexdata renames the file
' with a timestamp or moves it to the Params.sikind path.
Imports System.IO
Imports System.Data.SqlClient
Public Class clsIndexData
    Dim m_indexfilename As String
    Dim m_Indexdata As DataTable
    Dim Splitline As Collection
    Public Property IndexFileName() As String
        Get
            IndexFileName = m_indexfilename
        End Get
        Set(ByVal Value As String)
            m_indexfilename = Value
        End Set
    End Property

    Public Property Indexdata() As DataTable
        Get
            Indexdata = m_Indexdata
        End Get
        Set(ByVal Value As DataTable)
            m_Indexdata = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns True when at least one row was read. Every path, including a failed read, passes
    ''' through the Finally block, so the file keeps its original name only if the rename or move
    ''' fails.
    ''' </summary>
    Public Function getindexdata() As Boolean
        Dim line As String
        Index_Datei_Sichern(IndexFileName)
        Try
            line = ""
            ' Input reads only up to the first comma or line end, which is enough to see an XML
            ' declaration. File number 1 is closed here and again in Finally.
            FileOpen(1, IndexFileName, OpenMode.Input)
            Input(1, line)
            FileClose(1)
            ' The second test also accepts the declaration when three other characters come before
            ' it.
            If UCase(Left(line, 5)) = "<?XML" Or (Len(line) >= 8 AndAlso UCase(line.Substring(3, 5)) = "<?XML") Then
                ' xmlinput logs its own errors; when it takes no table, Indexdata stays Nothing and
                ' the file counts as not read.
                Me.Indexdata = Nothing
                xmlinput()
                Return Me.Indexdata IsNot Nothing
            Else
                Datentabelle_Erstellen()
                Dim weiter As Boolean
                Dim objReader As TextReader
                weiter = True
                objReader = File.OpenText(IndexFileName)
                Try
                    While weiter
                        line = objReader.ReadLine()
                        ' ReadLine returns Nothing at end of file, and both Nothing and an empty
                        ' line stop reading, so lines after a blank line are ignored. The reader
                        ' is closed before each Return because the Finally block then renames the
                        ' file.
                        If line = "" Or line = Nothing Then
                            objReader.Close()
                            If Me.Indexdata.Rows.Count > 0 Then
                                Return (True)
                            Else
                                Return (False)
                            End If
                        End If
                        Indexwerte_Einlesen(line)
                    End While
                Catch ex As Exception
                    objReader.Close()
                    Return (False)
                End Try
                Return (True)
            End If
        Catch ex As Exception

            ' After this log entry the function falls through and returns False.
            Journal.Insert_Journal("", "", "", "", 16, "Fehler beim Öffnen der Inputdatei " & IndexFileName, "", "")
        Finally
            Try : FileClose(1) : Catch : End Try
            ' With DeleteOriginalfiles 0 the file stays in place with a .yyyyMMddHHmmss suffix.
            ' Otherwise it moves to the Params.sikind path with that timestamp and an underscore
            ' in front of its name, and a failed move is ignored.
            If Params.DeleteOriginalfiles = 0 Then
                Rename(Me.IndexFileName, Me.IndexFileName & "." & Format(Now(), "yyyyMMddHHmmss"))
            Else
                Try
                    File.SetAttributes(IndexFileName, FileAttributes.Normal)
                Catch : End Try
                Try
                    File.Move(IndexFileName, Params.sikind & Now.ToString("yyyyMMddHHmmss") & "_" & Path.GetFileName(IndexFileName))
                Catch : End Try
            End If
        End Try

    End Function
    ''' <summary>
    ''' Copies the raw index file into column 7 of the import_job row for Journal.JournalNr. Every
    ''' error, including a missing row, is swallowed, so this step never stops the file from being
    ''' read.
    ''' </summary>
    Private Sub Index_Datei_Sichern(ByVal filename As String)
        Try
            Dim vSelectStatement As String = "Select * from Import_Job where Import_JobNr = " & LTrim(Str(Journal.JournalNr))
            Dim sqlConnection As New SqlConnection()
            ' Given a connection string, the adapter creates and manages its own connection for
            ' Fill and Update.
            Dim sqlDataAdapter As New SqlDataAdapter(vSelectStatement, sConnectionString_journale)
            Dim sqlCommandBuilder As New SqlCommandBuilder(sqlDataAdapter)
            Dim sqlDataSet As New DataSet()

            'Open the image to be stored in the database
            Dim fs As New FileStream(filename, FileMode.Open, FileAccess.Read)
            Dim imgByteArr(fs.Length - 1) As Byte
            Try
                fs.Read(imgByteArr, 0, fs.Length)
                fs.Close()

                sqlConnection.ConnectionString = sConnectionString_journale
                sqlConnection.Open()
                sqlDataAdapter.Fill(sqlDataSet, "docs")

                Dim r As DataRow
                r = sqlDataSet.Tables(0).Rows(0)
                r(7) = imgByteArr
                sqlDataAdapter.Update(sqlDataSet, "docs")

            Catch ex As Exception

            End Try
            fs = Nothing
            sqlDataSet = Nothing
            sqlDataAdapter = Nothing
            sqlConnection.Close()
            sqlConnection = Nothing
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Replaces the tables of idxds with a one-row table in the column layout of canonstruktur.xml.
    ''' Every template column starts as "", and values from the first input row overwrite the
    ''' columns with the same name. An input column missing from the template throws before the
    ''' Clear, so idxds stays as it was.
    ''' </summary>
    Private Sub map_iris_struktur(ByRef idxds As DataSet)
        Dim x As System.Data.DataSet
        x = New DataSet
        x.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "\canonstruktur.xml")

        Dim NRow As System.Data.DataRow
        NRow = x.Tables(0).NewRow

        Dim dc As DataColumn
        For Each dc In x.Tables(0).Columns
            NRow.Item(dc.ColumnName) = ""
        Next

        For Each dc In idxds.Tables(0).Columns
            NRow.Item(dc.ColumnName) = idxds.Tables(0).Rows(0).Item(dc.ColumnName)
        Next
        x.Tables(0).Rows.Clear()
        x.Tables(0).Rows.Add(NRow)

        idxds.Tables.Clear()
        ' A table can belong to only one DataSet, so a copy is added before x is disposed.
        idxds.Tables.Add(x.Tables(0).Copy)
        x.Dispose()
    End Sub
    ''' <summary>
    ''' Works like map_iris_struktur with the edkb08struktur.xml layout plus six added columns, but
    ''' skips without error any input column that the template lacks.
    ''' </summary>
    Private Sub map_iris_LSV(ByRef idxds As DataSet)
        Dim x As System.Data.DataSet
        x = New DataSet
        x.ReadXml(AppDomain.CurrentDomain.BaseDirectory & "\edkb08struktur.xml")
        x.Tables(0).Columns.Add("DOKUMENTWERT21")
        x.Tables(0).Columns.Add("DOKUMENTWERT22")
        x.Tables(0).Columns.Add("DOKUMENTWERT23")
        x.Tables(0).Columns.Add("DOKUMENTWERT24")
        x.Tables(0).Columns.Add("DOKUMENTWERT25")
        x.Tables(0).Columns.Add("Stapelkennung")
        Dim NRow As System.Data.DataRow
        NRow = x.Tables(0).NewRow

        Dim dc As DataColumn
        For Each dc In x.Tables(0).Columns
            NRow.Item(dc.ColumnName) = ""
        Next

        For Each dc In idxds.Tables(0).Columns
            Try
                NRow.Item(dc.ColumnName) = idxds.Tables(0).Rows(0).Item(dc.ColumnName)
            Catch
            End Try
        Next
        ' The ersteller column takes the value of the input's Benutzer column.
        NRow.Item("ersteller") = idxds.Tables(0).Rows(0).Item("Benutzer")
        ' Input columns 11 to 33 become DOKUMENTWERT1 to DOKUMENTWERT23 as "name;value"; for
        ' example, column 11 fills DOKUMENTWERT1. The input needs at least 34 columns, or the loop
        ' throws.
        For x1 As Integer = 11 To 33
            NRow.Item("DOKUMENTWERT" & (x1 - 10).ToString()) = idxds.Tables(0).Columns(x1).ColumnName & ";" & idxds.Tables(0).Rows(0).Item(x1).ToString()
        Next
        x.Tables(0).Rows.Clear()
        x.Tables(0).Rows.Add(NRow)

        idxds.Tables.Clear()
        idxds.Tables.Add(x.Tables(0).Copy)
        x.Dispose()
    End Sub
    ''' <summary>
    ''' Replaces every ampersand with an entity reference, so that text with bare ampersands can be
    ''' read as XML.
    ''' </summary>
    Private Function parsexml(ByVal istr As String) As String
        istr = istr.Replace("&", "&amp;")
        Return (istr)
    End Function
    Private Sub xmlinput()

        Dim indexdaten As DataSet
        Dim line As String
        Try

            indexdaten = New DataSet
            Try
                indexdaten.ReadXml(Me.IndexFileName)
            Catch
                ' Fallback when ReadXml fails: the file is rewritten line by line with & escaped
                ' and read again; a second failure reaches the outer Catch. File numbers 21 and 22
                ' do not clash with number 1 used in getindexdata.
                FileOpen(21, Me.IndexFileName, OpenMode.Input)
                FileOpen(22, Me.IndexFileName & ".tmp", OpenMode.Output)
                While Not EOF(21)
                    line = LineInput(21)
                    PrintLine(22, parsexml(line))
                End While
                FileClose(21)
                FileClose(22)
                System.IO.File.Delete(Me.IndexFileName)
                Rename(Me.IndexFileName & ".tmp", Me.IndexFileName)
                indexdaten.ReadXml(Me.IndexFileName)

            End Try
            Try
                ' The source application is read from the first row of the first table. Mapping
                ' errors are swallowed, which leaves the data as it was read.
                If Canon_Herkunft(indexdaten.Tables(0).Rows(0).Item("Herkunftsapplikation")) Then
                    If indexdaten.Tables(0).Rows(0).Item("Herkunftsapplikation") = _
                        "IRIS_FORMS_LSV" Then
                        map_iris_LSV(indexdaten)
                    Else
                        map_iris_struktur(indexdaten)
                    End If
                End If
            Catch ex1 As Exception

            End Try
            Dim index As Integer
            ' The first table with more than 20 columns becomes Indexdata. If no table qualifies,
            ' Indexdata keeps the Nothing set by getindexdata.
            For index = 0 To indexdaten.Tables.Count - 1
                If indexdaten.Tables(index).Columns.Count > 20 Then
                    Me.Indexdata = indexdaten.Tables(index)
                    Exit For
                End If
            Next

        Catch ex As Exception
            Journal.Insert_Journal("", "", "", Me.IndexFileName, 16, "Fehler beim einlesen der XML-Datei: " & "  " & ex.Message, "", "")
        End Try

    End Sub
    ''' <summary>
    ''' Loads the column layout from TabStruktur_Delimited_Import.xml next to the executable and
    ''' drops the template's first row, so that row does not count as read data in getindexdata.
    ''' </summary>
    Private Sub Datentabelle_Erstellen()
        Try
            Dim x As System.Data.DataSet
            x = New DataSet
            x.ReadXml(DivFnkt.ApplicationPath() & "TabStruktur_Delimited_Import.xml")
            Indexdata = x.Tables(0)
            Indexdata.Rows(0).Delete()
        Catch ex As Exception
            Journal.Insert_Journal("", "", "", "", 16, "Fehler beim Erstellen der Initialiseriungstabelle mit der XML-Struktur" & ex.Message, "", "")
        End Try
    End Sub
    Private Sub Indexwerte_Einlesen(ByVal s As String)
        Splitline = SplitDelimitedLine(s, ",", """")
        Insert_Into_DB(Splitline)
    End Sub
    ''' <summary>
    ''' Fills columns in order from the 1-based collection and pads missing trailing columns with
    ''' "", so three fields in five columns give "a", "b", "c", "", "". A line with more fields than
    ''' columns throws, and it is logged with the number of the failing field and not added.
    ''' </summary>
    Private Sub Insert_Into_DB(ByVal data As Collection)
        Dim lst As Integer
        Try
            Dim Anzahlfelder As Integer = Indexdata.Columns.Count
            Dim x(Anzahlfelder - 1) As Object

            For lst = 0 To Anzahlfelder - 1
                x(lst) = ""
            Next
            Dim Datenteile As Integer
            Datenteile = data.Count
            For lst = 1 To Datenteile
                x(lst - 1) = data.Item(lst)
            Next
            Indexdata.Rows.Add(x)

        Catch ex As Exception
            Journal.Insert_Journal("", "", "", "", 16, "Fehler beim Einlesen der Indexdaten: RecordNr:" & Str(lst) & ": " & ex.Message, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Splits on Delimiter while honouring Qualifier quotes. Quote characters are never kept, and a
    ''' delimiter inside quotes neither ends the field nor is added to it, so a,"b,c",d gives a, bc
    ''' and d. A line that ends inside an open quote loses its last field.
    ''' </summary>
    Private Function SplitDelimitedLine(ByVal CurrentLine As String, _
    ByVal Delimiter As String, ByVal Qualifier As String) As Collection
        Dim tmpCollection As New Collection
        Dim CurrentChar As Char
        Dim ReadingData As Boolean = True
        Dim CurrentChunk As String = ""
        Dim Count As Integer = 0
        Dim idx As Integer
        Try

            For idx = 1 To Len(CurrentLine)
                'Get a read on what the current char is all about
                CurrentChar = Mid(CurrentLine, idx, 1)
                'What are we looking at?
                Select Case CurrentChar
                    Case Qualifier
                        'A Quote Character => toggle the quote flag
                        If ReadingData Then
                            ReadingData = False
                        Else
                            ReadingData = True
                        End If
                    Case Delimiter
                        'A separator?  (Assuming there can only be one of these)
                        If ReadingData Then
                            'This is the end of a chunk, save it out
                            tmpCollection.Add(CurrentChunk)
                            'Empty the chunk holding space
                            CurrentChunk = ""
                            'Increment the expected items in the line
                            Count = Count + 1
                        End If
                    Case Else
                        'This should be some data
                        CurrentChunk = CurrentChunk & CurrentChar
                End Select
            Next
            If ReadingData Then
                tmpCollection.Add(CurrentChunk)
            End If

            Return tmpCollection
        Catch ex As Exception
            Journal.Insert_Journal("", "", "", "", 16, "Fehler beim Einlesen der Indexdaten: " & ex.Message, "", "")
            SplitDelimitedLine = New Collection
        End Try
    End Function
End Class
