' Stands in for the player SDK: the X-App manager channel (one ASCII command per TCP connection, one short reply).
Public Class XAPPManagerComm
    ''' <summary>
    ''' Sends command in ASCII and reads the reply (at most 256 bytes, one read, 5 s timeout) into response. Returns
    ''' False with errorMessage set when the exchange fails.
    ''' </summary>
    Public Shared Function SendCommand(ByVal ip As String, ByVal command As String, ByRef response As String, ByRef errorMessage As String, ByVal port As Integer) As Boolean
        Try
            Using client As New TcpClient(ip, port)
                client.ReceiveTimeout = 5000
                client.SendTimeout = 5000
                Dim stream As NetworkStream = client.GetStream()
                Dim data As Byte() = Encoding.ASCII.GetBytes(command)
                stream.Write(data, 0, data.Length)
                Dim reply(255) As Byte
                Dim count As Integer = stream.Read(reply, 0, reply.Length)
                response = Encoding.ASCII.GetString(reply, 0, count)
            End Using
            Return True
        Catch ex As Exception
            errorMessage = ex.Message
            Return False
        End Try
    End Function
End Class
