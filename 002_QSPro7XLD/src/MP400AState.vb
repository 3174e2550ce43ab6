' Keeps runtime state for a set of players in one DataTable keyed by player ID, plus a running
' download counter, and every public method takes the same objLock before touching either. Rows
' come only from AddorUpdatePlayer or ReloadPlayers; every other per-player method looks the row
' up by ID and, when it is absent, changes nothing and returns False, 0 or a default StateItem.
' Integer columns hold a busy counter and 0/1 flags that readers turn into Booleans with "> 0".
' Each row also owns a DTFileState table of filename/filestate rows, edited through the file
' methods.
Option Explicit On

Imports System.Collections.Generic

Imports PlayerMP7XX.MP400ACommander
Imports TorriLix

Public Class MP400AState
    ''' <summary>
    ''' Guards both mDT and m_downloadingCount; any new member that reads or writes them should lock
    ''' on it too.
    ''' </summary>
    Private objLock As New Object
    Private mCR As Dictionary(Of String, StateItem)
    ''' <summary>
    ''' Input record for ReloadPlayers, one per player to load.
    ''' </summary>
    Public Class PlayerItem
        Public PlayerName As String
        Public PlayerID As String
    End Class
    Public Class DTPlayerState
        Inherits ZENVAFENDataTable

        ''' <summary>
        ''' The order of these members must match the order the columns are added below, because
        ''' mDT.Columns(cIndex.x) passes the enum's integer value as a column index.
        ''' </summary>
        Public Enum cIndex
            player_name
            player_id
            busy
            player_state
            browser_playing
            browser_url
            video_playing
            video_file
            last_status_check
            ''' <summary>
            ''' Column typed Object that holds a per-player DTFileState instance; it has no default,
            ''' so both row-creating paths assign a new table.
            ''' </summary>
            fileStateTable
            downloading
            ''' <summary>
            ''' Stored as the Integer value of specialops; the default 0 is the first member,
            ''' inactive.
            ''' </summary>
            specialop
        End Enum
        Public Enum specialops
            inactive
            format_media_in_progress
            firmware_upgrade_in_progress
            load_xapp_in_progress
        End Enum
        Public Sub New()
            mDT.TableName = "tbl_player_state"
            mDT.Columns.Add(cIndex.player_name.ToString(), GetType(String))
            mDT.Columns.Add(cIndex.player_id.ToString(), GetType(String))
            mDT.Columns.Add(cIndex.busy.ToString(), GetType(Integer))
            mDT.Columns.Add(cIndex.player_state.ToString(), GetType(Integer))
            mDT.Columns.Add(cIndex.browser_playing.ToString(), GetType(Integer))
            mDT.Columns.Add(cIndex.browser_url.ToString(), GetType(String))
            mDT.Columns.Add(cIndex.video_playing.ToString(), GetType(Integer))
            mDT.Columns.Add(cIndex.video_file.ToString(), GetType(String))
            ' Mixes name lookup here with index lookup on the other lines; both reach the same
            ' column only while cIndex order matches the Add order.
            mDT.Columns.Add(cIndex.last_status_check.ToString(), GetType(Date))
            mDT.Columns.Add(cIndex.fileStateTable.ToString(), GetType(Object))
            mDT.Columns.Add(cIndex.downloading.ToString(), GetType(Integer))
            mDT.Columns.Add(cIndex.specialop.ToString(), GetType(Integer))
            mDT.Columns(cIndex.player_name).DefaultValue = ""
            mDT.Columns(cIndex.busy).DefaultValue = 0
            mDT.Columns(cIndex.player_state).DefaultValue = PlayerState.PLAYER_IDLE
            mDT.Columns(cIndex.browser_playing).DefaultValue = 0
            mDT.Columns(cIndex.browser_url).DefaultValue = ""
            mDT.Columns(cIndex.video_playing).DefaultValue = 0
            mDT.Columns(cIndex.video_file).DefaultValue = ""
            mDT.Columns(cIndex.last_status_check.ToString()).DefaultValue = New Date
            mDT.Columns(cIndex.downloading).DefaultValue = 0
            mDT.Columns(cIndex.specialop).DefaultValue = 0
            ' player_id is the primary key, which is what lets Rows.Find(PlayerID) work and makes
            ' a second row with the same ID throw on Add.
            Dim columns() As DataColumn = {mDT.Columns(cIndex.player_id.ToString())}
            mDT.PrimaryKey = columns
        End Sub
    End Class
    ''' <summary>
    ''' Snapshot shape returned by GetPlayerStateItem, with the 0/1 Integer flags already turned
    ''' into Booleans.
    ''' </summary>
    Public Class StateItem
        Public busy As Integer = 0
        Public player_state As PlayerState = PlayerState.PLAYER_IDLE
        Public browser_playing As Boolean = False
        Public browser_url As String = ""
        Public video_playing As Boolean = False
        Public video_file As String = ""
        Public last_status_check As Date
        Public fileStateTable As DTFileState = New DTFileState
        Public downloading As Boolean = False
        Public specialop As DTPlayerState.specialops
    End Class
    Private mDT As DTPlayerState = New DTPlayerState
    Private m_downloadingCount As Integer = 0
    ''' <summary>
    ''' Returns the live table object itself, so reads through it do not take objLock.
    ''' </summary>
    Public Function StateTable() As DTPlayerState
        Return mDT
    End Function
    Public Function IsBusy(ByVal PlayerID As String) As Boolean
        Dim retVal As Boolean = False
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                ' busy is a counter, so any value above zero means at least one pending operation.
                retVal = IIf(row(DTPlayerState.cIndex.busy) > 0, True, False)
            End If
        End SyncLock

        Return retVal
    End Function
    ''' <summary>
    ''' An unknown ID yields a StateItem with its field defaults, including a fresh empty
    ''' DTFileState.
    ''' </summary>
    Public Function GetPlayerStateItem(ByVal PlayerID As String) As StateItem
        Dim state As New StateItem
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                state.busy = CInt(row.Item(DTPlayerState.cIndex.busy))
                state.player_state = CType(row.Item(DTPlayerState.cIndex.player_state), PlayerState)
                state.browser_playing = IIf(row.Item(DTPlayerState.cIndex.browser_playing) > 0, True, False)
                state.browser_url = CStr(row.Item(DTPlayerState.cIndex.browser_url))
                state.video_playing = IIf(row.Item(DTPlayerState.cIndex.video_playing) > 0, True, False)
                state.video_file = CStr(row.Item(DTPlayerState.cIndex.video_file))
                state.last_status_check = CDate(row.Item(DTPlayerState.cIndex.last_status_check))
                ' This is the row's own DTFileState object, not a copy, so changes made through
                ' the returned item land in the player's table without objLock.
                state.fileStateTable = CType(row.Item(DTPlayerState.cIndex.fileStateTable), DTFileState)
                state.downloading = IIf(row.Item(DTPlayerState.cIndex.downloading) > 0, True, False)
                state.specialop = CType(row.Item(DTPlayerState.cIndex.specialop), DTPlayerState.specialops)
            End If
        End SyncLock

        Return state
    End Function
    Public Sub RemovePlayer(ByVal PlayerID As String)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                ' Delete only marks the row; AcceptChanges then removes it from the collection.
                row.Delete()
                mDT.Table.AcceptChanges()
            End If
        End SyncLock

    End Sub
    Public Sub RemoveAllPlayers()
        SyncLock objLock
            ' Leaves m_downloadingCount as it was, even if cleared players were flagged as
            ' downloading.
            mDT.Table.Rows.Clear()
        End SyncLock
    End Sub
    Public Sub AddorUpdatePlayer(ByVal PlayerName As String, ByVal PlayerID As String)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            ' Not existing? Add!
            If IsNothing(row) Then
                row = mDT.Table.NewRow
                ' Columns not set here take their DefaultValue, so a new player starts idle, not
                ' busy, not downloading and with no special operation.
                row(DTPlayerState.cIndex.player_name) = PlayerName
                row(DTPlayerState.cIndex.player_id) = PlayerID
                row(DTPlayerState.cIndex.fileStateTable) = New DTFileState
                mDT.Table.Rows.Add(row)
                mDT.Table.AcceptChanges()
            Else
                ' Update the name of the player
                mDT.SetData(row, DTPlayerState.cIndex.player_name, PlayerName)
            End If
        End SyncLock

    End Sub
    Public Function IncrementBusyState(ByVal PlayerID As String) As Integer
        Dim retVal As Integer = 0

        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                ' Late-bound add on the boxed column value; calls take the count 0 → 1 → 2 and the
                ' new count is returned.
                row.Item(DTPlayerState.cIndex.busy) += 1
                retVal = CInt(row.Item(DTPlayerState.cIndex.busy))
                mDT.Table.AcceptChanges()
            End If
        End SyncLock

        Return retVal
    End Function
    ''' <summary>
    ''' Returns 0 both when the player is unknown and when the count has reached zero, so callers
    ''' cannot tell these apart from the result.
    ''' </summary>
    Public Function DecrementBusyState(ByVal PlayerID As String) As Integer
        Dim retVal As Integer = 0
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                Dim busyCount As Integer = CInt(row.Item(DTPlayerState.cIndex.busy))
                busyCount -= 1
                ' Clamps so surplus decrements never make the count negative: busy 1 gives 0, and
                ' a further call keeps 0.
                If busyCount < 0 Then
                    busyCount = 0
                End If
                retVal = busyCount
                row.Item(DTPlayerState.cIndex.busy) = busyCount
                mDT.Table.AcceptChanges()
            End If
        End SyncLock

        Return retVal
    End Function
    Public Sub ClearBusyState(ByVal PlayerID As String)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                ' Writes only when needed, so an already idle row is not rewritten or committed.
                If CInt(row.Item(DTPlayerState.cIndex.busy)) <> 0 Then
                    row.Item(DTPlayerState.cIndex.busy) = 0
                    mDT.Table.AcceptChanges()
                End If
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Copies the reported playback fields and the check time; busy, downloading, specialop and the
    ''' file table are left as they were.
    ''' </summary>
    Public Sub SetStatus(ByVal PlayerID As String, ByVal status As es_current_status, ByVal statusTime As Date)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                mDT.SetData(row, DTPlayerState.cIndex.player_state, status.player_state)
                ' Booleans are stored as 1/0 to match the "> 0" tests used by the readers.
                mDT.SetData(row, DTPlayerState.cIndex.browser_playing, IIf(status.BrowserPlaying, 1, 0))
                mDT.SetData(row, DTPlayerState.cIndex.browser_url, status.BrowserURL)
                mDT.SetData(row, DTPlayerState.cIndex.video_playing, IIf(status.VideoPlaying, 1, 0))
                mDT.SetData(row, DTPlayerState.cIndex.video_file, status.VideoFile)
                mDT.SetData(row, DTPlayerState.cIndex.last_status_check, statusTime)

                mDT.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    Public Sub AddFileStateTable(ByVal PlayerID As String, ByVal dt As DTFileState)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                ' Merges the incoming rows into the player's existing file table instead of
                ' replacing that table object.
                CType(row.Item(DTPlayerState.cIndex.fileStateTable), DTFileState).Table.Merge(dt.Table)
            End If
        End SyncLock
    End Sub
    Public Sub UpdateFileState(ByVal PlayerID As String, ByVal filename As String, ByVal newfilestate As String)

        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                Dim dt As DTFileState = CType(row.Item(DTPlayerState.cIndex.fileStateTable), DTFileState)
                ' Linear scan that changes only the first row whose filename matches; with no
                ' match nothing changes and AcceptChanges still runs.
                For Each r As DataRow In dt.Table.Rows
                    If r("filename") = filename Then
                        r("filestate") = newfilestate
                        Exit For
                    End If
                Next
                dt.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    Public Sub RemoveByFileState(ByVal PlayerID As String, ByVal filestate As String)
        Dim tmpExec() As DataRow
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                Dim dt As DTFileState = CType(row.Item(DTPlayerState.cIndex.fileStateTable), DTFileState)
                ' Nothing is treated as an empty string, and single quotes are doubled so the
                ' value stays one literal in the Select filter: "it's" becomes filestate =
                ' 'it''s'.
                tmpExec = dt.Table.Select("filestate = '" & If(filestate, "").Replace("'", "''") & "'")
                ' Returning inside SyncLock still releases the lock.
                If tmpExec.Length = 0 Then Return
                For Each row2 As DataRow In tmpExec
                    row2.Delete()
                Next
                dt.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    Public Sub RemoveAllFiles(ByVal PlayerID As String)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                Dim dt As DTFileState = CType(row.Item(DTPlayerState.cIndex.fileStateTable), DTFileState)
                dt.Table.Rows.Clear()
                dt.Table.AcceptChanges()
            End If
        End SyncLock

    End Sub
    Public Sub SetDownloading(ByVal PlayerID As String)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                mDT.SetData(row, DTPlayerState.cIndex.downloading, 1)
                ' The counter rises on every call, even for a player already flagged, so it counts
                ' calls rather than distinct players.
                m_downloadingCount += 1
                mDT.Table.AcceptChanges()
            End If
        End SyncLock

    End Sub
    Public Sub ClearDownloading(ByVal PlayerID As String)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                mDT.SetData(row, DTPlayerState.cIndex.downloading, 0)
                mDT.Table.AcceptChanges()
                ' Decremented only for a known player, and clamped at zero like the busy counter.
                m_downloadingCount -= 1
                If m_downloadingCount < 0 Then
                    m_downloadingCount = 0
                End If
            End If
        End SyncLock

    End Sub
    Public Function IsDownloading(ByVal PlayerID As String) As Boolean
        Dim retval As Boolean = False
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                retval = IIf(row.Item(DTPlayerState.cIndex.downloading) > 0, True, False)
            End If
        End SyncLock

        Return retval
    End Function
    ''' <summary>
    ''' Player total kept separately from the per-row flags; it is not recomputed from the table.
    ''' </summary>
    Public Function DownloadingCount() As Integer
        SyncLock objLock
            Return m_downloadingCount
        End SyncLock

    End Function
    Public Sub ReloadPlayers(ByVal playerIDList As List(Of PlayerItem))
        SyncLock objLock
            ' Every player's state is discarded and rebuilt from defaults; m_downloadingCount is
            ' not reset.
            mDT.Table.Rows.Clear()
            For Each item As PlayerItem In playerIDList
                Dim row As DataRow = mDT.Table.NewRow
                row(DTPlayerState.cIndex.player_id) = item.PlayerID
                row(DTPlayerState.cIndex.player_name) = item.PlayerName
                row(DTPlayerState.cIndex.fileStateTable) = New DTFileState
                ' A duplicate PlayerID makes Add throw on the primary key, leaving only the
                ' earlier items in the table, uncommitted.
                mDT.Table.Rows.Add(row)
            Next
            mDT.Table.AcceptChanges()
        End SyncLock
    End Sub
    Public Sub SetSpecialOp(ByVal PlayerID As String, ByVal op As DTPlayerState.specialops)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                mDT.SetData(row, DTPlayerState.cIndex.specialop, op)
                mDT.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    Public Sub ClearSpecialOp(ByVal PlayerID As String)
        SyncLock objLock
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                ' Clearing writes inactive (0), the same value a new row gets by default.
                mDT.SetData(row, DTPlayerState.cIndex.specialop, DTPlayerState.specialops.inactive)
                mDT.Table.AcceptChanges()
            End If
        End SyncLock
    End Sub
    Public Function IsSpecialOpActive(ByVal PlayerID As String) As Boolean
        Dim retval As Boolean = False
        SyncLock (objLock)
            Dim row As DataRow = mDT.Table.Rows.Find(PlayerID)
            If Not IsNothing(row) Then
                ' Any value other than inactive, whichever operation it names, counts as active.
                retval = IIf(row.Item(DTPlayerState.cIndex.specialop) <> DTPlayerState.specialops.inactive, True, False)
            End If
        End SyncLock
        Return retval
    End Function
    Private Shared m_instance As MP400AState
End Class
