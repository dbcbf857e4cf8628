''' <summary>
''' Stand-in for Microsoft.VisualBasic.Interaction.Shell, which under Mono cannot start a command file
''' (dtotransfer.cmd of Send_DTO ends in FileNotFoundException): runs the file with /bin/sh. As a member of
''' the project's namespace it is found before the imported Interaction.Shell.
''' </summary>
Public Module ShellStandin

    ''' <summary>Like Interaction.Shell: 0 when waited for and ended in time, otherwise the process id.</summary>
    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Dim psi As New ProcessStartInfo("/bin/sh", """" & PathName & """")
        psi.UseShellExecute = False
        psi.CreateNoWindow = (Style = AppWinStyle.Hide)
        Dim p As Process = Process.Start(psi)
        If Wait AndAlso p.WaitForExit(Timeout) Then Return 0
        Return p.Id
    End Function

End Module
