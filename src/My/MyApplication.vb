' Shows a notice when the program is launched again while it is already running.
Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_StartupNextInstance(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            ' The message box appears in the first instance, and the new launch's arguments in e
            ' go unread.
            MsgBox("Only one instance of this program can run at a time.", MsgBoxStyle.OkOnly)
        End Sub

    End Class
End Namespace
