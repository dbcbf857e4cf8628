''' <summary>
''' send_mail (issue 7): the PowerShell script from SendMail_PS reaches the SMTP stand-in.
''' </summary>
<Collection("Dienst")>
Public Class MailTests

    <Fact>
    Public Sub Mail_ohne_Anfuehrungszeichen_Backticks_und_Dollarzeichen()
        Dim absender As String = "mail-" & Guid.NewGuid.ToString("N") & "@localhost"
        Dim d As TestDienst = TestDienst.Starten("Sender", absender)
        d.send_mail("Fehler ""A"" 'B' `C` $D")

        Dim post As List(Of String) = Mails(absender, "Fehler A B C D")
        Assert.Equal(1, post.Count)
        Assert.Contains("To: edoka-support@localhost", post(0))
    End Sub
End Class
