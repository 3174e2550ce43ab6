' A stand-in for one media player: its X-App manager (one "xmCommand:..." per TCP connection on 12889, one reply of at
' most 256 bytes) and the SEND_FILE data port 12881.
Public Class XAppManager
    Private Const CommandPort As Integer = 12889
    Private Const DataPort As Integer = 12881
    Private Const ManagerVersion As String = "X-App Manager v120"

    Private ReadOnly mPlayer As Player
    Private ReadOnly mCommands As TcpListener
    Private ReadOnly mData As TcpListener
    ' files announced by SEND_FILE: target path and size
    Private ReadOnly mPending As New Queue(Of KeyValuePair(Of String, Long))

    Public Sub New(ByVal player As Player, ByVal address As IPAddress)
        mPlayer = player
        mCommands = New TcpListener(address, CommandPort)
        mData = New TcpListener(address, DataPort)
    End Sub

    Public Sub Start()
        Listen(mCommands, AddressOf HandleCommand)
        Listen(mData, AddressOf HandleData)
    End Sub

    ''' <summary>
    ''' Accepts connections in the background, each handled on a pool thread.
    ''' </summary>
    Private Shared Sub Listen(ByVal listener As TcpListener, ByVal handler As Action(Of TcpClient))
        listener.Start()
        Dim t As New Thread(Sub()
                                Do
                                    Dim client As TcpClient = listener.AcceptTcpClient()
                                    ThreadPool.QueueUserWorkItem(Sub(state As Object) handler(client))
                                Loop
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub HandleCommand(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                stream.ReadTimeout = 5000
                Dim buffer(4095) As Byte
                Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
                Dim command As String = Encoding.ASCII.GetString(buffer, 0, count)
                Dim reply As String = Execute(command)
                Console.WriteLine("{0} -> {1}", command, reply)
                Dim data As Byte() = Encoding.ASCII.GetBytes(reply)
                stream.Write(data, 0, Math.Min(data.Length, 256))
            End Using
        Catch ex As Exception
            Console.WriteLine("X-App command failed: {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Receives the bytes of the file the last SEND_FILE announced and answers OK, or ERROR when they fall short.
    ''' </summary>
    Private Sub HandleData(ByVal client As TcpClient)
        Try
            Using client
                Dim ns As NetworkStream = client.GetStream()
                ns.ReadTimeout = 30000
                Dim target As KeyValuePair(Of String, Long)
                SyncLock mPending
                    target = If(mPending.Count > 0, mPending.Dequeue(), New KeyValuePair(Of String, Long)(Nothing, 0))
                End SyncLock
                Dim received As Long = 0
                Dim buffer(8191) As Byte
                Using file As Stream = If(target.Key Is Nothing, Stream.Null, New FileStream(target.Key, FileMode.Create))
                    While received < target.Value
                        Dim count As Integer = ns.Read(buffer, 0, CInt(Math.Min(buffer.Length, target.Value - received)))
                        If count = 0 Then Exit While
                        file.Write(buffer, 0, count)
                        received += count
                    End While
                End Using
                Dim ok As Boolean = target.Key IsNot Nothing AndAlso received = target.Value
                Console.WriteLine("received {0} bytes for {1}", received, target.Key)
                Dim reply As Byte() = Encoding.ASCII.GetBytes(If(ok, "OK", "ERROR"))
                ns.Write(reply, 0, reply.Length)
            End Using
        Catch ex As Exception
            Console.WriteLine("SEND_FILE data failed: {0}", ex.Message)
        End Try
    End Sub

    Private Function Execute(ByVal command As String) As String
        If Not command.StartsWith("xmCommand:") Then Return "UNKNOWN COMMAND"
        Dim body As String = command.Substring(10).Trim()
        Dim name As String = body
        Dim argText As String = ""
        Dim open As Integer = body.IndexOf("("c)
        If open >= 0 AndAlso body.EndsWith(")") Then
            name = body.Substring(0, open)
            argText = body.Substring(open + 1, body.Length - open - 2)
        End If
        Dim args As String() = If(argText.Length = 0, New String() {}, argText.Split(","c))
        Dim medium As String = If(args.Length > 0, mPlayer.MediumFolder(args(0)), mPlayer.MediumFolder(""))
        Select Case name
            Case "GET_STORAGE_DEVICES"
                Return "SD=1,USB=0,HDD=1"
            Case "GET_MANAGER_VERSION"
                Return ManagerVersion
            Case "GET_XAPP_VERSION"
                Return If(mPlayer.XAppName.Length = 0, "<no xapp>", mPlayer.XAppName)
            Case "LOAD_FILE"
                If args.Length < 2 OrElse medium Is Nothing Then Return "ERROR"
                mPlayer.LoadFile(argText.Substring(args(0).Length + 1), medium)
                Return "OK"
            Case "LOAD_FILE_STATUS"
                Return mPlayer.LoadFileStatus
            Case "LOAD_XAPP"
                mPlayer.LoadXApp(argText)
                Return "OK"
            Case "XAPP_LOAD_STATUS"
                Return mPlayer.XAppStatus
            Case "ERASE_XAPP"
                mPlayer.EraseXApp()
                Return "OK"
            Case "LOAD_CONFIG"
                mPlayer.LoadConfig()
                Return "OK"
            Case "START"
                If args.Length <> 3 OrElse medium Is Nothing OrElse Not mPlayer.Start(medium, args(1), args(2)) Then Return "ERROR"
                Return "OK"
            Case "STOP_ALL"
                mPlayer.StopAll()
                Return "OK"
            Case "DELETE_FILE"
                If args.Length <> 2 OrElse medium Is Nothing Then Return "ERROR"
                For Each folder As String In Directory.GetDirectories(medium)
                    Dim f As String = Path.Combine(folder, Path.GetFileName(args(1)))
                    If File.Exists(f) Then
                        File.Delete(f)
                        Return "OK"
                    End If
                Next
                Return "ERROR"
            Case "GET_STARTUP"
                Dim item As String() = mPlayer.StartupItem(medium)
                Return If(item Is Nothing, "<none>", String.Join(",", item))
            Case "SET_STARTUP"
                If args.Length < 3 OrElse medium Is Nothing Then Return "ERROR"
                mPlayer.SetStartupItem(medium, args(1), args(2))
                Return "OK"
            Case "SEND_FILE"
                ' (type, name, size, medium)
                Dim types As String() = {"video", "music", "picture", "playlist", "html", "config", "ce7xxApp"}
                Dim folders As String() = {"video", "audio", "picture", "playlist", "browser", "config", "ce7xxApp"}
                Dim size As Long
                If args.Length <> 4 OrElse Array.IndexOf(types, args(0)) < 0 OrElse Not Long.TryParse(args(2), size) Then Return "ERROR"
                medium = mPlayer.MediumFolder(args(3))
                If medium Is Nothing Then Return "ERROR"
                SyncLock mPending
                    mPending.Enqueue(New KeyValuePair(Of String, Long)(Path.Combine(medium, folders(Array.IndexOf(types, args(0))), Path.GetFileName(args(1))), size))
                End SyncLock
                Return "OK"
            Case "CE7XXAPP_LISTALL"
                Dim names As New List(Of String)
                For Each f As String In AppFiles()
                    If Not names.Contains(Path.GetFileName(f)) Then names.Add(Path.GetFileName(f))
                Next
                Return If(names.Count = 0, "<no applications>", String.Join(",", names))
            Case "CE7XXAPP_START", "CE7XXAPP_DEBUG"
                ' a debug session is recorded as the running app; nothing connects to the debug server
                If args.Length = 0 OrElse AppFile(args(0)) Is Nothing Then Return "ERROR"
                mPlayer.ActiveApp = args(0)
                Return "OK"
            Case "CE7XXAPP_GET_ACTIVE"
                Return If(mPlayer.ActiveApp.Length = 0, "<none>", mPlayer.ActiveApp)
            Case "CE7XXAPP_STOP_ACTIVE"
                mPlayer.ActiveApp = ""
                Return "OK"
            Case "CE7XXAPP_DELETE"
                If args.Length = 0 OrElse AppFile(args(0)) Is Nothing Then Return "ERROR"
                While AppFile(args(0)) IsNot Nothing
                    File.Delete(AppFile(args(0)))
                End While
                Return "OK"
            Case "CE7XXAPP_DELETEALL"
                For Each f As String In AppFiles()
                    File.Delete(f)
                Next
                mPlayer.ActiveApp = ""
                Return "OK"
        End Select
        Return "UNKNOWN COMMAND"
    End Function

    ''' <summary>
    ''' The CE 7XX application files on every medium.
    ''' </summary>
    Private Function AppFiles() As List(Of String)
        Dim files As New List(Of String)
        For Each m As String In Player.Media
            files.AddRange(Directory.GetFiles(Path.Combine(mPlayer.MediumFolder(m), "ce7xxApp")))
        Next
        Return files
    End Function

    Private Function AppFile(ByVal name As String) As String
        For Each f As String In AppFiles()
            If Path.GetFileName(f) = name Then Return f
        Next
        Return Nothing
    End Function
End Class
