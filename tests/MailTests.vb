''' <summary>
''' Tests the mail sent on an address change through the stubs SMTP server. MailOn saves mail
''' settings, restarts the window and adds the account. Each test then compares mailbox.txt before
''' and after its updates.
''' </summary>
Public Class MailTests
    Inherits StubTest

    Private Shared ReadOnly Mailbox As String = IO.Path.Combine(Stubs, "mailbox.txt")

    Private Shared Function Mail() As String
        Return If(IO.File.Exists(Mailbox), IO.File.ReadAllText(Mailbox), "")
    End Function

    'Turns the e-mail on in the main window, restarts it (the saved settings come back) and adds the account
    Private Function MailOn(ByVal password As String) As FDNSUpdate.frmMain
        Dim main = StartMain()
        main.chkMail.Checked = True
        main.txtGmail.Text = "fdns.user@gmail.com"
        main.txtGpwd.Text = password
        main.btnSaveMail.PerformClick()
        ' Forces a fresh Load, so the asserts below check that chkMail and the decrypted password
        ' came back from the registry.
        Forms.frmMain = Nothing
        main = AddAccount()
        Assert.True(main.chkMail.Checked)
        Assert.Equal(password, main.txtGpwd.Text)
        Return main
    End Function

    <Fact>
    Public Sub AddressChangeMailsTheOldAndTheNewAddressOnce()
        Dim main = MailOn("mailpass")
        Dim old As String = main.lblIP.Text.Replace("Current IP: ", "")
        Dim ip As String = "203.0.113." & New Random().Next(100, 250)
        Dim before As String = Mail()
        WithSetting("address", ip, Sub()
                                       main.btnUpdate.PerformClick()
                                       'No change on the next update: no mail
                                       main.btnUpdate.PerformClick()
                                   End Sub)
        ' Only what this test's updates appended.
        Dim sent As String = Mail().Substring(before.Length)
        ' One Subject line means one message for two updates.
        Assert.Single(Text.RegularExpressions.Regex.Matches(sent, "^Subject: ", Text.RegularExpressions.RegexOptions.Multiline))
        Assert.Contains("Old IP: " & old & vbLf & "New IP: " & ip, sent)
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsTheErrorAndDeliversNothing()
        Dim main = MailOn("wrong")
        Dim before As String = Mail()
        Dim said As String = Nothing
        ' The server rejects the password with 535, which the program shows in a message box.
        WithSetting("address", "203.0.113.9", Sub() said = Answer("OK", AddressOf main.btnUpdate.PerformClick))
        Assert.Contains("535", said)
        Assert.Equal(before, Mail())
        ' lblIP is set before mailing, so it shows the new address although no mail went out.
        Assert.Equal("Current IP: 203.0.113.9", main.lblIP.Text)
    End Sub
End Class
