' A stand-in for one media player: its SNMP v2c agent on UDP 161 (get, get-next and set of the player's objects).
Public Class SNMPAgent
    Private ReadOnly mPlayer As Player
    Private ReadOnly mSocket As UdpClient

    Public Sub New(ByVal player As Player, ByVal address As IPAddress)
        mPlayer = player
        mSocket = New UdpClient(New IPEndPoint(address, 161))
    End Sub

    Public Sub Start()
        Dim t As New Thread(AddressOf Run)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Run()
        Do
            Dim from As New IPEndPoint(IPAddress.Any, 0)
            Dim request As SNMPPacket
            Try
                request = SNMPPacket.Decode(mSocket.Receive(from))
            Catch ex As Exception
                Continue Do
            End Try
            ' v2c only
            If request.Version <> 1 Then Continue Do
            Dim reply As SNMPPacket = Answer(request)
            If reply Is Nothing Then Continue Do
            Dim data As Byte() = reply.Encode()
            mSocket.Send(data, data.Length, from)
        Loop
    End Sub

    Private Function Answer(ByVal request As SNMPPacket) As SNMPPacket
        Dim reply As New SNMPPacket
        reply.Community = request.Community
        reply.PduType = SNMPPacket.Response
        reply.RequestId = request.RequestId
        Try
            For i As Integer = 0 To request.VarBinds.Count - 1
                Dim vb As SNMPVarBind = request.VarBinds(i)
                Select Case request.PduType
                    Case SNMPPacket.GetRequest
                        Dim value As SNMPVarBind = mPlayer.GetValue(vb.OID)
                        reply.VarBinds.Add(If(value, New SNMPVarBind(vb.OID, SNMPPacket.TagNoSuchObject, Nothing)))
                    Case SNMPPacket.GetNextRequest
                        Dim value As SNMPVarBind = mPlayer.GetNextValue(vb.OID)
                        reply.VarBinds.Add(If(value, New SNMPVarBind(vb.OID, SNMPPacket.TagEndOfMibView, Nothing)))
                    Case SNMPPacket.SetRequest
                        Dim status As Integer = mPlayer.SetValue(vb)
                        If status <> SNMPPacket.ErrNoError Then
                            reply.ErrorStatus = status
                            reply.ErrorIndex = i + 1
                            reply.VarBinds = request.VarBinds
                            Return reply
                        End If
                        reply.VarBinds.Add(vb)
                    Case Else
                        ' Any other PDU type, GetBulkRequest included, gets no reply in this stub,
                        ' whereas SNMP v2c defines GetBulkRequest as a request an agent answers.
                        Return Nothing
                End Select
            Next
        Catch ex As Exception
            Console.WriteLine("SNMP request failed: {0}", ex.Message)
            reply.ErrorStatus = SNMPPacket.ErrGenErr
            reply.ErrorIndex = 1
            reply.VarBinds = request.VarBinds
        End Try
        Return reply
    End Function
End Class
