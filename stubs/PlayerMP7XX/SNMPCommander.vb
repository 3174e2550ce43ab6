' Stands in for the player SDK: SNMP v2c get, set and walk over UDP, and the raw packets the player search broadcasts.
Public Enum SNMPErrorType
    OK = 0
    ''' <summary>No answer, or the socket failed.</summary>
    communications
    ''' <summary>The player has no such object, or the name is not in the MIB.</summary>
    NoSuchName
    ''' <summary>The value could not be coded for its type, or the player refused it.</summary>
    BadValue
    ''' <summary>Any other error status the player answered.</summary>
    GeneralError
End Enum

''' <summary>
''' The outcome of a get or set: on success resultMessage holds the value as text.
''' </summary>
Public Class SNMPResult
    Public snmpError As Boolean = False
    Public resultMessage As String = ""
    Public ErrorType As SNMPErrorType = SNMPErrorType.OK
End Class

''' <summary>
''' The outcome of a walk: one "numeric OID: value" line per object, in the order the player gave them.
''' </summary>
Public Class SNMPWalkResult
    Public snmpError As Boolean = False
    Public resultMessage As String = ""
    Public walkResults As New List(Of String)
End Class

Public Interface ISNMPCommander
    ''' <summary>
    ''' The value type of a set. The callers spell the same type several ways, so the spellings share one value.
    ''' </summary>
    Enum Type
        [String] = 2
        STR = 2
        tString = 2
        t_string = 2
        octetString = 2
        SMI_STRING = 2
        [Integer] = 3
        INT = 3
        t_int = 3
        tInteger = 3
        IntegerType = 3
        int32 = 3
        SMI_INTEGER = 3
        ''' <summary>Unsigned32 (Gauge32).</summary>
        UINT = 4
    End Enum

    Function SNMPGet(ByVal oid As String, ByVal ip As String, ByVal port As Integer, ByVal community As String) As SNMPResult
    Function SNMPSet(ByVal oid As String, ByVal ip As String, ByVal port As Integer, ByVal community As String, ByVal value As Object, Optional ByVal valueType As ISNMPCommander.Type = ISNMPCommander.Type.String) As SNMPResult
    Function SNMPWalk(ByVal oid As String, ByVal ip As String, ByVal port As Integer, ByVal community As String) As SNMPWalkResult
    Sub SetSNMPV2C(ByVal community As String)
    Sub SetSNMPV3(ByVal user As String, ByVal password As String)
    Property ReceiveTimeOut() As Integer
    Property SendTimeOut() As Integer
    Property MaxRetries() As Integer
End Interface

''' <summary>
''' SNMP v2c over UDP. Object names resolve through the MIB files the commander loaded; numeric OIDs are sent as they
''' are. Each request waits ReceiveTimeOut milliseconds for its answer and is sent again up to MaxRetries times.
''' </summary>
Public Class SNMPCommanderNTW
    Implements ISNMPCommander

    Private Shared mNextRequestId As Integer = New Random().Next(1, 1000000)

    Private mMIB As MIBTree
    Private mCommunity As String = "public"
    Private mUseV3 As Boolean = False
    Private mReceiveTimeOut As Integer = 8000
    Private mSendTimeOut As Integer = 8000
    Private mMaxRetries As Integer = 0

    Public Sub New()
        mMIB = New MIBTree
    End Sub

    Friend Sub New(ByVal mib As MIBTree)
        mMIB = mib
    End Sub

    Public Property ReceiveTimeOut() As Integer Implements ISNMPCommander.ReceiveTimeOut
        Get
            Return mReceiveTimeOut
        End Get
        Set(ByVal value As Integer)
            mReceiveTimeOut = value
        End Set
    End Property

    Public Property SendTimeOut() As Integer Implements ISNMPCommander.SendTimeOut
        Get
            Return mSendTimeOut
        End Get
        Set(ByVal value As Integer)
            mSendTimeOut = value
        End Set
    End Property

    Public Property MaxRetries() As Integer Implements ISNMPCommander.MaxRetries
        Get
            Return mMaxRetries
        End Get
        Set(ByVal value As Integer)
            mMaxRetries = value
        End Set
    End Property

    Public Sub SetSNMPV2C(ByVal community As String) Implements ISNMPCommander.SetSNMPV2C
        mCommunity = community
        mUseV3 = False
    End Sub

    ''' <summary>
    ''' This stand-in speaks v2c only: after this call every request fails.
    ''' </summary>
    Public Sub SetSNMPV3(ByVal user As String, ByVal password As String) Implements ISNMPCommander.SetSNMPV3
        mUseV3 = True
    End Sub

    ''' <summary>
    ''' A v2c GetRequest for one OID, with the configured community.
    ''' </summary>
    Public Function Make2CPacket(ByVal oid As String, ByVal requestId As Integer) As Byte()
        Dim p As New SNMPPacket
        p.Community = mCommunity
        p.PduType = SNMPPacket.GetRequest
        p.RequestId = requestId
        p.VarBinds.Add(New SNMPVarBind(mMIB.Resolve(oid), SNMPPacket.TagNull, Nothing))
        Return p.Encode()
    End Function

    ''' <summary>
    ''' Reads an answer: ErrorType OK and the first value as text, or the error.
    ''' </summary>
    Public Function Decode2CPacket(ByVal data As Byte()) As SNMPResult
        Dim p As SNMPPacket
        Try
            p = SNMPPacket.Decode(data)
        Catch ex As Exception
            Return Failure(SNMPErrorType.communications, "Malformed answer: " & ex.Message)
        End Try
        If p.PduType <> SNMPPacket.Response Then Return Failure(SNMPErrorType.communications, "Not an answer")
        Return ResultOf(p)
    End Function

    Public Function SNMPGet(ByVal oid As String, ByVal ip As String, ByVal port As Integer, ByVal community As String) As SNMPResult Implements ISNMPCommander.SNMPGet
        Return Request(SNMPPacket.GetRequest, oid, ip, port, community, New SNMPVarBind(Nothing, SNMPPacket.TagNull, Nothing))
    End Function

    Public Function SNMPSet(ByVal oid As String, ByVal ip As String, ByVal port As Integer, ByVal community As String, ByVal value As Object, Optional ByVal valueType As ISNMPCommander.Type = ISNMPCommander.Type.String) As SNMPResult Implements ISNMPCommander.SNMPSet
        Dim vb As SNMPVarBind
        Try
            Select Case valueType
                Case ISNMPCommander.Type.Integer
                    vb = New SNMPVarBind(Nothing, SNMPPacket.TagInteger, CLng(value))
                Case ISNMPCommander.Type.UINT
                    Dim n As Long = CLng(value)
                    If n < 0 OrElse n > UInteger.MaxValue Then Throw New OverflowException()
                    vb = New SNMPVarBind(Nothing, SNMPPacket.TagGauge32, n)
                Case Else
                    vb = New SNMPVarBind(Nothing, SNMPPacket.TagOctetString, SNMPPacket.Latin1.GetBytes(CStr(value)))
            End Select
        Catch ex As Exception
            Return Failure(SNMPErrorType.BadValue, String.Format("Value {0} is not a valid {1}", value, valueType))
        End Try
        Return Request(SNMPPacket.SetRequest, oid, ip, port, community, vb)
    End Function

    ''' <summary>
    ''' Reads the objects under oid one after the other (get-next) until the answers leave that subtree.
    ''' </summary>
    Public Function SNMPWalk(ByVal oid As String, ByVal ip As String, ByVal port As Integer, ByVal community As String) As SNMPWalkResult Implements ISNMPCommander.SNMPWalk
        Dim walk As New SNMPWalkResult
        Dim root As String = mMIB.Resolve(oid)
        If root Is Nothing Then
            walk.snmpError = True
            walk.resultMessage = "Unknown object name " & oid
            Return walk
        End If
        Dim current As String = root
        Do
            Dim answer As SNMPPacket = Nothing
            Dim errorText As String = ""
            If Not Exchange(SNMPPacket.GetNextRequest, New SNMPVarBind(current, SNMPPacket.TagNull, Nothing), ip, port, community, answer, errorText) Then
                walk.snmpError = True
                walk.resultMessage = errorText
                Return walk
            End If
            ' v1-style noSuchName or endOfMibView ends the walk
            If answer.ErrorStatus = SNMPPacket.ErrNoSuchName Then Exit Do
            If answer.ErrorStatus <> SNMPPacket.ErrNoError Then
                walk.snmpError = True
                walk.resultMessage = ResultOf(answer).resultMessage
                Return walk
            End If
            Dim vb As SNMPVarBind = answer.VarBinds(0)
            If vb.Tag = SNMPPacket.TagEndOfMibView OrElse Not vb.OID.StartsWith(root & ".") OrElse vb.OID = current Then Exit Do
            walk.walkResults.Add(vb.OID & ": " & SNMPPacket.ValueText(vb))
            current = vb.OID
        Loop
        Return walk
    End Function

    Private Function Request(ByVal pduType As Byte, ByVal oid As String, ByVal ip As String, ByVal port As Integer, ByVal community As String, ByVal vb As SNMPVarBind) As SNMPResult
        vb.OID = mMIB.Resolve(oid)
        If vb.OID Is Nothing Then Return Failure(SNMPErrorType.NoSuchName, "Unknown object name " & oid)
        Dim answer As SNMPPacket = Nothing
        Dim errorText As String = ""
        If Not Exchange(pduType, vb, ip, port, community, answer, errorText) Then
            Return Failure(SNMPErrorType.communications, errorText)
        End If
        Return ResultOf(answer)
    End Function

    ''' <summary>
    ''' Sends one request and waits for the answer that carries its request id.
    ''' </summary>
    Private Function Exchange(ByVal pduType As Byte, ByVal vb As SNMPVarBind, ByVal ip As String, ByVal port As Integer, ByVal community As String, ByRef answer As SNMPPacket, ByRef errorText As String) As Boolean
        If mUseV3 Then
            errorText = "SNMP v3 is not available in this stand-in"
            Return False
        End If
        Dim p As New SNMPPacket
        p.Community = If(String.IsNullOrEmpty(community), mCommunity, community)
        p.PduType = pduType
        p.RequestId = Interlocked.Increment(mNextRequestId)
        p.VarBinds.Add(vb)
        Dim data As Byte() = p.Encode()
        errorText = "No response was received from " & ip
        Try
            Using client As New UdpClient(AddressFamily.InterNetwork)
                client.Client.SendTimeout = mSendTimeOut
                For attempt As Integer = 0 To Math.Max(mMaxRetries, 0)
                    client.Send(data, data.Length, ip, port)
                    Dim waited As Stopwatch = Stopwatch.StartNew()
                    While waited.ElapsedMilliseconds < mReceiveTimeOut
                        client.Client.ReceiveTimeout = CInt(Math.Max(1, mReceiveTimeOut - waited.ElapsedMilliseconds))
                        Dim from As New IPEndPoint(IPAddress.Any, 0)
                        Dim raw As Byte()
                        Try
                            raw = client.Receive(from)
                        Catch ex As SocketException
                            If ex.SocketErrorCode <> SocketError.TimedOut AndAlso ex.SocketErrorCode <> SocketError.WouldBlock Then
                                errorText &= " (" & ex.Message & ")"
                            End If
                            Exit While
                        End Try
                        Try
                            Dim reply As SNMPPacket = SNMPPacket.Decode(raw)
                            If reply.PduType = SNMPPacket.Response AndAlso reply.RequestId = p.RequestId AndAlso reply.VarBinds.Count > 0 Then
                                answer = reply
                                Return True
                            End If
                        Catch ex As FormatException
                            ' not an answer to this request
                        End Try
                    End While
                Next
            End Using
        Catch ex As Exception
            errorText &= " (" & ex.Message & ")"
        End Try
        Return False
    End Function

    Private Shared Function ResultOf(ByVal answer As SNMPPacket) As SNMPResult
        If answer.ErrorStatus = SNMPPacket.ErrNoSuchName Then Return Failure(SNMPErrorType.NoSuchName, "Result not found")
        Select Case answer.ErrorStatus
            Case SNMPPacket.ErrNoError
            Case SNMPPacket.ErrBadValue, SNMPPacket.ErrWrongType, SNMPPacket.ErrWrongValue
                Return Failure(SNMPErrorType.BadValue, "Value refused, error status " & answer.ErrorStatus)
            Case Else
                Return Failure(SNMPErrorType.GeneralError, "Error status " & answer.ErrorStatus)
        End Select
        If answer.VarBinds.Count = 0 Then Return Failure(SNMPErrorType.GeneralError, "Empty answer")
        Dim vb As SNMPVarBind = answer.VarBinds(0)
        If vb.Tag = SNMPPacket.TagNoSuchObject OrElse vb.Tag = SNMPPacket.TagNoSuchInstance OrElse vb.Tag = SNMPPacket.TagEndOfMibView Then
            Return Failure(SNMPErrorType.NoSuchName, "Result not found")
        End If
        Dim r As New SNMPResult
        r.resultMessage = SNMPPacket.ValueText(vb)
        Return r
    End Function

    Private Shared Function Failure(ByVal errorType As SNMPErrorType, ByVal message As String) As SNMPResult
        Dim r As New SNMPResult
        r.snmpError = True
        r.ErrorType = errorType
        r.resultMessage = message
        Return r
    End Function
End Class
