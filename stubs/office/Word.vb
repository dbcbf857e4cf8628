' Stand-in for Microsoft.Office.Interop.Word (Word through COM): only the members the service calls.
' Export to PDF is handed on to LibreOffice headless (see Soffice.vb).
Namespace Microsoft.Office.Interop.Word

    Public Enum WdAlertLevel
        wdAlertsNone = 0
    End Enum

    Public Enum WdExportFormat
        wdExportFormatPDF = 17
    End Enum

    Public Class Application
        Public Property DisplayAlerts As WdAlertLevel
        Public ReadOnly Property Documents As New Documents

        Public Sub Quit(Optional SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Documents
        Public Function Open(FileName As Object) As Document
            Return New Document(Soffice.CheckInput(CStr(FileName)))
        End Function
    End Class

    Public Class Document
        Private ReadOnly Path As String
        Friend Sub New(file As String)
            Path = file
        End Sub

        Public Sub ExportAsFixedFormat(OutputFileName As String, ExportFormat As WdExportFormat)
            Soffice.ToPdf(Path, OutputFileName)
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
        End Sub
    End Class

End Namespace
