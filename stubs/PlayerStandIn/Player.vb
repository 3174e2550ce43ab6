' A stand-in for one media player: its state (the SNMP objects, what it plays, transfers) and its storage folder.
''' <summary>
''' The player's objects by instance OID, with the numbers of the MIB files the program ships. Reads of a few objects
''' are worked out when asked (clock, free space, file listing, what is playing); writes act on the storage folder.
''' </summary>
Public Class Player
    Public Const Prefix As String = "enterprises.ce.tsiHD."

    ' activeMedia 0..3 and fileTypeIndex 0..4 as folder names
    Public Shared ReadOnly Media As String() = {"FLASH", "USB", "SD", "HDD"}
    Public Shared ReadOnly FileTypes As String() = {"video", "audio", "picture", "playlist", "browser"}

    ' state codes of currentItemBeingPlayed
    Public Const StateIdle As Integer = 0
    Public Const StateVideo As Integer = 24
    Public Const StateAudio As Integer = 25
    Public Const StateTuner As Integer = 26
    Public Const StatePicture As Integer = 27
    Public Const StateBrowser As Integer = 28

    Private Const CapacityKB As Long = 16000000

    Public ReadOnly StorageRoot As String
    Public ReadOnly MAC As Byte()
    Private ReadOnly mMIB As MIBTree
    Private ReadOnly mLock As New Object
    Private ReadOnly mAddress As IPAddress
    Private ReadOnly mValues As New Dictionary(Of String, SNMPVarBind)
    Private ReadOnly mChannels As New List(Of Integer())
    Private mClockOffset As Long = 0
    Private mFormatStarted As Date = Date.MinValue
    Private mFetchId As Integer = 0
    ' what plays: file, playlist, state text, item, code, for the current item and the schedule
    Private mSlots As String()() = {IdleSlot(), IdleSlot()}
    Private mLoadFileStatus As String = "INACTIVE"
    Private mXAppStatus As String = "INACTIVE"
    Private mXAppName As String = ""
    Private mActiveApp As String = ""

    Public Sub New(ByVal address As IPAddress, ByVal storageRoot As String, ByVal mib As MIBTree, ByVal isMP800 As Boolean)
        Me.StorageRoot = storageRoot
        mAddress = address
        mMIB = mib
        Dim a As Byte() = address.GetAddressBytes()
        MAC = New Byte() {&H2, &H0, a(0), a(1), a(2), a(3)}
        For Each oid As String In mib.ObjectOids()
            Dim tag As Byte = TagOf(mib.Syntax(oid))
            If tag = 0 OrElse IsColumn(oid) Then Continue For
            mValues(oid & ".0") = New SNMPVarBind(oid & ".0", tag, If(tag = SNMPPacket.TagInteger, CObj(0L), CObj(New Byte() {})))
        Next
        Store("network.macAddress", MAC)
        Store("network.tnetIPAddress", a)
        Store("system.tnetVersion", If(isMP800, &H2010000L, &H1020500L))
        Store("system.modulatorPresence", 1L)
        Store("monitor.videoDisplayResolution", 8L)
        Store("system.dispOsdResolutionId", 2L)
        Store("tuner.tunerChannelMode", 4L)
        Store("media.activeMedia", 2L)
        If Not isMP800 Then
            ' the MP800-only objects are not there
            For Each name As String In New String() {"mp800.mp800Variant", "player.playerColorDepth", "player.playerColorSpace", "player.playerMatrixcoefficients"}
                mValues.Remove(Resolve(name) & ".0")
            Next
        Else
            Store("mp800.mp800Variant", 2L)
        End If
        For Each medium As String In Media
            For Each t As String In FileTypes
                Directory.CreateDirectory(Path.Combine(storageRoot, medium, t))
            Next
            Directory.CreateDirectory(Path.Combine(storageRoot, medium, "config"))
            Directory.CreateDirectory(Path.Combine(storageRoot, medium, "ce7xxApp"))
        Next
    End Sub

    Public ReadOnly Property MACText() As String
        Get
            Return BitConverter.ToString(MAC).Replace("-", "")
        End Get
    End Property

#Region "SNMP objects"

    ''' <summary>
    ''' The value of an instance OID, or Nothing when the player has no such object.
    ''' </summary>
    Public Function GetValue(ByVal oid As String) As SNMPVarBind
        Dim all As SortedDictionary(Of String, SNMPVarBind) = Instances()
        Return If(all.ContainsKey(oid), all(oid), Nothing)
    End Function

    ''' <summary>
    ''' The first object after oid in OID order, or Nothing at the end.
    ''' </summary>
    Public Function GetNextValue(ByVal oid As String) As SNMPVarBind
        For Each kv As KeyValuePair(Of String, SNMPVarBind) In Instances()
            If OidComparer.Instance.Compare(kv.Key, oid) > 0 Then Return kv.Value
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes an object; returns the SNMP error status (0 when written).
    ''' </summary>
    Public Function SetValue(ByVal vb As SNMPVarBind) As Integer
        SyncLock mLock
            If Not mValues.ContainsKey(vb.OID) Then Return SNMPPacket.ErrNotWritable
            Dim current As SNMPVarBind = mValues(vb.OID)
            If mMIB.Access(vb.OID.Substring(0, vb.OID.Length - 2)) <> "read-write" Then Return SNMPPacket.ErrNotWritable
            Dim isNumber As Boolean = vb.Tag = SNMPPacket.TagInteger OrElse vb.Tag = SNMPPacket.TagGauge32 OrElse vb.Tag = SNMPPacket.TagCounter32
            If (current.Tag = SNMPPacket.TagInteger) <> isNumber OrElse (Not isNumber AndAlso vb.Tag <> current.Tag) Then Return SNMPPacket.ErrWrongType
            Dim n As Long = If(isNumber, CLng(vb.Value), 0)
            Dim text As String = If(isNumber, n.ToString(), SNMPPacket.Latin1.GetString(CType(vb.Value, Byte())))
            Dim name As String = mMIB.ObjectName(vb.OID.Substring(0, vb.OID.Length - 2))
            Console.WriteLine("SET {0} = {1}", name, text)
            Select Case name
                Case "activeMedia"
                    If n < 0 OrElse n >= Media.Length Then Return SNMPPacket.ErrWrongValue
                Case "fileTypeIndex"
                    If n < 0 OrElse n >= FileTypes.Length Then Return SNMPPacket.ErrWrongValue
                Case "currentClockTicks"
                    mClockOffset = n - UnixNow()
                Case "storeVideoFile", "storeAudioFile", "storeImageFile", "storePlaylistFile", "storeBrowserFile"
                    Dim folder As String = FileTypes(Array.IndexOf(New String() {"Video", "Audio", "Image", "Playlist", "Browser"}, name.Substring(5, name.Length - 9)))
                    StartStore(text, Path.Combine(ActiveMediumFolder(), folder))
                Case "deleteMediaFile"
                    File.Delete(Path.Combine(ActiveMediumFolder(), FileTypes(CInt(Number("media.fileTypeIndex"))), Path.GetFileName(text)))
                Case "transferControl"
                    If n = 135 Then mFetchId += 1
                Case "ftpPut"
                    If Not StartFtpPut(text) Then Return SNMPPacket.ErrWrongValue
                Case "formatMedia"
                    For Each f As String In Directory.GetFiles(ActiveMediumFolder(), "*", SearchOption.AllDirectories)
                        File.Delete(f)
                    Next
                    mFormatStarted = Date.Now
                Case "firmwareUpgradeAddress", "softwareUpgradeAddress", "systemUpgradeAddress"
                    ' recorded, not fetched: reported as loaded and waiting for the reboot
                    Store("media.transferControl", 240L)
                Case "systemCommand"
                    ' "<passcode>;downloadsplash;<url>"
                    Dim parts As String() = text.Split(";"c)
                    If parts.Length <> 3 OrElse parts(1) <> "downloadsplash" Then Return SNMPPacket.ErrWrongValue
                    StartStore(parts(2), Path.Combine(StorageRoot, "FLASH", "picture"))
                Case "rebootSystem"
                    If n = 1 Then Reboot()
                Case "playMode"
                    If n = 1 Then StopAll()
                Case "playLayer"
                    mSlots(0) = ItemSlot(text)
                Case "tunerScan"
                    ' the channels this stand-in's tuner finds on the air
                    mChannels.Clear()
                    mChannels.Add(New Integer() {1, 14, 2, 1})
                    mChannels.Add(New Integer() {2, 14, 2, 2})
                    mChannels.Add(New Integer() {3, 27, 1, 1})
                Case "playTuner"
                    mSlots(0) = ItemSlot(text)
            End Select
            mValues(vb.OID) = New SNMPVarBind(vb.OID, current.Tag, If(isNumber, CObj(n), vb.Value))
            Return SNMPPacket.ErrNoError
        End SyncLock
    End Function

    Private Function Instances() As SortedDictionary(Of String, SNMPVarBind)
        Dim all As New SortedDictionary(Of String, SNMPVarBind)(OidComparer.Instance)
        SyncLock mLock
            For Each kv As KeyValuePair(Of String, SNMPVarBind) In mValues
                all(kv.Key) = kv.Value
            Next
            Put(all, "system.currentClockTicks", UnixNow() + mClockOffset)
            Put(all, "media.freeSpace", CapacityKB - UsedBytes(ActiveMediumFolder()) \ 1000)
            Put(all, "player.currentItemBeingPlayed", """" & String.Join(",", mSlots(0)) & "," & String.Join(",", mSlots(1)) & """")
            Put(all, "system.mediaStatus", MediaStatus())
            ' the files of fileTypeIndex on activeMedia, by name
            Dim entry As String = Resolve("media.fileListingTable.dirListingEntry")
            Dim files As String() = Directory.GetFiles(Path.Combine(ActiveMediumFolder(), FileTypes(CInt(Number("media.fileTypeIndex")))))
            Array.Sort(files, StringComparer.Ordinal)
            For i As Integer = 1 To files.Length
                Dim oid As String = entry & ".1." & i
                all(oid) = New SNMPVarBind(oid, SNMPPacket.TagInteger, CLng(i))
                oid = entry & ".2." & i
                all(oid) = New SNMPVarBind(oid, SNMPPacket.TagOctetString, SNMPPacket.Latin1.GetBytes(Path.GetFileName(files(i - 1))))
                oid = entry & ".3." & i
                all(oid) = New SNMPVarBind(oid, SNMPPacket.TagInteger, New FileInfo(files(i - 1)).Length)
            Next
            entry = Resolve("tuner.channelTable.tunerChannelEntry")
            For Each row As Integer() In mChannels
                For c As Integer = 1 To 4
                    Dim oid As String = entry & "." & c & "." & row(0)
                    all(oid) = New SNMPVarBind(oid, SNMPPacket.TagInteger, CLng(row(c - 1)))
                Next
            Next
        End SyncLock
        Return all
    End Function

    Private Sub Put(ByVal all As SortedDictionary(Of String, SNMPVarBind), ByVal name As String, ByVal value As Object)
        Dim oid As String = Resolve(name) & ".0"
        If TypeOf value Is String Then
            all(oid) = New SNMPVarBind(oid, SNMPPacket.TagOctetString, SNMPPacket.Latin1.GetBytes(CStr(value)))
        Else
            all(oid) = New SNMPVarBind(oid, SNMPPacket.TagInteger, CLng(value))
        End If
    End Sub

    Private Sub Store(ByVal name As String, ByVal value As Object)
        Dim oid As String = Resolve(name) & ".0"
        mValues(oid) = New SNMPVarBind(oid, mValues(oid).Tag, value)
    End Sub

    Private Function Number(ByVal name As String) As Long
        Return CLng(mValues(Resolve(name) & ".0").Value)
    End Function

    Private Function Resolve(ByVal name As String) As String
        Return mMIB.Resolve(Prefix & name)
    End Function

    Private Function IsColumn(ByVal oid As String) As Boolean
        For Each table As String In New String() {"media.fileListingTable", "tuner.channelTable"}
            Dim root As String = Resolve(table)
            If root IsNot Nothing AndAlso oid.StartsWith(root & ".") Then Return True
        Next
        Return False
    End Function

    Private Shared Function TagOf(ByVal syntax As String) As Byte
        Select Case syntax
            ' Objects whose syntax is Counter32, Gauge32, Unsigned32 or TimeTicks are answered
            ' with the INTEGER tag here. SMIv2 gives those syntaxes the application tags &H41,
            ' &H42 and &H43.
            Case "INTEGER", "Integer32", "Unsigned32", "Gauge32", "Counter32", "TimeTicks"
                Return SNMPPacket.TagInteger
            Case "OCTET STRING", "DisplayString"
                Return SNMPPacket.TagOctetString
            Case "IpAddress"
                Return SNMPPacket.TagIpAddress
        End Select
        Return 0
    End Function

    Private Shared Function UnixNow() As Long
        Return CLng((Date.UtcNow - New Date(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)).TotalSeconds)
    End Function

    ''' <summary>
    ''' Characters 8-9: progress in hex; character 10: state (7 formatting, B done, 0 no format run).
    ''' </summary>
    Private Function MediaStatus() As String
        If mFormatStarted = Date.MinValue Then Return "00000000000"
        Dim elapsed As Double = (Date.Now - mFormatStarted).TotalSeconds
        If elapsed < 6 Then Return "00000000" & CInt(elapsed * 100 / 6).ToString("X2") & "7"
        Return "0000000064B"
    End Function

#End Region

#Region "Storage"

    Public Function ActiveMediumFolder() As String
        Return Path.Combine(StorageRoot, Media(CInt(Number("media.activeMedia"))))
    End Function

    ''' <summary>
    ''' The folder of a medium named as the program names it (HDD, SD, hdd, sd, flash, usb; empty means SD).
    ''' </summary>
    Public Function MediumFolder(ByVal medium As String) As String
        If medium.Length = 0 Then medium = "SD"
        Dim i As Integer = Array.FindIndex(Media, Function(m As String) String.Equals(m, medium, StringComparison.OrdinalIgnoreCase))
        Return If(i < 0, Nothing, Path.Combine(StorageRoot, Media(i)))
    End Function

    Private Shared Function UsedBytes(ByVal folder As String) As Long
        Dim total As Long = 0
        For Each f As String In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
            total += New FileInfo(f).Length
        Next
        Return total
    End Function

#End Region

#Region "Transfers"

    ''' <summary>
    ''' Fetches url into folder in the background; transferControl reads 255 until it ends, then 1 or an error code.
    ''' </summary>
    Private Sub StartStore(ByVal url As String, ByVal folder As String)
        mFetchId += 1
        Dim id As Integer = mFetchId
        Store("media.transferControl", 255L)
        ThreadPool.QueueUserWorkItem(Sub(state As Object)
                                         Dim code As Integer = Fetch(url, folder)
                                         SyncLock mLock
                                             If id = mFetchId Then Store("media.transferControl", CLng(code))
                                         End SyncLock
                                     End Sub)
    End Sub

    ''' <summary>
    ''' LOAD_FILE: fetches url into the config folder of medium; LOAD_FILE_STATUS follows it.
    ''' </summary>
    Public Sub LoadFile(ByVal url As String, ByVal mediumFolder As String)
        SyncLock mLock
            mLoadFileStatus = "IN PROGRESS"
        End SyncLock
        ThreadPool.QueueUserWorkItem(Sub(state As Object)
                                         Dim code As Integer = Fetch(url, Path.Combine(mediumFolder, "config"))
                                         SyncLock mLock
                                             mLoadFileStatus = If(code = 1, "COMPLETE", "ERROR")
                                         End SyncLock
                                     End Sub)
    End Sub

    ''' <summary>
    ''' LOAD_XAPP: fetches the application package; XAPP_LOAD_STATUS follows it.
    ''' </summary>
    Public Sub LoadXApp(ByVal url As String)
        SyncLock mLock
            mXAppStatus = "IN PROGRESS"
        End SyncLock
        ThreadPool.QueueUserWorkItem(Sub(state As Object)
                                         Dim folder As String = Path.Combine(StorageRoot, "xapp")
                                         Dim code As Integer = Fetch(url, folder)
                                         SyncLock mLock
                                             mXAppStatus = If(code = 1, "COMPLETE", "ERROR")
                                             If code = 1 Then mXAppName = Path.GetFileName(New Uri(url).LocalPath)
                                         End SyncLock
                                     End Sub)
    End Sub

    Public Sub EraseXApp()
        SyncLock mLock
            Dim folder As String = Path.Combine(StorageRoot, "xapp")
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
            mXAppName = ""
            mXAppStatus = "INACTIVE"
        End SyncLock
    End Sub

    Public ReadOnly Property LoadFileStatus() As String
        Get
            SyncLock mLock
                Return mLoadFileStatus
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property XAppStatus() As String
        Get
            SyncLock mLock
                Return mXAppStatus
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property XAppName() As String
        Get
            SyncLock mLock
                Return mXAppName
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Downloads url into folder under its last path segment. Returns the transferControl code: 1 done, 128 no server
    ''' (or not an address of this machine), 129 network error, 130 file error, 134 not found.
    ''' </summary>
    Private Function Fetch(ByVal url As String, ByVal folder As String) As Integer
        Dim uri As Uri = Nothing
        If Not Uri.TryCreate(url, UriKind.Absolute, uri) OrElse uri.Scheme <> "http" OrElse Not IsThisMachine(uri.Host) Then
            Console.WriteLine("not fetched (not a web server of this machine): {0}", url)
            Return 128
        End If
        Dim target As String = Path.Combine(folder, Path.GetFileName(Uri.UnescapeDataString(uri.AbsolutePath)))
        Dim temp As String = Path.Combine(StorageRoot, "tmp", Guid.NewGuid().ToString("N"))
        Try
            Directory.CreateDirectory(folder)
            Directory.CreateDirectory(Path.GetDirectoryName(temp))
            Using client As New WebClient()
                client.Proxy = Nothing
                client.DownloadFile(uri, temp)
            End Using
            If File.Exists(target) Then File.Delete(target)
            File.Move(temp, target)
            Console.WriteLine("fetched {0} -> {1}", url, target)
            Return 1
        Catch ex As WebException
            Console.WriteLine("fetch {0} failed: {1}", url, ex.Message)
            File.Delete(temp)
            If ex.Status = WebExceptionStatus.ProtocolError Then Return 134
            If ex.Status = WebExceptionStatus.ConnectFailure Then Return 128
            Return 129
        Catch ex As Exception
            Console.WriteLine("fetch {0} failed: {1}", url, ex.Message)
            Return 130
        End Try
    End Function

    ''' <summary>
    ''' media.ftpPut "VIDEO,<file>,ftp://<server>": sends a file of the active medium to that FTP server, logged in as
    ''' anonymous and connecting from the player's own address.
    ''' </summary>
    Private Function StartFtpPut(ByVal command As String) As Boolean
        Dim parts As String() = command.Split(","c)
        If parts.Length <> 3 Then Return False
        Dim t As Integer = Array.IndexOf(New String() {"VIDEO", "AUDIO", "PICTURE", "PLAYLIST", "BROWSER"}, parts(0).ToUpperInvariant())
        Dim source As String = Path.Combine(ActiveMediumFolder(), FileTypes(Math.Max(t, 0)), Path.GetFileName(parts(1)))
        Dim uri As Uri = Nothing
        If t < 0 OrElse Not File.Exists(source) OrElse Not Uri.TryCreate(parts(2).TrimEnd("/"c) & "/" & Path.GetFileName(parts(1)), UriKind.Absolute, uri) _
            OrElse uri.Scheme <> "ftp" OrElse Not IsThisMachine(uri.Host) Then Return False
        ThreadPool.QueueUserWorkItem(Sub(state As Object)
                                         Try
                                             Using control As New TcpClient(New IPEndPoint(mAddress, 0))
                                                 control.Connect(uri.Host, If(uri.Port > 0, uri.Port, 21))
                                                 Dim reader As New StreamReader(control.GetStream())
                                                 Dim writer As New StreamWriter(control.GetStream()) With {.AutoFlush = True, .NewLine = vbCrLf}
                                                 ' sends a command (none: only reads) and returns the reply; a 4xx or 5xx reply ends the upload
                                                 Dim ask = Function(line As String) As String
                                                               If line IsNot Nothing Then writer.WriteLine(line)
                                                               Dim answer As String = reader.ReadLine()
                                                               If answer Is Nothing OrElse answer(0) > "3"c Then Throw New IOException(If(answer, "connection closed"))
                                                               Return answer
                                                           End Function
                                                 ask(Nothing)
                                                 ask("USER anonymous")
                                                 ask("PASS player@")
                                                 ask("TYPE I")
                                                 Dim pasv As String() = ask("PASV").Split("("c, ")"c)(1).Split(","c)
                                                 Using data As New TcpClient(New IPEndPoint(mAddress, 0))
                                                     data.Connect(String.Join(".", pasv, 0, 4), CInt(pasv(4)) * 256 + CInt(pasv(5)))
                                                     ask("STOR " & Path.GetFileName(parts(1)))
                                                     Dim bytes As Byte() = File.ReadAllBytes(source)
                                                     data.GetStream().Write(bytes, 0, bytes.Length)
                                                 End Using
                                                 ask(Nothing)
                                                 ask("QUIT")
                                             End Using
                                             Console.WriteLine("sent {0} -> {1}", source, uri)
                                         Catch ex As Exception
                                             Console.WriteLine("ftp put {0} failed: {1}", uri, ex.Message)
                                         End Try
                                     End Sub)
        Return True
    End Function

    ''' <summary>
    ''' True when host is localhost, a loopback address or an address of this machine's interfaces (names are not looked
    ''' up, so nothing leaves the machine).
    ''' </summary>
    Private Shared Function IsThisMachine(ByVal host As String) As Boolean
        If String.Equals(host, "localhost", StringComparison.OrdinalIgnoreCase) Then Return True
        Dim address As IPAddress = Nothing
        If Not IPAddress.TryParse(host, address) Then Return False
        If IPAddress.IsLoopback(address) Then Return True
        For Each nic As NetworkInformation.NetworkInterface In NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
            For Each ua As NetworkInformation.UnicastIPAddressInformation In nic.GetIPProperties().UnicastAddresses
                If ua.Address.Equals(address) Then Return True
            Next
        Next
        Return False
    End Function

#End Region

#Region "Playing"

    Private Shared Function IdleSlot() As String()
        Return New String() {"", "", "Idle", "", StateIdle.ToString()}
    End Function

    ''' <summary>
    ''' A slot for an item such as "ide::browser://identify.html", "tuner://14-1" or a playlist name.
    ''' </summary>
    Private Shared Function ItemSlot(ByVal item As String) As String()
        Dim kinds As String() = {"browser://", "video://", "picture://", "audio://", "tuner://"}
        Dim codes As Integer() = {StateBrowser, StateVideo, StatePicture, StateAudio, StateTuner}
        For k As Integer = 0 To kinds.Length - 1
            Dim at As Integer = item.IndexOf(kinds(k), StringComparison.OrdinalIgnoreCase)
            If at >= 0 Then
                Return New String() {"", "", "Playing", item.Substring(at + kinds(k).Length), codes(k).ToString()}
            End If
        Next
        If item.Length = 0 Then Return IdleSlot()
        Return New String() {item, item, "Playing", item, StateVideo.ToString()}
    End Function

    ''' <summary>
    ''' START(medium, Playlist|Html, name): plays a playlist or page of that medium; False when it is not there.
    ''' </summary>
    Public Function Start(ByVal mediumFolder As String, ByVal kind As String, ByVal name As String) As Boolean
        SyncLock mLock
            Select Case kind.ToLowerInvariant()
                Case "playlist"
                    If Not File.Exists(Path.Combine(mediumFolder, "playlist", name)) Then Return False
                    mSlots(0) = New String() {name, name, "Playing", name, StateVideo.ToString()}
                Case "html"
                    If Not File.Exists(Path.Combine(mediumFolder, "browser", name)) Then Return False
                    mSlots(0) = New String() {"", "", "Playing", name, StateBrowser.ToString()}
                Case "schedule"
                    If Not File.Exists(Path.Combine(mediumFolder, "config", name)) Then Return False
                    mSlots(1) = New String() {name, RunningSchedule(Path.Combine(mediumFolder, "config", name)), "Playing", name, StateBrowser.ToString()}
                Case "ce7xxapp"
                    ' applications may sit on any medium
                    Dim found As Boolean = False
                    For Each m As String In Media
                        If File.Exists(Path.Combine(StorageRoot, m, "ce7xxApp", name)) Then found = True
                    Next
                    If Not found Then Return False
                    mActiveApp = name
                Case Else
                    Return False
            End Select
            Return True
        End SyncLock
    End Function

    ' day_item days, Sunday first
    Private Shared ReadOnly Days As String() = {"su", "m", "tu", "w", "th", "f", "sa"}

    ''' <summary>
    ''' What a running schedule reports as its playlist name, "<file>*<schedule>*<playlist>*<layout>": the schedule
    ''' document's name, and the playlist and layout it has at the player's time (clock plus timeZone hours), those of the
    ''' sched_item that came last (at its start, or at the last of its days and times), else its defaults.
    ''' </summary>
    Private Function RunningSchedule(ByVal file As String) As String
        Dim doc As XElement = XElement.Load(file)
        Dim clock As Date = New Date(1970, 1, 1).AddSeconds(UnixNow() + mClockOffset + Number("system.timeZone") * 3600)
        Dim pindex As String = doc.<schedule>.@default_pindex
        Dim lindex As String = doc.<schedule>.@default_lindex
        Dim latest As Date = Date.MinValue
        For Each item As XElement In doc.<schedule>.<sched_item>
            Dim start As Date = CDate(item.Attribute("start"))
            If clock < start OrElse clock >= CDate(item.Attribute("end")) Then Continue For
            Dim at As Date = If(item.<day_item>.Any(), Date.MinValue, start)
            For Each d As XElement In item.<day_item>
                Dim hm As String() = d.@time.Split(":"c)
                Dim t As Date = clock.Date.AddDays(Array.IndexOf(Days, d.@day) - clock.DayOfWeek).AddHours(CInt(hm(0))).AddMinutes(CInt(hm(1)))
                If t > clock Then t = t.AddDays(-7)
                If t > at Then at = t
            Next
            If at >= start AndAlso at >= latest Then
                latest = at
                pindex = item.@pindex
                lindex = item.@lindex
            End If
        Next
        Dim playlist As XElement = doc.<playlist>.FirstOrDefault(Function(e As XElement) e.@pindex = pindex)
        Dim layout As XElement = doc.<layout>.FirstOrDefault(Function(e As XElement) e.@lindex = lindex)
        Return String.Format("{0}*{1}*{2}*{3}", Path.GetFileName(file), doc.@name, If(playlist Is Nothing, "<none>", playlist.@name), If(layout Is Nothing, "<none>", layout.@name))
    End Function

    Public Sub StopAll()
        SyncLock mLock
            mSlots = New String()() {IdleSlot(), IdleSlot()}
            mActiveApp = ""
        End SyncLock
    End Sub

    ''' <summary>
    ''' LOAD_CONFIG and start-up: plays the start-up item of mp7xx.conf (hard disk first, then SD card).
    ''' </summary>
    Public Sub LoadConfig()
        For Each medium As String In New String() {"HDD", "SD"}
            Dim startup As String() = StartupItem(MediumFolder(medium))
            If startup IsNot Nothing Then
                StopAll()
                Start(MediumFolder(medium), startup(1), startup(2))
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' The fields of the "StartupItem,<kind>,<name>" line of mp7xx.conf, or Nothing.
    ''' </summary>
    Public Function StartupItem(ByVal mediumFolder As String) As String()
        Dim conf As String = Path.Combine(mediumFolder, "config", "mp7xx.conf")
        If Not File.Exists(conf) Then Return Nothing
        For Each line As String In File.ReadAllLines(conf)
            Dim fields As String() = line.Trim().Split(","c)
            If fields.Length >= 3 AndAlso String.Equals(fields(0), "StartupItem", StringComparison.OrdinalIgnoreCase) Then Return fields
        Next
        Return Nothing
    End Function

    Public Sub SetStartupItem(ByVal mediumFolder As String, ByVal kind As String, ByVal name As String)
        File.WriteAllText(Path.Combine(mediumFolder, "config", "mp7xx.conf"), String.Format("StartupItem,{0},{1}{2}", kind, name, vbCrLf))
    End Sub

    Private Sub Reboot()
        Console.WriteLine("reboot")
        StopAll()
        LoadConfig()
    End Sub

    Public Property ActiveApp() As String
        Get
            SyncLock mLock
                Return mActiveApp
            End SyncLock
        End Get
        Set(ByVal value As String)
            SyncLock mLock
                mActiveApp = value
            End SyncLock
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Orders numeric OIDs arc by arc.
''' </summary>
Public Class OidComparer
    Implements IComparer(Of String)

    Public Shared ReadOnly Instance As New OidComparer

    Public Function Compare(ByVal x As String, ByVal y As String) As Integer Implements IComparer(Of String).Compare
        Dim a As String() = x.Split("."c)
        Dim b As String() = y.Split("."c)
        For i As Integer = 0 To Math.Min(a.Length, b.Length) - 1
            Dim c As Integer = Long.Parse(a(i)).CompareTo(Long.Parse(b(i)))
            If c <> 0 Then Return c
        Next
        Return a.Length.CompareTo(b.Length)
    End Function
End Class
