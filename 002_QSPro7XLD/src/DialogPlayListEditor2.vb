' Modal editor for a single playlist. The left list (ListView1) offers every video, image, channel
' and music row from the data manager's tables, and the right list (ListView2) holds the ordered
' entries of the playlist being built. Load fills cached item lists for each media kind, and the
' radio buttons choose which of them show on the left. Entries reach the right list by the move
' button or by drag and drop, and there they can be reordered, sorted, removed or given a
' duration. Each right-hand entry carries its own MediaFieldTAG copy; on OK,
' ApplyUpdatesToDataTable turns those tags into PlaylistItem objects, serializes them, renders a
' thumbnail strip and writes the playlist row plus any affected player rows to the database. Both
' lists share one ImageList, so image indexes carry over between them unchanged.
Imports System.ComponentModel
Imports TorriLix

Public Class DialogPlayListEditor2
    Implements IDGVEditor


    ''' <summary>
    ''' Default prompt texts. The matching fields below start from them and can be replaced through
    ''' the NothingToDeleteCaption and NothingToEditCaption properties.
    ''' </summary>
    Private Const MSG_NOTHING_TO_DELETE = "Please select item(s) to delete"

    Private Const MSG_NOTHING_TO_EDIT = "Please select item(s) to edit"

    ''' <summary>
    ''' Window titles that Load sets through the caption properties: the edit caption when an
    ''' existing row is opened, the create caption for new or copied playlists.
    ''' </summary>
    Private mEditRowCaption As String = "Edit Playlist"


    Private mEditMultipleRowsCaption As String = "Edit Multiple Items"

    Private mCreateRowCaption As String = "New Playlist"

    ''' <summary>
    ''' Confirmation text shown by DeleteRows and DeletePLRows; only a Yes answer lets the deletion
    ''' go ahead.
    ''' </summary>
    Private mOkayToDeleteCaption As String = "Are you sure you want to delete the selected item(s)?"


    Private mNothingToDeleteCaption As String = MSG_NOTHING_TO_DELETE

    Private mNothingToEditCaption As String = MSG_NOTHING_TO_EDIT


    Private mDataManager As DataManagerQS
    ''' <summary>
    ''' The playlist row being edited or copied, or Nothing for a new playlist. The columns read
    ''' from it are 0 for the name, 1 for the description and 2 for the serialized PlayListObj.
    ''' </summary>
    Private plrow As DataRow
    ''' <summary>
    ''' True when the dialog is opened through the single-argument constructor. It switches Load to
    ''' generating a fresh name and ApplyUpdatesToDataTable to inserting a row.
    ''' </summary>
    Private bNewItem As Boolean
    ''' <summary>
    ''' Set by ShowMakeCopy after construction and before ShowDialog, so Load, which runs when the
    ''' form is shown, already sees it. A copy gets a "Copy n of" name and the source row's entries,
    ''' and is saved as a new row.
    ''' </summary>
    Private bCopyItem As Boolean
    ''' <summary>
    ''' Maps database column names to the text boxes that edit them; filled in _new.
    ''' </summary>
    Private dbnameToControl As Dictionary(Of String, System.Windows.Forms.Control)
    ''' <summary>
    ''' Stock thumbnails loaded once per dialog from the application's Img folder. They are reused
    ''' for every channel and music entry, since those rows have no preview of their own.
    ''' </summary>
    Private mChannelPreview As Bitmap
    Private mMusicPreview As Bitmap


    Private Class DDLuserData
        Public playListInfoDT As ZENVAFENDataTable
        Public playlistDT As ZENVAFENDataTable
    End Class

    ''' <summary>
    ''' Cached left-list items for each media kind, built once in Load. SetContentMediaFilter
    ''' re-adds them to ListView1, so switching the filter keeps their tags and image indexes.
    ''' </summary>
    Private VideoItems As New List(Of ListViewItem)
    Private ImageItems As New List(Of ListViewItem)
    Private ChannelItems As New List(Of ListViewItem)
    Private MusicItems As New List(Of ListViewItem)

    Private Shared Form As DialogPlayListEditor2


    ''' <summary>
    ''' Per-entry data stored in each ListViewItem.Tag. Left-list tags describe a table row.
    ''' Right-list tags are copies, so Duration can differ per playlist entry; for example, the same
    ''' image can appear twice, shown for 10 and for 30 seconds.
    ''' </summary>
    Private Class MediaFieldTAG
        Public MediaGroup As String
        Public MediaFileName As String
        Public MediaFileSize As Long
        Public MediaFullFileName As String
        Public Type As MediaFieldType = MediaFieldType.mftVideo
        Public Duration As Integer = 0
        Public pvi As Bitmap
        ''' <summary>
        ''' Field-by-field copy. Bitmap is a reference type, so the copy's pvi points to the same
        ''' bitmap object rather than a new one.
        ''' </summary>
        Public Function Copy() As MediaFieldTAG
            Dim cp As New MediaFieldTAG
            cp.MediaGroup = Me.MediaGroup
            cp.MediaFileName = Me.MediaFileName
            cp.MediaFileSize = Me.MediaFileSize
            cp.MediaFullFileName = Me.MediaFullFileName
            cp.Type = Me.Type
            cp.Duration = Me.Duration
            cp.pvi = Me.pvi
            Return cp
        End Function
    End Class

    ''' <summary>
    ''' Drag payload passed between the two lists: the list the drag started in and its selected
    ''' items. Drop handlers compare sourceLV with the target list to tell a reorder from a copy.
    ''' </summary>
    Public Class LV_DragDropData
        Public sourceLV As ListView
        Public lviList As ListView.SelectedListViewItemCollection
    End Class

    ''' <summary>
    ''' Entry kinds held in MediaFieldTAG.Type. ApplyUpdatesToDataTable maps each one to the
    ''' matching PlaylistItem type, and USB capture channels are stored as mftChannelStream.
    ''' </summary>
    Public Enum MediaFieldType
        mftVideo
        mftImage
        mftChannelTuner
        mftChannelStream
        mftChannelBrowser
        mftMusic
    End Enum

    ''' <summary>
    ''' Opens the editor for a new playlist: there is no source row, and the name is generated in
    ''' Load.
    ''' </summary>
    Public Sub New(ByVal dm As DataManagerQS)
        Me.InitializeComponent()
        Me._new(True, dm, Nothing)
    End Sub


    ''' <summary>
    ''' Opens the editor on an existing playlist row dr. ShowMakeCopy also uses this constructor and
    ''' then flags the dialog as a copy.
    ''' </summary>
    Public Sub New(ByVal dm As DataManagerQS, ByVal dr As DataRow)
        Me.InitializeComponent()
        Me._new(False, dm, dr)
    End Sub

    ''' <summary>
    ''' Shared setup for both constructors. It runs after InitializeComponent, so the text boxes
    ''' placed in dbnameToControl already exist. The two stock preview images are read from files
    ''' under the startup folder, and the Bitmap constructor throws if either file is missing.
    ''' </summary>
    Public Sub _new(ByVal newItem As Boolean, ByVal dm As DataManagerQS, ByVal dr As DataRow)
        Me.dbnameToControl = New Dictionary(Of String, System.Windows.Forms.Control)
        Me.dbnameToControl.Clear()
        Me.dbnameToControl.Add("playlist_name", Me.tbPlaylistName)
        Me.dbnameToControl.Add("playlist_description", Me.tbDescription)
        Me.plrow = dr
        Me.mDataManager = dm
        Me.bNewItem = newItem
        Me.bCopyItem = False

        Dim channelPrevFile As String = System.Windows.Forms.Application.StartupPath & "/Img/channelPreview.jpg"
        Me.mChannelPreview = New Bitmap(channelPrevFile)

        Dim musicPrevFile As String = System.Windows.Forms.Application.StartupPath & "/Img/musicPreview1.png"
        Me.mMusicPreview = New Bitmap(musicPrevFile)

    End Sub


    ''' <summary>
    ''' The dialog closes with OK only when validation and both database writes succeed. On a False
    ''' return the user stays in the editor with their entries intact.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Me.ApplyUpdatesToDataTable Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Else
            'keep form open

        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    ''' <summary>
    ''' Builds the whole dialog state: picks the name and title, fills both lists, and restores the
    ''' saved entries of an existing or copied playlist. The four dictionaries map a table row's
    ''' name (column 0) to its left-list item, so saved entries can be matched back by file name.
    ''' Dictionary.Add throws if two rows in one table share that name.
    ''' </summary>
    Private Sub DialogPlayListEditor2_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim bEdittingOne As Boolean = False
        Dim vmap As New Dictionary(Of String, Object)
        Dim imap As New Dictionary(Of String, Object)
        Dim cmap As New Dictionary(Of String, Object)
        Dim mumap As New Dictionary(Of String, Object)

        Dim errMsgs As New List(Of String)

        'get the playlist name
        Dim plname As String = ""

        ' New playlist: try "Play List 1", "Play List 2" and so on, stopping at the first name
        ' that Find (a primary-key lookup on the name) does not return a row for. With 1 and 2
        ' taken, the loop ends at n = 3.
        If Me.bNewItem Then
            'come up with a unique name for this playlist
            Dim plnameOK As Boolean = True
            Dim n As Integer = 0
            Do
                n += 1
                plname = String.Format("Play List {0}", n)
                If IsNothing(Me.mDataManager.DataTablePlaylistInfo.Table.Rows.Find(plname)) Then
                    plnameOK = False
                Else
                End If
            Loop While plnameOK
        Else
            ' Copy: same search with "Copy n of <source name>", so copying "Lobby" twice gives
            ' "Copy 1 of Lobby" and then "Copy 2 of Lobby".
            If Me.bCopyItem Then
                Dim boxname = Me.plrow(0)
                Dim copyOK As Boolean = True
                Dim n As Integer = 0
                Do
                    n += 1
                    plname = String.Format("Copy {0} of {1}", n, boxname)
                    If IsNothing(Me.mDataManager.DataTablePlaylistInfo.Table.Rows.Find(plname)) Then
                        copyOK = False
                    End If
                Loop While copyOK
            Else
                bEdittingOne = True
                plname = CType(Me.plrow(0), String)
            End If
        End If

        Me.tbPlaylistName.Text = plname

        If Me.bNewItem Or Me.bCopyItem Then
            Me.Text = CreateRowCaption
        Else
            If bEdittingOne Then
                Me.Text = EditRowCaption
            Else
                Me.Text = EditMultipleRowsCaption
            End If
        End If

        'get the preview manager, used to get the preview images
        Dim PM As PreviewManager = PreviewManager.Instance

        'clear the listview

        Dim LV As ListView = Me.ListView1
        ' Tile view with 300x100 tiles and one 32-bit ImageList of 100x66 thumbnails. ListView2
        ' gets the very same ImageList below, which is what lets right-list items reuse a
        ' left-list item's ImageIndex.
        LV.View = View.Tile
        LV.TileSize = New Size(300, 100)
        Dim l = New ImageList()
        l.ColorDepth = ColorDepth.Depth32Bit
        l.ImageSize = New Size(100, 66)
        LV.LargeImageList = l
        LV.Items.Clear()

        Dim LV2 As ListView = Me.ListView2
        LV2.View = View.Tile
        LV2.TileSize = New Size(300, 100)
        LV2.LargeImageList = l
        LV2.Items.Clear()

        Me.VideoItems.Clear()
        Me.ImageItems.Clear()
        Me.ChannelItems.Clear()
        Me.MusicItems.Clear()

        'add the videos first
        For Each dr As DataRow In mDataManager.DataTableMedia.Table.Rows
            Dim mftag As New MediaFieldTAG()
            mftag.MediaFileName = CType(dr(0), String)
            ' Column layout read here and in the image and music loops: 0 file name, 1 full path,
            ' 5 size, 11 preview id for PreviewManager, 12 duration in seconds. Images take
            ' DefaultImageDuration instead of column 12.
            mftag.MediaFileSize = CType(dr(5), Long)
            mftag.Type = MediaFieldType.mftVideo
            mftag.MediaGroup = "VIDEO"
            mftag.MediaFullFileName = CType(dr(1), String)
            mftag.Duration = CType(dr(12), Integer)
            Dim previmg As Bitmap = PM.GetPreview(CType(dr(11), String))
            mftag.pvi = previmg
            LV.LargeImageList.Images.Add(MakeListViewCompatibleImage(100, 66, previmg, Color.Black))
            ' The image index is the slot just appended to the shared ImageList, so each left-list
            ' item owns one thumbnail. Sub-items 1 and 2 hold the size text and the duration text,
            ' and later code updates the duration by that index.
            Dim lvi As New ListViewItem(mftag.MediaFileName, LV.LargeImageList.Images.Count - 1)
            lvi.Tag = mftag
            lvi.SubItems.Add(UtilFormat.FormatBigNumber(mftag.MediaFileSize)).ForeColor = Color.DarkSlateGray
            lvi.SubItems.Add(Me.FormatDuration(MediaFieldType.mftVideo, mftag.Duration)).ForeColor = Color.DarkSlateGray
            Me.VideoItems.Add(lvi)
            vmap.Add(CType(dr(0), String), lvi)
        Next

        'add the images
        For Each dr As DataRow In mDataManager.DataTableImages.Table.Rows
            Dim mftag As New MediaFieldTAG()
            mftag.MediaFileName = CType(dr(0), String)
            mftag.MediaFileSize = CType(dr(5), Long)
            mftag.Type = MediaFieldType.mftImage
            mftag.MediaGroup = "IMAGE"
            mftag.MediaFullFileName = CType(dr(1), String)
            Dim previmg As Bitmap = PM.GetPreview(CType(dr(11), String))
            mftag.pvi = previmg
            mftag.Duration = Me.DefaultImageDuration
            LV.LargeImageList.Images.Add(MakeListViewCompatibleImage(100, 66, previmg, Color.OldLace))
            Dim lvi As New ListViewItem(mftag.MediaFileName, LV.LargeImageList.Images.Count - 1)
            lvi.Tag = mftag
            lvi.SubItems.Add(UtilFormat.FormatBigNumber(mftag.MediaFileSize)).ForeColor = Color.DarkSlateGray
            lvi.SubItems.Add(Me.FormatDuration(MediaFieldType.mftImage, mftag.Duration)).ForeColor = Color.DarkSlateGray
            Me.ImageItems.Add(lvi)
            imap.Add(CType(dr(0), String), lvi)
        Next

        'add the channels
        For Each dr As DataRow In mDataManager.DataTableChannelInfo.Table.Rows
            Dim mftag As New MediaFieldTAG()

            mftag.MediaFileName = CType(dr(0), String)

            ' Channels have no file size, so 0 is shown.
            mftag.MediaFileSize = 0
            Dim channeltypestr As String = CType(dr(1), String)
            ' The channel type in column 1 is compared with the names of
            ' DTChannelInfo.Channel_Types. A value that matches none of the cases leaves
            ' MediaGroup unset and Type at its mftVideo default.
            Select Case channeltypestr

                Case DTChannelInfo.Channel_Types.Stream.ToString
                    mftag.MediaGroup = "CHANNEL(STREAM)"
                    mftag.Type = MediaFieldType.mftChannelStream
                Case DTChannelInfo.Channel_Types.Browser.ToString
                    mftag.MediaGroup = "CHANNEL(BROWSER)"
                    mftag.Type = MediaFieldType.mftChannelBrowser
                Case DTChannelInfo.Channel_Types.Tuner.ToString
                    mftag.MediaGroup = "CHANNEL(TUNER)"
                    mftag.Type = MediaFieldType.mftChannelTuner
                Case DTChannelInfo.Channel_Types.USBComposite.ToString
                    mftag.MediaGroup = "CHANNEL(USB CAPTURE COMPOSITE)"
                    mftag.Type = MediaFieldType.mftChannelStream
                Case DTChannelInfo.Channel_Types.USBSVideo.ToString
                    mftag.MediaGroup = "CHANNEL(USB CAPTURE S VIDEO)"
                    mftag.Type = MediaFieldType.mftChannelStream
            End Select
            ' Column 3 holds the channel's connection data, which is later written to
            ' PlaylistItem.channelData.
            mftag.MediaFullFileName = CType(dr(3), String)
            Dim previmg As Bitmap = Me.mChannelPreview
            mftag.pvi = previmg
            ' Channels start with duration 0, which FormatDuration shows as "play always".
            mftag.Duration = Me.DefaultChannelDuration
            LV.LargeImageList.Images.Add(MakeListViewCompatibleImage(100, 66, previmg, Color.Azure))
            Dim lvi As New ListViewItem(mftag.MediaFileName, LV.LargeImageList.Images.Count - 1)
            lvi.Tag = mftag
            lvi.SubItems.Add(UtilFormat.FormatBigNumber(mftag.MediaFileSize)).ForeColor = Color.DarkSlateGray
            lvi.SubItems.Add(Me.FormatDuration(mftag.Type, mftag.Duration)).ForeColor = Color.DarkSlateGray
            Me.ChannelItems.Add(lvi)
            cmap.Add(CType(dr(0), String), lvi)
        Next

        'add the music
        For Each dr As DataRow In mDataManager.DataTableMusic.Table.Rows
            Dim mftag As New MediaFieldTAG()
            mftag.MediaFileName = CType(dr(0), String)
            mftag.MediaFileSize = CType(dr(5), Long)
            mftag.Type = MediaFieldType.mftMusic
            mftag.MediaGroup = "MUSIC"
            mftag.MediaFullFileName = CType(dr(1), String)
            mftag.Duration = CType(dr(12), Integer)
            Dim previmg As Bitmap = mMusicPreview
            mftag.pvi = previmg
            LV.LargeImageList.Images.Add(MakeListViewCompatibleImage(100, 66, previmg, Color.Black))
            Dim lvi As New ListViewItem(mftag.MediaFileName, LV.LargeImageList.Images.Count - 1)
            lvi.Tag = mftag
            lvi.SubItems.Add(UtilFormat.FormatBigNumber(mftag.MediaFileSize)).ForeColor = Color.DarkSlateGray
            lvi.SubItems.Add(Me.FormatDuration(MediaFieldType.mftVideo, mftag.Duration)).ForeColor = Color.DarkSlateGray
            Me.MusicItems.Add(lvi)
            mumap.Add(CType(dr(0), String), lvi)
        Next

        ' Populates ListView1 according to whichever radio button is checked when the form loads.
        Me.SetContentMediaFilter()

        If Not Me.bNewItem Then
            ' Existing or copied playlist: rebuild ListView2 from column 2. Entries whose name no
            ' longer exists in the matching table are skipped and reported. Any type other than
            ' video, image or music is looked up among the channels.
            Dim PL As PlayListObj = PlayListObj.DeSerialize(CType(Me.plrow(2), String))
            Me.tbDescription.Text = CType(Me.plrow(1), String)
            For Each pli As PlaylistItem In PL.PlayList
                Dim fname As String = pli.FileName
                Dim lvi As ListViewItem
                If pli.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                    If Not vmap.ContainsKey(fname) Then
                        errMsgs.Add(fname & " is not available in the video table" & " and has been removed from the play list")
                        Continue For
                    End If
                    lvi = vmap(fname)
                ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliImage Then
                    If Not imap.ContainsKey(fname) Then
                        errMsgs.Add(fname & " is not available in the image table" & " and has been removed from the play list")
                        Continue For
                    End If
                    lvi = imap(fname)
                ElseIf pli.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                    If Not mumap.ContainsKey(fname) Then
                        errMsgs.Add(fname & " is not available in the music table" & " and has been removed from the play list")
                        Continue For
                    End If
                    lvi = mumap(fname)
                Else
                    If Not cmap.ContainsKey(fname) Then
                        errMsgs.Add(fname & " is not available in the channel table" & " and has been removed from the play list")
                        Continue For
                    End If
                    lvi = cmap(fname)
                End If


                ' Each restored entry gets a fresh ListViewItem whose copied tag carries the
                ' duration saved in the playlist, not the table's default.
                Dim mftag As MediaFieldTAG = CType(lvi.Tag, MediaFieldTAG)
                Dim la As New ListViewItem(mftag.MediaFileName, lvi.ImageIndex)
                Dim ntag As MediaFieldTAG = mftag.Copy
                ntag.Duration = pli.Duration
                la.Tag = ntag
                la.SubItems.Add(UtilFormat.FormatBigNumber(ntag.MediaFileSize)).ForeColor = Color.DarkSlateGray
                la.SubItems.Add(FormatDuration(ntag.Type, ntag.Duration)).ForeColor = Color.DarkSlateGray
                Me.ListView2.Items.Add(la)
            Next
        End If
        ' All missing-entry messages are joined with CR LF and shown in one box. Skipped entries
        ' stay out of the playlist once it is saved, because saving rebuilds it from ListView2.
        If errMsgs.Count Then
            Dim str As String = ""
            For Each errmsg As String In errMsgs
                str = str & errmsg & Chr(13) & Chr(10)
            Next
            If str.Length Then
                CodeProject.Dialog.MsgBox.Show(Me, str, "")
            End If
        End If

    End Sub

    ''' <summary>
    ''' These two buttons act on ListView1; the CM pair below act on ListView2.
    ''' </summary>
    Private Sub btnSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectAll.Click

        For Each LVI As ListViewItem In Me.ListView1.Items
            LVI.Selected = True
        Next

    End Sub

    Private Sub btnSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectNone.Click
        For Each LVI As ListViewItem In Me.ListView1.Items
            LVI.Selected = False
        Next
    End Sub

    Private Sub btnCMSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCMSelectAll.Click
        For Each LVI As ListViewItem In Me.ListView2.Items
            LVI.Selected = True
        Next

    End Sub

    Private Sub btnCMSelectNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCMSelectNone.Click

        For Each LVI As ListViewItem In Me.ListView2.Items
            LVI.Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Validates and saves the dialog's contents, returning False after showing a message whenever
    ''' the dialog must stay open. The steps are: trim and check the name; build PlaylistItems from
    ''' ListView2 in display order; render a preview and serialize; insert or update the playlist
    ''' row and flag players using an edited playlist; then commit the playlist table, followed by
    ''' the player table.
    ''' </summary>
    Public Function ApplyUpdatesToDataTable() As Boolean

        'get the playlist name
        Dim plname As String = tbPlaylistName.Text.Trim
        ' The trimmed name is written back to the text box because later steps save
        ' tbPlaylistName.Text rather than plname.
        If Me.tbPlaylistName.Text <> plname Then
            Me.tbPlaylistName.Text = plname
        End If

        'validate the name
        Select Case plname
            Case ""
                CodeProject.Dialog.MsgBox.Show(Me, "Please enter a playlist name", "")
                Return False
        End Select

        'check invalid characters
        Dim invalidList As New List(Of Char)
        ' Rejects names containing any path-invalid character or one of & ' ; , — for example,
        ' "Hall; Main" fails at index 4.
        Dim asx As Char() = {"&"c, "'"c, ";"c, ","c}
        invalidList.AddRange(System.IO.Path.GetInvalidPathChars)
        invalidList.AddRange(asx)



        Dim idx As Integer = plname.IndexOfAny(invalidList.ToArray)

        If idx >= 0 Then
            Dim mx As String = "Playlist name has unsupported characters, please rename." & Chr(13) & Chr(10)
            CodeProject.Dialog.MsgBox.Show(My.Forms.Main, mx, "Unsupported Characters")
            Return False
        End If


        'check to make sure the name is unique if this is a new playlist

        If Me.bNewItem OrElse Me.bCopyItem Then
            If Not IsNothing(Me.mDataManager.DataTablePlaylistInfo.Table.Rows.Find(plname)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "Playlist name " & plname & " already exists. Please choose a different name", "")
                Return False
            End If
        Else

        End If

        'build the playlist
        Dim PL As New List(Of PlaylistItem)

        'add the items
        For Each lvi As ListViewItem In Me.ListView2.Items
            Dim mftag As MediaFieldTAG = CType(lvi.Tag, MediaFieldTAG)
            Dim pli As New PlaylistItem
            If mftag.Type = MediaFieldType.mftImage Then
                pli.FileName = mftag.MediaFileName
                pli.Type = PlaylistItem.PlaylistItemType.pliImage
                pli.Duration = mftag.Duration

            ElseIf mftag.Type = MediaFieldType.mftVideo Then
                pli.FileName = mftag.MediaFileName
                pli.Type = PlaylistItem.PlaylistItemType.pliVideo
                pli.Duration = mftag.Duration

            ElseIf mftag.Type = MediaFieldType.mftChannelTuner Then
                pli.Type = PlaylistItem.PlaylistItemType.pliChannelTuner
                pli.FileName = mftag.MediaFileName
                pli.Duration = mftag.Duration
                pli.channelData = mftag.MediaFullFileName

            ElseIf mftag.Type = MediaFieldType.mftChannelStream Then
                pli.Type = PlaylistItem.PlaylistItemType.pliChannelStream
                pli.FileName = mftag.MediaFileName
                pli.Duration = mftag.Duration
                pli.channelData = mftag.MediaFullFileName
            ElseIf mftag.Type = MediaFieldType.mftChannelBrowser Then
                pli.Type = PlaylistItem.PlaylistItemType.pliChannelBrowser
                pli.FileName = mftag.MediaFileName
                pli.Duration = mftag.Duration
                pli.channelData = mftag.MediaFullFileName
            ElseIf mftag.Type = MediaFieldType.mftMusic Then
                pli.FileName = mftag.MediaFileName
                pli.Type = PlaylistItem.PlaylistItemType.pliMusic
                pli.Duration = mftag.Duration


            End If

            PL.Add(pli)
        Next

        ' Thumbnail strip built from the first entries of ListView2. The id returned by
        ' PreviewManager goes into column 4, falling back to NoPreviewID when no bitmap comes
        ' back.
        Dim bimg = MakeCoolPlaylistPreview(Me.ListView2, Color.Black)
        Dim prvman As PreviewManager = PreviewManager.Instance
        Dim prviName As String = prvman.NoPreviewID
        If Not IsNothing(bimg) Then
            prviName = prvman.AddPreCreatedPreview(bimg)
        End If

        'serialize the list
        Dim pll As New PlayListObj(Me.tbPlaylistName.Text, PL)

        Dim sPlaylist As String = pll.Serialize

        'save the playlist
        If Me.bNewItem OrElse Me.bCopyItem Then
            ' Sets column 0 (name), 1 (description), 2 (serialized playlist) and 4 (preview id);
            ' column 3 is left as NewRow creates it.
            Dim dr = Me.mDataManager.DataTablePlaylistInfo.Table.NewRow()
            dr(0) = Me.tbPlaylistName.Text
            dr(1) = Me.tbDescription.Text
            dr(2) = sPlaylist
            dr(4) = prviName
            Me.mDataManager.DataTablePlaylistInfo.Table.Rows.Add(dr)

        Else

            ' Name stored in the row before any change. It is needed both to detect a rename and
            ' to find players whose saved playlist still carries that name.
            Dim oldName As String = CType(Me.mDataManager.DataTablePlaylistInfo.GetData(Me.plrow, 0, ""), String)


            If oldName <> plname Then
                ' A rename to another existing name is refused. Nothing has been written to plrow
                ' yet at this point, so returning False leaves the row as it was.
                If Not IsNothing(Me.mDataManager.DataTablePlaylistInfo.Table.Rows.Find(plname)) Then
                    CodeProject.Dialog.MsgBox.Show(Me, "Playlist name " & plname & " already exists. Please choose a different name", "")
                    Return False
                Else
                    'set the name
                    Me.mDataManager.DataTablePlaylistInfo.SetData(Me.plrow, 0, plname)

                End If
            End If
            'set the description
            Me.mDataManager.DataTablePlaylistInfo.SetData(Me.plrow, 1, Me.tbDescription.Text)

            'set the playlist
            Me.mDataManager.DataTablePlaylistInfo.SetData(Me.plrow, 2, sPlaylist)
            Me.mDataManager.DataTablePlaylistInfo.SetData(Me.plrow, 4, prviName)


            ' Each player's assigned playlist is stored serialized in column 11. When that
            ' playlist's name equals the old name, column 16 of the player row is set to "Y".
            For Each dr As DataRow In Me.mDataManager.DataTablePlayerInfo.Table.Rows
                Dim apstring As String = CType(Me.mDataManager.DataTablePlayerInfo.GetData(dr, 11, ""), String)
                If apstring.Length Then
                    Dim ap As PlayListObj = PlayListObj.DeSerialize(apstring)
                    If ap.PlayListName = oldName Then
                        Me.mDataManager.DataTablePlayerInfo.SetData(dr, 16, "Y"c)
                    End If
                End If
            Next
        End If

        Dim errstr As String = ""
        ' The playlist table is committed first, and on failure its pending changes are rejected,
        ' discarding the row inserted or changed above. If the player table then fails, only the
        ' player table is rolled back, since the playlist table has already reported success.
        If Me.mDataManager.DataTablePlaylistInfo.ApplyChangesToDB(errstr) Then
            'applied ok,.
        Else
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & errstr, "")
            Me.mDataManager.DataTablePlaylistInfo.Table.RejectChanges()
            Return False
        End If

        'update the playerinfo table
        If Me.mDataManager.DataTablePlayerInfo.ApplyChangesToDB(errstr) Then
            'applied ok,.
        Else
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & errstr, "")
            Me.mDataManager.DataTablePlayerInfo.Table.RejectChanges()
            Return False
        End If

        Return True

    End Function

    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        Me.ListView2.Items.Clear()
    End Sub

    ''' <summary>
    ''' Selected items are first copied to a separate list because removing them from ListView2
    ''' changes the SelectedItems collection being enumerated.
    ''' </summary>
    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        Dim slist As New List(Of ListViewItem)
        For Each LVI As ListViewItem In Me.ListView2.SelectedItems
            slist.Add(LVI)
        Next
        For Each LVI As ListViewItem In slist
            Me.ListView2.Items.Remove(LVI)
        Next
    End Sub

    ''' <summary>
    ''' Appends a fresh copy of each selected left-list item to the end of ListView2, then scrolls
    ''' to the last one added. Copying the tag keeps later duration edits from touching the
    ''' left-list item or other entries.
    ''' </summary>
    Private Sub btnMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveRight.Click
        Dim la As ListViewItem = Nothing
        For Each lvi As ListViewItem In Me.ListView1.SelectedItems
            Dim mftag As MediaFieldTAG = CType(lvi.Tag, MediaFieldTAG)
            Dim la2 As New ListViewItem(mftag.MediaFileName, lvi.ImageIndex)
            la2.Tag = mftag.Copy
            la2.SubItems.Add(UtilFormat.FormatBigNumber(mftag.MediaFileSize)).ForeColor = Color.DarkSlateGray
            la2.SubItems.Add(FormatDuration(mftag.Type, mftag.Duration)).ForeColor = Color.DarkSlateGray
            Me.ListView2.Items.Add(la2)
            la = la2
        Next
        ListView2.BeginUpdate()
        ' Switching Alignment to Top and back to Default inside BeginUpdate/EndUpdate makes the
        ' tile view lay out its items again, so new or moved tiles show in list order. The same
        ' pair appears after each reorder below.
        Me.ListView2.Alignment = System.Windows.Forms.ListViewAlignment.Top
        ListView2.Alignment = Windows.Forms.ListViewAlignment.Default
        If Not IsNothing(la) Then
            la.EnsureVisible()
        End If
        ListView2.EndUpdate()
    End Sub

    Public Sub CreateRow(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.CreateRow

    End Sub


    Public Property CreateRowCaption() As String Implements IDGVEditor.CreateRowCaption
        Get
            Return Me.mCreateRowCaption
        End Get
        Set(ByVal value As String)
            Me.mCreateRowCaption = value
        End Set
    End Property

    Public Sub DeleteAllRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.DeleteAllRows

    End Sub


    ''' <summary>
    ''' Deletes the given grid rows after a confirmation: it selects exactly those rows, then calls
    ''' DGVEditor._DeleteSelectedRows and commits the grid's table. A database error rolls back that
    ''' table's pending changes. Player rows are not touched here.
    ''' </summary>
    Public Sub DeleteRows(ByVal CDGV As ZENVAFENDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.DeleteRows
        Dim CDGVX As DGVPlaylists = CType(CDGV, DGVPlaylists)
        CDGV.SelectNone()
        For Each dr As DataGridViewRow In RowsToDelete
            dr.Selected = True
        Next

        If CDGV.GetSelectedRows().Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, Me.mNothingToDeleteCaption, "")
        ElseIf CodeProject.Dialog.MsgBox.Show(Me, Me.mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If

        DGVEditor._DeleteSelectedRows(CDGVX)
        Dim errstr As String = ""

        If Not CDGV.CCMDT.ApplyChangesToDB(errstr) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & errstr, "")
            CDGV.CCMDT.Table.RejectChanges()
        End If
    End Sub


    ''' <summary>
    ''' Playlist-grid deletion that also flags players. It returns False if the user declines or a
    ''' commit fails, and True otherwise. The selected DataRows are captured before deletion, so
    ''' their names in column 0 can still be read while searching column 11 of every player row.
    ''' </summary>
    Public Function DeletePLRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) As Boolean
        Dim CDGVX As DGVPlaylists = CDGV
        CDGV.SelectNone()
        For Each dr As DataGridViewRow In RowsToDelete
            dr.Selected = True
        Next
        Dim sl As List(Of DataRow) = CDGV.GetSelectedRows()

        If sl.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(CDGV.DGV, Me.mNothingToDeleteCaption, "")
        Else
            If CodeProject.Dialog.MsgBox.Show(CDGV.DGV, Me.mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Else
                Return False
            End If
        End If
        'clear references to the playlist in use by any player
        For Each rm As DataRow In sl
            For Each dr As DataRow In Me.mDataManager.DataTablePlayerInfo.Table.Rows
                Dim apstring As String = CType(Me.mDataManager.DataTablePlayerInfo.GetData(dr, 11, ""), String)
                If apstring.Length Then
                    Dim ap As PlayListObj = PlayListObj.DeSerialize(apstring)
                    If ap.PlayListName = Me.mDataManager.DataTablePlaylistInfo.GetData(rm, 0, "") Then
                        Me.mDataManager.DataTablePlayerInfo.SetData(dr, 16, "Y"c)
                    End If
                End If
            Next
        Next
        DGVEditor._DeleteSelectedRows(CDGVX)
        Dim errstr As String = ""

        ' The grid's table is committed before the player table, and each failure rejects only its
        ' own table's pending changes.
        If CDGV.CCMDT.ApplyChangesToDB(errstr) Then
        Else
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & errstr, "")
            CDGV.CCMDT.Table.RejectChanges()
            Return False
        End If
        If Not Me.mDataManager.DataTablePlayerInfo.ApplyChangesToDB(errstr) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & errstr, "")
            Me.mDataManager.DataTablePlayerInfo.Table.RejectChanges()
            Return False
        End If
        Return True
    End Function
    Public Sub DeleteSelectedRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.DeleteSelectedRows

    End Sub

    Public Sub EditAllRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.EditAllRows

    End Sub

    Public Property EditMultipleRowsCaption() As String Implements IDGVEditor.EditMultipleRowsCaption
        Get
            Return Me.mEditMultipleRowsCaption
        End Get
        Set(ByVal value As String)
            Me.mEditMultipleRowsCaption = value
        End Set
    End Property

    Public Property EditRowCaption() As String Implements IDGVEditor.EditRowCaption
        Get
            Return Me.mEditRowCaption
        End Get
        Set(ByVal value As String)
            Me.mEditRowCaption = value
        End Set
    End Property

    Public Property NothingToDeleteCaption() As String
        Get
            Return Me.mNothingToDeleteCaption
        End Get
        Set(ByVal value As String)
            Me.mNothingToDeleteCaption = value
        End Set
    End Property

    Public Property NothingToEditCaption() As String
        Get
            Return Me.mNothingToEditCaption
        End Get
        Set(ByVal value As String)
            Me.mNothingToEditCaption = value
        End Set
    End Property

    Public Sub EditRows(ByVal CDGV As ZENVAFENDataGridView, ByVal RowsToEdit As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.EditRows

    End Sub

    Public Sub EditSelectedRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.EditSelectedRows

    End Sub

    ''' <summary>
    ''' Moves the selected ListView2 entries one slot; MoveUp and MoveDown describe how several
    ''' selected items behave.
    ''' </summary>
    Private Sub btnUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUp.Click
        Me.MoveUp(Me.ListView2, 1)
    End Sub

    Private Sub btnDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDown.Click
        Me.MoveDown(Me.ListView2, 1)
    End Sub

    Private Sub btnSortAsc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortAsc.Click
        Me.SortListView(Me.ListView2, True)
    End Sub

    Private Sub btnSortDesc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSortDesc.Click
        Me.SortListView(Me.ListView2, False)
    End Sub

    ''' <summary>
    ''' Seconds given to every image when listed, which is also the starting duration when an image
    ''' is added to the playlist.
    ''' </summary>
    Private Function DefaultImageDuration() As Integer
        Return 30
    End Function

    ''' <summary>
    ''' Channels start at 0, which FormatDuration shows as "play always".
    ''' </summary>
    Private Function DefaultChannelDuration() As Integer
        Return 0
    End Function

    ''' <summary>
    ''' Rebuilds ListView1 from the cached lists. rbShowBoth shows videos and images together, while
    ''' channels and music each have their own button. Clearing first matters because a ListViewItem
    ''' can belong to only one list at a time, and re-adding an item still present would fail.
    ''' </summary>
    Private Sub SetContentMediaFilter()
        Me.ListView1.Items.Clear()
        If Me.rbShowVideos.Checked Or Me.rbShowBoth.Checked Then
            For Each ll As ListViewItem In Me.VideoItems
                Me.ListView1.Items.Add(ll)
            Next
        End If
        If Me.rbShowImages.Checked Or Me.rbShowBoth.Checked Then
            For Each ll As ListViewItem In Me.ImageItems
                Me.ListView1.Items.Add(ll)
            Next
        End If
        If Me.rbChannels.Checked Then
            For Each ll As ListViewItem In Me.ChannelItems
                Me.ListView1.Items.Add(ll)
            Next
        End If
        If Me.rbMusic.Checked Then
            For Each ll As ListViewItem In Me.MusicItems
                Me.ListView1.Items.Add(ll)
            Next
        End If
    End Sub


    ''' <summary>
    ''' Each radio handler reacts only when its own button becomes checked, so switching between two
    ''' buttons rebuilds the list once rather than twice.
    ''' </summary>
    Private Sub rbShowImages_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowImages.CheckedChanged
        If Me.rbShowImages.Checked Then
            Me.SetContentMediaFilter()
        End If
    End Sub

    Private Sub rbShowBoth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowBoth.CheckedChanged
        If Me.rbShowBoth.Checked Then
            Me.SetContentMediaFilter()
        End If
    End Sub

    Private Sub rbShowVideos_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbShowVideos.CheckedChanged
        If Me.rbShowVideos.Checked Then
            Me.SetContentMediaFilter()
        End If
    End Sub

    Private Sub rbMusic_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbMusic.CheckedChanged
        If Me.rbMusic.Checked Then
            Me.SetContentMediaFilter()
        End If
    End Sub


    ''' <summary>
    ''' Sets the typed number of seconds on the selected ListView2 entries that are images or
    ''' channels; videos and music keep their own lengths. A value of 0 is accepted and displays as
    ''' "play always", while negative or non-numeric text only shows a message. Because each entry
    ''' owns its tag copy, setting 15 on one selected image leaves other copies of that image
    ''' unchanged.
    ''' </summary>
    Private Sub btnApplyImageDuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyImageDuration.Click
        Dim im As Integer = 0
        If Not Integer.TryParse(Me.tbImageDuration.Text, im) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid number of seconds", "")
        Else

            If im < 0 Then
                CodeProject.Dialog.MsgBox.Show(Me, "Please enter a valid number of seconds", "")
            Else
                For Each LVI As ListViewItem In Me.ListView2.SelectedItems
                    Dim mftag As MediaFieldTAG = CType(LVI.Tag, MediaFieldTAG)
                    Select Case mftag.Type
                        Case MediaFieldType.mftImage, MediaFieldType.mftChannelTuner, MediaFieldType.mftChannelStream, MediaFieldType.mftChannelBrowser
                            mftag.Duration = im
                            ' Sub-item 2 is the duration column added when the item was built; 0
                            ' is the name and 1 the size.
                            LVI.SubItems(2).Text = FormatDuration(mftag.Type, im)
                    End Select
                Next
            End If
        End If
    End Sub

    Private Sub rbChannels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbChannels.CheckedChanged
        If Me.rbChannels.Checked Then
            Me.SetContentMediaFilter()
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor as a copy of rowToCopy and returns the dialog result. bCopyItem must be set
    ''' between construction and ShowDialog, since Load reads it when the form is first shown.
    ''' </summary>
    Public Shared Function ShowMakeCopy(ByVal dm As DataManagerQS, ByVal rowToCopy As DataRow) As Windows.Forms.DialogResult
        Dim frmPlEditor As New DialogPlayListEditor2(dm, rowToCopy)
        frmPlEditor.bCopyItem = True
        Return frmPlEditor.ShowDialog
    End Function

    ''' <summary>
    ''' Builds the duration text, for example "Duration: 45 seconds" for 45. A value of 0 reads
    ''' "Duration: ?" for video and "play always" for every other type.
    ''' </summary>
    Private Function FormatDuration(ByVal type As MediaFieldType, ByVal dur As Integer) As String
        Dim dstr As String
        Select Case type
            Case MediaFieldType.mftVideo
                dstr = If(dur = 0, "Duration: ?", "Duration: " & Convert.ToString(dur) & " seconds")
            Case Else
                dstr = If(dur = 0, "play always", "Duration: " & Convert.ToString(dur) & " seconds")
        End Select
        Return dstr
    End Function

    'image preview image dims, to achieve 4:3
    ' 100x66
    Private Sub ListView2_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView2.ItemDrag
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub
    ''' <summary>
    ''' ListView2 accepts any LV_DragDropData, whether it comes from ListView1 (a copy) or from
    ''' ListView2 itself (a reorder); other data formats get no effect.
    ''' </summary>
    Private Sub ListView2_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView2.DragEnter
        Dim lv As ListView = CType(sender, ListView)
        If e.Data.GetDataPresent(GetType(LV_DragDropData)) Then e.Effect = DragDropEffects.Copy
    End Sub


    ''' <summary>
    ''' Drop handler with two paths, chosen by comparing the payload's source list with the target:
    ''' the same list means reordering the selection, another list means inserting copies. Drop
    ''' coordinates arrive in screen space and are converted to client coordinates, of which only Y
    ''' is used.
    ''' </summary>
    Private Sub ListView2_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView2.DragDrop
        Dim lv As ListView = CType(sender, ListView)
        Dim pItemX As Integer = lv.PointToClient(New Point(e.X, e.Y)).X, pItemY As Integer = lv.PointToClient(New Point(e.X, e.Y)).Y
        Dim dragToItem As ListViewItem
        Dim lvi As ListViewItem

        'drag source communicates the drag characteristics to the drop dragdrop target through
        ' the userData
        Dim ddd As LV_DragDropData

        If Not e.Data.GetDataPresent(GetType(LV_DragDropData)) Then Exit Sub

        ddd = CType(e.Data.GetData(GetType(LV_DragDropData)), LV_DragDropData)

        If Object.ReferenceEquals(ddd.sourceLV, lv) Then

            'this is a reordering of a single drag source.
            Dim si As Integer = -1, di As Integer = -1
            ' si is the index of the first selected item, and di is the first item whose bottom
            ' edge lies below the pointer. placeInFrontOfDi marks a pointer above di's top edge,
            ' in the gap before that item.
            Dim placeInFrontOfDi As Boolean = False


            'FIND AN EXISTING ITEM BELOW THE DRAG POINT
            dragToItem = Me.FindListViewItemBelowPoint(lv, pItemY)

            'determine the index range of the selected items..
            'selected items will be moved before or after the 
            'item below the drag location
            For i As Integer = 0 To lv.Items.Count - 1
                lvi = lv.Items(i)
                If si = -1 Then
                    If lvi.Selected Then
                        si = i
                    End If
                End If

                If di = -1 Then
                    If pItemY < (lvi.Bounds.Top + lvi.Bounds.Height) Then
                        di = i
                        If pItemY < lvi.Bounds.Top Then
                            placeInFrontOfDi = True
                        End If
                    End If
                End If
                If si <> -1 AndAlso di <> -1 Then
                    Exit For
                End If
            Next

            ' With the first selected item at 5 and the pointer over item 2, MoveUp shifts the
            ' selection 3 slots to index 2. With the selection at 1 and the pointer over item 4,
            ' MoveDown by 3 puts it at 4, after the old item 4. If the pointer is in the gap above
            ' item 4, the selection moves 2 slots and lands before it. A pointer below every item
            ' gives di = Count, which moves the selection to the end.
            If si <> -1 Then
                If di = -1 Then
                    di = lv.Items.Count
                End If
                If si <> di Then
                    If si = Math.Max(si, di) Then
                        Me.MoveUp(lv, si - di)
                    Else
                        If placeInFrontOfDi Then
                            Me.MoveDown(lv, di - si - 1)
                        Else
                            Me.MoveDown(lv, di - si)
                        End If
                    End If
                    lv.BeginUpdate()
                    Me.ListView2.Alignment = System.Windows.Forms.ListViewAlignment.Top
                    ListView2.Alignment = Windows.Forms.ListViewAlignment.Default
                    lv.EndUpdate()
                    Exit Sub
                End If
            End If
        Else
            'This is a capture of the marked items from the other list
            'copy them to the receiving list
            dragToItem = Me.FindListViewItemBelowPoint(lv, pItemY)

            Dim LVFirstItem As ListViewItem = Nothing
            For Each lvi In ddd.lviList
                Dim mftag As MediaFieldTAG = CType(lvi.Tag, MediaFieldTAG)
                Dim la2 As New ListViewItem(mftag.MediaFileName, lvi.ImageIndex)
                la2.Tag = mftag.Copy
                la2.SubItems.Add(UtilFormat.FormatBigNumber(mftag.MediaFileSize)).ForeColor = Color.DarkSlateGray
                la2.SubItems.Add(Me.FormatDuration(mftag.Type, mftag.Duration)).ForeColor = Color.DarkSlateGray
                If Not IsNothing(dragToItem) Then
                    Console.WriteLine("inserted at " & Convert.ToString(dragToItem.Index))
                    lv.Items.Insert(dragToItem.Index, la2)
                Else
                    lv.Items.Add(la2)
                End If
                If IsNothing(LVFirstItem) Then
                    LVFirstItem = la2
                End If
            Next
            lv.BeginUpdate()
            Me.ListView2.Alignment = System.Windows.Forms.ListViewAlignment.Top
            ListView2.Alignment = Windows.Forms.ListViewAlignment.Default
            If Not IsNothing(LVFirstItem) Then
                LVFirstItem.EnsureVisible()
            End If
            lv.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' A left or middle press on an item starts dragging the whole current ListView1 selection;
    ''' right presses and presses on empty space do nothing. lviList holds the SelectedItems
    ''' collection object itself rather than a copied list.
    ''' </summary>
    Private Sub ListView1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseDown
        Dim lv As ListView = CType(sender, ListView)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Return
        End If

        If IsNothing(lv.GetItemAt(e.X, e.Y)) Then
            Return
        End If

        Dim lvd As New LV_DragDropData
        lvd.sourceLV = CType(sender, ListView)
        lvd.lviList = Me.ListView1.SelectedItems

        DoDragDrop(lvd, DragDropEffects.All)
        'the dragEnter event handler determines whether the dragged data (the selected items) 
        'can be dropped onto the ListView, 
        'and the DragDrop event handler actually drops them.

    End Sub
    ''' <summary>
    ''' Returns the first item whose top position plus 20 pixels lies below Y. It returns Nothing
    ''' for an empty list or when Y is at or below that mark on every item. With tiles at Y = 0 and
    ''' 100, Y = 50 returns the second tile and Y = 130 returns Nothing.
    ''' </summary>
    Private Function FindListViewItemBelowPoint(ByVal lv As ListView, ByVal Y As Integer) As ListViewItem
        Dim ltv As ListViewItem = Nothing
        If lv.Items.Count = 0 Then
            Return ltv
        End If
        For Each LVI As ListViewItem In lv.Items
            If Y < (LVI.Position.Y + 20) Then
                ltv = LVI
                Exit For
            End If
        Next
        Return ltv
    End Function

    ''' <summary>
    ''' Moves every selected item up moveCount slots, one slot per pass. Each pass walks from the
    ''' top and swaps each selected item with the one above it, so a block of selected items rises
    ''' together; a selection of {2,3} with moveCount 2 ends at {0,1}. When item 0 itself is
    ''' selected, the pass ends at once and no item moves in it.
    ''' </summary>
    Public Sub MoveUp(ByVal LV As ListView, ByVal moveCount As Integer)
        Dim selectedLVI As ListViewItem = Nothing
        For offset As Integer = moveCount To 1 Step -1
            For i As Integer = 0 To LV.Items.Count - 1
                If Not LV.Items(i).Selected Then
                    Continue For
                End If

                ' if is item the first one (0) we don't move
                If (i - 1 < 0) Then
                    Exit For
                End If

                ' store the "selected" item
                selectedLVI = LV.Items(i)

                ' remove the selected item without disposing it
                LV.Items(i).Remove()

                ' reinsert the "selected" item up
                LV.Items.Insert((i - 1), selectedLVI)
            Next i
        Next offset
        ' selectedLVI is set only when an item actually moved, so the layout is refreshed only
        ' after a real change.
        If Not IsNothing(selectedLVI) Then
            LV.BeginUpdate()
            LV.Alignment = System.Windows.Forms.ListViewAlignment.Top
            LV.Alignment = Windows.Forms.ListViewAlignment.Default
            LV.Focus()
            LV.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of MoveUp that walks from the bottom, so a lower selected item moves before the one
    ''' above it and a block of selected items descends together. A selected last item ends the
    ''' pass. firstLVI, the first item moved (the lowest selected), is scrolled into view
    ''' afterwards.
    ''' </summary>
    Public Sub MoveDown(ByVal LV As ListView, ByVal moveCount As Integer)
        Dim selectedLVI As ListViewItem = Nothing
        Dim firstLVI As ListViewItem = Nothing

        For offset As Integer = moveCount To 1 Step -1

            For i As Integer = LV.Items.Count - 1 To 0 Step -1
                If Not LV.Items(i).Selected Then
                    Continue For
                End If
                ' if is item the last one we don't move
                If ((i + 1) >= LV.Items.Count) Then
                    Exit For
                End If

                ' store the "selected" item
                selectedLVI = LV.Items(i)

                ' remove the selected item without disposing it
                LV.Items(i).Remove()

                ' reinsert the "selected" item down
                LV.Items.Insert((i + 1), selectedLVI)
                If IsNothing(firstLVI) Then
                    firstLVI = selectedLVI
                End If
            Next i
        Next offset
        If Not IsNothing(firstLVI) Then
            LV.BeginUpdate()
            LV.Alignment = System.Windows.Forms.ListViewAlignment.Top
            LV.Alignment = Windows.Forms.ListViewAlignment.Default
            firstLVI.EnsureVisible()
            LV.Focus()
            LV.EndUpdate()
        End If

    End Sub
    ' when the mouse button is pressed and moved

    Private Sub ListView2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView2.MouseDown
        ' Starts a drag of ListView2's selection. A press on an unselected item without Shift or
        ' Ctrl first makes it the only selection. With either key held, the handler returns, so
        ' the list's own multi-select handling applies and no drag starts.
        Dim LV As ListView = CType(sender, ListView)
        Dim selectedItem As ListViewItem

        If e.Button = Windows.Forms.MouseButtons.Right Then
            Return
        End If

        selectedItem = LV.GetItemAt(e.X, e.Y)

        If IsNothing(selectedItem) Then
            Return
        End If

        If Not selectedItem.Selected Then
            If My.Computer.Keyboard.ShiftKeyDown OrElse My.Computer.Keyboard.CtrlKeyDown Then
                Return
            End If
            LV.SelectedItems.Clear()
            selectedItem.Selected = True
        End If

        Dim lvd As New LV_DragDropData
        lvd.sourceLV = CType(sender, ListView)
        lvd.lviList = LV.SelectedItems

        DoDragDrop(lvd, DragDropEffects.All)
    End Sub

    ''' <summary>
    ''' Only drags that started in ListView1 may drop back onto it, with a Move effect. Items
    ''' dragged from ListView2 get no effect here.
    ''' </summary>
    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter
        ' determine whether the data is in an acceptable format
        If Not e.Data.GetDataPresent(GetType(LV_DragDropData)) Then
            Exit Sub
        End If

        Dim sourceLV As ListView = CType(e.Data.GetData(GetType(LV_DragDropData)), LV_DragDropData).sourceLV

        'only items from the same listview can be dragged here
        If Object.ReferenceEquals(sourceLV, sender) Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ''' <summary>
    ''' Renders img into a width×height bitmap on bkcolor through LayoutLib, so the result matches
    ''' the 100x66 ImageList slots. The resize and alignment modes are passed as numeric enum
    ''' values.
    ''' </summary>
    Private Shared Function MakeListViewCompatibleImage(ByVal width As Integer, ByVal height As Integer, ByVal img As Bitmap, ByVal bkcolor As Color) As Bitmap
        Dim ddp As New LayoutLib.LayoutGraphicsPanel(width, height)
        ddp.AddImagePanel(0, 0, width, height, img, CType(3, LayoutLib.LayoutGraphicsPanel.imageResizeMode), _
                          CType(4, LayoutLib.LayoutGraphicsPanel.imageAlign), bkcolor)
        Return ddp.GenerateBitmapImage(width, height, Color.Black)
    End Function

    ''' <summary>
    ''' Case-insensitive bubble sort on item text. For each i, a backward sweep from the end carries
    ''' the smallest (ascending) or largest (descending) remaining text up to index i. Only strictly
    ''' out-of-order neighbours swap, so entries with equal text keep their relative order; for
    ''' example, "b", "A", "c" sorted ascending becomes "A", "b", "c".
    ''' </summary>
    Public Sub SortListView(ByVal LV As ListView, ByVal Asc As Boolean)
        Dim lvi1 As ListViewItem
        Dim lvi2 As ListViewItem

        For i As Integer = 0 To LV.Items.Count - 1
            For j As Integer = LV.Items.Count - 1 To i + 1 Step -1
                lvi1 = LV.Items(j - 1)
                lvi2 = LV.Items(j)
                If Asc Then
                    'sort in ascending order
                    If String.Compare(lvi1.Text, lvi2.Text, True) > 0 Then
                        LV.Items(j).Remove()
                        LV.Items.Insert(j - 1, lvi2)
                    End If
                Else
                    'sort in descending order
                    If String.Compare(lvi1.Text, lvi2.Text, True) < 0 Then
                        LV.Items(j).Remove()
                        LV.Items.Insert(j - 1, lvi2)
                    End If
                End If
            Next
        Next
        LV.BeginUpdate()
        LV.Alignment = System.Windows.Forms.ListViewAlignment.Top
        LV.Alignment = Windows.Forms.ListViewAlignment.Default
        LV.Focus()
        LV.EndUpdate()
    End Sub

    ''' <summary>
    ''' Takes the shared ImageList thumbnails of ListView2's first five entries, in list order, and
    ''' passes them to CreatePlaylistPreview. Five is enough for that method to decide whether to
    ''' draw its continue tile.
    ''' </summary>
    Private Function MakeCoolPlaylistPreview(ByVal LV As ListView, ByVal bkcolor As Color) As Bitmap
        'create an array of at most 5 bitmap images
        Dim sarr As New List(Of Bitmap)
        Dim cnt As Integer = 0
        For Each lvi As ListViewItem In LV.Items
            Dim img As Bitmap = CType(LV.LargeImageList.Images(lvi.ImageIndex), Bitmap)
            sarr.Add(img)
            cnt += 1
            If cnt = 5 Then
                Exit For
            End If
        Next
        Return Me.CreatePlaylistPreview(sarr, bkcolor)
    End Function


    ''' <summary>
    ''' Rebuilds and saves the preview strip for a stored playlist found by name. It returns False
    ''' when no row has that name or when the commit fails (after rejecting the change), and True
    ''' otherwise. Only the first five entries are considered, matching the dialog's own preview.
    ''' </summary>
    Public Shared Function UpdatePlaylistPreview(ByVal dm As DataManagerQS, ByVal plname As String) As Boolean
        Dim dr As DataRow

        dr = dm.DataTablePlaylistInfo.Table.Rows.Find(plname)
        If IsNothing(dr) Then
            'the playlist name is not in the database
            Return False
        End If

        'build the playlist preview

        Dim c2prv As New Bitmap(System.Windows.Forms.Application.StartupPath & _
                                                "/Img/channelPreview.jpg")
        ' The three stock images are loaded here because this Shared method has no dialog instance
        ' whose bitmaps it could use. They are disposed once the loop below has rendered tiles
        ' from them.
        Dim ndFile As String = System.Windows.Forms.Application.StartupPath & _
                                                "/Img/nopreview.gif"
        Dim ndPrev As New Bitmap(ndFile)
        Dim mP As New Bitmap(System.Windows.Forms.Application.StartupPath & _
                                                 "/Img/musicPreview1.png")

        Dim sarr As New List(Of Bitmap)

        Dim pl As PlayListObj = PlayListObj.DeSerialize(CType(dr(2), String))

        Dim cnt = 0
        For Each pli As PlaylistItem In pl.PlayList

            Dim misname As String = pli.FileName
            Dim prvname As String

            'default to the no preview image
            prvname = PreviewManager.Instance.NoPreviewID


            'find the file in the media list
            Dim bm As Bitmap = Nothing
            ' Video and image entries use their table row's preview from column 11, or the
            ' no-preview image when the row is gone. Channels and music use the stock images. Any
            ' other type leaves bm as Nothing and adds no tile, though it still counts toward the
            ' five.
            Select Case pli.Type

                Case PlaylistItem.PlaylistItemType.pliVideo
                    Dim dv As DataRow = dm.DataTableMedia.Table.Rows.Find(pli.FileName)
                    If Not IsNothing(dv) Then

                        prvname = CType(dv(11), String)
                        bm = PreviewManager.Instance.GetPreview(prvname)
                    Else
                        bm = ndPrev
                    End If
                Case PlaylistItem.PlaylistItemType.pliImage
                    Dim dr2 As DataRow = dm.DataTableImages.Table.Rows.Find(pli.FileName)
                    If Not IsNothing(dr2) Then
                        prvname = CType(dr2(11), String)
                        bm = PreviewManager.Instance.GetPreview(prvname)
                    Else
                        bm = ndPrev
                    End If
                Case PlaylistItem.PlaylistItemType.pliChannelTuner, PlaylistItem.PlaylistItemType.pliChannelStream, PlaylistItem.PlaylistItemType.pliChannelBrowser
                    bm = c2prv
                Case PlaylistItem.PlaylistItemType.pliMusic
                    bm = mP
            End Select
            If Not IsNothing(bm) Then
                sarr.Add(MakeListViewCompatibleImage(100, 66, bm, Color.Black))
            End If
            cnt += 1
            If cnt = 5 Then
                Exit For
            End If
        Next
        c2prv.Dispose()
        ndPrev.Dispose()
        mP.Dispose()
        ' The strip gets a green background and is stored under a new preview id in column 4 of
        ' the playlist row.
        Dim bimg = CreatePlaylistPreview(sarr, Color.Green)
        Dim pres As String = PreviewManager.Instance.AddPreCreatedPreview(bimg)
        dm.DataTablePlaylistInfo.SetData(dr, 4, pres)
        Dim errstr As String = ""
        If dm.DataTablePlaylistInfo.ApplyChangesToDB(errstr) Then
            Return True
        Else
            dm.DataTablePlaylistInfo.Table.RejectChanges()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lays out up to five 48x27 slots, 4 pixels apart, on bkcolor: the first four bitmaps, then a
    ''' continue tile in slot five when more than four were given. The width is 48·n + 4·(n−1), so 3
    ''' images give 152 and five or more give 256. An empty list returns the stock noPLpreview image
    ''' instead.
    ''' </summary>
    Private Shared Function CreatePlaylistPreview(ByVal bList As List(Of Bitmap), ByVal bkcolor As Color) As Bitmap
        'Create a bit map panel at most 5 images wide


        Dim imgContinue As New Bitmap(System.Windows.Forms.Application.StartupPath & _
                                      "/Img/plcontinue.jpg")

        If bList.Count = 0 Then
            imgContinue.Dispose()
            Return New Bitmap(System.Windows.Forms.Application.StartupPath & _
                                      "/Img/noPLpreview.jpg")

        End If

        Dim imgcnt As Integer = If(bList.Count > 4, 5, bList.Count)

        Dim IW As Integer = 48, IH As Integer = 27, SP As Integer = 4
        Dim PW As Integer = IW * imgcnt + (imgcnt - 1) * SP
        Dim PH As Integer = IH

        Dim ddp As New LayoutLib.LayoutGraphicsPanel(PW, PH)
        ddp.AddBlankPanel(0, 0, PW, PH, bkcolor)
        Dim cnt As Integer = 0
        For Each dbm As Bitmap In bList
            ddp.AddImagePanel(cnt * (IW + SP), 0, IW, IH, dbm, _
                              CType(0, LayoutLib.LayoutGraphicsPanel.imageResizeMode), _
                              CType(5, LayoutLib.LayoutGraphicsPanel.imageAlign), bkcolor)
            cnt += 1
            If cnt = 4 Then
                Exit For
            End If
        Next

        'add the continue - more indicator
        If bList.Count > 4 Then
            ddp.AddImagePanel(cnt * (IW + SP), 0, IW, IH, imgContinue, _
                                  CType(0, LayoutLib.LayoutGraphicsPanel.imageResizeMode), _
                                  CType(5, LayoutLib.LayoutGraphicsPanel.imageAlign), bkcolor)
        End If


        Dim result As Bitmap = ddp.GenerateBitmapImage(PW, PH, Color.Black)
        ' imgContinue is disposed on both return paths, here after the strip has been generated.
        imgContinue.Dispose()
        Return result
    End Function


End Class
