''' <summary>
''' Handles license entry for the application. The OK handler first checks a reactivation counter in
''' the registry. It then treats the entered code as a temporary key if it equals the MD5 hash of
''' the trimmed user name, or as a full key if it equals the hash of that hash. Both accepted paths
''' store the owner, the key and the registered flags in the registry, make the main form visible,
''' refresh its About details and enable its update button. A rejected code clears the registered
''' flags and both text boxes. Cancel uses DaysLeft and the iRg flag to decide between closing this
''' form and ending the program.
''' </summary>
Public Class frmReg
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim trgVal As Integer
        Dim tKey As String
        ' The trg counter is only read here, never raised. A value of 11 or more blocks every
        ' further attempt, so 10 is the last allowed value.
        trgVal = CInt(My.Computer.Registry.GetValue(frmMain.rKey, "trg", Nothing))
        If trgVal >= 11 Then
            MsgBox("You have exceded the limit of 10 reactivations." + vbNewLine + "Please contact support@updater.example with your complete" + vbNewLine + "registation information to obtain a new license.", MsgBoxStyle.Critical, "FDNS Update")
            Exit Sub
        End If
        Dim rUser As String = Trim(txtUserName.Text)
        tKey = Trim(txtRg1.Text)
        ' A wtmp value of 1 means a temporary key was already accepted once, so any later
        ' temporary key is refused.
        Dim wtmp As Integer = CInt(My.Computer.Registry.GetValue(frmMain.rKey, "wtmp", Nothing))
        ' The temporary-key rule is tested first. A code matching the single hash never reaches
        ' the double-hash check.
        If isTempKey(rUser, tKey) = True Then
            If wtmp = 1 Then
                MsgBox("You cannot enter a new temp license to extend this application.", MsgBoxStyle.Critical, "FDNS Update")
                Exit Sub
            End If
            ' The temporary state is kept both in the shared update flag and in the registry value
            ' tKeyEnt, so the application can read it again later.
            FDNSUpdate.update.tempKeyEntered = True
            My.Computer.Registry.SetValue(frmMain.rKey, "tKeyEnt", 1)
            My.Computer.Registry.SetValue(frmMain.appKey, "owner", rUser)
            My.Computer.Registry.SetValue(frmMain.rKey, "rUser", rUser)
            My.Computer.Registry.SetValue(frmMain.rKey, "wtmp", 1)
            My.Computer.Registry.SetValue("HKEY_CLASSES_ROOT\Microsoft.ApplicationHost.UDNS\CLSID", "", "{110F787A-9AA5-4a7d-8AF7-C55C65BDE1EF}")
            My.Computer.Registry.SetValue("HKEY_CLASSES_ROOT\Microsoft.ApplicationHost.UDNS\CLSID", "rcd", tKey)
            MsgBox("Thank you for submitting a purchase order for FDNS Update." + vbNewLine + "Your 14 day extension begins now.", MsgBoxStyle.Information, "FDNS Update")
            If frmMain.Opacity = 0 Then
                frmMain.Opacity = 1
            End If
            My.Computer.Registry.SetValue(frmMain.rKey, "iRg", 1)
            My.Computer.Registry.SetValue(frmMain.appKey, "registered", 1)
            frmMain.SetupAbout()
            If frmMain.btnUpdate.Enabled = False Then
                frmMain.btnUpdate.Enabled = True
            End If
            Me.Close()
        Else
            ' tKeyEnt is cleared before the full key is checked, so a failed attempt also drops
            ' any earlier temporary state.
            My.Computer.Registry.SetValue(frmMain.rKey, "tKeyEnt", 0)
            ' Example: for user name " bob ", the key must equal the MD5 hash of the MD5 hash of
            ' "bob". The result is trimmed, and the comparison is an exact, case-sensitive string
            ' match.
            If Trim(FDNSUpdate.update.getMD5Hash(FDNSUpdate.update.getMD5Hash(rUser))) = tKey Then
                My.Computer.Registry.SetValue(frmMain.appKey, "owner", rUser)
                My.Computer.Registry.SetValue(frmMain.rKey, "rUser", rUser)
                ' Makes sure the subkey exists before its default and rcd values are written.
                ' ClassesRoot is closed in Finally so it is released even if creation throws.
                Try
                    My.Computer.Registry.ClassesRoot.CreateSubKey("Microsoft.ApplicationHost.UDNS\CLSID")
                Finally
                    My.Computer.Registry.ClassesRoot.Close()
                End Try
                My.Computer.Registry.SetValue("HKEY_CLASSES_ROOT\Microsoft.ApplicationHost.UDNS\CLSID", "", "{110F787A-9AA5-4a7d-8AF7-C55C65BDE1EF}")
                My.Computer.Registry.SetValue("HKEY_CLASSES_ROOT\Microsoft.ApplicationHost.UDNS\CLSID", "rcd", tKey)
                MsgBox("Thank you for registering FDNS Update", MsgBoxStyle.Exclamation, "FDNS Update")
                If frmMain.Opacity = 0 Then
                    frmMain.Opacity = 1
                End If
                My.Computer.Registry.SetValue(frmMain.rKey, "iRg", 1)
                My.Computer.Registry.SetValue(frmMain.appKey, "registered", 1)
                frmMain.SetupAbout()
                If frmMain.btnUpdate.Enabled = False Then
                    frmMain.btnUpdate.Enabled = True
                End If
                Me.Close()
            Else
                ' A wrong code also resets both registered flags, so an earlier registration is
                ' lost.
                My.Computer.Registry.SetValue(frmMain.rKey, "iRg", 0)
                My.Computer.Registry.SetValue(frmMain.appKey, "registered", 0)
                MsgBox("Incorrect registration code", MsgBoxStyle.Critical, "FDNS Update")
                txtRg1.Text = ""
                txtUserName.Text = ""
                Exit Sub
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Ends the whole program only when no days remain and iRg is 0. In every other case, only
        ' this form closes.
        If CInt(FDNSUpdate.update.DaysLeft()) <= 0 Then
            If My.Computer.Registry.GetValue(frmMain.rKey, "iRg", Nothing) = 0 Then
                End
            Else
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Function isTempKey(ByVal text As String, ByVal tKey As String) As Boolean
        ' Trims the computed hash but compares it with the key exactly, so the letter case of the
        ' key must match.
        If Trim(FDNSUpdate.update.getMD5Hash(text)) = tKey Then
            Return True
        End If
        Return False
    End Function

    Private Sub frmReg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
End Class
