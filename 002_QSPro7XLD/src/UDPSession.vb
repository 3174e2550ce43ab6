' Wraps a UdpClient on an OS-chosen local port, with a background thread that blocks on Receive
' and passes each datagram, its sender address and its port to the Receiver delegate. When
' StartSession gets a non-zero timeout, each successful SendData starts a timer and each reply
' stops it. If the timer elapses first, Receiver is called with an empty array, "" and 0. Send and
' receive failures also call Receiver with an empty array and set LastError. StartSession must run
' before SendData or StopSession, because the socket and thread only exist after it.
Imports System.Net.Sockets

Imports System.Threading

Public Class UDPSession

    ''' <summary>
    ''' An empty rdata means a send error, receive error or timeout rather than data.
    ''' </summary>
    Public Delegate Sub ReceiveMessage(rdata() As Byte, Address As String, Port As Integer)
    Public Receiver As ReceiveMessage
    Private tReceiver As Thread
    Private myUdpClient As UdpClient
    Private mLastError As String
    Private UdpTimer As Timers.Timer
    Private bUseTimer As Boolean

    Public ReadOnly Property LastError As String
        Get
            Return mLastError
        End Get
    End Property

    Public Sub New()

        UdpTimer = New Timers.Timer
        UdpTimer.Enabled = False

    End Sub

    ''' <summary>
    ''' The timeout is in milliseconds, the unit of Timer.Interval. RemoveHandler runs before
    ''' AddHandler so calling StartSession again does not attach UdpTimeout twice.
    ''' </summary>
    Public Sub StartSession(Optional timeout As Integer = 0)

        If timeout <> 0 Then
            UdpTimer.Interval = timeout
            bUseTimer = True
            RemoveHandler UdpTimer.Elapsed, AddressOf UdpTimeout
            AddHandler UdpTimer.Elapsed, AddressOf UdpTimeout
        Else
            bUseTimer = False
        End If
        UdpTimer.Enabled = False

        ' Port 0 lets the OS pick a free local port.
        myUdpClient = New UdpClient(0)
        tReceiver = New Thread(AddressOf ReceiverThread)
        tReceiver.IsBackground = True
        tReceiver.Start()

    End Sub

    Public Sub StopSession()

        UdpTimer.Enabled = False
        ' Receiver is cleared before Close so that the exception Receive throws when the socket
        ' closes is not passed on to the caller.
        Receiver = Nothing
        myUdpClient.Close()
        tReceiver.Abort()

    End Sub

    Public Sub SendData(data() As Byte, length As Integer, IP As String, Port As Integer)
        Try
            myUdpClient.Send(data, length, IP, Port)
            ' The timer starts only after Send succeeds, so a failed send never also produces a
            ' timeout.
            StartReceiveTimout()

        Catch ex As Exception
            If Receiver IsNot Nothing Then
                Dim rdata(-1) As Byte
                Receiver.Invoke(rdata, "", 0)
            End If
            mLastError = "Send Error: " & ex.Message

        End Try
    End Sub

    Private Sub ReceiverThread()

        Dim rdata() As Byte

        While True

            ' Receive overwrites this endpoint with the sender's address. If Receive throws, the
            ' error callback reports this loopback address and port 0.
            Dim remoteIPEndPoint As New Net.IPEndPoint(Net.IPAddress.Parse("127.0.0.1"), 0)
            Try
                rdata = myUdpClient.Receive(remoteIPEndPoint)
                StopReceiveTimout()
                If Receiver IsNot Nothing Then
                    Receiver.Invoke(rdata, remoteIPEndPoint.Address.ToString(), remoteIPEndPoint.Port)
                End If
            Catch ex As Exception
                If Receiver IsNot Nothing Then
                    ReDim rdata(-1)
                    Receiver.Invoke(rdata, remoteIPEndPoint.Address.ToString, remoteIPEndPoint.Port)
                End If
                mLastError = "Receive Error: " & ex.Message
            End Try
        End While

    End Sub

    Private Sub StartReceiveTimout()
        If bUseTimer Then
            UdpTimer.Start()
        End If
    End Sub

    Private Sub ResetReceiveTimout()
        If bUseTimer And UdpTimer.Enabled Then
            UdpTimer.Stop()
            UdpTimer.Start()
        End If
    End Sub

    Private Sub StopReceiveTimout()
        UdpTimer.Stop()
    End Sub


    ''' <summary>
    ''' Runs on a timer thread. Stopping the timer limits each send to one timeout report.
    ''' </summary>
    Private Sub UdpTimeout(Sender As Object, e As System.Timers.ElapsedEventArgs)
        If bUseTimer Then
            If Receiver IsNot Nothing Then
                Dim rdata(-1) As Byte
                Receiver.Invoke(rdata, "", 0)
                mLastError = "Receive Error: Timeout"
                UdpTimer.Stop()
            End If
        End If
    End Sub

End Class
