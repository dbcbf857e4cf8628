' Stand-in for Microsoft.Office.Interop.Excel (Excel through COM): only the members the service calls.
' Export to PDF is handed on to LibreOffice headless (see Soffice.vb); cell values are read with DocumentFormat.OpenXml.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlFixedFormatType
        xlTypePDF = 0
    End Enum

    Public Enum XlFixedFormatQuality
        xlQualityStandard = 0
    End Enum

    Public Class Application
        Public Property DisplayAlerts As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        ' The workbook opened last (Open makes the new one active).
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.List.LastOrDefault()
            End Get
        End Property

        Public Sub Quit()
            Workbooks.List.Clear()
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly List As New List(Of Workbook)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>
        ''' Only a 1-based number works here: a workbook name, which Excel also accepts, fails in
        ''' CInt.
        ''' </summary>
        Default Public ReadOnly Property Item(index As Object) As Workbook
            Get
                Return List(CInt(index) - 1)
            End Get
        End Property

        Public Function Open(Filename As String) As Workbook
            Dim wb As New Workbook(Me, Soffice.CheckInput(Filename))
            List.Add(wb)
            Return wb
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly Owner As Workbooks
        Friend ReadOnly Path As String

        Friend Sub New(books As Workbooks, file As String)
            Owner = books
            Path = file
        End Sub

        Public ReadOnly Property Worksheets As New Sheets(Me)

        ''' <summary>
        ''' SaveChanges is ignored and nothing is written, whereas Excel saves when it is True.
        ''' </summary>
        Public Sub Close(Optional SaveChanges As Object = Nothing)
            Owner.List.Remove(Me)
        End Sub

        ''' <summary>
        ''' Type and Quality are ignored, so every export is a PDF.
        ''' </summary>
        Public Sub ExportAsFixedFormat(Type As XlFixedFormatType, Filename As Object, Optional Quality As Object = Nothing)
            Soffice.ToPdf(Path, CStr(Filename))
        End Sub

        ' Opens the file read-only for one look-up; the file stays free for others.
        Friend Function OpenXml() As SpreadsheetDocument
            Dim fs As New FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Try
                Return SpreadsheetDocument.Open(fs, False)
            Catch
                fs.Dispose()
                Throw
            End Try
        End Function
    End Class

    Public Class Sheets
        Private ReadOnly Book As Workbook
        Friend Sub New(wb As Workbook)
            Book = wb
        End Sub

        ' By 1-based number or by sheet name.
        Default Public ReadOnly Property Item(index As Object) As Worksheet
            Get
                Using doc As SpreadsheetDocument = Book.OpenXml()
                    Dim names As List(Of String) = doc.WorkbookPart.Workbook.Sheets.Elements(Of Sheet)().Select(Function(s) s.Name.Value).ToList()
                    If TypeOf index Is String Then
                        Dim n As String = names.FirstOrDefault(Function(s) String.Equals(s, CStr(index), StringComparison.OrdinalIgnoreCase))
                        If n Is Nothing Then Throw New ArgumentException("Tabellenblatt nicht gefunden: " & CStr(index))
                        Return New Worksheet(Book, n)
                    End If
                    Return New Worksheet(Book, names(CInt(index) - 1))
                End Using
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Book As Workbook
        Friend ReadOnly Name As String
        Friend Sub New(wb As Workbook, sheetName As String)
            Book = wb
            Name = sheetName
        End Sub

        ' An A1 reference such as "B3".
        Public ReadOnly Property Range(Cell1 As Object) As Range
            Get
                ' Only a single cell reference is matched: a range such as "A1:B2", which Excel
                ' accepts, gives Nothing from Value.
                Return New Range(Me, CStr(Cell1).Replace("$", "").Trim().ToUpperInvariant())
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly Sheet As Worksheet
        Private ReadOnly Ref As String
        Friend Sub New(ws As Worksheet, cellRef As String)
            Sheet = ws
            Ref = cellRef
        End Sub

        ' Number as Double, text as String, Nothing when the cell is empty.
        Public ReadOnly Property Value As Object
            Get
                Using doc As SpreadsheetDocument = Sheet.Book.OpenXml()
                    Dim wbp As WorkbookPart = doc.WorkbookPart
                    Dim s As Sheet = wbp.Workbook.Sheets.Elements(Of Sheet)().First(Function(x) x.Name.Value = Sheet.Name)
                    Dim wsp As WorksheetPart = CType(wbp.GetPartById(s.Id.Value), WorksheetPart)
                    Dim c As Cell = wsp.Worksheet.Descendants(Of Cell)().FirstOrDefault(Function(x) x.CellReference IsNot Nothing AndAlso x.CellReference.Value = Ref)
                    If c Is Nothing Then Return Nothing
                    If c.DataType IsNot Nothing AndAlso c.DataType.Value = CellValues.InlineString Then
                        Return If(c.InlineString Is Nothing, Nothing, c.InlineString.InnerText)
                    End If
                    If c.CellValue Is Nothing Then Return Nothing
                    Dim v As String = c.CellValue.Text
                    If c.DataType Is Nothing OrElse c.DataType.Value = CellValues.Number Then
                        Return Double.Parse(v, Globalization.CultureInfo.InvariantCulture)
                    ElseIf c.DataType.Value = CellValues.SharedString Then
                        Return wbp.SharedStringTablePart.SharedStringTable.Elements(Of SharedStringItem)().ElementAt(CInt(v)).InnerText
                    ElseIf c.DataType.Value = CellValues.Boolean Then
                        Return v = "1"
                    End If
                    Return v
                End Using
            End Get
        End Property
    End Class

End Namespace
