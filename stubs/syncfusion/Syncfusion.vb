' Stand-in for Syncfusion PDF (Syncfusion.Pdf, Syncfusion.Pdf.Graphics, Syncfusion.Licensing), which is not served.
' Only the members EDKB02DMSIL.Create_BCK_Dummy and OnStart call. The pages are written as real PDFs through PDFsharp 6.2.4,
' Helvetica is served from Debian's fonts-liberation (Liberation Sans). The licence check stays in force: no key is
' accepted, so every page carries a visible unlicensed mark.
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts

Namespace Syncfusion.Licensing

    Public Class SyncfusionLicenseProvider
        ' There is no valid key for this stand-in: the key is neither stored nor checked, the state stays unlicensed.
        Public Shared Sub RegisterLicense(key As String)
        End Sub
    End Class

End Namespace

Namespace Syncfusion.Pdf

    Public Class PdfDocument
        Public ReadOnly Property Pages As New PdfDocumentPageCollection

        Public Sub Save(path As String)
            Graphics.LiberationFontResolver.Register()
            Dim doc As New PdfSharp.Pdf.PdfDocument
            For Each p As PdfPageBase In Pages.List
                Dim pg As PdfSharp.Pdf.PdfPage = doc.AddPage()
                pg.Size = PdfSharp.PageSize.A4
                Using g As XGraphics = XGraphics.FromPdfPage(pg)
                    For Each t As Graphics.PdfGraphics.TextItem In p.Graphics.Items
                        g.DrawString(t.Text, New XFont("Helvetica", t.Font.Size), t.Brush.Brush, t.Point.X, t.Point.Y, XStringFormats.TopLeft)
                    Next
                    ' Unlicensed mark (the licence provider never accepts a key)
                    g.DrawString("Unlicensed - Syncfusion stand-in", New XFont("Helvetica", 10), XBrushes.Black,
                                 20, pg.Height.Point - 20, XStringFormats.BottomLeft)
                End Using
            Next
            doc.Save(path)
            doc.Close()
        End Sub

        Public Sub Close(completely As Boolean)
            Pages.List.Clear()
        End Sub
    End Class

    Public Class PdfDocumentPageCollection
        Friend ReadOnly List As New List(Of PdfPageBase)

        Public Function Add() As PdfPageBase
            Dim p As New PdfPageBase
            List.Add(p)
            Return p
        End Function
    End Class

    Public Class PdfPageBase
        Public ReadOnly Property Graphics As New Graphics.PdfGraphics
    End Class

End Namespace

Namespace Syncfusion.Pdf.Graphics

    Public Class PdfGraphics
        Friend Class TextItem
            Friend Text As String, Font As PdfFont, Brush As PdfBrush, Point As System.Drawing.PointF
        End Class
        Friend ReadOnly Items As New List(Of TextItem)

        ' The point is the top-left corner of the text, in points from the top-left of the page.
        Public Sub DrawString(s As String, font As PdfFont, brush As PdfBrush, point As System.Drawing.PointF)
            Items.Add(New TextItem With {.Text = s, .Font = font, .Brush = brush, .Point = point})
        End Sub
    End Class

    Public Enum PdfFontFamily
        Helvetica = 0
    End Enum

    Public MustInherit Class PdfFont
        Public ReadOnly Property Size As Single
        Protected Sub New(size As Single)
            Me.Size = size
        End Sub
    End Class

    Public Class PdfStandardFont
        Inherits PdfFont
        Public Sub New(fontFamily As PdfFontFamily, size As Single)
            MyBase.New(size)
        End Sub
    End Class

    Public Class PdfBrush
        Friend ReadOnly Brush As XBrush
        Friend Sub New(b As XBrush)
            Brush = b
        End Sub
    End Class

    Public NotInheritable Class PdfBrushes
        Public Shared ReadOnly Property Black As New PdfBrush(XBrushes.Black)
    End Class

    ' Serves Liberation Sans (Debian fonts-liberation) for Helvetica; PDFsharp needs a resolver outside Windows.
    Friend Class LiberationFontResolver
        Implements IFontResolver
        Private Const FontFile As String = "/usr/share/fonts/truetype/liberation/LiberationSans-Regular.ttf"
        Private Shared ReadOnly Lock As New Object

        Friend Shared Sub Register()
            SyncLock Lock
                If Not TypeOf GlobalFontSettings.FontResolver Is LiberationFontResolver Then
                    GlobalFontSettings.FontResolver = New LiberationFontResolver
                End If
            End SyncLock
        End Sub

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo("LiberationSans")
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes(FontFile)
        End Function
    End Class

End Namespace
