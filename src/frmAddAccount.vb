Imports System.Text

''' <summary>
''' Takes an account user name and password, turns them into a hash, downloads the account's dynamic
''' DNS record list into urls.txt, and then has the main form load that list and update the IP.
''' </summary>
Public Class frmAddAccount

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds "user|password", UTF-8 encodes it, hashes it with ComputeHashValue, and turns the
    ''' hash into lowercase hex with no dashes. For example, bytes 0A FF become "0A-FF" and then
    ''' "0aff". That text is sent as the sha query value.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim userName As String = txtUserName.Text
        Dim password As String = txtPwd.Text
        Dim info As String = userName + "|" + password
        Dim encoding As New UTF8Encoding()
        Dim data As Byte() = encoding.GetBytes(info)
        Dim hashBytes As Byte() = FDNSUpdate.update.ComputeHashValue(data)
        Dim accpHash As String = noDashes(BitConverter.ToString(hashBytes))
        Dim downRec As String = "http://freedns.afraid.org/api/?action=getdyndns&sha=" + accpHash
        ' The folder must exist before anything can be saved into it. An old urls.txt is deleted
        ' first because DownloadFile without an overwrite flag throws if the target file already
        ' exists.
        If My.Computer.FileSystem.DirectoryExists(FDNSUpdate.update.urlPath) = False Then
            My.Computer.FileSystem.CreateDirectory(FDNSUpdate.update.urlPath)
        End If
        If My.Computer.FileSystem.FileExists(FDNSUpdate.update.urlPath + "urls.txt") Then
            My.Computer.FileSystem.DeleteFile(FDNSUpdate.update.urlPath + "urls.txt")
        End If
        My.Computer.Network.DownloadFile(downRec, FDNSUpdate.update.urlPath + "urls.txt")
        While Not My.Computer.FileSystem.FileExists(FDNSUpdate.update.urlPath + "urls.txt")
            Me.Cursor = Cursors.WaitCursor
        End While
        Me.Cursor = Cursors.Default
        ' Reads the new list, records in the registry that an account was added, makes sure
        ' updating is enabled, and runs an update straight away.
        FDNSUpdate.update.LoadUrlInfo()
        My.Computer.Registry.SetValue(frmMain.rKey, "accAdded", 1)
        If frmMain.btnUpdate.Enabled = False Then
            frmMain.btnUpdate.Enabled = True
        End If
        frmMain.UpdateIP()
        Me.Close()
    End Sub
    Private Function noDashes(ByVal text As String) As String
        While text.Contains("-")
            text = text.Replace("-", "")
        End While
        Return text.ToLower()
    End Function

    ''' <summary>
    ''' Pressing Enter in the password box does the same as clicking OK.
    ''' </summary>
    Private Sub txtPwd_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPwd.KeyUp
        If e.KeyCode = Keys.Enter Then
            btnOK_Click(Me, New EventArgs)
        End If
    End Sub

    Private Sub frmAddAccount_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.Focused Then
            Me.Focus()
            txtUserName.Focus()
        End If
    End Sub
End Class
