''' <summary>
''' Tests adding the stubs server's FreeDNS account through frmAddAccount. They check that its
''' domains are listed in lstURLs, updated at once and saved as domainCount and url1, url2 under
''' appKey. They also check that a restart restores the domains unupdated, that a refused login adds
''' nothing, and that a changed address updates every domain.
''' </summary>
Public Class DomainTests
    Inherits StubTest

    ''' <summary>
    ''' Expected in this order in column 0.
    ''' </summary>
    Private Shared ReadOnly Domains As String() = {"alice.mooo.com", "alice.us.to"}

    ''' <summary>
    ''' Column 0 is the domain, 1 the last server answer, 2 the update URL.
    ''' </summary>
    Private Shared Function Column(ByVal main As FDNSUpdate.frmMain, ByVal index As Integer) As String()
        Return main.lstURLs.Items.Cast(Of ListViewItem).Select(Function(row) row.SubItems(index).Text).ToArray()
    End Function

    <Fact>
    Public Sub AddAccountListsItsDomainsUpdatesThemAndSavesThem()
        AddAccount()
        'Added again, the account's list takes the place of the old one
        Dim main = AddAccount()
        Assert.Equal(Domains, Column(main, 0))
        Dim ip As String = main.lblIP.Text.Replace("Current IP: ", "")
        Assert.Matches("^\d+\.\d+\.\d+\.\d+$", ip)
        ' Contains rather than Equal: on the second add the server may answer "ERROR: Address x
        ' has not changed." instead of "Updated ... to x", and both hold " " & ip.
        Assert.All(Column(main, 1), Sub(status) Assert.Contains(" " & ip, status))
        Assert.True(main.btnUpdate.Enabled)
        Assert.Equal(2, Registry.GetValue(FDNSUpdate.frmMain.appKey, "domainCount", Nothing))
        For i As Integer = 0 To 1
            ' Keys count from 1, and each value is the update URL, then "##", then the domain
            ' name.
            Assert.Equal(Column(main, 2)(i) & "##" & Domains(i), Registry.GetValue(FDNSUpdate.frmMain.appKey, "url" & (i + 1), Nothing))
        Next
    End Sub

    <Fact>
    Public Sub SavedDomainsComeBackOnTheNextStart()
        AddAccount()
        ' Dropping the default instance makes the next access build a new frmMain, so Load runs
        ' again as on a restart.
        Forms.frmMain = Nothing
        Dim main = StartMain()
        Assert.Equal(Domains, Column(main, 0))
        Assert.Equal({"Not Updated", "Not Updated"}, Column(main, 1))
        Assert.True(main.btnUpdate.Enabled)
        'Reloading the saved list keeps the list's columns
        FDNSUpdate.update.UpdateUrls()
        Assert.Equal(3, main.lstURLs.Columns.Count)
        Assert.Equal(Domains, Column(main, 0))
    End Sub

    <Fact>
    Public Sub WrongPasswordReportsTheServersAnswerAndGoesOn()
        Dim said As String = Nothing
        ' The account's password becomes "other" while AddAccount types "secret", so no SHA-1
        ' matches and the server sends its authenticate error line.
        WithSetting("account", "alice|other|alice.mooo.com=198.51.100.1", Sub() said = Answer("OK", AddressOf AddAccount))
        Assert.Equal("Line ERROR: Could not authenticate. is not valid and will be skipped.", said)
        Assert.Empty(Forms.frmMain.lstURLs.Items)
    End Sub

    <Fact>
    Public Sub UpdateAfterTheAddressChangesUpdatesEveryDomain()
        Dim main = AddAccount()
        ' Next(100, 250) gives 100 to 249. A random address differs from one an earlier run left
        ' in the server's in-memory DomainAddress, so every domain answers "Updated".
        Dim ip As String = "203.0.113." & New Random().Next(100, 250)
        WithSetting("address", ip, AddressOf main.btnUpdate.PerformClick)
        Assert.Equal("Current IP: " & ip, main.lblIP.Text)
        Assert.Equal(Domains.Select(Function(d) "Updated " & d & " to " & ip), Column(main, 1))
    End Sub
End Class

''' <summary>
''' ver.htm carries the version setting, which the program compares with its own 1 . 0 . 0.
''' </summary>
Public Class CheckUpdatesTests
    Inherits StubTest

    <Fact>
    Public Sub SameVersionFindsNoUpdate()
        Dim main = StartMain()
        ' Passes only while the settings' version equals the program's.
        Assert.Equal("No new updates were found.", Answer("OK", AddressOf main.btnCheckUpdates.PerformClick))
    End Sub

    <Fact>
    Public Sub NewerVersionAnsweredYesRunsTheInstaller()
        Dim main = StartMain()
        Dim log As String = IO.Path.Combine(Stubs, "setup.log")
        Dim runs As Integer = If(IO.File.Exists(log), IO.File.ReadAllLines(log).Length, 0)
        Dim said As String = Nothing
        WithSetting("version", "9 . 9 . 9", Sub() said = Answer("Yes", AddressOf main.btnCheckUpdates.PerformClick))
        Assert.StartsWith("Your Version: 1 . 0 . 0" & vbCrLf & "New Version: 9 . 9 . 9", said)
        ' The installer runs in its own process, so this polls setup.log for a new line for up to
        ' 100 × 100 ms, ten seconds.
        For i As Integer = 1 To 100
            If IO.File.Exists(log) AndAlso IO.File.ReadAllLines(log).Length > runs Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(IO.File.ReadAllLines(log).Length > runs, "the installer stand-in did not run")
        'The installer came over HTTPS
        Dim served = IO.File.ReadAllLines(IO.Path.Combine(Stubs, "stubs.log")).Where(Function(line) line.Contains("/demo/setup.exe"))
        Assert.Equal("https://updates.example/demo/setup.exe 200 OK", served.Last())
    End Sub
End Class
