''' <summary>
''' Main window of the dynamic DNS updater. Load writes the first-start date under rKey once,
''' restores the trial and account flags and the saved mail settings, and, when unregistered with no
''' trial days left, hides itself behind frmReg. UpdateIP reads the current address, calls each
''' listed domain's update URL, mails the old and new address when it differs from the saved lastIP,
''' then saves the new one. State is shared through registry values under rKey and appKey and
''' through update.MailOnIPChange, which Load and btnSaveMail both copy from chkMail.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' rKey keeps the trial values (id, tKeyEnt, accAdded) apart from appKey, which holds mail
    ''' settings, lastIP and owner.
    ''' </summary>
    Public Const rKey As String = "HKEY_CLASSES_ROOT\Microsoft.ApplicationHost.UDNS\CLSID"
    Public Const appKey As String = "HKEY_CURRENT_USER\Software\FDNS Update"
    Public urlList As New List(Of String)

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'The trial begins on the first start
        If My.Computer.Registry.GetValue(rKey, "id", Nothing) Is Nothing Then
            My.Computer.Registry.SetValue(rKey, "id", Date.Today.ToString("yyyy-MM-dd"))
        End If
        ' A missing value reads as 0, so the flag stays False; with it set, the same 10-day-old
        ' start shows 35 days instead of 20.
        FDNSUpdate.update.tempKeyEntered = (CInt(My.Computer.Registry.GetValue(rKey, "tKeyEnt", 0)) = 1)
        If CInt(My.Computer.Registry.GetValue(rKey, "accAdded", 0)) = 1 Then
            ' Restores the domains saved earlier; on the next start they show up in lstURLs with
            ' status "Not Updated".
            FDNSUpdate.update.AddUrls()
        End If
        txtGmail.Text = My.Computer.Registry.GetValue(appKey, "gmail", "")
        ' Decrypted only when something was saved, so psDecrypt never receives Nothing.
        If My.Computer.Registry.GetValue(appKey, "gpwd", Nothing) IsNot Nothing Then
            txtGpwd.Text = FDNSUpdate.update.psDecrypt(My.Computer.Registry.GetValue(appKey, "gpwd", Nothing))
        End If
        chkMail.Checked = (CInt(My.Computer.Registry.GetValue(appKey, "mailOnIPChange", 0)) = 1)
        FDNSUpdate.update.MailOnIPChange = chkMail.Checked
        SetupAbout()
        ' Zero counts as expired as well as negatives. Opacity 0 hides the window while it stays
        ' the loaded form, and frmReg is shown over it.
        If Not FDNSUpdate.update.isRegistered() AndAlso CInt(FDNSUpdate.update.DaysLeft()) <= 0 Then
            Me.Opacity = 0
            frmReg.Show()
        End If
    End Sub

    Public Sub SetupAbout()
        If FDNSUpdate.update.isRegistered() Then
            lblAbout.Text = "Registered to " & My.Computer.Registry.GetValue(appKey, "owner", "")
        Else
            lblAbout.Text = "Trial version: " & FDNSUpdate.update.DaysLeft() & " days left"
        End If
    End Sub

    Public Sub UpdateIP()
        Dim ip As String = FDNSUpdate.update.currentIPAddress()
        lblIP.Text = "Current IP: " & ip
        'Call each domain's update URL and show its answer in the row's Status column
        For Each row As ListViewItem In lstURLs.Items
            ' Column 2 holds the update URL and column 1 the status. A failing request throws out
            ' of the loop, leaving later rows as they were and skipping the mail and the lastIP
            ' save.
            row.SubItems(1).Text = New System.Net.WebClient().DownloadString(row.SubItems(2).Text).Trim()
        Next
        'E-mail the user when the address differs from the one the previous update found
        Dim lastIP As String = My.Computer.Registry.GetValue(appKey, "lastIP", Nothing)
        ' On the first update lastIP is Nothing, which VB compares equal to "", so no mail goes
        ' out.
        If FDNSUpdate.update.MailOnIPChange AndAlso lastIP <> "" AndAlso ip <> lastIP Then
            FDNSUpdate.update.SendGmail(lastIP, ip)
        End If
        ' Saved after the comparison, so a second update at the same address finds no change and
        ' mails nothing.
        My.Computer.Registry.SetValue(appKey, "lastIP", ip)
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        UpdateIP()
    End Sub

    Private Sub btnAddAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAccount.Click
        frmAddAccount.Show()
    End Sub

    Private Sub btnRegister_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRegister.Click
        frmReg.Show()
    End Sub

    Private Sub btnSaveMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveMail.Click
        My.Computer.Registry.SetValue(appKey, "gmail", txtGmail.Text)
        My.Computer.Registry.SetValue(appKey, "gpwd", FDNSUpdate.update.psEncrypt(txtGpwd.Text))
        ' Stored as 1 or 0 because Load tests CInt(value) = 1.
        My.Computer.Registry.SetValue(appKey, "mailOnIPChange", If(chkMail.Checked, 1, 0))
        FDNSUpdate.update.MailOnIPChange = chkMail.Checked
    End Sub

    Private Sub btnCheckUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckUpdates.Click
        FDNSUpdate.update.CheckUpdates()
    End Sub
End Class
