' Stand-in for WeOnlyDo.Server.WebServer (a commercial HTTP server component): serves HTTP GET and HEAD on Port,
' where the RequestHeadersDoneEvent handler supplies each answer's status and body stream. It asks for no licence key.

''' <summary>Status the handler gives an answer; the value is the HTTP status code.</summary>
Public Enum StatusCodes
    OKAY = 200
    NotFound11 = 404
End Enum

''' <summary>The request as read from the client.</summary>
Public Class WebRequest
    ''' <summary>The request target as sent, such as "/video.mp4".</summary>
    Public ReadOnly FullURI As String
    Friend ReadOnly Method As String

    Friend Sub New(ByVal method As String, ByVal fullURI As String)
        Me.Method = method
        Me.FullURI = fullURI
    End Sub
End Class

''' <summary>The answer the handler fills in. The server sends the stream and then closes it.</summary>
Public Class WebResponse
    Public Stream As Stream = Nothing
    Public StatusCode As StatusCodes = StatusCodes.OKAY
End Class

Public Class WebRequestHeadersDoneArgs
    Inherits EventArgs
    Public ReadOnly Request As WebRequest
    Public ReadOnly Response As New WebResponse()

    Friend Sub New(ByVal request As WebRequest)
        Me.Request = request
    End Sub
End Class

''' <summary>
''' HTTP server: one request per connection, answered once the handler of RequestHeadersDoneEvent returns.
''' </summary>
Public Class WebServer

    Public Port As Integer = 80
    ''' <summary>Seconds a connection may stay silent before it is dropped.</summary>
    Public Timeout As Integer = 30
    ''' <summary>Kept as given; the stand-in needs no key.</summary>
    Public LicenseKey As String = ""

    Public Event RequestHeadersDoneEvent(ByVal Sender As Object, ByVal Args As WebRequestHeadersDoneArgs)

    Private listener As TcpListener = Nothing

    ''' <summary>Starts listening on Port on every interface; throws when the port is taken.</summary>
    Public Sub Start()
        Dim l As New TcpListener(Net.IPAddress.Any, Port)
        l.Start()
        listener = l
        Dim t As New Thread(AddressOf AcceptLoop)
        t.IsBackground = True
        t.Start(l)
    End Sub

    Public Sub [Stop]()
        If listener IsNot Nothing Then
            listener.Stop()
            listener = Nothing
        End If
    End Sub

    Private Sub AcceptLoop(ByVal state As Object)
        Dim l As TcpListener = DirectCast(state, TcpListener)
        Try
            Do
                ThreadPool.QueueUserWorkItem(AddressOf Serve, l.AcceptTcpClient())
            Loop
        Catch ex As SocketException
            ' the listener was stopped
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(ByVal state As Object)
        Using client As TcpClient = DirectCast(state, TcpClient)
            Try
                client.ReceiveTimeout = Timeout * 1000
                client.SendTimeout = Timeout * 1000
                Dim net As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(net, Encoding.ASCII)
                Dim parts() As String = (reader.ReadLine() & "").Split(" "c)
                Dim line As String = reader.ReadLine()
                While Not String.IsNullOrEmpty(line)
                    line = reader.ReadLine()
                End While
                If parts.Length < 2 Then Return

                Dim args As New WebRequestHeadersDoneArgs(New WebRequest(parts(0).ToUpperInvariant(), parts(1)))
                RaiseEvent RequestHeadersDoneEvent(Me, args)

                Dim body As Stream = args.Response.Stream
                Try
                    Dim code As Integer = CInt(args.Response.StatusCode)
                    Dim head As New StringBuilder()
                    head.AppendFormat("HTTP/1.1 {0} {1}", code, If(code = 200, "OK", If(code = 404, "Not Found", "Status"))).Append(vbCrLf)
                    head.Append("Content-Type: application/octet-stream").Append(vbCrLf)
                    If body Is Nothing Then
                        head.Append("Content-Length: 0").Append(vbCrLf)
                    ElseIf body.CanSeek Then
                        head.Append("Content-Length: ").Append(body.Length - body.Position).Append(vbCrLf)
                    End If
                    head.Append("Connection: close").Append(vbCrLf).Append(vbCrLf)
                    Dim headBytes() As Byte = Encoding.ASCII.GetBytes(head.ToString())
                    net.Write(headBytes, 0, headBytes.Length)
                    If body IsNot Nothing AndAlso args.Request.Method <> "HEAD" Then body.CopyTo(net)
                Finally
                    If body IsNot Nothing Then body.Close()
                End Try
            Catch ex As Exception
                ' the client went away or timed out; the connection is closed
            End Try
        End Using
    End Sub

End Class
