' Stand-in for CLWebServer.MyWebServer (the maker's file server library): serves the names of an HTTPRedirector over
' HTTP GET on a port and reports each request and its progress through StatusUpdate.

Public Enum WebServerEventType
    ServerHttpGetEvent
    DownloadProgressEvent
    ServerHttpRequestCompleteEvent
End Enum

''' <summary>Data of ServerHttpGetEvent.</summary>
Public Class ed_http_get
    Public request_file_name As String
End Class

''' <summary>Data of DownloadProgressEvent.</summary>
Public Class ed_download_progress
    Public downloaded_size As Long
    Public percent_complete As Integer
End Class

''' <summary>Data of ServerHttpRequestCompleteEvent.</summary>
Public Class ed_request_complete
    Public ErrorOccurred As Boolean
    Public Message As String
End Class

''' <summary>
''' HTTP server that listens from construction until CloseServer. GET /name (URL-decoded) is answered with the inline
''' text or the file the redirector holds for that name, or with 404.
''' </summary>
Public Class MyWebServer

    Public Event StatusUpdate(ByVal etype As WebServerEventType, ByVal edata As Object)

    Private ReadOnly redirector As HTTPRedirector
    Private ReadOnly listener As TcpListener

    Public Sub New(ByVal redirector As HTTPRedirector, ByVal port As Integer)
        Me.redirector = redirector
        listener = New TcpListener(Net.IPAddress.Any, port)
        listener.Start()
        Dim t As New Thread(AddressOf AcceptLoop)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub CloseServer()
        listener.Stop()
    End Sub

    Private Sub AcceptLoop()
        Try
            Do
                ThreadPool.QueueUserWorkItem(AddressOf Serve, listener.AcceptTcpClient())
            Loop
        Catch ex As SocketException
            ' the server was closed
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Private Sub Serve(ByVal state As Object)
        Using client As TcpClient = DirectCast(state, TcpClient)
            Dim body As Stream = Nothing
            Try
                client.ReceiveTimeout = 30000
                client.SendTimeout = 30000
                Dim net As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(net, Encoding.ASCII)
                Dim parts() As String = (reader.ReadLine() & "").Split(" "c)
                Dim line As String = reader.ReadLine()
                While Not String.IsNullOrEmpty(line)
                    line = reader.ReadLine()
                End While
                If parts.Length < 2 Then Return

                Dim name As String = Uri.UnescapeDataString(parts(1).Split("?"c)(0).TrimStart("/"c))
                RaiseEvent StatusUpdate(WebServerEventType.ServerHttpGetEvent, New ed_http_get With {.request_file_name = name})

                Dim fileName As String = redirector.GetFileAndPath(name)
                If redirector.IsString(name) Then
                    body = New MemoryStream(Encoding.UTF8.GetBytes(fileName))
                ElseIf File.Exists(fileName) Then
                    body = File.OpenRead(fileName)
                Else
                    WriteHead(net, "404 Not Found", 0)
                    RaiseEvent StatusUpdate(WebServerEventType.ServerHttpRequestCompleteEvent,
                                            New ed_request_complete With {.ErrorOccurred = True, .Message = "File not found " & fileName})
                    Return
                End If

                WriteHead(net, "200 OK", body.Length)
                If parts(0).ToUpperInvariant() <> "HEAD" Then
                    Dim buffer(65535) As Byte
                    Dim sent As Long = 0
                    Dim lastPercent As Integer = -1
                    Dim n As Integer = body.Read(buffer, 0, buffer.Length)
                    While n > 0
                        net.Write(buffer, 0, n)
                        sent += n
                        Dim percent As Integer = CInt(sent * 100 \ Math.Max(body.Length, 1))
                        If percent <> lastPercent Then
                            RaiseEvent StatusUpdate(WebServerEventType.DownloadProgressEvent,
                                                    New ed_download_progress With {.downloaded_size = sent, .percent_complete = percent})
                            lastPercent = percent
                        End If
                        n = body.Read(buffer, 0, buffer.Length)
                    End While
                End If
                RaiseEvent StatusUpdate(WebServerEventType.ServerHttpRequestCompleteEvent,
                                        New ed_request_complete With {.ErrorOccurred = False, .Message = name & " sent"})
            Catch ex As Exception
                RaiseEvent StatusUpdate(WebServerEventType.ServerHttpRequestCompleteEvent,
                                        New ed_request_complete With {.ErrorOccurred = True, .Message = ex.Message})
            Finally
                If body IsNot Nothing Then body.Close()
            End Try
        End Using
    End Sub

    Private Shared Sub WriteHead(ByVal net As Stream, ByVal status As String, ByVal length As Long)
        Dim head() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf &
            "Content-Type: application/octet-stream" & vbCrLf &
            "Content-Length: " & length & vbCrLf &
            "Connection: close" & vbCrLf & vbCrLf)
        net.Write(head, 0, head.Length)
    End Sub

End Class
