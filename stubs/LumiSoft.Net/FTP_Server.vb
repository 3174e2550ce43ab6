' Stand-in for LumiSoft.Net.FTP.Server.FTP_Server (an outside networking library): a small FTP server on port 21 that
' leaves every login, folder and file to its event handlers.
Namespace FTP.Server

    ''' <summary>
    ''' FTP server on port 21 of IpAddress, listening while Enabled. Clients are let in through ValidateIPAddress and
    ''' AuthUser; folders and files come from the handlers of GetDirInfo, DirExists, GetFile, StoreFile and DeleteFile.
    ''' Data goes over a passive (PASV) or active (PORT) connection, always as binary.
    ''' </summary>
    Public Class FTP_Server

        ''' <summary>
        ''' The port is fixed at 21 in this stub, unlike LumiSoft's FTP_Server, whose listening port
        ''' can be set.
        ''' </summary>
        Private Const FtpPort As Integer = 21

        ''' <summary>Milliseconds a session waits for its next command.</summary>
        Public CommandIdleTimeOut As Integer = 60000
        ''' <summary>Milliseconds a data connection may stay idle.</summary>
        Public SessionIdleTimeOut As Integer = 30000
        ''' <summary>Unknown commands after which a session is closed.</summary>
        Public MaxBadCommands As Integer = 30
        ''' <summary>Writes each command received to the trace output.</summary>
        Public LogCommands As Boolean = False
        ''' <summary>Address to listen on; empty means every interface.</summary>
        Public IpAddress As String = ""

        Public Event ValidateIPAddress(ByVal sender As Object, ByVal e As ValidateIP_EventArgs)
        Public Event AuthUser(ByVal sender As Object, ByVal e As AuthUser_EventArgs)
        Public Event GetDirInfo(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event DirExists(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event GetFile(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event StoreFile(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event DeleteFile(ByVal sender As Object, ByVal e As FileSysEntry_EventArgs)
        Public Event UploadProgress(ByVal sender As Object, ByVal e As UploadProgress_EventArgs)

        Private listener As TcpListener = Nothing

        Private Class Session
            Public Control As TcpClient
            Public Writer As StreamWriter
            Public Folder As String = "/"
            Public LoggedIn As Boolean = False
            Public Passive As TcpListener = Nothing
            Public Active As IPEndPoint = Nothing
        End Class

        ''' <summary>Setting True starts listening, False stops taking new clients.</summary>
        Public Property Enabled As Boolean
            Get
                Return listener IsNot Nothing
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso listener Is Nothing Then
                    Dim address As Global.System.Net.IPAddress = Global.System.Net.IPAddress.Any
                    If Not String.IsNullOrEmpty(IpAddress) Then address = Global.System.Net.IPAddress.Parse(IpAddress)
                    Dim l As New TcpListener(address, FtpPort)
                    l.Start()
                    listener = l
                    Dim t As New Thread(AddressOf AcceptLoop)
                    t.IsBackground = True
                    t.Start(l)
                ElseIf Not value AndAlso listener IsNot Nothing Then
                    listener.Stop()
                    listener = Nothing
                End If
            End Set
        End Property

        Private Sub AcceptLoop(ByVal state As Object)
            Dim l As TcpListener = DirectCast(state, TcpListener)
            Try
                Do
                    Dim t As New Thread(AddressOf RunSession)
                    t.IsBackground = True
                    t.Start(l.AcceptTcpClient())
                Loop
            Catch ex As SocketException
                ' the server was disabled
            Catch ex As ObjectDisposedException
            End Try
        End Sub

        Private Sub RunSession(ByVal state As Object)
            Dim s As New Session()
            s.Control = DirectCast(state, TcpClient)
            Try
                s.Control.ReceiveTimeout = CommandIdleTimeOut
                Dim net As NetworkStream = s.Control.GetStream()
                Dim reader As New StreamReader(net, New UTF8Encoding(False))
                s.Writer = New StreamWriter(net, New UTF8Encoding(False))
                s.Writer.AutoFlush = True

                Dim check As New ValidateIP_EventArgs(DirectCast(s.Control.Client.RemoteEndPoint, IPEndPoint))
                RaiseEvent ValidateIPAddress(Me, check)
                If Not check.Validated Then
                    Reply(s, "421 Access denied")
                    Return
                End If
                Reply(s, "220 FTP server ready")

                Dim badCommands As Integer = 0
                Dim line As String = reader.ReadLine()
                While line IsNot Nothing
                    Dim cmd As String = line.Split(" "c)(0).ToUpperInvariant()
                    Dim arg As String = If(line.Length > cmd.Length, line.Substring(cmd.Length + 1), "")
                    If LogCommands Then Trace.WriteLine("FTP " & If(cmd = "PASS", "PASS ***", line))
                    If cmd = "QUIT" Then
                        Reply(s, "221 Goodbye")
                        Exit While
                    End If
                    If Not RunCommand(s, cmd, arg) Then
                        badCommands += 1
                        If badCommands >= MaxBadCommands Then
                            Reply(s, "421 Too many bad commands")
                            Exit While
                        End If
                    End If
                    line = reader.ReadLine()
                End While
            Catch ex As Exception
                ' the client went away or stayed silent longer than CommandIdleTimeOut
            Finally
                If s.Passive IsNot Nothing Then s.Passive.Stop()
                s.Control.Close()
            End Try
        End Sub

        ''' <summary>Answers one command; returns False when the command is unknown or not allowed yet.</summary>
        Private Function RunCommand(ByVal s As Session, ByVal cmd As String, ByVal arg As String) As Boolean
            Select Case cmd
                Case "USER"
                    ' The user name given with USER is dropped in this stub.
                    s.LoggedIn = False
                    Reply(s, "331 Password required")
                Case "PASS"
                    ' In this stub the event data carries no user name or password, so a handler
                    ' can only accept or refuse every login alike. LumiSoft's AuthUser_EventArgs
                    ' passes both to the handler.
                    Dim auth As New AuthUser_EventArgs()
                    RaiseEvent AuthUser(Me, auth)
                    s.LoggedIn = auth.Validated
                    Reply(s, If(s.LoggedIn, "230 Logged in", "530 Login incorrect"))
                Case "NOOP"
                    Reply(s, "200 OK")
                Case "SYST"
                    Reply(s, "215 UNIX Type: L8")
                Case Else
                    If Not s.LoggedIn Then
                        Reply(s, "530 Please log in")
                        Return False
                    End If
                    Return RunFileCommand(s, cmd, arg)
            End Select
            Return True
        End Function

        Private Function RunFileCommand(ByVal s As Session, ByVal cmd As String, ByVal arg As String) As Boolean
            Select Case cmd
                Case "TYPE", "MODE", "STRU"
                    Reply(s, "200 OK")
                Case "PWD", "XPWD"
                    Reply(s, "257 """ & s.Folder & """ is the current folder")
                Case "CWD", "CDUP"
                    Dim e As New FileSysEntry_EventArgs(FullName(s, If(cmd = "CDUP", "..", arg)))
                    RaiseEvent DirExists(Me, e)
                    If e.Validated Then s.Folder = e.Name
                    Reply(s, If(e.Validated, "250 Folder changed", "550 No such folder"))
                Case "PASV"
                    If s.Passive IsNot Nothing Then s.Passive.Stop()
                    Dim local As IPEndPoint = DirectCast(s.Control.Client.LocalEndPoint, IPEndPoint)
                    s.Passive = New TcpListener(local.Address, 0)
                    s.Passive.Start()
                    s.Active = Nothing
                    Dim port As Integer = DirectCast(s.Passive.LocalEndpoint, IPEndPoint).Port
                    Reply(s, String.Format("227 Entering Passive Mode ({0},{1},{2})", local.Address.ToString().Replace("."c, ","c), port \ 256, port Mod 256))
                Case "PORT"
                    Dim n() As String = arg.Split(","c)
                    If n.Length <> 6 Then
                        Reply(s, "501 Bad PORT argument")
                        Return False
                    End If
                    If s.Passive IsNot Nothing Then s.Passive.Stop()
                    s.Passive = Nothing
                    s.Active = New IPEndPoint(Global.System.Net.IPAddress.Parse(String.Join(".", n, 0, 4)), CInt(n(4)) * 256 + CInt(n(5)))
                    Reply(s, "200 PORT command successful")
                Case "LIST", "NLST"
                    Dim e As New FileSysEntry_EventArgs(FullName(s, If(arg.StartsWith("-"), "", arg)))
                    RaiseEvent GetDirInfo(Me, e)
                    If Not e.Validated Then
                        Reply(s, "550 No such folder")
                    Else
                        Dim text As New StringBuilder()
                        For Each row As DataRow In e.DirInfo.Tables("DirInfo").Rows
                            If cmd = "LIST" Then
                                Dim isDir As Boolean = Not IsDBNull(row("IsDirectory")) AndAlso CBool(row("IsDirectory"))
                                Dim size As Long = If(IsDBNull(row("Size")), 0L, CLng(row("Size")))
                                Dim stamp As Date = If(IsDBNull(row("Date")), Date.Now, CDate(row("Date")))
                                text.AppendFormat(Globalization.CultureInfo.InvariantCulture, "{0}rw-r--r-- 1 owner group {1,12} {2:MMM dd HH:mm} ",
                                                  If(isDir, "d", "-"), size, stamp)
                            End If
                            text.Append(row("Name")).Append(vbCrLf)
                        Next
                        SendData(s, New MemoryStream(Encoding.UTF8.GetBytes(text.ToString())))
                    End If
                Case "RETR"
                    Dim e As New FileSysEntry_EventArgs(FullName(s, arg))
                    RaiseEvent GetFile(Me, e)
                    If e.Validated AndAlso e.FileStream IsNot Nothing Then
                        SendData(s, e.FileStream)
                    Else
                        Reply(s, "550 File not found")
                    End If
                Case "STOR"
                    ReceiveFile(s, arg)
                Case "DELE"
                    Dim e As New FileSysEntry_EventArgs(FullName(s, arg))
                    RaiseEvent DeleteFile(Me, e)
                    Reply(s, If(e.Validated, "250 File deleted", "550 File not deleted"))
                Case Else
                    ' Here MKD, RMD, RNFR and RNTO also get 502 and count toward MaxBadCommands.
                    ' LumiSoft's server handles them through its CreateDir, DeleteDir and
                    ' RenameDirEntry events.
                    Reply(s, "502 Command not implemented")
                    Return False
            End Select
            Return True
        End Function

        ''' <summary>STOR: copies the upload into the handler's stream, raising UploadProgress as data arrives and once at the end.</summary>
        Private Sub ReceiveFile(ByVal s As Session, ByVal arg As String)
            Dim e As New FileSysEntry_EventArgs(FullName(s, arg))
            Dim fileName As String = e.Name.Substring(e.Name.LastIndexOf("/"c) + 1)
            RaiseEvent StoreFile(Me, e)
            If Not e.Validated OrElse e.FileStream Is Nothing Then
                Reply(s, "550 File not stored")
                RaiseEvent UploadProgress(Me, New UploadProgress_EventArgs(fileName, 0, True, True))
                Return
            End If
            Dim received As Long = 0
            Dim ok As Boolean = False
            Try
                Reply(s, "150 Opening data connection")
                Using data As TcpClient = OpenData(s)
                    Dim net As NetworkStream = data.GetStream()
                    Dim buffer(65535) As Byte
                    Dim n As Integer = net.Read(buffer, 0, buffer.Length)
                    While n > 0
                        e.FileStream.Write(buffer, 0, n)
                        received += n
                        RaiseEvent UploadProgress(Me, New UploadProgress_EventArgs(fileName, received, False, False))
                        n = net.Read(buffer, 0, buffer.Length)
                    End While
                End Using
                ok = True
            Catch ex As Exception
                ' the data connection failed; reported below
            Finally
                e.FileStream.Close()
            End Try
            Reply(s, If(ok, "226 Transfer complete", "426 Transfer aborted"))
            RaiseEvent UploadProgress(Me, New UploadProgress_EventArgs(fileName, received, True, Not ok))
        End Sub

        ''' <summary>Sends source over the data connection and closes it.</summary>
        Private Sub SendData(ByVal s As Session, ByVal source As Stream)
            Dim ok As Boolean = False
            Try
                Reply(s, "150 Opening data connection")
                Using data As TcpClient = OpenData(s)
                    source.CopyTo(data.GetStream())
                End Using
                ok = True
            Catch ex As Exception
                ' the data connection failed; reported below
            Finally
                source.Close()
            End Try
            Reply(s, If(ok, "226 Transfer complete", "426 Transfer aborted"))
        End Sub

        ''' <summary>Accepts the client on the passive port, or connects to the address it gave with PORT.</summary>
        Private Function OpenData(ByVal s As Session) As TcpClient
            Dim data As TcpClient
            If s.Passive IsNot Nothing Then
                Try
                    Dim pending = s.Passive.AcceptTcpClientAsync()
                    If Not pending.Wait(SessionIdleTimeOut) Then Throw New TimeoutException("No data connection")
                    data = pending.Result
                Finally
                    s.Passive.Stop()
                    s.Passive = Nothing
                End Try
            ElseIf s.Active IsNot Nothing Then
                data = New TcpClient(s.Active.AddressFamily)
                data.Connect(s.Active)
            Else
                Throw New InvalidOperationException("No PASV or PORT given")
            End If
            data.ReceiveTimeout = SessionIdleTimeOut
            data.SendTimeout = SessionIdleTimeOut
            Return data
        End Function

        ''' <summary>The path of arg below the FTP root, taken from the session folder unless it starts with "/".</summary>
        Private Shared Function FullName(ByVal s As Session, ByVal arg As String) As String
            Dim parts As New List(Of String)
            If Not arg.StartsWith("/") Then parts.AddRange(s.Folder.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries))
            For Each part As String In arg.Split(New Char() {"/"c, "\"c}, StringSplitOptions.RemoveEmptyEntries)
                If part = ".." Then
                    If parts.Count > 0 Then parts.RemoveAt(parts.Count - 1)
                ElseIf part <> "." Then
                    parts.Add(part)
                End If
            Next
            Return "/" & String.Join("/", parts)
        End Function

        Private Shared Sub Reply(ByVal s As Session, ByVal text As String)
            s.Writer.Write(text & vbCrLf)
        End Sub

    End Class

End Namespace
