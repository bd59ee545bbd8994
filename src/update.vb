''' <summary>
''' Keeps a list of domain records in step between a space-separated text file, numbered registry
''' values and the main form's list view, and adds network, licensing, encryption and mail helpers
''' around that list. LoadUrlInfo parses the file, and AddDomainFromText stores each record as
''' url1..urlN and updates domainCount; AddUrls and UpdateUrls later rebuild the form's list from
''' those registry values. Flags such as instantUpdate and tempKeyEntered are set by other code and
''' read here to start an IP update or pick the trial length. psEncrypt and psDecrypt derive the
''' same key and IV, so a value stored by one reads back through the other, as SendGmail does with
''' the mail password.
''' </summary>
Module update


    ''' <summary>
    ''' Folder under the per-user application data path that holds urls.txt and the downloaded
    ''' setup.exe.
    ''' </summary>
    Public urlPath As String = Application.UserAppDataPath & "\FDNS\"
    Public AccountAdded As Boolean = False
    ''' <summary>
    ''' Read once when the module is first used; a missing value converts to 0, so AddUrls then
    ''' loads nothing. LoadUrlInfo resets and recounts it.
    ''' </summary>
    Public domainCount As Integer = My.Computer.Registry.GetValue(frmMain.appKey, "domainCount", Nothing)
    ''' <summary>
    ''' Set by other code; when true, LoadUrlInfo calls frmMain.UpdateIP once after loading and then
    ''' clears it.
    ''' </summary>
    Public instantUpdate As Boolean = False
    ''' <summary>
    ''' Chooses the 45-day window instead of 30 in DaysLeft.
    ''' </summary>
    Public tempKeyEntered As Boolean = False
    Public MailOnIPChange As Boolean = False

    ''' <summary>
    ''' Returns an empty string when the page has no closing textarea tag; otherwise returns the
    ''' slice found by fixed offsets below.
    ''' </summary>
    Public Function currentIPAddress() As String
        Dim ipAddress As String
        ipAddress = ""

        Dim pageReader As System.Net.WebClient
        pageReader = New System.Net.WebClient

        Dim pageStream As System.IO.Stream
        pageStream = pageReader.OpenRead("http://www.whatsmyip.net/")

        Dim pageStreamReader As System.IO.StreamReader
        pageStreamReader = New System.IO.StreamReader(pageStream)

        Dim pageText As String
        pageText = ""

        pageText = pageStreamReader.ReadToEnd
        pageStream.Close()
        If (pageText.Contains("</textarea>")) Then
            Dim sIndex As Integer
            Dim eIndex As Integer
            Dim length As Integer

            ' Mid is 1-based and IndexOf 0-based, so the slice starts 79 characters after
            ' "<textarea" and ends on the character just before "</textarea>".
            sIndex = pageText.IndexOf("<textarea") + 80
            eIndex = pageText.IndexOf("</textarea>") + 1
            length = eIndex - sIndex

            ipAddress = Mid(pageText, sIndex, length)
        End If
        Return ipAddress
    End Function

    ''' <summary>
    ''' True only when the first line of the response is non-empty. A failed request, or a null line
    ''' whose Length throws, lands in the Catch and gives False. An empty first line falls through
    ''' to the Boolean default, False.
    ''' </summary>
    Public Function isConnected() As Boolean
        Try
            Dim pageReader As System.Net.WebClient
            pageReader = New System.Net.WebClient

            Dim pageStream As System.IO.Stream
            pageStream = pageReader.OpenRead("http://www.google.com")

            Dim pageStreamReader As System.IO.StreamReader
            pageStreamReader = New System.IO.StreamReader(pageStream)

            Dim pageText As String
            pageText = ""

            pageText = pageStreamReader.ReadLine
            pageStream.Close()

            If Not pageText.Length = 0 Then
                Return True
            End If
        Catch
            Return False
        End Try
    End Function

    Public Sub AddUrls()

        Dim item As ListViewItem
        ' Enumerates a copy of the collection, because removing items while enumerating the live
        ' collection would throw.
        For Each item In New ArrayList(frmMain.lstURLs.Items)
            item.Remove()
        Next

        Dim cnt As Integer
        Dim line As String
        ' Reads url1..urlN; a missing or empty value is skipped, so gaps in the numbering are
        ' tolerated.
        For cnt = 1 To domainCount
            line = My.Computer.Registry.GetValue(frmMain.appKey, "url" & cnt, Nothing)
            If Not line = "" Then
                frmMain.urlList.Add(line)
                Dim lvi As New ListViewItem
                Dim statusItem As New ListViewItem.ListViewSubItem
                Dim urlItem As New ListViewItem.ListViewSubItem

                ' Values have the form "url##name". For "a.com/x##home", LastIndexOf gives 7, so
                ' Mid from position 10 yields "home" and Mid(line, 1, 7) below yields "a.com/x".
                lvi.Text = Mid(line, line.LastIndexOf("##") + 3)
                statusItem.Text = "Not Updated"
                urlItem.Text = Mid(line, 1, line.LastIndexOf("##"))

                lvi.SubItems.Add(statusItem)
                lvi.SubItems.Add(urlItem)
                frmMain.lstURLs.Items.Add(lvi)
            End If
        Next
        If Not frmMain.btnUpdate.Enabled = True Then
            frmMain.btnUpdate.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' AddUrls adds to urlList without clearing it, so the Clear here keeps repeated refreshes from
    ''' duplicating entries.
    ''' </summary>
    Public Sub UpdateUrls()
        frmMain.urlList.Clear()
        frmMain.lstURLs.Items.Clear()
        AddUrls()
    End Sub

    ''' <summary>
    ''' Hashes the ASCII bytes and writes each byte as two lowercase hex digits, giving 32
    ''' characters for the 16-byte MD5 result. Characters outside ASCII become '?' before hashing.
    ''' </summary>
    Public Function getMD5Hash(ByVal strToHash As String) As String
        Dim md5Obj As New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim bytesToHash() As Byte = System.Text.Encoding.ASCII.GetBytes(strToHash)

        bytesToHash = md5Obj.ComputeHash(bytesToHash)

        Dim b As Byte
        Dim strResult As String = ""

        For Each b In bytesToHash
            strResult += b.ToString("x2")
        Next

        Return strResult
    End Function

    ''' <summary>
    ''' Returns the raw 20-byte SHA-1 digest of the given bytes.
    ''' </summary>
    Public Function ComputeHashValue(ByVal data As Byte()) As Byte()
        Dim hashAlgorithm As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()
        Dim hashValue As Byte() = hashAlgorithm.ComputeHash(data)
        Return hashValue
    End Function

    ''' <summary>
    ''' Registered when the "rcd" value under rKey equals the MD5 hex of the MD5 hex of the owner
    ''' name. With no stored value the function reaches End Function and returns False.
    ''' </summary>
    Public Function isRegistered() As Boolean
        Dim mdHash As String
        Dim userName As String
        Dim reg As String
        reg = My.Computer.Registry.GetValue(frmMain.appKey, "registered", Nothing)
        userName = My.Computer.Registry.GetValue(frmMain.appKey, "owner", Nothing)
        mdHash = My.Computer.Registry.GetValue(frmMain.rKey, "rcd", Nothing)

        If mdHash Is Nothing Then
        Else
            Dim new_mdHash As String
            new_mdHash = getMD5Hash(getMD5Hash(userName))
            If new_mdHash = mdHash Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
    Private lscryptoKey As String = "CRYPTO_KEY_PLACEHOLDER"
    Private lbtVector() As Byte = {&HF0, &H3, &H2D, &H1D, &H0, &H4C, &HAD, &H3B}

    ''' <summary>
    ''' Counts whole days since the start date stored as "id" and subtracts that from 30, or 45 with
    ''' tempKeyEntered. A start 10 days ago gives "20"; once the window has passed the result is
    ''' negative. The Integer is converted to String on return.
    ''' </summary>
    Public Function DaysLeft() As String

        Dim today As Date
        today = DateTime.Today

        Dim start As Date
        start = My.Computer.Registry.GetValue(frmMain.rKey, "id", Nothing)

        Dim totalDays As System.TimeSpan
        totalDays = today.Subtract(start)

        Dim lLeft As Integer
        If tempKeyEntered Then
            lLeft = 45 - totalDays.Days
        Else
            lLeft = 30 - totalDays.Days
        End If
        Return lLeft
    End Function

    Public Sub LoadUrlInfo()

        If Not frmMain.lstURLs.Items.Count = 0 Then
            'Remove old urls from the list
            Dim item As ListViewItem
            ' Iterates a copy so that items can be removed from the live collection.
            For Each item In New ArrayList(frmMain.lstURLs.Items)
                frmMain.lstURLs.Items.Remove(item)
            Next
        End If

        'Load new urls
        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(urlPath & "urls.txt")
            MyReader.TextFieldType = FileIO.FieldType.Delimited
            ' Each space-separated field on a line is treated as one domain record.
            MyReader.SetDelimiters(" ")
            Dim currentRow As String()
            'Loop through all fields in the file. 
            'If any lines are corrupt, report an error and continue parsing. 
            Dim currentField As String

            ' Restarting at 0 makes AddDomainFromText renumber url1..urlN from the file. Older
            ' registry values above the new count stay, but AddUrls reads only up to domainCount.
            domainCount = 0
            While Not MyReader.EndOfData
                Try
                    currentRow = MyReader.ReadFields()
                    For Each currentField In currentRow
                        'Add each value from the file as a domain
                        AddDomainFromText(currentField)
                    Next

                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException
                    MsgBox("Line " & ex.Message & "is not valid and will be skipped.")
                Catch ex As ArgumentException
                    ' A field without "|" makes IndexOf return -1, so Mid gets a length of -1 and
                    ' throws ArgumentException. The rest of that row is then skipped.
                    MsgBox("Line " & Join(currentRow) & " is not valid and will be skipped.")
                End Try
            End While
        End Using

        If instantUpdate Then
            frmMain.UpdateIP()
            instantUpdate = False
        End If

    End Sub

    Private Sub AddDomainFromText(ByVal domainPart As String)
        'Add to domain count
        domainCount += 1

        Dim iLastRg As String
        Dim domainName As String = Mid(domainPart, 1, domainPart.IndexOf("|"))
        Dim address As String = Mid(domainPart, domainPart.IndexOf("|") + 2, domainPart.LastIndexOf("|") - (domainName.Length + 1))
        Dim url As String = Mid(domainPart, domainPart.LastIndexOf("|") + 2)

        'Change domain count in registry
        My.Computer.Registry.SetValue(frmMain.appKey, "domainCount", domainCount)
        ' Stored as "url##name", the same form AddUrls splits on "##".
        My.Computer.Registry.SetValue(frmMain.appKey, "url" & domainCount, url & "##" & domainName)

        'Add Url to list
        frmMain.urlList.Add(url & "##" & domainName)

        'Add new Row to table
        Dim lvi As New ListViewItem
        Dim statusItem As New ListViewItem.ListViewSubItem
        Dim urlItem As New ListViewItem.ListViewSubItem

        lvi.Text = domainName

        iLastRg = ""
        iLastRg = Date.Now.ToShortTimeString

        iLastRg = My.Computer.Registry.GetValue(frmMain.appKey, "iRg", Nothing)
        urlItem.Text = url

        lvi.SubItems.Add(statusItem)
        lvi.SubItems.Add(urlItem)
        frmMain.lstURLs.Items.Add(lvi)

    End Sub

    ''' <summary>
    ''' Checks connectivity first, then compares the running version with the text inside the first
    ''' div of the version page. Any exception, including a failed download, is shown in a message
    ''' box.
    ''' </summary>
    Public Sub CheckUpdates()
        Try
            If isConnected() Then
                Dim pageReader As System.Net.WebClient
                pageReader = New System.Net.WebClient

                Dim pageStream As System.IO.Stream
                pageStream = pageReader.OpenRead("http://updates.example/Update/ver.htm")

                Dim pageStreamReader As System.IO.StreamReader
                pageStreamReader = New System.IO.StreamReader(pageStream)

                Dim pageText As String
                pageText = ""

                pageText = pageStreamReader.ReadToEnd
                pageStream.Close()

                If (pageText.Contains("</div>")) Then
                    Dim sIndex As Integer
                    Dim eIndex As Integer
                    Dim length As Integer

                    ' For "<div>1 . 2 . 3</div>", the start is 6 and the end 15, so Mid returns
                    ' the 9 characters "1 . 2 . 3".
                    sIndex = pageText.IndexOf("<div>") + 6
                    eIndex = pageText.IndexOf("</div>") + 1
                    length = eIndex - sIndex

                    Dim newVersion As String
                    newVersion = Mid(pageText, sIndex, length)

                    Dim yourVersion As String
                    ' Built with " . " separators so it can be compared as a plain string with the
                    ' page text. Any difference, not only a higher version, offers the upgrade.
                    yourVersion = My.Application.Info.Version.Major.ToString & " . " & My.Application.Info.Version.Minor.ToString & " . " & My.Application.Info.Version.MinorRevision.ToString
                    If Not yourVersion = newVersion Then

                        Dim answer As MsgBoxResult
                        answer = MsgBox("Your Version: " & yourVersion & vbCrLf & "New Version: " & newVersion & vbCrLf & "A newer version of FDNS Update has been found." & vbCrLf & _
                                         "Do you want to upgrade?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "FDNS Update")

                        If answer = vbYes Then

                            'Download Update
                            My.Computer.FileSystem.CreateDirectory(urlPath)
                            ' Shows a progress UI with a 120000 ms timeout and overwrite set to
                            ' False, so an existing setup.exe makes the download throw, which the
                            ' outer Catch reports.
                            My.Computer.Network.DownloadFile("https://updates.example/demo/setup.exe", urlPath & "setup.exe", "", "", False, 120000, True)
                            ' Pumps UI messages until the file exists, then launches the
                            ' installer.
                            While Not My.Computer.FileSystem.FileExists(urlPath & "setup.exe") = True
                                Application.DoEvents()
                            End While
                            Process.Start(urlPath & "setup.exe")
                        End If

                    Else
                        MsgBox("No new updates were found.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "FDNS Update")
                    End If
                End If
            Else
                MsgBox("Please connect to the internet and try again.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "FDNS Update")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True when the response contains "exceded" anywhere; InStr returns 0 when it is absent.
    ''' Network errors are not caught here and reach the caller.
    ''' </summary>
    Public Function registrationLimitExceded() As Boolean
        'Check if registration limit is exceded
        Dim pageReader As System.Net.WebClient
        pageReader = New System.Net.WebClient

        Dim pageStream As System.IO.Stream
        pageStream = pageReader.OpenRead("http://updates.example/verify/rle.asp?usr=CHECKER_USER&pwd=CHECKER_PASSWORD")

        Dim pageStreamReader As System.IO.StreamReader
        pageStreamReader = New System.IO.StreamReader(pageStream)


        Dim pageText As String
        pageText = ""

        Dim rle As Boolean
        rle = False

        pageText = pageStreamReader.ReadToEnd
        If Not InStr(pageText, "exceded") = 0 Then
            'Registration limit has been exceded

            rle = True
        End If
        Return rle
    End Function
#Region "Cryptation Functions"
    ''' <summary>
    ''' Reverses psEncrypt: decodes Base64, decrypts with TripleDES using the MD5 of lscryptoKey as
    ''' a 16-byte key and lbtVector as the IV, then reads ASCII. Bad Base64 or padding throws to the
    ''' caller.
    ''' </summary>
    Public Function psDecrypt(ByVal sQueryString As String) As String

        Dim lbtBuffer() As Byte

        Dim loTSP As New System.Security.Cryptography.TripleDESCryptoServiceProvider
        Dim loMD5 As New System.Security.Cryptography.MD5CryptoServiceProvider

        Try
            lbtBuffer = Convert.FromBase64String(sQueryString)

            'Set the private Key
            loTSP.Key = loMD5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(lscryptoKey))

            'Set The Initialization Vector '
            loTSP.IV = lbtVector
            Return System.Text.Encoding.ASCII.GetString(loTSP.CreateDecryptor.TransformFinalBlock(lbtBuffer, 0, lbtBuffer.Length))

        Catch ex As Exception
            Throw ex
        Finally
            ' Clear releases the key material held by both providers, whether or not decryption
            ' succeeded.
            loTSP.Clear()
            loMD5.Clear()
            loTSP = Nothing
            loMD5 = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Encrypts the ASCII bytes with the same key and IV as psDecrypt and returns Base64, so the
    ''' output round-trips through psDecrypt. Non-ASCII characters become '?'.
    ''' </summary>
    Public Function psEncrypt(ByVal sInputVal As String) As String

        Dim lbtBuffer() As Byte
        Dim loTSP As New System.Security.Cryptography.TripleDESCryptoServiceProvider
        Dim loMD5 As New System.Security.Cryptography.MD5CryptoServiceProvider

        Try
            lbtBuffer = System.Text.Encoding.ASCII.GetBytes(sInputVal)

            'Set the private Key
            loTSP.Key = loMD5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(lscryptoKey))

            'Set The Initialization Vector '
            loTSP.IV = lbtVector

            sInputVal = Convert.ToBase64String(loTSP.CreateEncryptor.TransformFinalBlock(lbtBuffer, 0, lbtBuffer.Length))
            Return sInputVal

        Catch ex As System.Security.Cryptography.CryptographicException
            Throw ex
        Catch ex As System.FormatException
            Throw ex
        Catch ex As Exception
            Throw ex
        Finally
            loTSP.Clear()
            loMD5.Clear()
            loTSP = Nothing
            loMD5 = Nothing
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Sends the old and new IP to the account's own address over SMTP on port 587 with SSL. The
    ''' password is read encrypted from "gpwd" and decrypted first.
    ''' </summary>
    Public Sub SendGmail(ByVal oldIP As String, ByVal newIP As String)

        Dim MailMessage As New System.Net.Mail.MailMessage
        Dim SMTPMail As New System.Net.Mail.SmtpClient

        Dim gmUsr As String = My.Computer.Registry.GetValue(frmMain.appKey, "gmail", Nothing)
        ' Runs outside the Try, so a missing or malformed "gpwd" value makes psDecrypt throw to
        ' the caller instead of showing a message box.
        Dim gmPwd As String = psDecrypt(My.Computer.Registry.GetValue(frmMain.appKey, "gpwd", Nothing))
        SMTPMail.Credentials = New System.Net.NetworkCredential(gmUsr, gmPwd)

        SMTPMail.Port = 587
        SMTPMail.Host = "smtp.gmail.com"
        SMTPMail.EnableSsl = True

        Dim aMailAdds() As String

        aMailAdds = New String() {gmUsr}
        Try
            MailMessage.From = New System.Net.Mail.MailAddress(gmUsr, "FDNS Update", System.Text.Encoding.UTF8)

            Dim iCnt As Byte
            For iCnt = 0 To aMailAdds.Length - 1 Step 1
                MailMessage.To.Add(aMailAdds(iCnt))
            Next

            MailMessage.Subject = "FDNS Update - IP Address Changed"
            MailMessage.Body = vbCrLf & "Your IP address has changed." & vbCrLf & vbCrLf & "Old IP: " & oldIP & vbCrLf & "New IP: " & newIP
            MailMessage.DeliveryNotificationOptions = Net.Mail.DeliveryNotificationOptions.OnFailure

            SMTPMail.Send(MailMessage)



        Catch ex As Exception
            ' Send failures are shown to the user and not rethrown, so the caller cannot tell
            ' whether the mail went out.
            MsgBox(ex.ToString)
        End Try

    End Sub
End Module
