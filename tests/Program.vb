' The program's parts as the program joins them: its default forms, its registry keys and its message boxes.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public MustInherit Class ProgramTest
    Implements IDisposable

    Friend ReadOnly Forms As Global.FDNSUpdate.My.MyProject.MyForms = Global.FDNSUpdate.My.MyProject.Forms

    'Each test starts from an empty registry, as on a new machine
    Public Sub New()
        Registry.CurrentUser.DeleteSubKeyTree("Software\FDNS Update", False)
        Registry.ClassesRoot.DeleteSubKeyTree("Microsoft.ApplicationHost.UDNS", False)
    End Sub

    Friend Function StartMain() As Global.FDNSUpdate.frmMain
        Forms.frmMain.Show()
        Return Forms.frmMain
    End Function

    'Answers the message box that job shows with the button of that text, and returns what it said
    Protected Shared Function Answer(ByVal button As String, ByVal job As Action) As String
        Dim said As String = Nothing
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.GetType().Name = "MessageBoxForm" Then
                                       t.Stop()
                                       said = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
                                       For Each c As Control In f.Controls
                                           If c.Text.Replace("&", "") = button Then CType(c, Button).PerformClick()
                                       Next
                                       f.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        job()
        t.Dispose()
        Return said
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Forms.frmReg = Nothing
        Forms.frmAddAccount = Nothing
        Forms.frmMain = Nothing
    End Sub
End Class

'Tests of the jobs that reach the stand-ins in stubs/ (started by stubs/start, reached through http_proxy)
Public MustInherit Class StubTest
    Inherits ProgramTest

    Protected Shared ReadOnly Stubs As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs"))

    'Runs job with key set to value in the stand-ins' settings, then puts the settings back
    Protected Shared Sub WithSetting(ByVal key As String, ByVal value As String, ByVal job As Action)
        Dim file As String = IO.Path.Combine(Stubs, "settings.txt")
        Dim settings As String = IO.File.ReadAllText(file)
        IO.File.WriteAllText(file, Text.RegularExpressions.Regex.Replace(settings, "(?m)^" & key & " = .*$", key & " = " & value))
        Try
            job()
        Finally
            IO.File.WriteAllText(file, settings)
        End Try
    End Sub

    'Adds the stand-ins' FreeDNS account through the main window's Add Account
    Friend Function AddAccount() As Global.FDNSUpdate.frmMain
        Dim main = StartMain()
        main.btnAddAccount.PerformClick()
        Forms.frmAddAccount.txtUserName.Text = "alice"
        Forms.frmAddAccount.txtPwd.Text = "secret"
        Forms.frmAddAccount.btnOK.PerformClick()
        Return main
    End Function
End Class
