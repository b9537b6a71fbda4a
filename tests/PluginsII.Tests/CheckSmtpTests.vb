Imports PelveNia.Common

' P8 CheckSmtp (017): a test mail through the SMTP server on 127.0.0.1 (exim4, tools/peers.sh);
' 0 when sent, 2 on error. The Free edition refuses the check, so each test sets the edition itself.
Public Class CheckSmtpTests
    Inherits LiteEdition

    Public Sub New()
        MyBase.New("CheckSmtp")
    End Sub

    Private Shared Function Check(ByVal Server As String) As PluginMGMT.Check_Plugin
        Check = Load("CheckSmtp", "017_HMPlugin")
        Assert.True(clsFeatureLockUnlock.CheckFeature(Check.Name))
        Configure(Check, "SmtpServer=" & Server, "EmailFrom=pelvenia@localhost", "EmailTo=pluginsii@localhost", "Hostname=pluginsii")
        Check.CheckNow()
    End Function

    <Fact>
    Public Sub TestMailIsSentThroughTheServer()
        Dim Plugin = Check("127.0.0.1")
        Assert.Equal(0, Plugin.LastStatus)
        Assert.Equal("Mail sent through SMTP server: 127.0.0.1", Plugin.LastStatusDetails)
        Dim Mailbox As String = ""
        For Wait As Integer = 1 To 100 ' exim delivers in the background
            If IO.File.Exists("/var/lib/pelvenia-smtp/mail/mailbox") Then Mailbox = IO.File.ReadAllText("/var/lib/pelvenia-smtp/mail/mailbox")
            If Mailbox.Contains("Subject: PelveNia CheckSmtp test from pluginsii") Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Contains("Subject: PelveNia CheckSmtp test from pluginsii", Mailbox)
    End Sub

    <Fact>
    Public Sub ServerThatCannotBeReachedIsCritical()
        Dim Plugin = Check("no-such-host.invalid")
        Assert.Equal(2, Plugin.LastStatus)
        Assert.Equal("Failed to send mail through SMTP server: no-such-host.invalid", Plugin.LastStatusDetails)
    End Sub
End Class
