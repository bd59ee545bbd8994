''' <summary>
''' Tests the main window without the stubs server: trial start and day count, the temp-key bonus,
''' an expired trial handing over to frmReg, a refused second instance, and a refused registration
''' code. Each starts from a registry cleared by ProgramTest.
''' </summary>
Public Class MainWindowTests
    Inherits ProgramTest

    <Fact>
    Public Sub FirstStartBeginsTheTrial()
        Dim main = StartMain()
        Assert.Equal(Date.Today, CDate(Registry.GetValue(FDNSUpdate.frmMain.rKey, "id", Nothing)))
        ' Thirty days on the first start; with no account, btnUpdate stays disabled.
        Assert.Equal("Trial version: 30 days left", main.lblAbout.Text)
        Assert.False(main.btnUpdate.Enabled)
    End Sub

    <Fact>
    Public Sub TrialCountsDaysFromTheStoredStartAndATempKeyGives45()
        Registry.SetValue(FDNSUpdate.frmMain.rKey, "id", Date.Today.AddDays(-10).ToString("yyyy-MM-dd"))
        Assert.Equal("Trial version: 20 days left", StartMain().lblAbout.Text)
        Forms.frmMain = Nothing
        Registry.SetValue(FDNSUpdate.frmMain.rKey, "tKeyEnt", 1)
        ' Same 10-day-old start with tKeyEnt set: 20 becomes 35, fifteen days more.
        Assert.Equal("Trial version: 35 days left", StartMain().lblAbout.Text)
    End Sub

    <Fact>
    Public Sub ExpiredTrialHidesTheMainWindowAndOpensRegister()
        ' 31 days back is already past the 30-day trial.
        Registry.SetValue(FDNSUpdate.frmMain.rKey, "id", Date.Today.AddDays(-31).ToString("yyyy-MM-dd"))
        Dim main = StartMain()
        Assert.Equal(0.0, main.Opacity)
        Assert.True(Forms.frmReg.Visible)
    End Sub

    <Fact>
    Public Sub SecondStartIsToldInTheRunningCopyWhichGoesOn()
        Dim main = StartMain()
        Dim app As New FDNSUpdate.My.MyApplication
        Dim secondStart As New ApplicationServices.StartupNextInstanceEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({}), True)
        ' The protected handler is invoked by reflection to act as a second launch without
        ' starting another process.
        Dim raise = app.GetType().GetMethod("OnStartupNextInstance", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Assert.Equal("Only one instance of this program can run at a time.", Answer("OK", Sub() raise.Invoke(app, {secondStart})))
        Assert.True(main.Visible)
    End Sub

    <Fact>
    Public Sub WrongRegistrationCodeIsRefusedAndClearsTheFields()
        StartMain().btnRegister.PerformClick()
        Dim reg = Forms.frmReg
        reg.txtUserName.Text = "alice"
        reg.txtRg1.Text = "0123456789abcdef"
        Assert.Equal("Incorrect registration code", Answer("OK", AddressOf reg.btnOK.PerformClick))
        Assert.Equal("", reg.txtUserName.Text)
        Assert.Equal("", reg.txtRg1.Text)
        Assert.False(FDNSUpdate.update.isRegistered())
        Assert.StartsWith("Trial version", Forms.frmMain.lblAbout.Text)
    End Sub
End Class
