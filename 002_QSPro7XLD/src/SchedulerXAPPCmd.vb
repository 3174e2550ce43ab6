Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class SchedulerXAPPCmd

    ''' <summary>
    ''' Returns True when the command was sent and a reply read, with the reply in resultMsg. On any
    ''' exception it returns False and errmsg names only the exception type.
    ''' </summary>
    Public Shared Function SendTCPCommand(ByVal server As String, ByVal message As String, ByRef resultMsg As String, ByRef errmsg As String, Optional ByVal port As Integer = 12888) As Boolean

        Dim SendTCPcmd As Boolean = True
        Dim client As TcpClient = Nothing

        Try
            ' Create a TcpClient.
            ' Note, for this client to work you need to have a TcpServer 
            ' connected to the same address as specified by the server, port
            ' combination.
            client = New TcpClient(server, port)

            ' Read waits at most 5 seconds. A timeout surfaces as an IOException, so it lands in
            ' the general handler as "Unknown Exception".
            client.ReceiveTimeout = 5000

            ' Translate the passed message into ASCII and store it as a Byte array.
            Dim data As [Byte]() = System.Text.Encoding.ASCII.GetBytes(message)

            ' Get a client stream for reading and writing.
            Dim stream As NetworkStream = client.GetStream()

            ' Send the message to the connected TcpServer. 
            stream.Write(data, 0, data.Length)

            Console.WriteLine("Sent: {0}", message)

            ' Receive the TcpServer.response.

            ' Buffer to store the response bytes.
            data = New [Byte](256) {}

            ' String to store the response ASCII representation.
            Dim responseData As [String] = [String].Empty

            ' Read the first batch of the TcpServer response bytes.
            Dim bytes As Int32 = stream.Read(data, 0, data.Length)
            ' Only this first read is kept. A reply longer than the 257-byte buffer (upper bound
            ' 256), or one split across packets, comes back cut short.
            responseData = System.Text.Encoding.ASCII.GetString(data, 0, bytes)
            Console.WriteLine("Received: {0}", responseData)

            resultMsg = responseData

            ' Close everything.
            client.Close()

        Catch e As ArgumentNullException
            SendTCPcmd = False
            errmsg = "ArgumentNullException"
        Catch e As SocketException
            SendTCPcmd = False
            errmsg = "SocketException"
        Catch e As Exception
            SendTCPcmd = False
            errmsg = "Unknown Exception"
        Finally
            If client IsNot Nothing Then client.Close()
        End Try

        Return SendTCPcmd

    End Function
    ''' <summary>
    ''' Reports errors only to the console and returns nothing, so callers cannot tell whether the
    ''' player answered.
    ''' </summary>
    Public Shared Sub SendOLDTCPCommand(ByVal server As String, ByVal message As String, Optional ByVal port As Integer = 12888)
        Dim client As TcpClient = Nothing
        Try
            ' Create a TcpClient.
            ' Note, for this client to work you need to have a TcpServer 
            ' connected to the same address as specified by the server, port
            ' combination.
            client = New TcpClient(server, port)

            ' This timeout is in milliseconds, so a reply slower than 5 seconds ends the read with an
            ' exception.
            client.ReceiveTimeout = 5000

            ' Translate the passed message into ASCII and store it as a Byte array.
            Dim data As [Byte]() = System.Text.Encoding.ASCII.GetBytes(message)

            ' Get a client stream for reading and writing.
            Dim stream As NetworkStream = client.GetStream()

            ' Send the message to the connected TcpServer. 
            stream.Write(data, 0, data.Length)

            Console.WriteLine("Sent: {0}", message)

            ' Receive the TcpServer.response.

            ' Buffer to store the response bytes.
            data = New [Byte](256) {}

            ' String to store the response ASCII representation.
            Dim responseData As [String] = [String].Empty

            ' Read the first batch of the TcpServer response bytes.
            Dim bytes As Int32 = stream.Read(data, 0, data.Length)
            responseData = System.Text.Encoding.ASCII.GetString(data, 0, bytes)
            Console.WriteLine("Received: {0}", responseData)


            ' Close everything.
            client.Close()

        Catch e As ArgumentNullException
            Console.WriteLine("ArgumentNullException: {0}", e)
        Catch e As SocketException
            Console.WriteLine("SocketException: {0}", e)
        Catch e As Exception
            Console.WriteLine("Exception: {0}", e)
        Finally
            If client IsNot Nothing Then client.Close()
        End Try

        ' Blocks until console input arrives, so the caller is held up after every send.
        Console.WriteLine(ControlChars.Cr + " Press Enter to continue...")
        Console.Read()

    End Sub

    ''' <summary>
    ''' Fire and forget: no reply is awaited and delivery is not confirmed. playerIP must be a
    ''' literal address, because IPAddress.Parse does not resolve host names.
    ''' </summary>
    Public Shared Sub Send1WayUDPCommand(ByVal playerIP As String, ByVal message As String, Optional ByVal port As Integer = 12888)
        Dim send_buffer As [Byte]()

        Dim RemoteIpEndPoint As New System.Net.IPEndPoint(System.Net.IPAddress.Parse(playerIP), port)

        Dim sender As New System.Net.Sockets.UdpClient()
        send_buffer = System.Text.Encoding.ASCII.GetBytes(message)

        sender.Send(send_buffer, send_buffer.Length, RemoteIpEndPoint)

        sender.Close()

    End Sub
    Public Shared Function SendUDPCommand(ByVal playerIP As String, ByVal message As String, ByVal port As Integer, ByRef retData As String, ByRef ErrorMsg As String) As Boolean

        Dim remoteEP = New System.Net.IPEndPoint(System.Net.IPAddress.Parse(playerIP), port)
        Dim udpClient As System.Net.Sockets.UdpClient = New System.Net.Sockets.UdpClient()
        Dim send_buffer() As Byte = System.Text.Encoding.ASCII.GetBytes(message)
        Dim foundTag As Boolean = False

        Try
        ' Sending binds the socket to a local port, and the player's reply arrives on that same
        ' socket.
        udpClient.Send(send_buffer, send_buffer.Length, remoteEP)
        udpClient.EnableBroadcast = False
        ' Applies to each Receive below. A silent player ends the wait after 5 seconds.
        udpClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, 5000)

        ' Receive Data from Player
        Dim RemoteIpEndPoint As New System.Net.IPEndPoint(System.Net.IPAddress.Any, 0)


        'Wait for a heartbeat record to show up
            ' The loop ends after the first datagram, or when Receive throws, typically on the
            ' timeout.
            While Not foundTag

                Dim rcvBuffer As [Byte]()

                'Lets look for a response
                rcvBuffer = udpClient.Receive(RemoteIpEndPoint)

                'Note that teh data is returned on the same socket
                'that was used to send the request.
                retData = System.Text.Encoding.ASCII.GetString(rcvBuffer, 0, rcvBuffer.Length)
                ' Receive overwrites RemoteIpEndPoint with the sender's address, and any sender is
                ' accepted.
                Console.WriteLine("Received udp data from {0} :" & vbLf & " {1}" & vbLf, RemoteIpEndPoint.ToString(), retData)
                foundTag = True

            End While

        Catch ex As Exception
            ErrorMsg = ex.Message
        Finally
            'Close the connection
            udpClient.Close()

        End Try

        Return foundTag


    End Function

End Class
