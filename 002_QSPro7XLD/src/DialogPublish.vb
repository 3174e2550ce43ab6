' Publishes a chosen playlist and layout to a folder or removable drive as a fixed set of
' subfolders, with an optional HTML5 preview. The user picks items from two combo boxes filled
' from the data manager's tables. The copy button confirms the destination, and DoCopy then
' resolves playlist file names and loads the layout on the UI thread. DoCopy disables the controls
' and hands a ThreadParms bundle to a thread-pool worker, CopyFilesThread, which creates the
' folders, copies the media and writes the playlist, website and config file. The worker reports
' through UpdateProgress and CopyFilesComplete, which run on the UI thread and end the run. A
' cancel flag set by Cancel and polled by IsCanceled stops the worker between items, and
' mbAllowClose blocks closing the form while a run is active.
Imports LayoutLib
Imports LayoutDesigner
Imports System.IO
Imports System.Threading
Imports CodeProject.Dialog
Imports WebMarkupMin.Core
Imports WebMarkupMin.Core.Minifiers
Imports WebMarkupMin.Core.Loggers
Imports WebMarkupMin.Core.Settings


Public Class DialogPublish

    ''' <summary>
    ''' Combo box entry that keeps the table key in Name, so selections can be matched back to data
    ''' rows by name.
    ''' </summary>
    Private Class CBOXItem
        Public Name As String = ""
        Public Description As String = ""
        Public Overrides Function ToString() As String
            ' Shows "Name - Description" only when a description exists, for example "A - B";
            ' otherwise the bare name appears, as with the placeholder entries.
            If Description.Length <> 0 Then
                Return Name & " - " & Description
            End If
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Values captured on the UI thread before queuing the worker, so the background thread never
    ''' reads form controls.
    ''' </summary>
    Private Class ThreadParms
        Public plo As PlayListObj
        Public DestDir As String
        Public lcanvas As LayoutLib.LayoutCanvas
        Public enableTemplate As Boolean
        Public enablePreview As Boolean = False
    End Class

    Private Delegate Sub UpdateProgressDelgate(percent As Integer)
    Private Delegate Sub CopyFilesCompleteDelegate(errList As List(Of String))

    ''' <summary>
    ''' False while a copy is running; the FormClosing handler and the Cancel button both check it
    ''' to keep the dialog open until CopyFilesComplete sets it back through EnableItems(True).
    ''' </summary>
    Private mbAllowClose As Boolean = True

    ''' <summary>
    ''' Nonzero means a cancel was requested; DoCopy resets it to zero before each run and the
    ''' worker polls it through IsCanceled.
    ''' </summary>
    Private m_bCancel As Integer = 0
    Private initialTemplatename As String = ""
    Private initialPlaylistName As String = ""
    ''' <summary>
    ''' Subfolder names created directly under the chosen destination; the worker joins each one to
    ''' the destination path with a backslash.
    ''' </summary>
    Private Const PL_DIR As String = "Playlist"
    Private Const HTML_DIR As String = "Html"
    Private Const VIDEO_DIR As String = "Video"
    Private Const PICTURE_DIR As String = "Picture"
    Private Const MUSIC_DIR As String = "Music"
    Private Const MP7XX_CONFIG_DIR As String = "MP7XXConfig"
    Private Const PREVIEW_DIR As String = "Preview"

    ''' <summary>
    ''' Temporary folder made while adjusting a layout's external references; CopyFilesComplete
    ''' deletes it when it is not empty.
    ''' </summary>
    Private savedRandomDir As String = ""
    ''' <summary>
    ''' Preview settings edited through the options dialog and read by the worker for rotation,
    ''' scale, scroll bars and minification.
    ''' </summary>
    Private previewOpts As New DialogPreviewOptions.PeviewOptions

    ''' <summary>
    ''' RunDialog shows this single shared instance each time, so fields such as previewOpts keep
    ''' their values from one showing to the next.
    ''' </summary>
    Private Shared DLG As New DialogPublish

    Public Sub New()
        Me.InitializeComponent()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' The cancel request is always recorded, but the dialog closes only when no copy is
        ' running; otherwise the worker notices the flag and finishes through CopyFilesComplete.
        Cancel()
        If mbAllowClose Then
            DialogResult = DialogResult.Cancel
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Fills both combo boxes from the playlist and template tables, sorts each by name and puts a
    ''' fixed placeholder first. It preselects the entry whose key matches the name passed to
    ''' RunDialog, or the placeholder when none matches.
    ''' </summary>
    Private Sub FillComboBoxes()

        Dim DataManager As DataManagerQS = Main.DataManager

        Dim i As Integer = 0
        Dim foundItem As Boolean = False

        cboxPlaylist.Items.Clear()
        cboxPlaylist.ValueMember = "Name"

        Dim dpl As CBOXItem = Nothing
        Dim foundDpl As Boolean = False
        Dim CBOXItempl As CBOXItem

        Dim cboxItemList As New List(Of CBOXItem)

        ' add Players to listbox
        For Each pinfoRow As Data.DataRow In DataManager.DataTablePlaylistInfo.Table.Rows
            ' A row that throws while being read is skipped silently, so one bad row does not stop
            ' the list from loading.
            Try
                CBOXItempl = New CBOXItem
                CBOXItempl.Name = DataManager.DataTablePlaylistInfo.GetData(pinfoRow, 0, "?")
                CBOXItempl.Description = DataManager.DataTablePlaylistInfo.GetData(pinfoRow, 1, "?")

                cboxItemList.Add(CBOXItempl)
                ' Only the first row whose key column equals the requested name is remembered for
                ' selection, so duplicate names still select a single entry.
                If Not foundDpl AndAlso initialPlaylistName = pinfoRow(0) Then
                    dpl = CBOXItempl
                    foundDpl = True
                End If
            Catch ex As Exception

            End Try

        Next

        cboxItemList = (From obj As CBOXItem In cboxItemList Select obj Order By obj.Name).ToList()

        Dim noneCBOXItem As New CBOXItem
        noneCBOXItem.Name = "<none>"
        ' The placeholder name does not match any playlist key, so DoCopy finds no row for it and
        ' publishes an empty playlist.
        cboxItemList.Insert(0, noneCBOXItem)

        cboxPlaylist.Items.AddRange(cboxItemList.ToArray)

        If Not IsNothing(dpl) Then
            cboxPlaylist.SelectedItem = dpl
        Else
            ' select "<none>"
            cboxPlaylist.SelectedIndex = 0
        End If


        i = 0
        foundItem = False

        cboxTemplate.Items.Clear()
        cboxTemplate.ValueMember = "Name"

        cboxItemList.Clear()
        ' add Players to listbox
        Dim dtemplate As CBOXItem = Nothing
        Dim foundDtemplate As Boolean = False
        Dim CBOXItemtemplate As CBOXItem

        For Each tinfoRow As Data.DataRow In DataManager.DataTableTemplateInfo.Table.Rows
            Try
                CBOXItemtemplate = New CBOXItem
                CBOXItemtemplate.Name = DataManager.DataTablePlaylistInfo.GetData(tinfoRow, 0, "?")
                CBOXItemtemplate.Description = DataManager.DataTablePlaylistInfo.GetData(tinfoRow, 1, "?")

                cboxItemList.Add(CBOXItemtemplate)
                If Not foundDtemplate AndAlso initialTemplatename = tinfoRow(0) Then
                    dtemplate = CBOXItemtemplate
                    foundDtemplate = True
                End If
            Catch ex As Exception

            End Try

        Next
        ' Same ordering as for playlists: sort first, then insert the placeholder at index 0.
        cboxItemList = (From obj As CBOXItem In cboxItemList Select obj Order By obj.Name).ToList()

        Dim noneTemplCBOXItem As New CBOXItem
        ' Selecting this entry makes the template lookup in DoCopy find no row, so no layout is
        ' published and the startup item falls back to the playlist.
        noneTemplCBOXItem.Name = "Fullscreen (no layout)"
        cboxItemList.Insert(0, noneTemplCBOXItem)

        cboxTemplate.Items.AddRange(cboxItemList.ToArray)

        If Not IsNothing(dtemplate) Then
            cboxTemplate.SelectedItem = dtemplate
        Else
            ' select "Fullscreen (no layout)"
            cboxTemplate.SelectedIndex = 0
        End If

    End Sub

    Private Sub DialogPublish_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The preview controls start hidden and unchecked unless this flag file exists and its
        ' contents begin with a specific marker; Ctrl+Alt+P in the KeyDown handler can still
        ' reveal them later.
        Dim html5TestFlag As String = "S:\0-Software\Released\Released Software\Applications\QsProDesigner7X\Internal\html5.txt"

        If IO.File.Exists(html5TestFlag) Then
            Dim str As String = ""
            Dim result As String = FileUtils.FileToString(html5TestFlag, str)
            If result.StartsWith("hopey") Then
                chkbPreview.Visible = True
                chkbPreview.Checked = True
                btnPreviewOptions.Visible = True
            Else
                chkbPreview.Visible = False
                chkbPreview.Checked = False
                btnPreviewOptions.Visible = False
            End If
        Else
            chkbPreview.Visible = False
            chkbPreview.Checked = False
            btnPreviewOptions.Visible = False
        End If
        ' Runs after the RunDialog names are set, because the preselection inside depends on them.
        Call FillComboBoxes()
        ProgressBar1.Value = 0
    End Sub

    ''' <summary>
    ''' Lists the destination recursively, skipping unreadable folders, only to decide whether to warn
    ''' about overwriting. Any other error while listing, such as a missing drive, aborts before copying.
    ''' </summary>
    Private Sub btnCopyToFlashDrive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyToFlashDrive.Click

        Using folderDlg As New FolderBrowserDialog()
        folderDlg.ShowNewFolderButton = True
        folderDlg.Description = "Select a Folder, SD Card , or USB Flash Drive where video and layout files are to be copied."
        ' Starts browsing at the last folder used for publishing, which is saved below only after
        ' a copy has started.
        folderDlg.SelectedPath = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_Publish)

        If folderDlg.ShowDialog() = DialogResult.OK Then

            Dim dirinfo As New System.IO.DirectoryInfo(folderDlg.SelectedPath)
            Dim fileList() As FileInfo = Nothing

            Try
                fileList = DialogSchedulePublish.GetAccessibleFiles(dirinfo).ToArray()
            Catch ex As Exception
                MsgBox.Show(Me, String.Format("Error! {0}", ex.Message))
                Exit Sub
            End Try

            Dim okToCopy As Boolean = False
            ' An empty listing means nothing can be overwritten, so the copy starts without
            ' asking.
            If fileList.Length = 0 Then
                okToCopy = True
            Else
                ' Any answer other than Cancel counts as consent to overwrite.
                If MsgBox.Show(Me, "Warning! Destination contains files. Some files may be overwritten.", , MessageBoxButtons.OKCancel) <> DialogResult.Cancel Then
                    okToCopy = True
                End If
            End If

            If okToCopy Then
                DoCopy(folderDlg.SelectedPath)
                ' Settings are written only when the folder changed, which avoids a save on every
                ' repeat publish to the same place.
                If My.Settings.LastFolder_Publish <> folderDlg.SelectedPath Then
                    My.Settings.LastFolder_Publish = folderDlg.SelectedPath
                    My.Settings.Save()
                End If
            End If

        End If
        End Using
    End Sub

    ''' <summary>
    ''' Builds the publish inputs on the UI thread: it looks up the selected playlist and rewrites
    ''' its item file names from the media tables, then loads the selected layout. It then locks the
    ''' controls and queues CopyFilesThread with those inputs.
    ''' </summary>
    Private Sub DoCopy(ByVal DestDir As String)

        Dim plName As String = CType(cboxPlaylist.SelectedItem, CBOXItem).Name
        Dim templName As String = CType(cboxTemplate.SelectedItem, CBOXItem).Name

        Dim DataManager As DataManagerQS = Main.DataManager

        Dim DTPI As DTPlaylistInfo = DataManager.DataTablePlaylistInfo
        ' Rows.Find searches by the table's primary key; the placeholder entry finds nothing,
        ' which leaves plo as a new, empty playlist.
        Dim plinfoRow As Data.DataRow = DTPI.Table.Rows.Find(plName)

        Dim plo As New PlayListObj
        If Not IsNothing(plinfoRow) Then
            Dim plstr As String = DTPI.GetData(plinfoRow, 2, "")
            ' An empty serialized playlist is skipped, so the empty PlayListObj created above is
            ' published.
            If plstr.Length Then

                Dim MediaTable As DTMedia = DataManager.DataTableMedia
                Dim ImagesTable As DTImages = DataManager.DataTableImages
                Dim ChannelsTable As DTChannelInfo = DataManager.DataTableChannelInfo
                Dim MusicTable As DTMusic = DataManager.DataTableMusic

                plo = PlayListObj.DeSerialize(plstr)


                ' we need to modify all the image names in the playlist
                For i As Integer = 0 To plo.PlayList.Count - 1
                    Dim plItem As PlaylistItem = plo.PlayList(i)
                    If plItem.Type = PlaylistItem.PlaylistItemType.pliImage Then

                        ' we must look up the image name, the actual file could be different
                        Dim selIname As String = plItem.FileName

                        Dim ImagesTableRow As System.Data.DataRow = ImagesTable.Table.Rows.Find(selIname)
                        Dim newItem As New PlaylistItem
                        newItem.Type = PlaylistItem.PlaylistItemType.pliImage
                        newItem.Duration = plItem.Duration
                        If Not IsNothing(ImagesTableRow) Then
                            newItem.FileName = MediaTable.GetData(ImagesTableRow, 1, selIname)
                            plo.PlayList(i) = newItem
                        Else
                            ' we could not find the image in the database, but this is ok because maybe we just dragged this file directly there
                            ' maybe you just dragged this file directly there, so just use the name directly
                            newItem.FileName = selIname
                            plo.PlayList(i) = newItem
                        End If
                    ElseIf plItem.Type = PlaylistItem.PlaylistItemType.pliVideo Then

                        ' we must look up the Video name, the actual file could be different
                        Dim selVname As String = plItem.FileName

                        Dim MediaTableRow As System.Data.DataRow = MediaTable.Table.Rows.Find(selVname)

                        Dim newItem As New PlaylistItem
                        If Not IsNothing(MediaTableRow) Then
                            newItem.FileName = MediaTable.GetData(MediaTableRow, 1, selVname)
                            plo.PlayList(i) = newItem
                        Else
                            ' we could not find the video in the database, but this is ok because maybe we just dragged this file directly there
                            ' maybe you just dragged this file directly there, so just use the name directly
                            newItem.FileName = selVname
                            plo.PlayList(i) = newItem

                        End If
                    ElseIf plItem.Type = PlaylistItem.PlaylistItemType.pliMusic Then

                        ' we must look up the image name, the actual file could be different
                        Dim selMname As String = plItem.FileName

                        Dim MusicTableRow As System.Data.DataRow = MusicTable.Table.Rows.Find(selMname)
                        Dim newItem As New PlaylistItem
                        newItem.Type = PlaylistItem.PlaylistItemType.pliMusic
                        If Not IsNothing(MusicTableRow) Then
                            newItem.FileName = MediaTable.GetData(MusicTableRow, 1, selMname)
                            plo.PlayList(i) = newItem
                        Else
                            ' we could not find the image in the database, but this is ok because maybe we just dragged this file directly there
                            ' maybe you just dragged this file directly there, so just use the name directly
                            newItem.FileName = selMname
                            plo.PlayList(i) = newItem
                        End If

                    ElseIf plItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner Then

                        ' Channel tuner items are copied unchanged; item types not handled here
                        ' keep their original object.
                        Dim newPitem As PlaylistItem = plItem.Copy

                        plo.PlayList(i) = newPitem

                    End If
                Next
            End If
        End If


        Dim lcanvas As LayoutCanvas = Nothing
        Dim EnableTemplate As Boolean = False
        Dim DTI As DTTemplateInfo = DataManager.DataTableTemplateInfo
        Dim templinfoRow As Data.DataRow = DTI.Table.Rows.Find(templName)
        If Not IsNothing(templinfoRow) Then
            Dim templateFileName As String = DTI.GetData(templinfoRow, 3, "")
            ' A value in column 3 that starts with an XML declaration is loaded from column 2 as
            ' is. Any other value is passed to AdjustLayoutCanvasExternalReferences as the
            ' template file name, together with a new temporary folder.
            If templateFileName.StartsWith("<?xml") Then
                Dim lstr As String = DTI.GetData(templinfoRow, 2, "")
                If lstr.Length Then
                    lcanvas = LayoutCanvas.DeSerialize(lstr)
                    lcanvas.CanvasName = templName
                    EnableTemplate = True
                End If
            Else
                Dim lstr As String = DTI.GetData(templinfoRow, 2, "")
                If lstr.Length Then
                    lcanvas = LayoutCanvas.DeSerialize(lstr)
                    lcanvas.CanvasName = templName
                    EnableTemplate = True

                    Dim errstr As String = ""
                    Dim randomDir As String = LayoutDesigner.FileIOUtils.MakeRandomTempDirectory()
                    ' Kept in a field so CopyFilesComplete can delete this folder after the worker
                    ' finishes, because the worker still reads the layout that points into it.
                    savedRandomDir = randomDir
                    LayoutUtils.AdjustLayoutCanvasExternalReferences(lcanvas, templateFileName, randomDir, errstr)
                End If
            End If
        End If

        ProgressBar1.Value = 0
        ProgressBar1.Maximum = 100
        ' Disabling the controls also clears mbAllowClose, so the form cannot close while the
        ' worker is running.
        EnableItems(False)

        Dim tParms As New ThreadParms

        tParms.DestDir = DestDir
        tParms.enableTemplate = EnableTemplate
        tParms.lcanvas = lcanvas
        tParms.plo = plo

        ' Reset before queuing so a cancel from an earlier run cannot stop this one.
        m_bCancel = 0
        tParms.enablePreview = chkbPreview.Checked

        ' The worker runs on a pool thread; the method returns at once, and the result arrives
        ' later through CopyFilesComplete.
        Threading.ThreadPool.QueueUserWorkItem(Sub(obj) CopyFilesThread(CType(obj, ThreadParms)), tParms)

    End Sub

    Private Sub EnableLayouts(ByVal enable As Boolean)
        cboxTemplate.Enabled = enable
        lblTemplate.Enabled = enable
    End Sub


    ''' <summary>
    ''' Callable from any thread: from the worker it re-enters itself on the UI thread through
    ''' Invoke, which blocks the worker until the bar is updated.
    ''' </summary>
    Public Sub UpdateProgress(ByVal percent As Integer)
        If Me.InvokeRequired Then
            Dim d As New UpdateProgressDelgate(AddressOf UpdateProgress)
            Me.Invoke(d, New Object() {percent})
        Else
            ProgressBar1.Value = percent
        End If

    End Sub

    ''' <summary>
    ''' Final step of every run, whether it succeeded, failed or was canceled. It switches to the UI
    ''' thread, re-enables the controls and shows either the joined error lines or a success
    ''' message. It then removes the temporary layout folder.
    ''' </summary>
    Public Sub CopyFilesComplete(ByVal errList As List(Of String))

        If Me.InvokeRequired Then
            Dim d As New CopyFilesCompleteDelegate(AddressOf CopyFilesComplete)
            Me.Invoke(d, New Object() {errList})
        Else
            EnableItems(True)
            ' Any entry in errList, including "Operation canceled", is reported as a failed
            ' publish.
            If errList.Count Then
                Dim errDesc As String = ""
                For Each s As String In errList
                    errDesc &= s & vbCrLf
                Next
                MsgBox.Show(Me, "Publish failed :" & vbCrLf & errDesc)
            Else
                MsgBox.Show(Me, "Publish successful!")
            End If

            If savedRandomDir <> String.Empty Then
                Util.DeleteDirAndSubDirs(savedRandomDir)
            End If

        End If

        ' we need to cleanup the temp directory used for storing the layout external references
    End Sub

    ''' <summary>
    ''' Runs on a pool thread. It checks the destination and creates each subfolder in turn,
    ''' stopping at the first folder that cannot be created. It then copies each distinct media
    ''' file, writes the playlist and, when a layout is set, the website and optional preview, and
    ''' finally writes the config file. Per-file errors are collected and the loop continues.
    ''' </summary>
    Private Sub CopyFilesThread(ByVal args As ThreadParms)

        Dim errList As New List(Of String)
        Dim errstr As String = ""

        Dim plo As PlayListObj = args.plo
        Dim destDir As String = args.DestDir
        Dim lcanvas As LayoutCanvas = args.lcanvas
        Dim enableTemplate As Boolean = args.enableTemplate

        ' next save playlist to playlist file.
        Dim playlistFileName As String = String.Format("{0}.pl", WebsiteUtil.WebSafeName(plo.PlayListName))
        Dim bDest As String = args.DestDir


        ' now try to create the directory structure
        If Not Directory.Exists(bDest) Then
            errList.Add(String.Format("Destination not found: {0}", bDest))
            CopyFilesComplete(errList)
            Return
        End If

        Dim VideoDir As String = String.Format("{0}\{1}", bDest, VIDEO_DIR)
        If Not Directory.Exists(VideoDir) Then
            Try
                Directory.CreateDirectory(VideoDir)
            Catch afd As Exception
                errList.Add(String.Format("Failed to create folder: {0}", VideoDir))
                CopyFilesComplete(errList)
                Return
            End Try
        End If

        Dim MusicDir As String = String.Format("{0}\{1}", bDest, MUSIC_DIR)
        If Not Directory.Exists(MusicDir) Then
            Try
                Directory.CreateDirectory(MusicDir)
            Catch afd As Exception
                errList.Add(String.Format("Failed to create folder: {0}", MusicDir))
                CopyFilesComplete(errList)
                Return
            End Try
        End If

        Dim PictureDir As String = String.Format("{0}\{1}", bDest, PICTURE_DIR)
        If Not Directory.Exists(PictureDir) Then
            Try
                Directory.CreateDirectory(PictureDir)
            Catch afd As Exception
                errList.Add(String.Format("Failed to create folder: {0}", PictureDir))
                CopyFilesComplete(errList)
                Return
            End Try
        End If

        Dim PlaylistDir As String = String.Format("{0}\{1}", bDest, PL_DIR)
        If Not Directory.Exists(PlaylistDir) Then
            Try
                Directory.CreateDirectory(PlaylistDir)
            Catch afd As Exception
                errList.Add(String.Format("Failed to create folder: {0}", PlaylistDir))
                CopyFilesComplete(errList)
                Return
            End Try
        End If

        Dim HtmlDir As String = String.Format("{0}\{1}", bDest, HTML_DIR)
        If Not Directory.Exists(HtmlDir) Then
            Try
                Directory.CreateDirectory(HtmlDir)
            Catch afd As Exception
                errList.Add(String.Format("Failed to create folder: {0}", HtmlDir))
                CopyFilesComplete(errList)
                Return
            End Try
        End If

        Dim MP7XXConfigDir As String = String.Format("{0}\{1}", bDest, MP7XX_CONFIG_DIR)
        If Not Directory.Exists(MP7XXConfigDir) Then
            Try
                Directory.CreateDirectory(MP7XXConfigDir)
            Catch afd As Exception
                errList.Add(String.Format("Failed to create folder: {0}", MP7XXConfigDir))
                CopyFilesComplete(errList)
                Return
            End Try
        End If

        Dim PreviewDir As String = String.Format("{0}\{1}", bDest, PREVIEW_DIR)
        ' The preview folder is created only when the preview option was checked when the run
        ' started.
        If args.enablePreview AndAlso Not Directory.Exists(PreviewDir) Then
            Try
                Directory.CreateDirectory(PreviewDir)
            Catch afd As Exception
                errList.Add(String.Format("Failed to create folder: {0}", PreviewDir))
                CopyFilesComplete(errList)
                Return
            End Try
        End If

        ' this list is a list of the videos in the playlist
        ' we need this list so we can modify the Preview's Playlist to match the newly created MP7xx playlist
        Dim plitems As New List(Of String)

        ' now we copy items
        Dim numItems As Integer = plo.PlayList.Count
        Dim itemIdx As Integer = 0
        Dim filesProcessed As New List(Of String)

        For Each pl As PlaylistItem In plo.PlayList
            ' Cancel is checked before each item, so a file already being copied finishes before
            ' the run stops.
            If IsCanceled() Then
                errList.Add("Operation canceled")
                CopyFilesComplete(errList)
                Return
            End If

            Dim srcFileName As String = pl.FileName

            If args.enablePreview AndAlso
                (pl.Type = PlaylistItem.PlaylistItemType.pliVideo) Then
                plitems.Add(IO.Path.GetFileName(srcFileName))
            End If

            ' only do a copy if we haven't copied this before
            If Not filesProcessed.Contains(srcFileName) Then
                filesProcessed.Add(srcFileName)
                Dim destFileName As String = ""
                If pl.Type = PlaylistItem.PlaylistItemType.pliImage Then
                    destFileName = String.Format("{0}\{1}", PictureDir, IO.Path.GetFileName(srcFileName))
                ElseIf pl.Type = PlaylistItem.PlaylistItemType.pliMusic Then
                    destFileName = String.Format("{0}\{1}", MusicDir, IO.Path.GetFileName(srcFileName))
                ElseIf pl.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                    destFileName = String.Format("{0}\{1}", VideoDir, IO.Path.GetFileName(srcFileName))
                End If

                ' Items of other types, such as channel tuners, get no destination and are never
                ' copied, though they stay in the written playlist.
                If destFileName.Length Then
                    Dim FInfo As New FileInfo(srcFileName)
                    If Not FInfo.Exists Then
                        errList.Add("File not found, " & srcFileName)
                        Continue For
                    End If

                    Try
                        ' Overwrites an existing file of the same name, which the user accepted at
                        ' the warning prompt.
                        File.Copy(srcFileName, destFileName, True)
                    Catch copyException As Exception
                        errList.Add("Failed to copy, " & srcFileName & " to " & destFileName)
                        Continue For
                    End Try

                    If args.enablePreview Then
                        Dim previewFName As String = ""
                        Try

                            previewFName = String.Format("{0}\{1}", PreviewDir, IO.Path.GetFileName(srcFileName))
                            File.Copy(srcFileName, previewFName, True)

                        Catch copyException As Exception
                            errList.Add("Failed to copy, " & srcFileName & " to " & previewFName)
                            ' A failed preview copy skips the progress update for this item,
                            ' although its main copy already succeeded.
                            Continue For
                        End Try
                    End If

                    itemIdx += 1
                    ' The loop fills the bar up to 90 percent, leaving the rest for the playlist,
                    ' website and config steps; for example, 2 of 4 items gives 2*90/4 = 45.
                    UpdateProgress(CInt((itemIdx * 90) / numItems))

                End If
            End If
        Next

        ' No playlist file is written for an empty playlist, and the video zone and startup line
        ' below are then left without a playlist name.
        If plo.PlayList.Count Then
            If Not FileUtils.StringToFile(TNETLoader.MakeTNETPlayList(plo, 0, 0, 100, 100, False, ""), String.Format("{0}\{1}", PlaylistDir, playlistFileName), errstr) Then
                errList.Add("Failed to copy playlist")
            End If
        End If

        If enableTemplate Then

            ' put the actual playlist name in the videoMP700 zone.
            For Each zone As LayoutZone In lcanvas.LayoutZones
                ' Only the first zone of this type gets the playlist name; any later one keeps its
                ' own value.
                If TypeOf (zone) Is LZVideoMP700 Then
                    Dim vzone As LZVideoMP700 = CType(zone, LZVideoMP700)
                    If plo.PlayList.Count Then
                        vzone.PlaylistName = playlistFileName
                    Else
                        vzone.PlaylistName = ""
                    End If

                    Exit For
                End If
            Next

            ' Serializing and deserializing gives the preview a separate canvas that already holds
            ' the playlist name, so the zone swaps and resizing below do not touch the layout
            ' published to the Html folder.
            Dim lcanvasCop As LayoutCanvas = LayoutLib.LayoutCanvas.DeSerialize(lcanvas.Serialize())

            If Not LayoutUtils.ConvertLayoutToWebsite(lcanvas, lcanvas.CanvasName, HtmlDir, errstr, "") Then
                errList.Add("Failed to create Website: " & errstr)
            End If

            If args.enablePreview Then
                For z As Integer = 0 To lcanvasCop.LayoutZones.Count - 1
                    Dim lz As LayoutZone = lcanvasCop.LayoutZones(z)
                    If TypeOf (lz) Is LZVideoMP700 Then

                        ' The device video zone is swapped for an HTML5 video zone at the same
                        ' position and size, playing the video names gathered during the copy
                        ' loop.
                        Dim html5Zone As New LZVideoHTML5
                        lcanvasCop.LayoutZones(z) = html5Zone

                        html5Zone.TopY = lz.TopY
                        html5Zone.LeftX = lz.LeftX
                        html5Zone.Width = lz.Width
                        html5Zone.Height = lz.Height

                        html5Zone.VideoList = plitems

                        ' Rotation mode 1 rotates only portrait layouts, turning the opposite way
                        ' to the canvas' RotationClockwise setting; modes 2 and 3 always rotate,
                        ' clockwise and counterclockwise; any other value leaves the video
                        ' unrotated.
                        If previewOpts.RotationMode = 1 Then
                            If lcanvasCop.PortraitMode = True Then
                                html5Zone.RotateVideo = True
                                html5Zone.RotateClockwise = Not lcanvasCop.RotationClockwise
                            End If
                        ElseIf previewOpts.RotationMode = 2 Then
                            html5Zone.RotateVideo = True
                            html5Zone.RotateClockwise = True
                        ElseIf previewOpts.RotationMode = 3 Then
                            html5Zone.RotateVideo = True
                            html5Zone.RotateClockwise = False
                        End If
                        Exit For
                    End If
                Next

                ' set to Landscape and resize as appropriately for this preview
                If lcanvasCop.PortraitMode Then
                    lcanvasCop.PortraitMode = False
                    Dim oldHeight = lcanvasCop.CanvasHeight
                    Dim oldwidth = lcanvasCop.CanvasWidth
                    lcanvasCop.CanvasWidth = oldHeight
                    lcanvasCop.CanvasHeight = oldwidth
                End If

                ' Scales the canvas by the preview percentage, so at 50 percent a 1920 by 1080
                ' canvas becomes 960 by 540 before the zones are resized.
                Dim newWidth As Integer = CInt(previewOpts.ScalePercent * lcanvasCop.CanvasWidth / 100)
                Dim newHeight As Integer = CInt(previewOpts.ScalePercent * lcanvasCop.CanvasHeight / 100)
                lcanvasCop.ResetZoneDimensions(newWidth, newHeight)


                Dim hideScrollBars As Boolean = previewOpts.HideScrollBars
                If Not LayoutUtils.ConvertLayoutToNormalWebsite(lcanvasCop, lcanvasCop.CanvasName, PreviewDir, hideScrollBars, errstr, "") Then
                    errList.Add("Failed to create Preview: " & errstr)
                End If

                If previewOpts.MinifyHTML Then

                    ' we need to now minimize the index.html file, nested Javascript blobs interfere with our
                    ' java script interpretation.

                    Dim fname As String = String.Format("{0}.html", WebsiteUtil.WebSafeName(lcanvasCop.CanvasName))
                    Dim fpath As String = IO.Path.Combine(PreviewDir, fname)

                    Dim html As String = ""
                    Dim fstr As String = FileUtils.FileToString(fpath, html)

                    ' Only a minification pass with whitespace kept and optional end tags and
                    ' empty tags retained, which limits the changes to the generated page.
                    Dim settings As New HtmlMinificationSettings With {
                        .WhitespaceMinificationMode = WhitespaceMinificationMode.None,
                        .RemoveOptionalEndTags = False,
                        .RemoveTagsWithoutContent = False
                    }
                    Dim minifier As New HtmlMinifier(settings)
                    Dim minifyResult As MarkupMinificationResult = minifier.Minify(fstr, False)
                    ' An empty result is never written, so a failed minify leaves the original
                    ' preview page in place.
                    If minifyResult.MinifiedContent.Length Then
                        FileUtils.StringToFile(minifyResult.MinifiedContent, IO.Path.Combine(PreviewDir, fname), "")
                    End If


                End If
            End If
        End If

        ' The config file names what the player starts with: the layout's HTML page when a layout
        ' is published, otherwise the playlist file. For example, playlist only gives
        ' "StartupItem,Playlist," followed by the playlist file name and a CRLF.
        Dim StartupItem As String = ""
        If enableTemplate Then
            StartupItem = String.Format("StartupItem,Html,{0}.html{1}", WebsiteUtil.WebSafeName(lcanvas.CanvasName), vbCrLf)
        Else
            If plo.PlayList.Count Then
                StartupItem = String.Format("StartupItem,Playlist,{0}{1}", playlistFileName, vbCrLf)
            End If
        End If

        ' With no layout and an empty playlist, no config file is written at all.
        If StartupItem.Length Then
            If Not FileUtils.StringToFile(StartupItem, String.Format("{0}\{1}", MP7XXConfigDir, "mp7xx.conf"), errstr) Then
                errList.Add("Failed to copy mp7xx.conf file")
            End If
        End If

        ' A late cancel still marks the run as failed, even though every file has been written by
        ' this point.
        If IsCanceled() Then
            errList.Add("Operation canceled")
            CopyFilesComplete(errList)
            Return
        End If
        UpdateProgress(100)
        CopyFilesComplete(errList)

    End Sub

    ''' <summary>
    ''' Toggles the inputs and the copy button together and sets mbAllowClose to match, so a
    ''' disabled dialog also refuses to close.
    ''' </summary>
    Private Sub EnableItems(ByVal enable As Boolean)
        cboxPlaylist.Enabled = enable
        lblPlaylist.Enabled = enable
        tbHelp.Enabled = enable
        EnableLayouts(enable)
        btnCopyToFlashDrive.Enabled = enable
        mbAllowClose = enable
    End Sub

    Private Sub DialogPublish_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Blocks every kind of close, including the title bar button, while a copy is running.
        If Not mbAllowClose Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Copies one byte at a time, updating the bar every 1000 bytes; the percentage divides by the
    ''' last byte index rather than the length.
    ''' </summary>
    Private Sub CopyFileWithProgress(ByVal src As String, ByVal dest As String)

        Using sourcestream As New FileStream(src, FileMode.Open)
        Using deststream As New FileStream(dest, FileMode.Create)
        '// get the total streamlength
        Dim TotalStreamlength As Long = sourcestream.Length - 1
        For StreamPos As Long = 0 To TotalStreamlength
            deststream.WriteByte(CType(sourcestream.ReadByte, Byte))
            If StreamPos Mod 1000 = 0 Then
                UpdateProgress(CInt(((StreamPos * 100) / (TotalStreamlength))))
            End If
        Next
        End Using
        End Using
    End Sub

    ''' <summary>
    ''' Sets the flag read by IsCanceled; the worker notices it only at its checkpoints, before each
    ''' playlist item and once after all output is written.
    ''' </summary>
    Public Sub Cancel()
        Interlocked.Exchange(m_bCancel, True)
    End Sub

    Public Function IsCanceled() As Boolean
        If (Interlocked.Read(m_bCancel) <> 0) Then
            Return True
        End If
        Return False
    End Function

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        HelpManager.ShowHelp(IO.Path.Combine("publishing", "index.html"))
    End Sub

    ''' <summary>
    ''' Stores the names used to preselect the combo boxes on the shared instance, then shows it
    ''' modally and returns how it was closed.
    ''' </summary>
    Public Shared Function RunDialog(ByVal plName As String, ByVal templateName As String) As System.Windows.Forms.DialogResult
        DLG.initialPlaylistName = plName
        DLG.initialTemplatename = templateName

        Return DLG.ShowDialog
    End Function


    Private Sub btnPickLayout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPickLayout.Click
        Dim selName As String = ""
        ' Opens the layout picker at the current template; on OK the combo box selects the entry
        ' with the returned name, and nothing changes if no entry matches.
        Dim status As DialogResult = DialogPickLayout.ShowLayoutPicker(CType(cboxTemplate.SelectedItem, CBOXItem).Name, selName)

        If status = DialogResult.OK Then
            For Each itm As CBOXItem In cboxTemplate.Items
                If itm.Name = selName Then
                    cboxTemplate.SelectedItem = itm
                    Exit For
                End If
            Next
        End If

    End Sub

    Private Sub btnPreviewOptions_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPreviewOptions.Click
        ' Edits previewOpts, which the worker reads when the next run builds the preview.
        DialogPreviewOptions.RunDialog(previewOpts)
    End Sub

    Private Sub DialogPublish_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Ctrl+Alt+P reveals and checks the preview option and shows its settings button, the same
        ' state the flag file gives on load.
        If e.KeyCode = Keys.P AndAlso e.Control AndAlso e.Alt Then
            chkbPreview.Visible = True
            chkbPreview.Checked = True
            btnPreviewOptions.Visible = True
        End If
    End Sub

End Class
