' Stand-in for the outside servers FDNS Update talks to: freedns.afraid.org (the API's getdyndns list and
' the update URLs), www.whatsmyip.net, www.google.com and updates.example (ver.htm and setup.exe).
' An HTTP proxy on 127.0.0.1:8080 (the program runs with http_proxy pointing at it) that answers each
' "GET http://host/path" by host and path from stubs/settings.txt, read again on each request, and
' each HTTPS request that comes through a CONNECT tunnel the same way.
' Also stands in for smtp.gmail.com:587 (see Mail).
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text

Module Stubs
    Private Folder As String
    'Address of each domain as the update URLs last set it
    Private ReadOnly DomainAddress As New Dictionary(Of String, String)

    Sub Main(ByVal args() As String)
        Folder = args(0)
        Dim listener As New TcpListener(IPAddress.Loopback, 8080)
        listener.Start()
        Dim smtp As New TcpListener(IPAddress.Loopback, 587)
        smtp.Start()
        Call New Threading.Thread(Sub()
                                      Do
                                          Mail(smtp.AcceptTcpClient())
                                      Loop
                                  End Sub).Start()
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Serve(client))
        Loop
    End Sub

    'Every value given to key in settings.txt
    Function Settings(ByVal key As String) As List(Of String)
        Dim values As New List(Of String)
        For Each line As String In File.ReadAllLines(Path.Combine(Folder, "settings.txt"))
            Dim i As Integer = line.IndexOf("=")
            If Not line.StartsWith("#") AndAlso i > 0 AndAlso line.Substring(0, i).Trim() = key Then values.Add(line.Substring(i + 1).Trim())
        Next
        Return values
    End Function

    Function Sha1Hex(ByVal text As String) As String
        Dim hash As Byte() = System.Security.Cryptography.SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(text))
        Return BitConverter.ToString(hash).Replace("-", "").ToLower()
    End Function

    Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As Stream = client.GetStream()
                Dim reader As New StreamReader(stream, Encoding.ASCII)
                Dim request As String() = reader.ReadLine().Split(" "c)
                Do While reader.ReadLine() <> ""
                Loop
                If request(0) = "CONNECT" Then
                    'HTTPS: open the tunnel, take TLS as the host with stubs/tls.pfx and read the request inside it
                    Dim open As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 200 Connection established" & vbCrLf & vbCrLf)
                    stream.Write(open, 0, open.Length)
                    Dim tls As New SslStream(stream)
                    tls.AuthenticateAsServer(New X509Certificate2(Path.Combine(Folder, "tls.pfx"), ""))
                    stream = tls
                    reader = New StreamReader(tls, Encoding.ASCII)
                    request = {"GET", "https://" & request(1).Split(":"c)(0) & reader.ReadLine().Split(" "c)(1)}
                    Do While reader.ReadLine() <> ""
                    Loop
                End If
                Dim url As New Uri(request(1))
                Dim body As Byte() = Answer(url)
                Dim status As String = If(body Is Nothing, "404 Not Found", "200 OK")
                If body Is Nothing Then body = Encoding.ASCII.GetBytes("Not Found")
                Console.WriteLine(url.ToString() & " " & status)
                Dim head As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & "Proxy-Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(body, 0, body.Length)
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub

    Function Answer(ByVal url As Uri) As Byte()
        Dim address As String = Settings("address")(0)
        Dim page As String = Nothing
        Select Case url.Host & url.AbsolutePath
            Case "www.whatsmyip.net/"
                'The address stands 79 characters after "<textarea", where update.currentIPAddress reads it
                page = "<html><body>" & "<textarea name=""ip"" rows=""1"" readonly".PadRight(78) & ">" & address & "</textarea></body></html>"
            Case "www.google.com/"
                page = "<html><body>Search</body></html>"
            Case "updates.example/Update/ver.htm"
                page = "<html><body><div>" & Settings("version")(0) & "</div></body></html>"
            Case "updates.example/demo/setup.exe"
                Return File.ReadAllBytes(Path.Combine(Folder, "setup/bin/Debug/net48/setup.exe"))
            Case "freedns.afraid.org/api/"
                page = DynDnsList(url.Query)
            Case "freedns.afraid.org/dynamic/update.php"
                page = UpdateDomain(url.Query.TrimStart("?"c), address)
        End Select
        Return If(page Is Nothing, Nothing, Encoding.ASCII.GetBytes(page))
    End Function

    'getdyndns: "domain|address|update URL" a line for each domain of the account whose "user|password" has that SHA-1
    Function DynDnsList(ByVal query As String) As String
        If Not query.Contains("action=getdyndns") Then Return Nothing
        Dim sha As String = query.Substring(query.IndexOf("sha=") + 4)
        For Each account As String In Settings("account")
            Dim parts As String() = account.Split("|"c)
            If Sha1Hex(parts(0) & "|" & parts(1)) = sha Then
                Dim list As New StringBuilder
                For Each domain As String In parts(2).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim name As String = domain.Split("="c)(0)
                    list.Append(name & "|" & DomainAddressNow(domain) & "|http://freedns.afraid.org/dynamic/update.php?" & Sha1Hex(name) & vbLf)
                Next
                Return list.ToString()
            End If
        Next
        Return "ERROR: Could not authenticate." & vbLf
    End Function

    'The domain's address: the last one an update set, else the one in the settings
    Function DomainAddressNow(ByVal domain As String) As String
        SyncLock DomainAddress
            Dim name As String = domain.Split("="c)(0)
            Return If(DomainAddress.ContainsKey(name), DomainAddress(name), domain.Split("="c)(1))
        End SyncLock
    End Function

    Function UpdateDomain(ByVal token As String, ByVal address As String) As String
        For Each account As String In Settings("account")
            For Each domain As String In account.Split("|"c)(2).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                Dim name As String = domain.Split("="c)(0)
                If Sha1Hex(name) = token Then
                    If DomainAddressNow(domain) = address Then Return "ERROR: Address " & address & " has not changed."
                    SyncLock DomainAddress
                        DomainAddress(name) = address
                    End SyncLock
                    Return "Updated " & name & " to " & address
                End If
            Next
        Next
        Return "ERROR: Unable to locate this record"
    End Function

    'SMTP stand-in for smtp.gmail.com:587: STARTTLS with stubs/tls.pfx, AUTH LOGIN checked against the
    'gmail setting (address|password), each accepted message appended to stubs/mailbox.txt
    Sub Mail(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As Stream = client.GetStream()
                Dim reader As New StreamReader(stream)
                Dim writer As New StreamWriter(stream) With {.AutoFlush = True, .NewLine = vbCrLf}
                Dim account As String() = Settings("gmail")(0).Split("|"c)
                Dim loggedIn As Boolean = False
                writer.WriteLine("220 smtp.gmail.com ESMTP stand-in")
                Do
                    Dim line As String = reader.ReadLine()
                    Console.WriteLine("smtp: " & line)
                    Select Case If(line, "QUIT").Split(" "c)(0).ToUpper()
                        Case "EHLO"
                            writer.WriteLine("250-smtp.gmail.com" & vbCrLf & If(TypeOf stream Is SslStream, "250 AUTH LOGIN", "250 STARTTLS"))
                        Case "STARTTLS"
                            writer.WriteLine("220 2.0.0 Ready to start TLS")
                            Dim tls As New SslStream(stream)
                            tls.AuthenticateAsServer(New X509Certificate2(Path.Combine(Folder, "tls.pfx"), ""))
                            stream = tls
                            reader = New StreamReader(tls)
                            writer = New StreamWriter(tls) With {.AutoFlush = True, .NewLine = vbCrLf}
                        Case "AUTH"
                            writer.WriteLine("334 VXNlcm5hbWU6")
                            Dim user As String = Encoding.UTF8.GetString(Convert.FromBase64String(reader.ReadLine()))
                            writer.WriteLine("334 UGFzc3dvcmQ6")
                            loggedIn = user = account(0) AndAlso Encoding.UTF8.GetString(Convert.FromBase64String(reader.ReadLine())) = account(1)
                            writer.WriteLine(If(loggedIn, "235 2.7.0 Accepted", "535 5.7.8 Username and Password not accepted"))
                        Case "MAIL"
                            writer.WriteLine(If(loggedIn, "250 2.1.0 OK", "530 5.7.0 Authentication Required"))
                        ' DATA is taken and stored even without a successful AUTH or an accepted
                        ' MAIL, unlike Gmail, which refuses DATA when no MAIL and RCPT were
                        ' accepted.
                        Case "DATA"
                            writer.WriteLine("354 Go ahead")
                            Dim message As New StringBuilder("From " & account(0) & " " & Now.ToString("r") & vbLf)
                            line = reader.ReadLine()
                            Do Until line = "."
                                message.Append(If(line.StartsWith("."), line.Substring(1), line) & vbLf)
                                line = reader.ReadLine()
                            Loop
                            File.AppendAllText(Path.Combine(Folder, "mailbox.txt"), message.ToString() & vbLf)
                            writer.WriteLine("250 2.0.0 OK")
                        Case "QUIT"
                            writer.WriteLine("221 2.0.0 closing")
                            Exit Do
                        ' Every other command, RCPT and unknown ones alike, gets 250 here, while
                        ' Gmail checks recipients and answers commands it does not know with an
                        ' error.
                        Case Else
                            writer.WriteLine("250 2.0.0 OK")
                    End Select
                Loop
            End Using
        Catch ex As Exception
            Console.WriteLine(ex.Message)
        End Try
    End Sub
End Module
