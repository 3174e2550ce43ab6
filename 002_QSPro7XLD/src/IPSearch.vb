Imports System
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading


Public Class IPSearch

    Public Class IPMacObj
        Public IP As String
        Public MAC As String
    End Class

    'Parameter object that contains the starting address and ending address.
    'This is used when launching the thread.
    Private Class IPSearchThreadParms

        Public StartIP As Integer ' Start IP address
        Public EndIP As Integer   ' End IP address
        Public Sub New(ByVal StartIPAddr As Integer, ByVal EndIPAddr As Integer)
            Me.StartIP = StartIPAddr
            Me.EndIP = EndIPAddr
        End Sub

    End Class

    'Thread Object used to track each threads status.
    'In this case the status field tracks if the thread has finished running.
    Private Class ThreadObj

        Public t As Thread   ' thread object
        Public Done As Boolean = False ' true = thread completed

    End Class

    'Thread object
    Private t1 As Thread

    Public Event Complete(ByVal success As Boolean)
    Public Event StatusUpdate(ByVal message As String)

    'Cancel flag tht is set when a user presses cancel.
    Private bCancel As Integer

    'Number of threads created to scan a subnet for players
    Private mThreadCount As Integer

    'List of registered/qualifying MACS
    Private MACRegExpression As List(Of String)

    'Given a network string (i.e. 172.168.0.xxx) remember the Network ID = 172.168.0
    Private NetworkID As String

    'List of Networks to Scan
    Private NetworkList As List(Of String)

    'Total networks to scan
    Private NetworkCount As Integer

    'IP Address queue to search
    Private IPQueue As Queue = Queue.Synchronized(New Queue())

    'List of valid IP/MAC pairs found by the search threads
    Private mIPMacList As List(Of IPMacObj)

    'Active thread list
    Private tlist As List(Of ThreadObj)

    Public ReadOnly Property IPMacPairList() As List(Of IPMacObj)
        Get
            Return mIPMacList
        End Get
    End Property

    'Constructor
    Public Sub New()

        'Create the list of ThreadObj used to track the threads
        tlist = New List(Of ThreadObj)

        'Retain the valid IP/MAC pair list
        mIPMacList = New List(Of IPMacObj)

        'Save the qualifing mac list
        MACRegExpression = New List(Of String)

    End Sub

    'This is the player search function that runs in its own thread
    'and identifies the associated IP address given a returned MAC
    'address
    Private Sub IPSearchThread()

        Dim FullIP As String                    'Current IP to search on a given network
        Dim mac As String = "?"                 'MAC address returned from the GetMac call

        Do While IpQueueCount() <> 0

            Try
                FullIP = PopIP()
            Catch ex As Exception
                Exit Do
            End Try

            For Each CurMacExp As String In MACRegExpression
                If GetQualifyingMAC(FullIP, mac, CurMacExp) = True Then
                    RaiseEvent StatusUpdate("Found Player: " + FullIP + ", MAC = " + mac)
                    AddThreadSafeIPMac(FullIP, mac)
                    GoTo foundQualifyngMac
                End If
            Next

foundQualifyngMac:
            If bCancel = -1 Then
                Exit Do
            End If

        Loop

        'Update the thread count to indicate the current thread is completed
        'If the thread count reached 0 then all threads have finished.
        'In this case if not cancelled then an paired IP/MAC arry exists with results.
        ThreadDone(Thread.CurrentThread.Name)

    End Sub

    Private Sub AddThreadSafeIPMac(ByVal IPAddr As String, ByVal MACAddr As String)
        SyncLock GetType(IPSearch)
            Dim IPMac As New IPMacObj
            IPMac.IP = IPAddr
            IPMac.MAC = MACAddr
            mIPMacList.Add(IPMac)
        End SyncLock
    End Sub

    Private Sub ThreadDone(ByVal tname As String)
        SyncLock GetType(IPSearch)
            mThreadCount -= 1
            If mThreadCount = 0 Then
                If bCancel = -1 Then
                    RaiseEvent Complete(False)
                Else
                    RaiseEvent Complete(True)
                End If
            End If
        End SyncLock
    End Sub


    'Entry point for starting an IP Search for players on a given network
    Public Function PerformIPSearch(ByVal NetworktoScan As String, ByVal QualifyingMacs As List(Of String)) As Boolean
        Dim NetworksToScan(0) As String
        NetworksToScan(0) = NetworktoScan
        Return PerformIPSearch(NetworksToScan, QualifyingMacs)
    End Function
    Public Function PerformIPSearch(ByVal NetworksToScan() As String, ByVal QualifyingMacs As List(Of String)) As Boolean

        Dim DotPos As Integer                    'Dot position that identifies the dot prior to the last octet
        Dim NetworkID As String                 'Network ID (first 3 octects) of th IP address passed in
        Dim CurThread As ThreadObj               'Currently executing thread object to scan for players
        Dim NewIPAddress As String              'New IP address built by appending a new octect to NetworkID string

        bCancel = 0
        mIPMacList.Clear()
        MACRegExpression.Clear()
        tlist.Clear()
        ClearIPQueue()

        'Using the Qualifying MACS list build the regex expression List
        For Each mac As String In QualifyingMacs
            mac = mac.Substring(1) ' skips the planet designator
            Dim sb As StringBuilder = New StringBuilder(mac)
            sb.Replace("?", "[0-9A-F]")
            MACRegExpression.Add(sb.ToString())
        Next

        ' Tell the user we're scanning for players
        RaiseEvent StatusUpdate("Scanning for players ...")

        'For each network to be scanned ...
        For i As Integer = 0 To NetworksToScan.Length - 1

            'Find the last dot in the network ID string (skips past the last octet)
            DotPos = NetworksToScan(i).LastIndexOf(".")
            NetworkID = NetworksToScan(i).Remove(DotPos)

            'Using the Network ID try the IP's 0 to 254 on the network
            For j As Integer = 0 To 254
                NewIPAddress = NetworkID + "." & j
                PushIP(NewIPAddress)
            Next

        Next

        'Create 50 search threads to find all players on the given network
        mThreadCount = 50
        For i As Integer = 0 To mThreadCount - 1

            'Create IPSearchThread to search for players.
            'ASSERTION - CurThread is not nothing - normal execution path
            CurThread = New ThreadObj
            CurThread.Done = False
            CurThread.t = New Thread(AddressOf IPSearchThread)
            CurThread.t.Name = "t" & i
            tlist.Add(CurThread)

        Next

        'start all available threads ...
        For Each td As ThreadObj In tlist

            td.t.Start()

        Next

        Return (True)

    End Function

    'Cancels any previously launched IP searches executing in a thread.
    Public Sub CancelIPSearch()
        ' And since you should use 'InterlockedMethods ...  you can only
        ' access bCancel until InterlockedExchange has successfully
        ' completed
        Call Interlocked.Exchange(bCancel, True)
    End Sub


    'Returns the mac address given an IP address on a network.
    'True is returned if the mac address belongs to a respective planet layout.
    'That determination is made against the planet string expression object.
    Private Function GetQualifyingMAC(ByVal ip As String, ByRef mac As String, ByVal regExpression As String) As Boolean
        Dim retMac As String = ""
        mac = "?"
        If NetworkUtils.GetRemoteMACAddress(ip, retMac, "") = True Then
            mac = retMac
            If Regex.Match(retMac, regExpression).Success = True Then
                Return (True)
            End If
        End If
        Return (False)
    End Function


    Private Sub PushIP(ByVal IP As String)
        IPQueue.Enqueue(IP)
    End Sub
    Private Function PopIP() As String
        RaiseEvent StatusUpdate("progress count")
        Return (IPQueue.Dequeue())
    End Function
    Private Sub ClearIPQueue()
        IPQueue.Clear()
    End Sub
    Private Function IpQueueCount() As Integer
        Return IPQueue.Count
    End Function
End Class
