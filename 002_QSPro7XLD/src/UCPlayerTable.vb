' Shows players and named player groups in one flat DataGridView that is bound to a list of row
' objects. Each group is a header row followed by its member rows, and each player passed to
' Populate or UpdatePlayers gets a row in the "All Players" group. Public methods edit that list
' and then call DoSort or Rebind. After each bind, DataBindingComplete hides rows by collapse or
' filter state, while Paint and CellPainting draw the header rows as coloured bands. Context menu
' and Delete key actions only raise events that carry the selection; the list itself changes only
' through the public add, remove and rename methods. The text filter waits on a threading timer
' and then runs on the UI thread.
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' A player can appear in several rows, one per group it belongs to, so most lookups by ID visit
''' every row instead of stopping at the first match.
''' </summary>
Public Class UCPlayerTable

    ''' <summary>
    ''' Serves as the name of the built-in group header and as the GroupName of every plain player
    ''' row. GetPlayerSelectionType treats rows with this name as ungrouped players, and
    ''' GetGroupNameList leaves it out.
    ''' </summary>
    Public Const ALL_PLAYERS_GROUP_NAME As String = "All Players"


#Region "EventHandlers"
    ''' <summary>
    ''' Raised by the Edit menu item with the first player GetSelectedPlayers returns.
    ''' </summary>
    Public Event EditPlayer(ByVal sender As UCPlayerTable, ByVal player As PlayerObj)
    ''' <summary>
    ''' Raised by DoDeletePlayers. When SinglePlayerDelete is on, the list always holds exactly one
    ''' player.
    ''' </summary>
    Public Event DeletePlayerRequested(ByVal sender As UCPlayerTable, ByVal pList As List(Of PlayerObj))
    Public Event EditGroupRequest(ByVal sender As UCPlayerTable, ByVal GroupName As String)
    Public Event DeleteGroupRequest(ByVal sender As UCPlayerTable, ByVal GroupName As String)
    ''' <summary>
    ''' groupName comes from the first selected row, so the raising code only uses it for selections
    ''' whose rows share one group.
    ''' </summary>
    Public Event RemovePlayerFromGroupRequest(ByVal sender As UCPlayerTable, ByVal groupName As String, ByVal pList As List(Of PlayerObj))
    ''' <summary>
    ''' Raised from the menu even when the selected-player list is empty, for example when only
    ''' header rows are selected.
    ''' </summary>
    Public Event AddPlayerToGroupRequested(ByVal sender As UCPlayerTable, ByVal pList As List(Of PlayerObj))
    Public Event NewGroupCreated(ByVal sender As UCPlayerTable, ByVal groupName As String, ByVal description As String, ByVal pList As List(Of PlayerObj))
    ''' <summary>
    ''' Raised only while at least one row is selected, so clearing the selection does not raise it.
    ''' </summary>
    Public Event SelectionChanged(ByVal sender As UCPlayerTable)

#End Region

#Region "Members"
    ''' <summary>
    ''' Single source of all rows, bound directly as the grid's DataSource. Right after a rebind,
    ''' grid row i is myList(i), and DoSort relies on that to restore the selection. The same list
    ''' object is kept for the control's whole life, because BindingContext(myList) is looked up by
    ''' this reference.
    ''' </summary>
    Private myList As New List(Of PlayerDGVObj)
    ''' <summary>
    ''' Assigned in the constructor from the designer menu and stays Nothing until then, which is
    ''' why the SinglePlayerDelete setter checks it.
    ''' </summary>
    Private myContextMenu As System.Windows.Forms.ContextMenuStrip = Nothing

#End Region

#Region "Constants"
    ''' <summary>
    ''' Pixel widths. The IP column starts narrow because it is set to Fill and takes whatever width
    ''' remains.
    ''' </summary>
    Private Const FIRST_COLUMN_WIDTH As Integer = 28
    Private Const DEFAULT_LABEL_COLUMN_WIDTH As Integer = 140
    Private Const DEFAULT_ID_COLUMN_WIDTH As Integer = 120
    Private Const DEFAULT_IP_COLUMN_WIDTH As Integer = 10
#End Region

#Region "Brushes"
    ''' <summary>
    ''' Shared by Paint for the group header band and by CellPainting for the collapser cell, so
    ''' both parts of a header row get the same colour.
    ''' </summary>
    Private GROUP_BACK_BRUSH As Brush = New SolidBrush(Color.FromArgb(23, 56, 78))
    Private GROUP_FORE_BRUSH As Brush = Brushes.White
#End Region

#Region "Enums"
    ''' <summary>
    ''' Result of GetPlayerSelectionType. It chooses which context menu items are shown and what the
    ''' Delete key does.
    ''' </summary>
    Public Enum PlayerSelectionType
        SINGLE_GROUP_ROW_SELECTED
        MULTI_GROUP_ROWS_SELECTED
        SINGLE_PLAYER_SELECTED
        MULTI_PLAYERS_SELECTED
        SINGLE_GROUPED_PLAYER_SELECTED
        MULTI_GROUPED_PLAYERS_SELECTED
        MULTI_MIXED_PLAYERS_SELECTED
        NONE
    End Enum


    ''' <summary>
    ''' Values are indexes into ImageList1, read back in CellFormatting. RotateBusyImages only tests
    ''' the Busy1 and Busy2 values.
    ''' </summary>
    Public Enum StatusImgIndex
        NoComm = 11
        NotInAllPlayersList = 8
        VideoOn = 13
        VideoOff = 18
        Busy1 = 20
        Busy2 = 21
        Busy3 = 21
        Busy4 = 21
        Blocked = 3
    End Enum

    ''' <summary>
    ''' Must match the order in which the constructor adds columns, since cells are read by these
    ''' indexes. Inserting a column anywhere else shifts every index after it.
    ''' </summary>
    Public Enum ColumnIndex
        COLLAPSER = 0
        SELECTED = 1
        PLAYER_STATUS_INDEX = 2
        PLAYER_STATUS_IMAGE = 3
        PLAYER_LABEL = 4
        PLAYER_ID = 5
        PLAYER_IP = 6
        IS_GROUP = 7
        GROUP_NAME = 8
        SEARCH_MATCH = 9
    End Enum

#End Region

#Region "Properties"
    Public Property GroupMode As Boolean = True

    ''' <summary>
    ''' Set by LocalApplyFilter. When True, DataBindingComplete shows player rows by SearchMatch
    ''' instead of Collapser.
    ''' </summary>
    Private bFilterActive As Boolean = False

    Private _SinglePlayerDelete As Boolean = False
    ''' <summary>
    ''' When on, the multi-selection menu hides Delete and DoDeletePlayers requires exactly one
    ''' selected player.
    ''' </summary>
    Public Property SinglePlayerDelete As Boolean
        Get
            Return _SinglePlayerDelete
        End Get
        Set(ByVal value As Boolean)
            _SinglePlayerDelete = value
            ' Only a True value changes the menu text; setting False leaves whatever text the item
            ' already has.
            If value AndAlso Not IsNothing(myContextMenu) Then
                myContextMenu.Items("DeletePlayersToolStripMenuItem").Text = "Delete Player"
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Rebuilds all rows from scratch. Each player's status image index is carried over from its
    ''' old All Players row, matched by MAC address, and a player seen for the first time gets
    ''' NoComm. For example, if old row AA has index 13 and the new list is AA and BB, AA keeps 13
    ''' and BB gets 11.
    ''' </summary>
    Public Sub Populate(playerList As List(Of PlayerObj), Optional groupList As List(Of PlayerDGVObj) = Nothing)

        'avoid error when setting datasourec
        PlayerDataGridView1.DataSource = Nothing

        ' Taken before myList is cleared so old status indexes can still be looked up. Matched
        ' rows are removed from this copy, so if the same MAC appears twice in playerList, the
        ' second entry finds nothing and gets NoComm.
        Dim oldList = New List(Of PlayerDGVObj)(myList)

        myList.Clear()

        'add individual player records
        For Each player In playerList
            ' An empty name is shown as "<no label>", and this text is also what the filter
            ' matches against.
            Dim plyrLabel = "<no label>"
            If player.PlayerName <> String.Empty Then plyrLabel = player.PlayerName
            Dim imgIndex As Integer = StatusImgIndex.NoComm

            If oldList.Count <> 0 Then
                Dim pobjs As New List(Of PlayerDGVObj)
                For Each pobj In oldList
                    ' When several old rows match, the last one's index is the one kept.
                    If pobj.ID = player.MACAddress AndAlso pobj.GroupName = ALL_PLAYERS_GROUP_NAME Then
                        imgIndex = pobj.StatusImageIndex
                        pobjs.Add(pobj)
                    End If
                Next

                For Each pobj In pobjs
                    oldList.Remove(pobj)
                Next
            End If

            Dim playerDgvObj As PlayerDGVObj = PlayerDGVObj.CreateGroupedPlayer(ALL_PLAYERS_GROUP_NAME, imgIndex, plyrLabel, player.MACAddress, player.IPAddress)
            myList.Add(playerDgvObj)
        Next

        ' The groupList row objects are added as they are, with their Collapser and Selected
        ' values. The All Players header is added last and placed by the sort that follows.
        If Not IsNothing(groupList) Then
            'add group records
            myList.AddRange(groupList)
        End If
        'create "all players" group
        myList.Add(PlayerDGVObj.CreateGroup(ALL_PLAYERS_GROUP_NAME, ""))

        'sort by group name then label
        DoSort(ColumnIndex.GROUP_NAME)

        'Expand the "All Players" group so it displayed correctly
        ExpandGroup(ALL_PLAYERS_GROUP_NAME)
    End Sub

    ''' <summary>
    ''' Removes only each player's row in the All Players group; rows under custom groups stay, and
    ''' RemovePlayersFromAllGroups handles those. Each player removes at most one row, and the grid
    ''' is rebound only if something was removed.
    ''' </summary>
    Public Sub DeletePlayers(players As List(Of PlayerObj))
        Dim objsToRemove As New List(Of PlayerDGVObj)
        For Each p In players
            For Each obj In myList
                ' String.Compare here is case-sensitive, so the ID must match the MAC address
                ' string in case as well as in characters.
                If obj.GroupName = ALL_PLAYERS_GROUP_NAME AndAlso String.Compare(obj.ID, p.MACAddress) = 0 Then
                    objsToRemove.Add(obj)
                    Exit For
                End If
            Next
        Next

        For Each obj In objsToRemove
            myList.Remove(obj)
        Next

        If objsToRemove.Count <> 0 Then
            Rebind()
        End If

    End Sub

    ''' <summary>
    ''' Updates every row with this ID across all groups, so the player shows the same status
    ''' everywhere. A repaint is enough, and since there is no rebind, selection and row visibility
    ''' are untouched.
    ''' </summary>
    Public Sub SetNodeImage(playerID As String, imgIndex As Integer)
        Dim bUpdated As Boolean = False
        For Each p In myList
            If String.Compare(p.ID, playerID) = 0 Then
                p.StatusImageIndex = imgIndex
                bUpdated = True
            End If
        Next

        If bUpdated Then
            PlayerDataGridView1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns the first matching row's index, or -1 when no row has this ID. A stored -1 would
    ''' make CellFormatting draw image 11.
    ''' </summary>
    Public Function GetNodeImage(playerID As String) As Integer
        For Each p In myList
            If String.Compare(p.ID, playerID) = 0 Then
                Return p.StatusImageIndex
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Group header rows are skipped. A player selected under two groups is returned once, in
    ''' SelectedRows order.
    ''' </summary>
    Public Function GetSelectedPlayers() As List(Of PlayerObj)
        ' Keeps each player ID once, so a player selected under two groups produces one PlayerObj.
        Dim playerIDList As New List(Of String)
        Dim pObjList As New List(Of PlayerObj)

        If PlayerDataGridView1.SelectedRows.Count <> 0 Then
            For Each row As DataGridViewRow In PlayerDataGridView1.SelectedRows
                ' Header rows are skipped; only player rows contribute.
                If Not CBool(row.Cells(ColumnIndex.IS_GROUP).Value) Then
                    Dim existingP_id As String
                    existingP_id = CStr(row.Cells(ColumnIndex.PLAYER_ID).Value)

                    ' An empty MACAddress on the returned object marks a player that PlayerDataObj
                    ' does not know. In that case a temporary PlayerObj is built from the row's
                    ' own label and ID cells.
                    Dim p As PlayerObj = PlayerDataObj.Instance.GetPlayerObj(existingP_id)
                    If p.MACAddress <> String.Empty Then
                        'player exists
                        If Not playerIDList.Contains(existingP_id) Then
                            pObjList.Add(p)
                            playerIDList.Add(existingP_id)
                        End If

                    Else
                        'this player hasn't been registered or "discovered" yet so it doesn't exist in the database
                        If Not playerIDList.Contains(existingP_id) Then
                            'create a new playerobj
                            Dim newPid As String
                            newPid = CStr(row.Cells(ColumnIndex.PLAYER_ID).Value)

                            Dim newP_IP As String
                            newP_IP = CStr(row.Cells(ColumnIndex.PLAYER_LABEL).Value)

                            Dim tempP As New PlayerObj(newP_IP, newPid, False, String.Empty)
                            pObjList.Add(tempP)
                            playerIDList.Add(existingP_id)
                        End If
                    End If
                End If
            Next
            Return pObjList
        End If

        Return pObjList
    End Function

    ''' <summary>
    ''' Builds the columns in ColumnIndex order and configures the grid before anything is bound.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        '
        Dim NameColumn As New DataGridViewCheckBoxColumn()
        ' Bound to Collapser. In header rows CellPainting draws + or - from this value; in player
        ' rows DataBindingComplete uses it to decide visibility. Clicking this column's header
        ' expands all groups.
        NameColumn.Name = "Collapser"
        NameColumn.DataPropertyName = "Collapser"
        NameColumn.Width = FIRST_COLUMN_WIDTH
        NameColumn.Resizable = DataGridViewTriState.NotSet
        NameColumn.HeaderText = "+"
        NameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        NameColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        PlayerDataGridView1.Columns.Add(NameColumn)

        Dim checkColumn As New DataGridViewCheckBoxColumn()
        checkColumn.Name = "CheckBox"
        ' Bound to Selected. The selection handler writes it, and DoSort reads it back to reselect
        ' rows after sorting. Clicking this column's header collapses all groups.
        checkColumn.DataPropertyName = "Selected"
        checkColumn.Width = FIRST_COLUMN_WIDTH
        checkColumn.Resizable = DataGridViewTriState.NotSet
        checkColumn.HeaderText = "-"
        checkColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        checkColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        PlayerDataGridView1.Columns.Add(checkColumn)

        ' Hidden column that holds StatusImageIndex. CellFormatting reads it to choose the image,
        ' and DoSort sorts on it when the image column is clicked.
        Dim playerColumnStatusImageIndex As New DataGridViewColumn()
        playerColumnStatusImageIndex.CellTemplate = New DataGridViewTextBoxCell
        playerColumnStatusImageIndex.DataPropertyName = "StatusImageIndex"
        playerColumnStatusImageIndex.Visible = False
        playerColumnStatusImageIndex.SortMode = DataGridViewColumnSortMode.Programmatic
        PlayerDataGridView1.Columns.Add(playerColumnStatusImageIndex)

        ' Unbound image column; its picture is supplied per cell by CellFormatting.
        Dim playerColumnImage As New DataGridViewImageColumn
        playerColumnImage.Name = "StatusImage"
        playerColumnImage.HeaderText = ""
        playerColumnImage.Width = FIRST_COLUMN_WIDTH
        playerColumnImage.Resizable = DataGridViewTriState.NotSet
        playerColumnImage.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        playerColumnImage.SortMode = DataGridViewColumnSortMode.Programmatic
        PlayerDataGridView1.Columns.Add(playerColumnImage)

        Dim playerLabel As New DataGridViewColumn
        playerLabel.HeaderText = "Label"
        playerLabel.CellTemplate = New DataGridViewTextBoxCell
        playerLabel.DataPropertyName = "Label"
        playerLabel.Width = DEFAULT_LABEL_COLUMN_WIDTH
        playerLabel.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        playerLabel.SortMode = DataGridViewColumnSortMode.Programmatic
        PlayerDataGridView1.Columns.Add(playerLabel)

        Dim playerID As New DataGridViewColumn
        playerID.HeaderText = "ID (mac)"
        playerID.CellTemplate = New DataGridViewTextBoxCell
        playerID.DataPropertyName = "ID"
        playerID.Width = DEFAULT_ID_COLUMN_WIDTH
        playerID.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        playerID.SortMode = DataGridViewColumnSortMode.Programmatic
        PlayerDataGridView1.Columns.Add(playerID)

        Dim playerIP As New DataGridViewColumn
        playerIP.HeaderText = "Ip Address"
        playerIP.CellTemplate = New DataGridViewTextBoxCell
        playerIP.DataPropertyName = "IP"
        playerIP.Width = DEFAULT_IP_COLUMN_WIDTH
        playerIP.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        playerIP.SortMode = DataGridViewColumnSortMode.Programmatic
        PlayerDataGridView1.Columns.Add(playerIP)

        'not visible column to help the sort everything in groups logic
        Dim isGroupColumn As New DataGridViewCheckBoxColumn()
        ' Read by IsGroupRow, the selection handler, DataBindingComplete and the tooltip handler
        ' to tell header rows from player rows.
        isGroupColumn.Name = "IsGroup"
        isGroupColumn.DataPropertyName = "IsGroup"
        isGroupColumn.Visible = False
        isGroupColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        PlayerDataGridView1.Columns.Add(isGroupColumn)

        'not visible column to help the sort everything in groups logic
        Dim groupNameColumn As New DataGridViewColumn()
        groupNameColumn.CellTemplate = New DataGridViewTextBoxCell
        groupNameColumn.Name = "GroupName"
        groupNameColumn.DataPropertyName = "GroupName"
        groupNameColumn.Visible = False
        groupNameColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        PlayerDataGridView1.Columns.Add(groupNameColumn)

        ' Hidden column bound to SearchMatch, which LocalApplyFilter sets. It decides player row
        ' visibility while a filter is active.
        Dim SearchMatchColumn As New DataGridViewCheckBoxColumn()
        SearchMatchColumn.Name = "SearchMatch"
        SearchMatchColumn.DataPropertyName = "SearchMatch"
        SearchMatchColumn.Visible = False
        SearchMatchColumn.HeaderText = ""
        SearchMatchColumn.SortMode = DataGridViewColumnSortMode.NotSortable
        PlayerDataGridView1.Columns.Add(SearchMatchColumn)

        ' With automatic column generation off, binding myList adds no columns beyond the ten
        ' defined above.
        PlayerDataGridView1.AutoGenerateColumns = False
        PlayerDataGridView1.RowHeadersVisible = False
        PlayerDataGridView1.AllowUserToAddRows = False
        PlayerDataGridView1.AllowUserToDeleteRows = False
        PlayerDataGridView1.AllowUserToResizeRows = False

        PlayerDataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        PlayerDataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        PlayerDataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        ' Users cannot edit cells, yet code can still write cell values, as the selection handler
        ' does with the Checkbox cells.
        PlayerDataGridView1.EditMode = DataGridViewEditMode.EditProgrammatically

        PlayerDataGridView1.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        PlayerDataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        ' Sets the header height mode a second time, so DisableResizing is the value in effect.
        PlayerDataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        PlayerDataGridView1.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False

        PlayerDataGridView1.RowsDefaultCellStyle.SelectionBackColor = Color.FromArgb(209, 234, 254)
        PlayerDataGridView1.RowsDefaultCellStyle.SelectionForeColor = Color.Black

        ' Attached with AddHandler instead of Handles so DoSort can detach and reattach it around
        ' its rebind.
        AddHandler PlayerDataGridView1.SelectionChanged, AddressOf PlayerDataGridView1_SelectionChanged

        'set up context menu by setting the member context menu strip reference
        myContextMenu = PlayerTableContextMenu
        If SinglePlayerDelete Then
            myContextMenu.Items("DeletePlayersToolStripMenuItem").Text = "Delete Player"
        End If
    End Sub

    ''' <summary>
    ''' Updates label and IP on every row with this MAC in all groups. It does not repaint or
    ''' rebind, so the change appears at the next repaint.
    ''' </summary>
    Public Sub UpdatePlayer(p As PlayerObj)
        Dim playerID = p.MACAddress
        For Each pdgvObj In myList
            If String.Compare(pdgvObj.ID, playerID) = 0 Then
                Dim plyrLabel = "<no label>"
                If p.PlayerName <> String.Empty Then plyrLabel = p.PlayerName
                pdgvObj.Label = plyrLabel
                pdgvObj.IP = p.IPAddress

            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets only the Selected flag of the first row with this ID. The grid row is not selected
    ''' directly; the flag takes effect when DoSort reselects rows from the flags.
    ''' </summary>
    Public Sub SelectItem(ByVal playerID As String)
        For Each p In myList
            If String.Compare(p.ID, playerID) = 0 Then
                p.Selected = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Index is a position in myList; values at or past Count are ignored.
    ''' </summary>
    Public Sub SelectItemByIndex(ByVal Index As Integer)
        If Index < myList.Count Then
            myList(Index).Selected = True
        End If
    End Sub


    ''' <summary>
    ''' Copies the grid selection into the Checkbox cells of player rows, which writes through to
    ''' each bound object's Selected. DoSort later reads those flags, so rows keep their selection
    ''' across a sort.
    ''' </summary>
    Private Sub PlayerDataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim dgv As DataGridView = CType(sender, DataGridView)

        'Set all rows selected property to false
        For Each r As DataGridViewRow In dgv.Rows
            If Not CBool(r.Cells("IsGroup").Value) Then
                r.Cells("Checkbox").Value = False
            End If
        Next

        For Each r As DataGridViewRow In dgv.SelectedRows
            If Not CBool(r.Cells("IsGroup").Value) Then
                r.Cells("Checkbox").Value = True
            End If
        Next


        If dgv.SelectedRows.Count <> 0 Then
            RaiseEvent SelectionChanged(Me)
        End If
    End Sub

    ''' <summary>
    ''' Turns the hidden status index into a picture. Integer.TryParse yields 0 on failure, so an
    ''' unreadable value shows image 0. An index at or past the image count leaves the cell value
    ''' unchanged. A negative index such as -1 shows image 11, the same number as NoComm.
    ''' </summary>
    Private Sub PlayerDataGridView1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles PlayerDataGridView1.CellFormatting
        Dim dgv As DataGridView = CType(sender, DataGridView)
        If dgv.Columns(e.ColumnIndex).Name.Equals("StatusImage") Then

            Dim r As DataGridViewRow = dgv.Rows(e.RowIndex)
            Dim imgIndex As Integer = -1
            Integer.TryParse(CStr(r.Cells(ColumnIndex.PLAYER_STATUS_INDEX).Value), imgIndex)

            If imgIndex >= 0 Then
                'prevent an index out of bounds exception...
                If imgIndex < ImageList1.Images.Count() Then
                    e.Value = ImageList1.Images(imgIndex)
                End If
            Else
                e.Value = ImageList1.Images(11)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Hides every item, then shows the ones that fit the selection. Every item in the menu must be
    ''' a ToolStripMenuItem, because the cast runs outside the Try.
    ''' </summary>
    Private Sub SetContextMenu(state As PlayerSelectionType)
        If Not IsNothing(myContextMenu) Then
            For Each i In myContextMenu.Items
                CType(i, ToolStripMenuItem).Visible = False
            Next
            ' Items are looked up by name. A name that is not found gives Nothing, and setting
            ' Visible on it throws; that exception is caught here and reported in a message box.
            Try
                Select Case state
                    Case PlayerSelectionType.SINGLE_GROUP_ROW_SELECTED
                        myContextMenu.Items.Item("DeleteGroupToolStripMenuItem").Visible = True
                        myContextMenu.Items.Item("EditGroupToolStripMenuItem").Visible = True

                    Case PlayerSelectionType.SINGLE_GROUPED_PLAYER_SELECTED
                        myContextMenu.Items.Item("EditPlayerToolStripMenuItem").Visible = True
                        myContextMenu.Items.Item("RemoveFromGroupToolStripMenuItem").Visible = True
                        myContextMenu.Items.Item("AddToGroupToolStripMenuItem").Visible = True

                    Case PlayerSelectionType.SINGLE_PLAYER_SELECTED
                        myContextMenu.Items.Item("EditPlayerToolStripMenuItem").Visible = True
                        myContextMenu.Items.Item("DeletePlayersToolStripMenuItem").Visible = True
                        myContextMenu.Items.Item("AddToGroupToolStripMenuItem").Visible = True

                    ' Multi-player delete is offered only when SinglePlayerDelete is off.
                    Case PlayerSelectionType.MULTI_PLAYERS_SELECTED
                        If SinglePlayerDelete = False Then
                            myContextMenu.Items.Item("DeletePlayersToolStripMenuItem").Visible = True
                        End If


                        myContextMenu.Items.Item("AddToGroupToolStripMenuItem").Visible = True

                    Case PlayerSelectionType.MULTI_GROUPED_PLAYERS_SELECTED
                        myContextMenu.Items.Item("RemoveFromGroupToolStripMenuItem").Visible = True
                        myContextMenu.Items.Item("AddToGroupToolStripMenuItem").Visible = True

                    Case PlayerSelectionType.MULTI_MIXED_PLAYERS_SELECTED
                        myContextMenu.Items.Item("AddToGroupToolStripMenuItem").Visible = True

                End Select
            Catch ex As Exception
                JWMsgBox.ShowMsgBox(Me, "Internal error with Player Table")
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Works with MouseDown, which selects an unselected right-clicked row, so the classification
    ''' reflects the row under the cursor. A NONE selection, such as the All Players header alone,
    ''' gets no menu.
    ''' </summary>
    Private Sub PlayerDataGridView1_CellContextMenuStripNeeded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellContextMenuStripNeededEventArgs) Handles PlayerDataGridView1.CellContextMenuStripNeeded
        If Not IsNothing(myContextMenu) Then
            Dim s = GetPlayerSelectionType()
            If s <> PlayerSelectionType.NONE Then
                SetContextMenu(s)
                e.ContextMenuStrip = myContextMenu
            End If
        End If
    End Sub

    ''' <summary>
    ''' Formats 0 to 5 choose which of the label, ID and IP columns (indexes 4, 5 and 6) are
    ''' visible: 0 shows label and IP, 1 label, 2 IP, 3 ID, 4 label and ID, 5 all three. In each
    ''' format exactly one visible column uses Fill. The filter only searches visible columns, so
    ''' the format also changes what it matches. Any other value changes nothing.
    ''' </summary>
    Public Sub ShowColumnsByPlayerObjFormat(Format As Integer)
        Dim nameColumn = PlayerDataGridView1.Columns(4)
        Dim IDColumn = PlayerDataGridView1.Columns(5)
        Dim IPColumn = PlayerDataGridView1.Columns(6)
        Select Case Format
            Case 0
                nameColumn.Visible = True
                nameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                nameColumn.Width = DEFAULT_LABEL_COLUMN_WIDTH

                IDColumn.Visible = False
                IDColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

                IPColumn.Visible = True
                IPColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Case 1
                nameColumn.Visible = True
                nameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                IDColumn.Visible = False
                IDColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

                IPColumn.Visible = False
                IPColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                IPColumn.Width = DEFAULT_ID_COLUMN_WIDTH

            Case 2
                nameColumn.Visible = False
                nameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

                IDColumn.Visible = False
                IDColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

                IPColumn.Visible = True
                IPColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            Case 3
                nameColumn.Visible = False
                nameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None

                IDColumn.Visible = True
                IDColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                IPColumn.Visible = False
                IPColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                IPColumn.Width = DEFAULT_ID_COLUMN_WIDTH

            Case 4
                nameColumn.Visible = True
                nameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                nameColumn.Width = DEFAULT_LABEL_COLUMN_WIDTH

                IDColumn.Visible = True
                IDColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

                IPColumn.Visible = False
                IPColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                IPColumn.Width = DEFAULT_ID_COLUMN_WIDTH

            Case 5
                nameColumn.Visible = True
                nameColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                nameColumn.Width = DEFAULT_LABEL_COLUMN_WIDTH

                IDColumn.Visible = True
                IDColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                IDColumn.Width = DEFAULT_ID_COLUMN_WIDTH

                IPColumn.Visible = True
                IPColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        End Select


    End Sub

    ''' <summary>
    ''' Always sets GroupNameIsFirstKey and passes the All Players name to the comparer, whatever
    ''' column was clicked. LINQ OrderBy is stable, so rows the comparer rates equal keep their
    ''' previous order.
    ''' </summary>
    Public Sub DoSort(ByVal colIndex As Integer, Optional newSortOrder As SortOrder = SortOrder.Ascending)
        Dim compare As New PlayerDGVComparer

        compare.SortOrder = newSortOrder

        Dim clickedColumn = PlayerDataGridView1.Columns(colIndex)

        'workaround because I don't set the data property name correctly
        If colIndex = 3 Then
            ' Column 3 is the unbound image column and has no DataPropertyName, so its sort uses
            ' the property of column 2, the hidden status index.
            compare.SortPropertyName = PlayerDataGridView1.Columns(2).DataPropertyName
        Else
            compare.SortPropertyName = clickedColumn.DataPropertyName
        End If

        compare.GroupNameIsFirstKey = True
        compare.AllPlayersGroupName = ALL_PLAYERS_GROUP_NAME
        ' The sorted result is copied back into the same list object instead of replacing it, so
        ' BindingContext(myList) still finds the same CurrencyManager.
        Dim slist As List(Of PlayerDGVObj) = myList.OrderBy(Function(x) x, compare).ToList()
        myList.Clear()

        myList.AddRange(slist)

        ' Detached so that Rebind and ClearSelection do not run the selection handler. That
        ' handler would reset every Selected flag to False before the loop below reads them.
        RemoveHandler PlayerDataGridView1.SelectionChanged, AddressOf PlayerDataGridView1_SelectionChanged
        Rebind()

        ' Removes the selection from any rows that might have been selected prior to the
        ' list sort.
        PlayerDataGridView1.ClearSelection()

        ' Iterate through the rows to see if the previously selected
        ' row is now in another position.

        For row As Integer = 0 To PlayerDataGridView1.Rows.Count - 1
            ' Check to see if the current row was previously selected and, if it was,
            ' reselect it.
            If myList(row).Selected Then
                ' Valid because Rebind has just bound myList, so grid row i shows myList(i).
                PlayerDataGridView1.Rows(row).Selected = True
            End If
        Next row


        ' The glyph is cleared on every column and set only on the clicked one.
        ' ColumnHeaderMouseClick reads this glyph to decide the next sort direction.
        For Each col As DataGridViewColumn In PlayerDataGridView1.Columns
            col.HeaderCell.SortGlyphDirection = SortOrder.None
        Next col

        clickedColumn.HeaderCell.SortGlyphDirection = newSortOrder

        AddHandler PlayerDataGridView1.SelectionChanged, AddressOf PlayerDataGridView1_SelectionChanged

    End Sub

    ''' <summary>
    ''' Toggles the sort direction. For example, the first click on Label sorts ascending, the
    ''' second descending, and the third ascending again. Collapser and checkbox headers are
    ''' NotSortable, so they do nothing here; MouseClick treats those clicks as expand all and
    ''' collapse all.
    ''' </summary>
    Private Sub PlayerDataGridView1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PlayerDataGridView1.ColumnHeaderMouseClick
        Dim dgv As DataGridView = CType(sender, DataGridView)

        If PlayerDataGridView1.Columns(e.ColumnIndex).SortMode <> DataGridViewColumnSortMode.NotSortable Then

            Select Case dgv.Columns(e.ColumnIndex).HeaderCell.SortGlyphDirection
                Case SortOrder.Ascending
                    'already sorted on this column -- reverse it
                    DoSort(e.ColumnIndex, SortOrder.Descending)
                Case SortOrder.None, SortOrder.Descending
                    DoSort(e.ColumnIndex)

            End Select
        End If
    End Sub

    ''' <summary>
    ''' A right click on an unselected cell replaces the selection with that row. A right click on a
    ''' row that is already selected keeps a multi-row selection, so the menu acts on all of it.
    ''' </summary>
    Private Sub PlayerDataGridView1_MouseDown(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.MouseEventArgs) _
    Handles PlayerDataGridView1.MouseDown

        If e.Button = MouseButtons.Right Then
            Dim hti As DataGridView.HitTestInfo = Me.PlayerDataGridView1.HitTest(e.X, e.Y)

            If hti.Type = DataGridViewHitTestType.Cell Then
                If Not Me.PlayerDataGridView1.Rows(hti.RowIndex).Selected Then
                    Me.PlayerDataGridView1.ClearSelection()
                    Me.PlayerDataGridView1.Rows(hti.RowIndex).Selected = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws each group header row as one band that covers every cell except the collapser, with
    ''' the group name near the left edge. A Font is created and disposed on each paint.
    ''' </summary>
    Private Sub PlayerDataGridView1_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles PlayerDataGridView1.Paint
        Dim dgv As DataGridView = CType(sender, DataGridView)

        Dim font As New Font("Arial", 10, FontStyle.Bold, GraphicsUnit.Point)

        For i As Integer = 0 To dgv.Rows.Count - 1
            If IsGroupRow(i) Then

                Dim rect As Rectangle = dgv.GetRowDisplayRectangle(i, False)
                ' Rows that are scrolled off screen or hidden return an empty rectangle and are
                ' skipped.
                If Not rect.IsEmpty Then
                    Dim GroupCellRect = dgv.GetCellDisplayRectangle(ColumnIndex.COLLAPSER, i, True)
                    Dim GroupCellWidth = GroupCellRect.Width
                    ' For example, a row at X=0 and width 400 with a 28-pixel collapser gives a
                    ' band at X=28 and width 371, leaving one pixel uncovered at the right and at
                    ' the bottom.
                    rect.Width -= (GroupCellWidth + 1)
                    rect.X += GroupCellWidth
                    rect.Height -= 1


                    'from column 0 to n-1 Checkbox
                    Dim txt As String = CType(dgv.Rows(i).Cells("GroupName").Value, String)
                    Dim fg As SizeF = e.Graphics.MeasureString(txt, font)
                    Dim xLocation As Integer = CInt(rect.Width / 2 - (fg.Width / 2))
                    Dim yLocation As Integer = CInt(rect.Top + (rect.Height / 2 - fg.Height / 2))

                    e.Graphics.FillRectangle(GROUP_BACK_BRUSH, rect)
                    e.Graphics.DrawString(txt, font, GROUP_FORE_BRUSH, 2 + rect.X, yLocation)

                End If

            End If
        Next
        font.Dispose()

    End Sub

    ''' <summary>
    ''' Reads the hidden IsGroup cell. Throws if RowIndex is outside the grid's rows.
    ''' </summary>
    Private Function IsGroupRow(ByVal RowIndex As Integer, Optional ColIndex As Integer = ColumnIndex.COLLAPSER) As Boolean
        If PlayerDataGridView1.Rows(RowIndex).Cells("IsGroup").Value = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' DataSource is set to Nothing first because assigning the same list reference again is
    ''' ignored by the grid, so the new order and contents would not show. The list's currency
    ''' manager is refreshed in between, so that a current position past a shrunken list is
    ''' dropped before the grid reads it. Every call also raises DataBindingComplete, which
    ''' reapplies row visibility.
    ''' </summary>
    Private Sub Rebind()
        PlayerDataGridView1.DataSource = Nothing
        CType(PlayerDataGridView1.BindingContext(myList), CurrencyManager).Refresh()
        PlayerDataGridView1.DataSource = myList
    End Sub

    ''' <summary>
    ''' Takes over painting of the collapser cell in data rows; the column header row (RowIndex -1)
    ''' is painted normally. Header rows show "-" when Collapser is True and "+" when it is False,
    ''' and player rows get a plain gray fill. Handled keeps the default checkbox from being drawn.
    ''' </summary>
    Private Sub PlayerDataGridView1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles PlayerDataGridView1.CellPainting

        If ((e.ColumnIndex = ColumnIndex.COLLAPSER AndAlso e.RowIndex >= 0)) Then

            If IsGroupRow(e.RowIndex) Then

                Dim ExpansionText As String = "+"

                Dim expand As Boolean = CType(CType(sender, DataGridView).Rows(e.RowIndex).Cells(ColumnIndex.COLLAPSER).Value, Boolean)
                If expand Then
                    ExpansionText = "-"
                Else
                    ExpansionText = "+"
                End If

                Dim font As New Font("Arial", 14, FontStyle.Regular, GraphicsUnit.Point)

                'from column 0 to n-1 Checkbox

                Dim fg As SizeF = e.Graphics.MeasureString("+", font)
                Dim xLocation As Integer = CInt(e.CellBounds.Width / 2 - (fg.Width / 2))
                Dim yLocation As Integer = CInt(e.CellBounds.Top + (e.CellBounds.Height / 2 - fg.Height / 2))

                e.Graphics.FillRectangle(GROUP_BACK_BRUSH, e.CellBounds)
                e.Graphics.DrawString(ExpansionText, font, GROUP_FORE_BRUSH, 2 + e.CellBounds.X, CType(yLocation, Single))
                font.Dispose()
            Else
                e.Graphics.FillRectangle(Brushes.Gray, e.CellBounds)

            End If
            e.Handled = True


        End If
    End Sub

    ''' <summary>
    ''' A left click anywhere in a group header row toggles that group: Collapser True means
    ''' expanded, so the group collapses, and otherwise it expands. Clicking the first header cell
    ''' expands all groups and the second collapses all, as their tooltips say.
    ''' </summary>
    Private Sub PlayerDataGridView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PlayerDataGridView1.MouseClick
        Dim hti As DataGridView.HitTestInfo = PlayerDataGridView1.HitTest(e.X, e.Y)

        If hti.Type = DataGridViewHitTestType.Cell Then

            If (IsGroupRow(hti.RowIndex) AndAlso e.Button = Windows.Forms.MouseButtons.Left) Then

                Dim dgv As DataGridView = CType(sender, DataGridView)
                Dim expanded As Boolean = True

                Dim r As DataGridViewRow = dgv.Rows(hti.RowIndex)

                ' Toggling goes by this name, so the header row and all rows that share the name
                ' change together.
                Dim group As String = CType(r.Cells(ColumnIndex.GROUP_NAME).Value, String)

                If CType(r.Cells(ColumnIndex.COLLAPSER).Value, Boolean) Then
                    expanded = False
                End If
                If expanded Then
                    ExpandGroup(group)
                Else
                    CollapseGroup(group)
                End If

            End If

        ElseIf hti.Type = DataGridViewHitTestType.ColumnHeader Then
            If hti.ColumnIndex = ColumnIndex.COLLAPSER Then
                ExpandAll()
            End If
            If hti.ColumnIndex = ColumnIndex.SELECTED Then
                CollapseAll()
            End If
        End If
        Return

    End Sub

    ''' <summary>
    ''' Each rebind recreates every row as visible, so collapse and filter visibility is reapplied
    ''' here after every bind. A bound DataGridView throws InvalidOperationException when the row at
    ''' the current position is made invisible, so the CurrencyManager is suspended, and as Mono's
    ''' grid ignores that, a current player row that is to be hidden first hands the position to
    ''' its group header. Group header rows are never hidden. In filter mode only SearchMatch counts
    ''' and collapse state is ignored; otherwise only Collapser counts.
    ''' </summary>
    Private Sub PlayerDataGridView1_DataBindingComplete(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles PlayerDataGridView1.DataBindingComplete

        Dim dgv As DataGridView = sender
        Dim myBindingManager As CurrencyManager = dgv.BindingContext.Item(myList)

        Dim pos As Integer = myBindingManager.Position
        ' The current row is a player row that will be hidden, so the position moves up to the
        ' nearest header row. This depends on a header row sitting above each player row in list
        ' order. For example, position 5 with player rows at 4 and 3 and a header at 2 moves to 2.
        If pos >= 0 AndAlso Not IsGroupRow(pos) AndAlso dgv.Rows(pos).Cells(If(bFilterActive, ColumnIndex.SEARCH_MATCH, ColumnIndex.COLLAPSER)).Value = False Then
            Do
                pos -= 1
            Loop Until IsGroupRow(pos)
            myBindingManager.Position = pos
        End If
        myBindingManager.SuspendBinding()

        For Each r As DataGridViewRow In dgv.Rows
            'only show group rows and their children

            If bFilterActive Then
                ' Header rows are left alone, so they keep the visible state they had when the
                ' bind created them.
                If r.Cells(ColumnIndex.IS_GROUP).Value = False Then
                    If r.Cells(ColumnIndex.SEARCH_MATCH).Value = True Then
                        r.Visible = True
                    Else
                        r.Visible = False
                    End If
                End If
            Else
                If r.Cells(ColumnIndex.IS_GROUP).Value = False Then
                    If r.Cells(ColumnIndex.COLLAPSER).Value = True Then
                        r.Visible = True
                    Else
                        r.Visible = False
                    End If
                End If
            End If
        Next
        myBindingManager.ResumeBinding()
    End Sub

    ''' <summary>
    ''' The menu offers Edit only for single-row selections, so the first player is the only one.
    ''' </summary>
    Private Sub EditPlayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditPlayerToolStripMenuItem.Click
        'only one row can be selected 

        Dim pList = GetSelectedPlayers()
        If pList.Count <> 0 Then
            'raise edit event
            RaiseEvent EditPlayer(Me, pList(0))
        End If
    End Sub

    ''' <summary>
    ''' With SinglePlayerDelete on, nothing is raised for zero or several players. Two selected rows
    ''' of the same player under different groups still count as one, because GetSelectedPlayers
    ''' removes duplicates.
    ''' </summary>
    Private Sub DoDeletePlayers()
        'only one row can be selected 

        Dim pList = GetSelectedPlayers()
        If SinglePlayerDelete Then
            If pList.Count = 1 Then
                'raise delete event
                RaiseEvent DeletePlayerRequested(Me, pList)
            End If
        Else
            'multiple selections okay
            If pList.Count <> 0 Then
                'raise delete event
                RaiseEvent DeletePlayerRequested(Me, pList)
            End If
        End If
    End Sub

    Private Sub DeletePlayersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeletePlayersToolStripMenuItem.Click

        DoDeletePlayers()

    End Sub

    ''' <summary>
    ''' Names come from header rows in current list order, with All Players left out.
    ''' </summary>
    Public Function GetGroupNameList() As List(Of String)
        Dim gList As New List(Of String)
        For Each obj In myList
            If obj.IsGroup Then
                If String.Compare(obj.GroupName, ALL_PLAYERS_GROUP_NAME) <> 0 Then
                    gList.Add(obj.GroupName)
                End If
            End If
        Next

        Return gList
    End Function

    ''' <summary>
    ''' Returns the IDs of member rows, never headers. Passing the All Players name returns every
    ''' plain player's ID.
    ''' </summary>
    Public Function GetPlayersInGroup(GroupName As Object) As List(Of String)
        Dim plist As New List(Of String)

        For Each obj In myList
            If Not obj.IsGroup Then
                If String.Compare(obj.GroupName, CStr(GroupName)) = 0 Then
                    plist.Add(obj.ID)
                End If
            End If
        Next

        Return plist
    End Function

    ''' <summary>
    ''' Adds rows for players not already in the group, each copying the status index from the
    ''' player's All Players row, or NoComm if there is none. The group header must already be in
    ''' myList. Membership is checked against a snapshot taken before the loop, so the same MAC
    ''' appearing twice in plist gets two rows.
    ''' </summary>
    Public Sub AddPlayersToGroup(groupName As String, plist As List(Of PlayerObj))
        Dim existingList = GetPlayersInGroup(groupName)
        Dim bChanged As Boolean = False
        For Each pobj In plist

            Dim plyrLabel = "<no label>"

            If pobj.PlayerName <> String.Empty Then
                plyrLabel = pobj.PlayerName
            End If

            Dim imgIndex As Integer = StatusImgIndex.NoComm
            'add player to the table do this
            If myList.Count <> 0 Then
                Dim pobjs As New List(Of PlayerDGVObj)
                For Each existingObj In myList
                    If existingObj.ID = pobj.MACAddress AndAlso existingObj.GroupName = ALL_PLAYERS_GROUP_NAME Then
                        imgIndex = existingObj.StatusImageIndex
                        Exit For
                    End If
                Next
            End If

            ' Players already in the group are skipped; if every player is skipped, there is no
            ' sort and no rebind.
            If Not existingList.Contains(pobj.MACAddress) Then

                Dim playerDgvObj As PlayerDGVObj = PlayerDGVObj.CreateGroupedPlayer(groupName, imgIndex, plyrLabel, pobj.MACAddress, pobj.IPAddress)
                myList.Add(playerDgvObj)

                bChanged = True
            End If
        Next

        If bChanged Then
            'sort by group name then label
            DoSort(ColumnIndex.PLAYER_LABEL)

            'Expand the group so it displayed correctly
            ExpandGroup(groupName)
        End If
    End Sub


    ''' <summary>
    ''' Raised even when GetSelectedPlayers returns an empty list.
    ''' </summary>
    Private Sub AddToGroupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddToGroupToolStripMenuItem.Click

        Dim pList = GetSelectedPlayers()
        'raise AddPlayerToGroupRequested event
        RaiseEvent AddPlayerToGroupRequested(Me, pList)

    End Sub

    ''' <summary>
    ''' Reached only for single or multi grouped-player selections, where every selected row has the
    ''' same group name, so the first row's name applies to all of them.
    ''' </summary>
    Private Sub DoRemoveSelectedPlayersFromGroup()
        Dim pList = GetSelectedPlayers()
        If pList.Count <> 0 Then

            'get groupname
            Dim gname As String = CType(PlayerDataGridView1.SelectedRows(0).Cells(ColumnIndex.GROUP_NAME).Value, String)

            'Raise RemovePlayerFromGroupRequest event
            RaiseEvent RemovePlayerFromGroupRequest(Me, gname, pList)

        End If
    End Sub

    ''' <summary>
    ''' Removes each listed player from every custom group, while its All Players row stays;
    ''' DeletePlayers removes that row. Unlike RemovePlayersFromGroup, every matching row is taken,
    ''' not just the first.
    ''' </summary>
    Public Sub RemovePlayersFromAllGroups(players As List(Of String))

        Dim objsToRemove As New List(Of PlayerDGVObj)
        For Each p In players
            For Each obj In myList
                If String.Compare(obj.GroupName, ALL_PLAYERS_GROUP_NAME) <> 0 Then
                    If String.Compare(obj.ID, p) = 0 Then
                        objsToRemove.Add(obj)
                    End If
                End If
            Next
        Next

        For Each obj In objsToRemove
            myList.Remove(obj)
        Next

        If objsToRemove.Count <> 0 Then
            Rebind()
        End If
    End Sub


    ''' <summary>
    ''' Removes at most one row per ID, the first in this group.
    ''' </summary>
    Public Sub RemovePlayersFromGroup(ByVal GroupName As String, ByVal players As List(Of String))
        Dim objsToRemove As New List(Of PlayerDGVObj)
        For Each p In players
            For Each obj In myList
                If obj.GroupName = GroupName AndAlso String.Compare(obj.ID, p) = 0 Then
                    objsToRemove.Add(obj)
                    Exit For
                End If
            Next
        Next

        For Each obj In objsToRemove
            myList.Remove(obj)
        Next

        If objsToRemove.Count <> 0 Then
            Rebind()
        End If
    End Sub


    Private Sub RemoveFromGroupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveFromGroupToolStripMenuItem.Click
        DoRemoveSelectedPlayersFromGroup()
    End Sub

    ''' <summary>
    ''' Acts on the first selected row and does nothing unless it is a header row.
    ''' </summary>
    Private Sub DeleteGroupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteGroupToolStripMenuItem.Click
        Dim pos = PlayerDataGridView1.SelectedRows(0).Index

        If IsGroupRow(pos) Then
            Dim gname = CStr(PlayerDataGridView1.SelectedRows(0).Cells(ColumnIndex.GROUP_NAME).Value)
            'raise DeleteGroupRequest Event
            RaiseEvent DeleteGroupRequest(Me, gname)
        End If
    End Sub

    ''' <summary>
    ''' Removes the header and every member row with this name. Passing the All Players name would
    ''' remove every plain player row along with its header.
    ''' </summary>
    Public Sub RemoveGroup(ByVal groupName As String)
        Dim objsToRemove As New List(Of PlayerDGVObj)
        For Each obj In myList
            If String.Compare(obj.GroupName, groupName) = 0 Then
                objsToRemove.Add(obj)
            End If
        Next

        For Each obj In objsToRemove
            myList.Remove(obj)
        Next

        If objsToRemove.Count <> 0 Then
            Rebind()
        End If

    End Sub

    Private Sub EditGroupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditGroupToolStripMenuItem.Click


        Dim pos = PlayerDataGridView1.SelectedRows(0).Index

        If IsGroupRow(pos) Then
            Dim gname = CStr(PlayerDataGridView1.SelectedRows(0).Cells(ColumnIndex.GROUP_NAME).Value)
            'raise EditGroupRequest event
            RaiseEvent EditGroupRequest(Me, gname)
        End If
    End Sub

    ''' <summary>
    ''' Sets Collapser on the header and all member rows. The rebind that follows makes
    ''' DataBindingComplete hide the members, and the header's own flag switches its glyph to "+".
    ''' </summary>
    Public Sub CollapseGroup(ByVal GroupName As String)
        For Each p In myList
            If String.Compare(GroupName, p.GroupName) = 0 Then
                p.Collapser = False
            End If
        Next
        Rebind()
    End Sub

    Public Sub ExpandGroup(ByVal GroupName As String)
        For Each p In myList
            If String.Compare(GroupName, p.GroupName) = 0 Then
                p.Collapser = True
            End If
        Next
        Rebind()
    End Sub

    ''' <summary>
    ''' Collapses every group, All Players included. Header rows stay visible.
    ''' </summary>
    Public Sub CollapseAll()
        For Each p In myList
            p.Collapser = False
        Next
        Rebind()
    End Sub

    ''' <summary>
    ''' Sets Collapser on every row, so all player rows become visible unless a filter is active.
    ''' </summary>
    Public Sub ExpandAll()
        For Each p In myList
            p.Collapser = True
        Next
        Rebind()
    End Sub

   
    ''' <summary>
    ''' The Delete key sends a delete request for plain players and a remove-from-group request for
    ''' grouped players. Header rows and mixed selections are ignored.
    ''' </summary>
    Private Sub PlayerDataGridView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PlayerDataGridView1.KeyUp
        If e.KeyCode = Keys.Delete Then
            'delete selected
            Dim s = GetPlayerSelectionType()

            Select Case s
                Case PlayerSelectionType.NONE
                    'no action code for delete key
                    Exit Sub

                Case PlayerSelectionType.SINGLE_PLAYER_SELECTED, PlayerSelectionType.MULTI_PLAYERS_SELECTED
                    DoDeletePlayers()

                Case PlayerSelectionType.SINGLE_GROUPED_PLAYER_SELECTED, PlayerSelectionType.MULTI_GROUPED_PLAYERS_SELECTED
                    DoRemoveSelectedPlayersFromGroup()

                Case Else
                    'no action code for delete key
                    Exit Sub
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A single row is classified by its type and group. Several rows are classified only by how
    ''' many distinct group names they carry, so selecting a custom header together with its members
    ''' gives MULTI_GROUPED_PLAYERS_SELECTED. Rows from All Players and "Group A" together give
    ''' MULTI_MIXED_PLAYERS_SELECTED.
    ''' </summary>
    Public Function GetPlayerSelectionType() As PlayerSelectionType

        Dim DGV = PlayerDataGridView1
        If DGV.SelectedRows.Count = 0 Then
            Return PlayerSelectionType.NONE
        End If


        If DGV.SelectedRows.Count = 1 Then
            Dim ndx = DGV.SelectedRows(0).Index

            Dim group As String = CType(DGV.SelectedRows(0).Cells(ColumnIndex.GROUP_NAME).Value, String)

            If IsGroupRow(ndx) Then
                If String.Compare(group, ALL_PLAYERS_GROUP_NAME) = 0 Then
                    ' The All Players header has no group actions, so it counts as NONE and no
                    ' context menu is shown.
                    Return PlayerSelectionType.NONE 'invalid selection
                Else
                    Return PlayerSelectionType.SINGLE_GROUP_ROW_SELECTED
                End If

            Else
                If String.Compare(group, ALL_PLAYERS_GROUP_NAME) = 0 Then
                    Return PlayerSelectionType.SINGLE_PLAYER_SELECTED
                Else
                    Return PlayerSelectionType.SINGLE_GROUPED_PLAYER_SELECTED
                End If
            End If

        Else
            Dim groups As New List(Of String)

            For Each row As DataGridViewRow In Me.PlayerDataGridView1.SelectedRows
                Dim group As String = CType(row.Cells(ColumnIndex.GROUP_NAME).Value, String)
                If Not groups.Contains(group) Then
                    groups.Add(group)
                End If

            Next


            If groups.Count = 1 Then
                'either only regular players selected, or only grouped players slected
                If String.Compare(groups(0), ALL_PLAYERS_GROUP_NAME) = 0 Then
                    'only regular players selected
                    Return PlayerSelectionType.MULTI_PLAYERS_SELECTED
                Else
                    'only grouped players slected
                    Return PlayerSelectionType.MULTI_GROUPED_PLAYERS_SELECTED
                End If
            Else
                Return PlayerSelectionType.MULTI_MIXED_PLAYERS_SELECTED
            End If

        End If

    End Function

    ''' <summary>
    ''' Adds the header row. When players are given, AddPlayersToGroup does the sort and expansion.
    ''' A name that already exists gets another header row.
    ''' </summary>
    Public Sub AddGroup(ByVal groupName As String, Optional groupList As List(Of PlayerObj) = Nothing)

        myList.Add(PlayerDGVObj.CreateGroup(groupName, ""))

        If Not IsNothing(groupList) AndAlso groupList.Count <> 0 Then
            AddPlayersToGroup(groupName, groupList)
        Else
            'sort by group name then label
            DoSort(ColumnIndex.GROUP_NAME)

            'Expand the new group so it displayed correctly
            ExpandGroup(groupName)
        End If

    End Sub


    ''' <summary>
    ''' Changes GroupName on the header and all member rows, then sorts so the renamed group moves
    ''' to its new place.
    ''' </summary>
    Public Sub RenameGroup(ByVal originalGroupName As String, ByVal newGroupName As String)
        'rename groupName 
        For Each p In myList
            If String.Compare(p.GroupName, originalGroupName) = 0 Then
                p.GroupName = newGroupName
            End If
        Next

        'sort by group name then label
        DoSort(ColumnIndex.GROUP_NAME)

        'Expand the new groups group so it displayed correctly
        ExpandGroup(newGroupName)
    End Sub
    ''' <summary>
    ''' Header visual styles are switched off while the pointer is over the collapser or checkbox
    ''' header, so the yellow BackColor can show. CellMouseLeave restores both.
    ''' </summary>
    Private Sub PlayerDataGridView1_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles PlayerDataGridView1.CellMouseEnter
        If e.RowIndex < 0 Then
            If e.ColumnIndex = ColumnIndex.COLLAPSER OrElse e.ColumnIndex = ColumnIndex.SELECTED Then
                PlayerDataGridView1.EnableHeadersVisualStyles = False
                PlayerDataGridView1.Columns(e.ColumnIndex).HeaderCell.Style.BackColor = Color.LightYellow
            End If
        End If
    End Sub

    Private Sub PlayerDataGridView1_CellMouseLeave(sender As Object, e As DataGridViewCellEventArgs) Handles PlayerDataGridView1.CellMouseLeave
        If e.RowIndex < 0 Then
            If e.ColumnIndex = ColumnIndex.COLLAPSER OrElse e.ColumnIndex = ColumnIndex.SELECTED Then
                PlayerDataGridView1.Columns(e.ColumnIndex).HeaderCell.Style.BackColor = PlayerDataGridView1.ColumnHeadersDefaultCellStyle.BackColor
                PlayerDataGridView1.EnableHeadersVisualStyles = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets LocalApplyFilter marshal itself onto the UI thread through Invoke.
    ''' </summary>
    Private Delegate Sub LocalApplyFilterDelegate(ByVal matchString As String)

    ''' <summary>
    ''' Marks a row as matching when the text appears, ignoring case, in a visible label, ID or IP
    ''' column, checked in that order with the first hit ending the checks. For example, "10.0" with
    ''' label and IP visible matches any row whose IP contains it. An empty string turns the filter
    ''' off; the old SearchMatch values stay but are ignored.
    ''' </summary>
    Private Sub LocalApplyFilter(ByVal matchString As String)
        'this is being called from the timer thread so we have to invoke it
        If Me.InvokeRequired Then
            'this provides a reference to LocalApply filter that will run this on the UI thread
            Me.Invoke(New LocalApplyFilterDelegate(AddressOf LocalApplyFilter), New Object() {matchString})
            Return
        End If

        If matchString <> String.Empty Then
            bFilterActive = True
            Dim bLabelVis = False
            Dim bIDVis = False
            Dim bIPVis = False

            ' Indexes 4, 5 and 6 are the label, ID and IP columns.
            If PlayerDataGridView1.Columns(4).Visible Then bLabelVis = True
            If PlayerDataGridView1.Columns(5).Visible Then bIDVis = True
            If PlayerDataGridView1.Columns(6).Visible Then bIPVis = True

            For Each obj In myList
                obj.SearchMatch = False


                If bLabelVis Then
                    If obj.Label.IndexOf(matchString, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        obj.SearchMatch = True
                        Continue For
                    End If
                End If

                If bIDVis Then
                    If obj.ID.IndexOf(matchString, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        obj.SearchMatch = True
                        Continue For
                    End If
                End If

                If bIPVis Then
                    If obj.IP.IndexOf(matchString, StringComparison.OrdinalIgnoreCase) >= 0 Then
                        obj.SearchMatch = True
                        Continue For
                    End If
                End If
            Next
        Else
            bFilterActive = False
        End If

        Rebind()

    End Sub

    ''' <summary>
    ''' Written by ApplyFilter on the caller's thread and read by TimerProc on a pool thread, so the
    ''' last value written before the timer fires is the one applied.
    ''' </summary>
    Private myMatchString As String = ""

    ''' <summary>
    ''' Filters after a pause in input. For example, typing "abc" quickly starts a 500 ms timer on
    ''' "a", and each later keystroke pushes it to 300 ms from that moment. The filter then runs
    ''' once, with "abc".
    ''' </summary>
    Public Sub ApplyFilter(ByVal matchString As String)
        myMatchString = matchString
        ResetTimer()
    End Sub

    Private myTimer As Threading.Timer
    Private ReadOnly myTimerLock As New Object

    ''' <summary>
    ''' The timer is one-shot (period 0). The lock stops creation here from racing with disposal in
    ''' TimerProc.
    ''' </summary>
    Private Sub ResetTimer()
        SyncLock myTimerLock
        If IsNothing(myTimer) Then
            Dim t As New Threading.TimerCallback(AddressOf TimerProc)
            myTimer = New Threading.Timer(t, myTimer, 500, 0)

        Else
            myTimer.Change(300, 0)

        End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread. The timer is cleared under the lock so the next ApplyFilter
    ''' creates a new one. LocalApplyFilter then blocks this thread in Invoke until the UI thread
    ''' finishes filtering.
    ''' </summary>
    Private Sub TimerProc(ByVal [state] As Object)
        SyncLock myTimerLock
            If Not IsNothing(myTimer) Then myTimer.Dispose()
            myTimer = Nothing
        End SyncLock

        'apply the filter here
        LocalApplyFilter(myMatchString)
    End Sub

    ''' <summary>
    ''' All busy rows flip together to one image, chosen from the first busy row found. If that row
    ''' holds Busy1 (20), every busy row becomes Busy2 (21); on the next call they all become Busy1.
    ''' Rows in different phases are brought into step on the first call.
    ''' </summary>
    Public Sub RotateBusyImages()
        Dim rotateImg As Integer = -1
        Dim bUpdateImage As Boolean = False
        For Each p In myList
            If p.StatusImageIndex = StatusImgIndex.Busy1 OrElse p.StatusImageIndex = StatusImgIndex.Busy2 Then
                If rotateImg <> -1 Then
                    p.StatusImageIndex = rotateImg
                Else
                    rotateImg = CInt(IIf((p.StatusImageIndex = StatusImgIndex.Busy2), StatusImgIndex.Busy1, StatusImgIndex.Busy2))
                    p.StatusImageIndex = rotateImg
                End If
                bUpdateImage = True
            End If
        Next

        If bUpdateImage Then
            PlayerDataGridView1.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Applies to every row, headers included. A repaint follows whenever the list is not empty.
    ''' </summary>
    Public Sub SetAllNodeImages(imgIndex As Integer)
        Dim bUpdated As Boolean = False
        For Each p In myList
            p.StatusImageIndex = imgIndex
            bUpdated = True
        Next

        If bUpdated Then
            PlayerDataGridView1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns the player rows of the All Players group, without its header.
    ''' </summary>
    Private Function GetAllPlayersGroup() As List(Of PlayerDGVObj)

        Dim alist As New List(Of PlayerDGVObj)
        For Each obj In myList
            If obj.GroupName = ALL_PLAYERS_GROUP_NAME AndAlso Not obj.IsGroup Then
                alist.Add(obj)
            End If
        Next
        Return alist
    End Function

    ''' <summary>
    ''' Sets status and label on every player row with this ID; header rows are skipped.
    ''' </summary>
    Private Sub UdpateGroupPlayers(ByVal playerID As String, ByVal newLabel As String, ByVal newImgIndex As Integer)
        For Each p In myList
            If p.IsGroup Then Continue For
            If String.Compare(p.ID, playerID) = 0 Then
                p.StatusImageIndex = newImgIndex
                p.Label = newLabel
            End If
        Next
    End Sub

    ''' <summary>
    ''' Unlike Populate, this keeps custom groups. It rebuilds only the All Players rows, carrying
    ''' status over by MAC, and refreshes the grouped rows of each listed player. Grouped rows of
    ''' players not in the list stay as they were. Collapser values on custom groups survive, and
    ''' All Players is expanded again at the end.
    ''' </summary>
    Public Sub UpdatePlayers(playerList As List(Of PlayerObj))

        'get copy of all players status image index
        Dim oldList As List(Of PlayerDGVObj) = myList.ToList()


        'remove the "all players" group from the list
        For x As Integer = myList.Count - 1 To 0 Step -1
            ' Walks backwards so RemoveAt does not shift indexes not yet visited. The All Players
            ' header is removed too and added again after the loop.
            If String.Compare(myList(x).GroupName, ALL_PLAYERS_GROUP_NAME) = 0 Then
                myList.RemoveAt(x)
            End If
        Next
        'add individual player records
        For Each player In playerList
            Dim plyrLabel = "<no label>"
            If player.PlayerName <> String.Empty Then plyrLabel = player.PlayerName
            Dim imgIndex As Integer = StatusImgIndex.NoComm

            If oldList.Count <> 0 Then
                Dim pobjs As New List(Of PlayerDGVObj)
                For Each pobj In oldList
                    If pobj.ID = player.MACAddress AndAlso pobj.GroupName = ALL_PLAYERS_GROUP_NAME Then
                        imgIndex = pobj.StatusImageIndex
                        pobjs.Add(pobj)
                    End If
                Next

                For Each pobj In pobjs
                    oldList.Remove(pobj)
                Next
            End If

            ' Receives the raw PlayerName, so a player with an empty name gets an empty label in
            ' its grouped rows, while its All Players row shows "<no label>".
            UdpateGroupPlayers(player.MACAddress, player.PlayerName, imgIndex)

            Dim playerDgvObj As PlayerDGVObj = PlayerDGVObj.CreateGroupedPlayer(ALL_PLAYERS_GROUP_NAME, imgIndex, plyrLabel, player.MACAddress, player.IPAddress)
            myList.Add(playerDgvObj)
        Next

        'create "all players" group
        myList.Add(PlayerDGVObj.CreateGroup(ALL_PLAYERS_GROUP_NAME, ""))

        'sort by group name then label
        DoSort(ColumnIndex.GROUP_NAME)

        'Expand the "All Players" group so it displayed correctly
        ExpandGroup(ALL_PLAYERS_GROUP_NAME)



    End Sub

    ''' <summary>
    ''' In data rows, the hint appears only on custom group header rows. The All Players header has
    ''' no menu, because GetPlayerSelectionType returns NONE for it.
    ''' </summary>
    Private Sub PlayerDataGridView1_CellToolTipTextNeeded(sender As Object, e As DataGridViewCellToolTipTextNeededEventArgs) Handles PlayerDataGridView1.CellToolTipTextNeeded
        If e.RowIndex < 0 Then
            Select Case e.ColumnIndex
                Case ColumnIndex.COLLAPSER
                    e.ToolTipText = "Click to expand all"
                Case ColumnIndex.SELECTED
                    e.ToolTipText = "Click to collapse all"
                Case ColumnIndex.PLAYER_STATUS_IMAGE, ColumnIndex.PLAYER_LABEL, ColumnIndex.PLAYER_ID, ColumnIndex.PLAYER_IP
                    e.ToolTipText = "Click to sort"
                Case Else

            End Select
        Else
            If e.ColumnIndex > 0 AndAlso e.ColumnIndex <= 5 Then
                Dim dgv As DataGridView = CType(sender, DataGridView)

                If CBool(dgv.Rows(e.RowIndex).Cells(ColumnIndex.IS_GROUP).Value) AndAlso
                         String.Compare(CStr(dgv.Rows(e.RowIndex).Cells(ColumnIndex.GROUP_NAME).Value), UCPlayerTable.ALL_PLAYERS_GROUP_NAME) <> 0 Then
                    e.ToolTipText = "Right click here to edit or delete group. Right click on selected players to add players or remove players."

                End If
            End If
        End If
    End Sub
End Class
