' Manages player records kept as rows of one player-info table, keyed by MAC address, and wraps
' each row as a PlayerObj for display. A single PlayerDataObj reaches the table through a
' DataManagerQS supplied by SetData, which must come before any other data call. Each write method
' finds the row with Rows.Find, edits columns by index, then calls ApplyChangesToDB. If that call
' fails, RejectChanges rolls the in-memory table back to its last accepted state. Playlist and
' existing-file lists are stored as serialized strings in columns 11 and 10. Y/N character columns
' 14, 16 and 17 hold the sync and change flags.
Option Explicit On
Imports LayoutLib

Public Class PlayerDataObj
    ''' <summary>
    ''' Shared singleton, created on first use by Instance.
    ''' </summary>
    Private Shared m_instance As PlayerDataObj
    ''' <summary>
    ''' Table source shared by every data method; it stays Nothing until SetData runs, so calls made
    ''' before that fail on the null reference.
    ''' </summary>
    Private dm As DataManagerQS
    ''' <summary>
    ''' AddPlayer only tests for OVERWRITE_IF_EXISTING, so PROMPT_IF_EXISTING and SKIP_IF_EXISTING
    ''' both make it return False for an existing MAC.
    ''' </summary>
    Public Enum AddPlayerOpt
        OVERWRITE_IF_EXISTING = 0
        PROMPT_IF_EXISTING = 1
        SKIP_IF_EXISTING = 2
    End Enum


    ''' <summary>
    ''' Lazily creates the one instance and returns the same object on every later call.
    ''' </summary>
    Public Shared Function Instance() As PlayerDataObj
        If m_instance Is Nothing Then
            m_instance = New PlayerDataObj
        End If
        Return m_instance
    End Function
    ''' <summary>
    ''' Protected so callers outside the class hierarchy must go through Instance.
    ''' </summary>
    Protected Sub New()

    End Sub

    ''' <summary>
    ''' Stores the reference passed in; later reads and writes all go through this manager's
    ''' DataTablePlayerInfo.
    ''' </summary>
    Public Sub SetData(ByRef dm As DataManagerQS)
        Me.dm = dm
    End Sub
    Public Sub Restore()

    End Sub
    Public Sub Save()


    End Sub

    ''' <summary>
    ''' Rows.Find searches the table's primary key, so this is a key lookup. An unknown MAC yields a
    ''' blank PlayerObj (empty name, IP and MAC), never Nothing.
    ''' </summary>
    Public Function GetPlayerObj(ByVal macAddr As String) As PlayerObj
        Dim dr As DataRow

        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dr) Then
            Return New PlayerObj(dr)
        Else
            Return New PlayerObj
        End If
    End Function

    ''' <summary>
    ''' Returns an empty PlayListObj both for an unknown MAC and for a row whose playlist column 11
    ''' is DBNull.
    ''' </summary>
    Public Function GetPlayListObj(ByVal macAddr As String) As PlayListObj
        Dim dr As DataRow

        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dr) AndAlso Not IsDBNull(dr(11)) Then
            Return PlayListObj.DeSerialize(dr(11))
        Else
            Return New PlayListObj
        End If
    End Function

    ''' <summary>
    ''' Inserts a player row with MAC, IP, name and a type derived from the MAC prefix, then commits
    ''' it. It returns False if the MAC exists and overwriting was not requested, or if the database
    ''' write fails.
    ''' </summary>
    Public Function AddPlayer(ByVal macAddr As String, ByVal ip As String, ByVal PlayerName As String, ByVal Opt As AddPlayerOpt) As Boolean
        Dim dr As DataRow


        If Not IsNothing(dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)) Then
            If Opt = AddPlayerOpt.OVERWRITE_IF_EXISTING Then
                ' DeletePlayer commits the removal to the database on its own before the new row
                ' is created.
                DeletePlayer(macAddr)
            Else
                Return (False)
            End If
        End If

        ' Columns not set here (such as the playlist, existing list and flag columns) keep
        ' whatever NewRow supplies.
        dr = dm.DataTablePlayerInfo.Table.NewRow
        dr(0) = macAddr
        dr(1) = ip
        dr(3) = PlayerName
        dr(9) = PlayerDataObj.PlayerTypeFromMAC(macAddr)
        dm.DataTablePlayerInfo.Table.Rows.Add(dr)
        Dim errMsg As String = ""
        ' On failure RejectChanges discards every uncommitted change in the table, not only this
        ' new row.
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
            CodeProject.Dialog.MsgBox.Show(Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Serializes the playlist into column 11 and clears the playlist-changed flag in column 16.
    ''' Nothing happens for an unknown MAC.
    ''' </summary>
    Public Sub SetPlayList(ByVal macAddr As String, ByVal plo As PlayListObj, ByVal bStripPaths As Boolean)
        Dim dr As DataRow
        Dim DupPLO As PlayListObj = plo

        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dr) Then
            ' Stripping works on plo.Copy, so the caller's playlist keeps its full paths while the
            ' stored copy holds only file names, e.g. a path ending in \media\clip.mp4 becomes
            ' clip.mp4.
            If bStripPaths Then
                DupPLO = plo.Copy
                For i = 0 To DupPLO.PlayList.Count - 1
                    Dim plItem As PlaylistItem
                    plItem = DupPLO.PlayList(i)
                    Dim shortFN As String = IO.Path.GetFileName(plItem.FileName)
                    plItem.FileName = shortFN
                    ' The item is written back by index so the change is kept even when
                    ' PlaylistItem is a value type.
                    DupPLO.PlayList(i) = plItem
                Next
            End If
            dr(11) = DupPLO.Serialize
            dm.DataTablePlayerInfo.SetData(dr, 16, "N"c)
            Dim errMsg As String = ""
            If Not dm.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
                CodeProject.Dialog.MsgBox.Show(Main, "database error!", "")
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits even when no row matched, which then just applies any other pending table changes.
    ''' </summary>
    Public Sub DeletePlayer(ByVal macAddr As String)
        Dim dr As DataRow
        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dr) Then
            dr.Delete()
        End If
        Dim errMsg As String = ""
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
            CodeProject.Dialog.MsgBox.Show(Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If
    End Sub

    ''' <summary>
    ''' Updates name (column 3), IP (column 1) and description (column 4) through SetData. Unlike
    ''' AddPlayer it does not recompute the player type.
    ''' </summary>
    Public Sub UpdatePlayer(ByVal macAddr As String, ByVal PlayerName As String, ByVal IP As String, ByVal Description As String)
        Dim dr As DataRow
        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dr) Then
            dm.DataTablePlayerInfo.SetData(dr, 3, PlayerName)
            dm.DataTablePlayerInfo.SetData(dr, 1, IP)
            dm.DataTablePlayerInfo.SetData(dr, 4, Description)
        End If
        Dim errMsg As String = ""
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
            CodeProject.Dialog.MsgBox.Show(Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If
    End Sub

    ''' <summary>
    ''' Wraps every row in the table in a new PlayerObj, in table order; an empty table gives an
    ''' empty list.
    ''' </summary>
    Public Function GetPlayerObjList() As List(Of PlayerObj)
        Dim pi As PlayerObj
        Dim pol As New List(Of PlayerObj)
        For Each dr As DataRow In dm.DataTablePlayerInfo.Table.Rows
            pi = New PlayerObj(dr)
            pol.Add(pi)
        Next
        Return pol
    End Function

    ''' <summary>
    ''' Counts rows in the collection, including rows marked deleted but not yet committed.
    ''' </summary>
    Public Function GetPlayerCount() As Integer
        Return dm.DataTablePlayerInfo.Table.Rows.Count
    End Function

    ''' <summary>
    ''' Marks every row deleted and commits them all in one ApplyChangesToDB call.
    ''' </summary>
    Public Sub DeleteAllPlayers()
        For Each dr As DataRow In dm.DataTablePlayerInfo.Table.Rows
            dr.Delete()
        Next
        Dim errMsg As String = ""
        If Not dm.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
            CodeProject.Dialog.MsgBox.Show(Main, "database error!", "")
            dm.DataTablePlayerInfo.Table.RejectChanges()
        End If

    End Sub

    ''' <summary>
    ''' Writes the serialized list straight into column 10 rather than through SetData, and a failed
    ''' commit is rolled back without showing a message.
    ''' </summary>
    Public Sub SetExistingList(ByVal macAddr As String, ByVal elo As ExistingListObj)
        Dim dr As DataRow
        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dr) Then
            Dim data As String = elo.Serialize
            dr(10) = data
            Dim ErrMsg As String = ""
            If Not dm.DataTablePlayerInfo.ApplyChangesToDB(ErrMsg) Then
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same as SetExistingList but also sets the sync flag (column 14) to "Y". The error text from
    ''' ApplyChangesToDB is added to the message.
    ''' </summary>
    Public Sub SetExistingListSync(ByVal macAddr As String, ByVal elo As ExistingListObj)
        Dim dr As DataRow
        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dr) Then
            Dim data As String = elo.Serialize
            dm.DataTablePlayerInfo.SetData(dr, 10, data)
            dm.DataTablePlayerInfo.SetData(dr, 14, "Y"c)
            Dim errMsg As String = ""
            If Not dm.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
                CodeProject.Dialog.MsgBox.Show(Main, "database error!" & errMsg, "")
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Mirrors GetPlayListObj for column 10: an unknown MAC or DBNull value gives a new empty
    ''' ExistingListObj.
    ''' </summary>
    Public Function GetExistingListObj(ByVal macaddr As String) As ExistingListObj
        Dim dr As DataRow
        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If Not IsNothing(dr) AndAlso Not IsDBNull(dr(10)) Then
            Return ExistingListObj.DeSerialize(dr(10))
        Else
            Return New ExistingListObj
        End If
    End Function

    ''' <summary>
    ''' Re-serializes the stored existing list with the file added. It does nothing when the row is
    ''' missing or column 10 is still DBNull, so a list must first be stored with SetExistingList or
    ''' SetExistingListSync.
    ''' </summary>
    Public Sub AddFileToExistingList(ByVal macaddr As String, ByVal FileName As String, ByVal size As Long, ByVal type As ExistingListObj.MP500FileTypes)
        Dim dr As DataRow

        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If Not IsNothing(dr) AndAlso Not IsDBNull(dr(10)) Then
            Dim elo As ExistingListObj = ExistingListObj.DeSerialize((dr(10)))
            ' RemoveFile runs with the same name and type before AddFile, so adding a file always
            ' goes through its removal first.
            elo.RemoveFile(FileName, type)
            elo.AddFile(FileName, size, type)
            dm.DataTablePlayerInfo.SetData(dr, 10, elo.Serialize)
            Dim errMsg As String = ""
            If Not dm.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' True only when the row exists, column 14 is not DBNull, and its first character is "Y";
    ''' every other case reports not in sync.
    ''' </summary>
    Public Function IsSync(ByVal macaddr As String) As Boolean
        Dim dr As DataRow

        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If Not IsNothing(dr) AndAlso Not IsDBNull(dr(14)) AndAlso CChar(dm.DataTablePlayerInfo.GetData(dr, 14, "N"c)) = "Y"c Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' IIf returns a boxed Char, so column 14 receives "Y" or "N" just as the other flag writers
    ''' store it.
    ''' </summary>
    Public Sub SetSync(ByVal macaddr As String, ByVal setval As Boolean)
        Dim dr As DataRow

        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If Not IsNothing(dr) Then
            dm.DataTablePlayerInfo.SetData(dr, 14, IIf(setval, "Y"c, "N"c))
            Dim errMsg As String = ""
            If Not dm.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Records the layout name in column 15 and sets the layout-changed flag in column 17 to "N".
    ''' </summary>
    Public Sub SetLoadedLayout(ByVal macAddr As String, ByVal layoutName As String)
        Dim dr As DataRow
        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macAddr)
        If Not IsNothing(dr) Then
            dm.DataTablePlayerInfo.SetData(dr, 15, layoutName)
            dm.DataTablePlayerInfo.SetData(dr, 17, "N"c)
            Dim errMsg As String = ""
            If Not dm.DataTablePlayerInfo.ApplyChangesToDB(errMsg) Then
                CodeProject.Dialog.MsgBox.Show(Main, "database error!", "")
                dm.DataTablePlayerInfo.Table.RejectChanges()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Yields "" both for an unknown MAC and, through GetData's default, for a row without a stored
    ''' layout.
    ''' </summary>
    Public Function GetLoadedLayout(ByVal macaddr As String) As String
        Dim dr As DataRow

        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        If Not IsNothing(dr) Then
            Return dm.DataTablePlayerInfo.GetData(dr, 15, "")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Classifies by the start of the MAC string against two fixed prefixes; anything else gives
    ''' "?".
    ''' </summary>
    Public Shared Function PlayerTypeFromMAC(ByVal macaddr As String) As String
        Dim MP500ID As String = "0016e8"
        Dim MP400AID As String = "0050c2"
        Dim res As String = "?"
        ' StartsWith is case-sensitive, so a MAC written in upper-case hex that otherwise matches
        ' still returns "?".
        If macaddr.StartsWith(MP500ID) Then
            res = "MP500"
        ElseIf macaddr.StartsWith(MP400AID) Then
            res = "MP400A"
        Else
            Return "?"
        End If
        Return res
    End Function

    ''' <summary>
    ''' Reads the playlist flag (column 16) and layout flag (column 17) into the ByRef outputs; only
    ''' the character "Y" counts as changed.
    ''' </summary>
    Public Sub GetPLandLayoutChangeStatus(ByVal macaddr As String, ByRef PLChanged As Boolean, ByRef LayoutChanged As Boolean)
        Dim dr As DataRow
        dr = dm.DataTablePlayerInfo.Table.Rows.Find(macaddr)
        ' Both outputs are reset first, so an unknown MAC reports no changes instead of leaving
        ' the caller's values untouched.
        PLChanged = False
        LayoutChanged = False
        If Not IsNothing(dr) Then
            If CChar(dm.DataTablePlayerInfo.GetData(dr, 16, "N"c)) = "Y"c Then
                PLChanged = True
            End If
            If CChar(dm.DataTablePlayerInfo.GetData(dr, 17, "N"c)) = "Y"c Then
                LayoutChanged = True
            End If
        End If

    End Sub

End Class

''' <summary>
''' Display and transfer object for one player. It is filled from a table row, from explicit values,
''' or left blank, and formats itself for lists via ToString.
''' </summary>
Public Class PlayerObj
    Public Const FORMAT_NAME_AND_IP As Integer = 0
    ''' <summary>
    ''' Shares the value 0 with FORMAT_NAME_AND_IP, so the default layout is name followed by IP.
    ''' </summary>
    Public Const FORMAT_DEFAULT As Integer = 0
    Public Const FORMAT_NAME_ONLY As Integer = 1
    Public Const FORMAT_IP_ONLY As Integer = 2
    Public Const FORMAT_MAC_ONLY As Integer = 3
    Public Const FORMAT_MAC_NAME_ONLY As Integer = 4
    Public Const FORMAT_IP_MAC_NAME As Integer = 5

    ''' <summary>
    ''' The player list display modes kept in My.Settings.PlayerNameFormat; each value is the
    ''' FORMAT_* code of the same layout.
    ''' </summary>
    Public Enum PlayerNameFormat
        LABEL_AND_IP = FORMAT_NAME_AND_IP
        LABEL_ONLY = FORMAT_NAME_ONLY
        IP_ONLY = FORMAT_IP_ONLY
        LABEL_AND_MAC = FORMAT_MAC_NAME_ONLY
        LABEL_IP_MAC = FORMAT_IP_MAC_NAME
    End Enum

    ''' <summary>
    ''' Starts at 0 unless set, so objects built from a row use the name-and-IP layout.
    ''' </summary>
    Private m_ToStringFormat As Integer
    Private m_IpAddress As String = ""
    Private m_PlayerName As String = ""
    Private m_Port As Integer
    Private m_PLObj As PlayListObj
    Private m_ExistingObj As ExistingListObj
    Private m_MACAddress As String = ""
    Private m_Tag As Object
    Private m_TemplateEnabled As Boolean = False
    Private m_LayoutCanvas As LayoutCanvas
    Private m_InSync As Boolean = False
    Private m_Description As String = ""
    Private m_PlayerType As String = ""
    ''' <summary>
    ''' Row this object was read from; stays Nothing for the parameterless and label constructors.
    ''' </summary>
    Private mRow As DataRow = Nothing

    Public Sub New()
        m_PlayerName = ""
        m_IpAddress = ""
        Me.ToStringFormat = FORMAT_DEFAULT
        m_PLObj = New PlayListObj
        m_ExistingObj = New ExistingListObj
        mRow = Nothing
    End Sub

    ''' <summary>
    ''' Copies name, IP, MAC, description, type, sync flag and both serialized lists out of the row.
    ''' An empty or missing list string becomes a new empty object instead of being deserialized.
    ''' </summary>
    Public Sub New(ByVal row As DataRow)
        ' A fresh DTPlayerInfo is made here only to use its GetData helper, which supplies a
        ' default when a column is empty.
        Dim dtplayerinfo As New DTPlayerInfo
        m_PlayerName = dtplayerinfo.GetData(row, 3, "")
        m_IpAddress = row(1)
        Dim plstr As String = dtplayerinfo.GetData(row, 11, "")
        If plstr.Length = 0 Then
            m_PLObj = New PlayListObj
        Else
            m_PLObj = PlayListObj.DeSerialize(plstr)
        End If
        m_MACAddress = dtplayerinfo.GetData(row, 0, "")
        Dim estr As String = dtplayerinfo.GetData(row, 10, "")
        If estr.Length = 0 Then
            m_ExistingObj = New ExistingListObj
        Else
            m_ExistingObj = ExistingListObj.DeSerialize(estr)
        End If

        mRow = row

        m_Description = dtplayerinfo.GetData(row, 4, "")
        m_PlayerType = dtplayerinfo.GetData(row, 9, "")
        ' Column 14 counts as in sync only when it holds "Y"; the "N" default covers an absent
        ' value.
        If CChar(dtplayerinfo.GetData(row, 14, "N"c)) = "Y"c Then
            m_InSync = True
        Else
            m_InSync = False
        End If
    End Sub

    ''' <summary>
    ''' Sets only name, MAC and description. PlayList and ExistingList stay Nothing here, unlike in
    ''' the other two constructors.
    ''' </summary>
    Public Sub New(ByVal Label As String, ByVal Id As String, ByVal isBlocked As Boolean, ByVal Description As String)
        m_PlayerName = Label
        m_MACAddress = Id
        m_Description = Description
    End Sub

    Public Property IPAddress() As String
        Get
            Return m_IpAddress
        End Get
        Set(value As String)
            m_IpAddress = value
        End Set
    End Property

    Public Property PlayerName() As String
        Get
            Return m_PlayerName
        End Get
        Set(value As String)
            m_PlayerName = value
        End Set
    End Property

    Public Property PlayList() As PlayListObj
        Get
            Return m_PLObj
        End Get
        Set(value As PlayListObj)
            m_PLObj = value
        End Set
    End Property

    Public Property ExistingList() As ExistingListObj
        Get
            Return m_ExistingObj
        End Get
        Set(value As ExistingListObj)
            m_ExistingObj = value
        End Set
    End Property

    Public Property Tag() As Object
        Get
            Return m_Tag
        End Get
        Set(value As Object)
            m_Tag = value
        End Set
    End Property

    Public Property MACAddress() As String
        Get
            Return m_MACAddress
        End Get
        Set(value As String)
            m_MACAddress = value
        End Set
    End Property

    Public Property ToStringFormat() As Integer
        Get
            Return m_ToStringFormat
        End Get
        Set(value As Integer)
            m_ToStringFormat = value
        End Set
    End Property

    ''' <summary>
    ''' A player with no name always shows its IP, whatever format is chosen; e.g. name "Lobby" in
    ''' format 0 gives "Lobby, " followed by the IP.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Me.ToStringFormat = FORMAT_IP_ONLY Or m_PlayerName.Length = 0 Then
            Return Me.IPAddress
        End If
        Select Case ToStringFormat
            Case FORMAT_NAME_AND_IP
                Return PlayerName & ", " & IPAddress
            Case FORMAT_NAME_ONLY
                Return (PlayerName)
            Case FORMAT_MAC_ONLY
                Return (MACAddress)
            Case FORMAT_MAC_NAME_ONLY
                Return (MACAddress & ", " & PlayerName)
            Case FORMAT_IP_MAC_NAME
                Return (IPAddress & ", " & MACAddress & ", " & PlayerName)
        End Select

        ' Reached for codes outside the Select, such as negative values, giving the same text as
        ' the default format.
        Return (PlayerName & ", " & IPAddress)
    End Function

    ''' <summary>
    ''' Ignore ToStringFormat and just use formatCode 
    ''' </summary>
    Public Overloads Function ToString(ByVal formatCode As Integer) As String
        ' Same empty-name and IP-only rule as ToString(), but the multi-field layouts use
        ' fixed-width columns instead of commas.
        If formatCode = FORMAT_IP_ONLY Or m_PlayerName.Length = 0 Then
            Return Me.IPAddress
        End If
        Select Case formatCode
            Case FORMAT_NAME_AND_IP
                ' {0,-18} left-aligns and pads to 18 characters, so an 11-character IP is followed
                ' by 7 spaces before the name, keeping names lined up in a list. Values longer
                ' than 18 characters are not cut.
                Return String.Format("{0,-18}", IPAddress) & PlayerName
            Case FORMAT_NAME_ONLY
                Return (PlayerName)
            Case FORMAT_MAC_ONLY
                Return (MACAddress)
            Case FORMAT_MAC_NAME_ONLY
                Return String.Format("{0,-18}", MACAddress) & PlayerName
            Case FORMAT_IP_MAC_NAME
                Return String.Format("{0,-18}", IPAddress) & String.Format("{0,-18}", MACAddress) & PlayerName
        End Select

        Return (PlayerName & ", " & IPAddress)

    End Function

    ''' <summary>
    ''' Held only in memory; no constructor or PlayerDataObj method reads or stores it.
    ''' </summary>
    Public Property Template() As LayoutLib.LayoutCanvas
        Get
            Return m_LayoutCanvas
        End Get
        Set(value As LayoutLib.LayoutCanvas)
            m_LayoutCanvas = value
        End Set
    End Property

    Public Property TemplateEnabled() As Boolean
        Get
            Return m_TemplateEnabled
        End Get
        Set(value As Boolean)
            m_TemplateEnabled = value
        End Set
    End Property


    ''' <summary>
    ''' Set from column 14 by the row constructor; changing it here does not write back to the
    ''' table, which is SetSync's job.
    ''' </summary>
    Public Property InSync() As Boolean
        Get
            Return m_InSync
        End Get
        Set(value As Boolean)
            m_InSync = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(value As String)
            m_Description = value
        End Set
    End Property

    Public Property PlayerType() As String
        Get
            Return m_PlayerType
        End Get
        Set(value As String)
            m_PlayerType = value
        End Set
    End Property
End Class
