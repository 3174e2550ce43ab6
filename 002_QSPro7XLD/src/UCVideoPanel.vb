''' <summary>
''' Manages a user control whose Add, Clear Selected and Clear All buttons act on one of three media
''' tables (videos, images or MP3 music), chosen by the MediaType property. Adding a batch follows a
''' fixed path: an open-file dialog, a check of the chosen paths for forbidden characters, a
''' progress dialog, and one per-file routine for each file. That routine makes a preview, writes or
''' overwrites a row keyed by file name, and commits it to the database at once. The overwrite flags
''' are fields shared by those per-file routines and are reset at the start of each batch, so a Yes
''' To All or No To All answer holds only for the rest of that batch. Clearing videos or images
''' marks rows deleted, commits, and only then deletes the preview files those rows pointed at; a
''' failed commit rejects the table's pending changes and keeps the previews. ExternalImageAddFiles
''' lets other windows add images, with its dialogs parented to a window the caller supplies.
''' </summary>
Public Class UCVideoPanel

    ''' <summary>
    ''' Batch-wide answers from the overwrite prompt. Each add routine clears the overwrite pair
    ''' before its loop, and the per-file routines read and set it, so a To All choice skips further
    ''' prompts for the rest of that batch.
    ''' </summary>
    Dim bAlwaysOverwrite As Boolean = False
    Dim bNeverOverwrite As Boolean = False
    Dim bAlwaysAutoRename As Boolean = False
    Dim bNeverAutoRename As Boolean = False

    Enum PanelMediaTypes
        ImagesOnly
        VideosOnly
        ImagesAndVideos
        MusicOnly
    End Enum

    ''' <summary>
    ''' Starts as VideosOnly. The button handlers compare against this value, so it decides which
    ''' table, file filter and per-file routine the panel uses.
    ''' </summary>
    Dim mMediaType As PanelMediaTypes = PanelMediaTypes.VideosOnly

    ''' <summary>
    ''' Has no side effects; a new value only takes effect on the next button click.
    ''' </summary>
    Public Property MediaType() As PanelMediaTypes
        Get
            Return mMediaType
        End Get
        Set(ByVal value As PanelMediaTypes)
            mMediaType = value
        End Set
    End Property


    ''' <summary>
    ''' Dispatches by media type. ImagesAndVideos matches none of the branches, so in that mode the
    ''' button does nothing.
    ''' </summary>
    Private Sub btnAddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFiles.Click
        If (mMediaType = UCVideoPanel.PanelMediaTypes.VideosOnly) Then
            VideoAddFiles()
        ElseIf (mMediaType = UCVideoPanel.PanelMediaTypes.ImagesOnly) Then
            ImageAddFiles()
        ElseIf (mMediaType = UCVideoPanel.PanelMediaTypes.MusicOnly) Then
            MusicAddFiles()
        End If
    End Sub

    ''' <summary>
    ''' Same dispatch as btnAddFiles_Click; every branch asks for confirmation before it touches its
    ''' table.
    ''' </summary>
    Private Sub btnClearSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearSelected.Click
        If (mMediaType = UCVideoPanel.PanelMediaTypes.VideosOnly) Then
            VideoClearSelected()
        ElseIf (mMediaType = UCVideoPanel.PanelMediaTypes.ImagesOnly) Then
            ImageClearSelected()
        ElseIf (mMediaType = UCVideoPanel.PanelMediaTypes.MusicOnly) Then
            MusicClearSelected()
        End If
    End Sub

    ''' <summary>
    ''' Dispatches to the matching clear-all routine, which removes every row of that media table
    ''' after a confirmation.
    ''' </summary>
    Private Sub btnClearAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearAll.Click
        If (mMediaType = UCVideoPanel.PanelMediaTypes.VideosOnly) Then
            VideoClearAll()
        ElseIf (mMediaType = UCVideoPanel.PanelMediaTypes.ImagesOnly) Then
            ImageClearAll()
        ElseIf (mMediaType = UCVideoPanel.PanelMediaTypes.MusicOnly) Then
            MusicClearAll()
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick video files. If any chosen name holds a forbidden character, the whole
    ''' selection is rejected. Otherwise each file goes through AddMediaItem under a progress
    ''' dialog, and the folder is remembered for next time.
    ''' </summary>
    Private Sub VideoAddFiles()
        Dim dlg As OpenFileDialog = New OpenFileDialog()
        Dim media_list As List(Of String) = New List(Of String)()

        dlg.Filter = "Video files |*.mpg;*.wmv;*.ts;*.mpeg;*.avi;*.mp1;*.mp2;*.mp3;*.mp4;*.m1v;*.m2v;*.mov;*.mpa;*.mpv;*.mkv|All files|*.*"
        dlg.Multiselect = True
        dlg.RestoreDirectory = False
        ' LastFolderSupport turns the saved folder setting into the dialog's starting directory.
        ' With RestoreDirectory False, the process working directory is left wherever the dialog
        ' last browsed.
        dlg.InitialDirectory = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_Video)
        ' With CheckPathExists False, the dialog does not refuse a typed path whose folder does
        ' not exist.
        dlg.CheckPathExists = False

        Dim result As DialogResult = dlg.ShowDialog()
        If (result <> DialogResult.OK) Then
            Return
        End If

        'check file name for unsupported characters
        Const MAX_DISPLAY_NUMBER As Integer = 10
        ' Collects up to ten offending paths for the message. With 12 bad names, the tenth match
        ' appends "..." and leaves the loop, so the message lists ten paths and the other two are
        ' not shown.
        Dim strInvalidFileName As String = ""
        Dim invalidCount As Integer = 0
        For Each s As String In dlg.FileNames
            ' Any of these four characters rejects the file. The apostrophe matters to
            ' AddMediaItem, whose Select filter wraps the file name in single quotes.
            If (0 <= s.IndexOfAny(New Char() {"&", "'", ";", ","})) Then
                invalidCount = invalidCount + 1
                strInvalidFileName = strInvalidFileName + String.Format("{0}{1}", s, ControlChars.NewLine)
                If (invalidCount >= MAX_DISPLAY_NUMBER) Then
                    strInvalidFileName = strInvalidFileName + "..." + ControlChars.NewLine
                    Exit For
                End If
            End If
        Next
        ' A single bad name aborts the entire selection: nothing is added and the last-folder
        ' setting is not updated.
        If (0 <> strInvalidFileName.Length) Then
            Dim msg As String = ""
            msg = "One or more file names have unsupported characters, please rename." + ControlChars.NewLine
            msg = msg + "Ampersand(&), comma(,), semicolon(;) and apostrophe(') are not allowed." + ControlChars.NewLine + ControlChars.NewLine
            msg = msg + strInvalidFileName
            CodeProject.Dialog.MsgBox.Show(Main, msg)
            Return
        End If
        'refresh display
        Me.Refresh()

        ' Main stays disabled while files are added, so the user cannot start another operation
        ' meanwhile. The Finally block re-enables it even if a per-file step throws.
        Main.Enabled = False
        Try


        ' DialogSimpleProgress is a shared form instance shown modeless over Main, so the loop
        ' below keeps running while it is visible.
        DialogSimpleProgress.Show(Main)

        DialogSimpleProgress.ProgressBar1.Value = 0
        ' Uses one step per file. With 5 files, Maximum is 5, and the increment before each add
        ' brings the bar to 5 as the last file starts.
        DialogSimpleProgress.ProgressBar1.Maximum = dlg.FileNames.Length
        ' Clears the batch answers so a To All choice from an earlier batch does not carry over
        ' into this one.
        bAlwaysOverwrite = False
        bNeverOverwrite = False
        bAlwaysAutoRename = False
        bNeverAutoRename = False
        For Each fname As String In dlg.FileNames
            DialogSimpleProgress.ProgressBar1.Increment(1)
            ' The Boolean result is ignored; AddMediaItem reports database failures to the user
            ' itself.
            AddMediaItem(fname)
        Next
        Finally
        DialogSimpleProgress.Close()

        ' Activate gives focus back to Main once the progress dialog has closed, before Main is
        ' re-enabled.
        Main.Activate()
        Main.Enabled = True
        End Try

        ' Remembers the folder of the first selected file; for example, D:\Clips\a.mpg stores
        ' D:\Clips. Settings are written only when that folder differs from the saved one.
        If (0 <> dlg.FileNames.Count) Then
            Dim current_path As String = System.IO.Path.GetDirectoryName(dlg.FileNames.ElementAt(0))
            If (current_path <> My.Settings.LastFolder_Video) Then
                My.Settings.LastFolder_Video = current_path
                My.Settings.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Image counterpart of VideoAddFiles. It uses an image filter, its own last-folder setting and
    ''' AddImageItem for each file, and resets only the overwrite pair of flags.
    ''' </summary>
    Private Sub ImageAddFiles()
        Dim dlg As OpenFileDialog = New OpenFileDialog()
        Dim media_list As List(Of String) = New List(Of String)()

        dlg.Filter = "Image files |*.jpg;*.png;*.gif|All files|*.*"
        dlg.Multiselect = True
        dlg.RestoreDirectory = False
        dlg.InitialDirectory = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_Image)
        dlg.CheckPathExists = False

        Dim result As DialogResult = dlg.ShowDialog()
        If (result <> DialogResult.OK) Then
            Return
        End If

        'check file name for unsupported characters
        Const MAX_DISPLAY_NUMBER As Integer = 10
        Dim strInvalidFileName As String = ""
        Dim invalidCount As Integer = 0
        For Each s As String In dlg.FileNames
            ' Uses the same four-character check as the video path, so both paths refuse the same
            ' names.
            If (0 <= s.IndexOfAny(New Char() {"&", "'", ";", ","})) Then
                invalidCount = invalidCount + 1
                strInvalidFileName = strInvalidFileName + String.Format("{0}{1}", s, ControlChars.NewLine)
                If (invalidCount >= MAX_DISPLAY_NUMBER) Then
                    strInvalidFileName = strInvalidFileName + "..." + ControlChars.NewLine
                    Exit For
                End If
            End If
        Next
        If (0 <> strInvalidFileName.Length) Then
            Dim msg As String = ""
            msg = "One or more file names have unsupported characters, please rename." + ControlChars.NewLine
            msg = msg + "Ampersand(&), comma(,), semicolon(;) and apostrophe(') are not allowed." + ControlChars.NewLine + ControlChars.NewLine
            msg = msg + strInvalidFileName
            CodeProject.Dialog.MsgBox.Show(Main, msg)
            Return
        End If
        'refresh display
        Me.Refresh()

        Main.Enabled = False
        Try


        DialogSimpleProgress.Show(Main)

        DialogSimpleProgress.ProgressBar1.Value = 0
        DialogSimpleProgress.ProgressBar1.Maximum = dlg.FileNames.Length
        bAlwaysOverwrite = False
        bNeverOverwrite = False
        For Each fname As String In dlg.FileNames
            DialogSimpleProgress.ProgressBar1.Increment(1)
            ' Each image is checked for a duplicate, previewed and committed individually; a
            ' database failure on one file does not stop the loop.
            AddImageItem(fname)
        Next
        Finally
        DialogSimpleProgress.Close()

        Main.Activate()
        Main.Enabled = True
        End Try

        ' The image folder is saved separately from the video and music folders, so each dialog
        ' reopens where its own media was last picked.
        If (0 <> dlg.FileNames.Count) Then
            Dim current_path As String = System.IO.Path.GetDirectoryName(dlg.FileNames.ElementAt(0))
            If (current_path <> My.Settings.LastFolder_Image) Then
                My.Settings.LastFolder_Image = current_path
                My.Settings.Save()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds or overwrites one video row keyed by file name and commits it immediately. Returns True
    ''' when the file was added, overwritten or skipped by the user. Returns False only when the
    ''' database commit failed and the new preview was removed.
    ''' </summary>
    Private Function AddMediaItem(ByVal filepath As String) As Boolean

        Dim datatable As DTMedia = Main.DataManager.DataTableMedia
        Dim bOverwriteExisting As Boolean = False
        ' PreviewManager is used through its shared Instance; it creates and deletes the preview
        ' files whose paths are stored in column 11.
        Dim pmgr As PreviewManager = PreviewManager.Instance()

        Dim filename As String = System.IO.Path.GetFileName(filepath)
        ' Builds a DataTable.Select filter from the column name given by DTMedia.cIndex.file_name
        ' and the quoted file name. Only the name is compared, so two files with the same name in
        ' different folders count as one entry.
        Dim searchstring As String = DTMedia.cIndex.file_name.ToString + "='" + filename + "'"

        Dim rows As DataRow() = datatable.Table.Select(searchstring)

        ' A match means the name is already listed; when overwriting, only rows(0) is changed.
        If (0 <> rows.Length) Then
            ';/ if file already in table, ask for overwrite or not
            If (True = bNeverOverwrite) Then
                Return True
            ElseIf (True = bAlwaysOverwrite) Then
                bOverwriteExisting = True
            Else
                Dim msg As String = "File " & filename & " is already in table. Overwrite?"
                DialogAskOverwrite.tbMessage.Text = msg
                ' DialogAskOverwrite is a shared form instance. Its Result is read after the modal
                ' dialog closes, and the panel is repainted where the dialog covered it.
                DialogAskOverwrite.ShowDialog(Main)
                Me.Refresh()
                ' YesToAll also sets bAlwaysOverwrite, so later duplicates in the batch are
                ' overwritten without asking. NoToall sets bNeverOverwrite, so they are skipped
                ' silently.
                Select Case DialogAskOverwrite.Result
                    Case DialogAskOverwrite.CustomResult.Yes
                        bOverwriteExisting = True
                    Case DialogAskOverwrite.CustomResult.No
                        Return True
                    Case DialogAskOverwrite.CustomResult.YesToAll
                        bAlwaysOverwrite = True
                        bOverwriteExisting = True
                    Case DialogAskOverwrite.CustomResult.NoToall
                        bNeverOverwrite = True
                        Return True
                    ' Any other result, such as closing the dialog, is handled like No for this
                    ' file.
                    Case Else
                        Return True
                End Select
            End If

        End If

        'generate preview
        Dim numbuffers As Integer = 0
        ' The preview is created before the row is written so that its path can be stored; it is
        ' deleted again below if the commit fails. numbuffers, passed into this call, is stored in
        ' column 12 next to the path.
        Dim preview_path As String = pmgr.AutoGenerateOnePreview(filepath, 8, numbuffers)

        Dim bRollbackPreview As Boolean = False

        ' bOverwriteExisting is True only when a row with this name exists and either the prompt
        ' or an earlier To All answer chose overwrite.
        If (False = bOverwriteExisting) Then
            Dim r As DataRow = datatable.Table.NewRow
            ' Columns are set by position, so these indices must match the column order of the
            ' media table.
            r.Item(0) = filename 'DTMedia.file_name 'name
            r.Item(1) = filepath  'DTMedia.file_path 'path
            Dim filesize As Long = GetFileSize(filepath)
            r.Item(5) = filesize 'DTMedia.size 'file size
            r.Item(9) = Utilities.FormatBigNumber(filesize) 'DTMedia.size_display 'file size display
            r.Item(11) = preview_path 'DTMedia.preview_path 'preview path
            r.Item(12) = numbuffers 'DTMedia.num_buffers 
            datatable.Table.Rows.Add(r)
            Dim strErrorMsg As String = ""
            ' Each file is committed on its own. On failure, RejectChanges undoes every pending
            ' change in the table, not only this row, and the new preview is marked for removal.
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                bRollbackPreview = True
            End If
        Else
            ' Overwriting keeps the existing row and replaces its values in place, so the row
            ' keeps its identity in the table.
            Dim r As DataRow = rows(0) 'modify existing record
            r.Item(0) = filename 'DTMedia.file_name 'name
            r.Item(1) = filepath  'DTMedia.file_path 'path
            Dim filesize As Long = GetFileSize(filepath)
            r.Item(5) = filesize 'DTMedia.size 'file size
            r.Item(9) = Utilities.FormatBigNumber(filesize) 'DTMedia.size_display 'file size display
            ' The old preview path is read before column 11 is replaced. A DBNull becomes Nothing,
            ' so no delete is attempted for it.
            Dim old_preview_path As String = If(IsDBNull(r.Item(11)), Nothing, CStr(r.Item(11)))
            r.Item(11) = preview_path 'DTMedia.preview_path 'preview path
            r.Item(12) = numbuffers 'DTMedia.num_buffers 
            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                bRollbackPreview = True
            Else
                ' The superseded preview is removed only after the commit succeeds. If the commit
                ' fails, RejectChanges restores the old path and that file is still there.
                If (Not IsNothing(old_preview_path)) Then
                    pmgr.DeletePreview(old_preview_path)
                End If
            End If

        End If
        ' Runs after either branch; the new preview is removed whenever its row did not reach the
        ' database.
        If (True = bRollbackPreview) Then
            pmgr.DeletePreview(preview_path)
        End If

        Return Not (bRollbackPreview)

    End Function

    ''' <summary>
    ''' Length is read from disk when called. A missing file raises FileNotFoundException, which
    ''' propagates out of the add routine.
    ''' </summary>
    Private Function GetFileSize(ByVal MyFilePath As String) As Long
        ' Create a new FileInfo object.
        Dim MyFile As New System.IO.FileInfo(MyFilePath)
        ' Return the size of the file.
        Return MyFile.Length
    End Function

    ''' <summary>
    ''' Removes the rows selected in the video grid after a Yes/No confirmation, commits, and then
    ''' deletes their preview files. The media files the rows name stay on disk.
    ''' </summary>
    Private Sub VideoClearSelected()
        ' The selection is captured before the prompt, so the deletion acts on the rows selected
        ' when the button was clicked.
        Dim sel_r As List(Of DataRow) = Main.DGVVideos.GetSelectedRows()
        Dim datatable As DTMedia = Main.DGVVideos.CCMDT
        If (Windows.Forms.DialogResult.Yes = CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete the selected item(s) from the table?  The actual file on computer will not be deleted.", "", MessageBoxButtons.YesNo)) Then
            Dim filenames As List(Of String) = New List(Of String)()

            For Each r As DataRow In sel_r
                ' Preview paths are gathered before Delete, because a row marked deleted no longer
                ' exposes its current values.
                If (False = IsDBNull(r.Item(11))) Then
                    filenames.Add(r.Item(11))
                End If
                ' Delete only marks the row; the removal reaches the database through
                ' ApplyChangesToDB below.
                r.Delete()
            Next

            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                ' On failure the deletions are rolled back and the previews are kept, because the
                ' restored rows still point to them.
                datatable.Table.RejectChanges()
                Return
            End If

            'delete preview
            For Each s As String In filenames
                ' Previews are deleted only once the commit has succeeded.
                PreviewManager.Instance.DeletePreview(s)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as VideoClearSelected, but over every row of the table behind the
    ''' video grid, not just the selected ones.
    ''' </summary>
    Private Sub VideoClearAll()
        ' Works on the table bound to Main.DGVVideos through CCMDT, while AddMediaItem writes
        ' through Main.DataManager.DataTableMedia.
        Dim datatable As DTMedia = Main.DGVVideos.CCMDT
        If (Windows.Forms.DialogResult.Yes = CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete all the files from the table?  The actual files on computer will not be deleted.", "", MessageBoxButtons.YesNo)) Then
            Dim filenames As List(Of String) = New List(Of String)()

            For Each r As DataRow In datatable.Table.Rows
                If (False = IsDBNull(r.Item(11))) Then
                    filenames.Add(r.Item(11))
                End If
                r.Delete()
            Next

            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                Return
            End If

            'delete preview
            For Each s As String In filenames
                PreviewManager.Instance.DeletePreview(s)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Image version of VideoClearSelected, working on the image grid and DTImages. Column 11 again
    ''' holds the preview path that is removed after a successful commit.
    ''' </summary>
    Private Sub ImageClearSelected()
        Dim sel_r As List(Of DataRow) = Main.DGVImages.GetSelectedRows()
        Dim datatable As DTImages = Main.DGVImages.CCMDT
        If (Windows.Forms.DialogResult.Yes = CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete the selected item(s) from the table?  The actual file on computer will not be deleted.", "", MessageBoxButtons.YesNo)) Then
            Dim filenames As List(Of String) = New List(Of String)()

            For Each r As DataRow In sel_r
                If (False = IsDBNull(r.Item(11))) Then
                    filenames.Add(r.Item(11))
                End If
                r.Delete()
            Next

            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                Return
            End If

            'delete preview
            For Each s As String In filenames
                PreviewManager.Instance.DeletePreview(s)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears every image row and then the previews they listed, under the same commit-or-reject
    ''' rule as the video version.
    ''' </summary>
    Private Sub ImageClearAll()
        Dim datatable As DTImages = Main.DGVImages.CCMDT
        If (Windows.Forms.DialogResult.Yes = CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete all the files from the table?  The actual files on computer will not be deleted.", "", MessageBoxButtons.YesNo)) Then
            Dim filenames As List(Of String) = New List(Of String)()

            For Each r As DataRow In datatable.Table.Rows
                If (False = IsDBNull(r.Item(11))) Then
                    filenames.Add(r.Item(11))
                End If
                r.Delete()
            Next

            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                Return
            End If

            'delete preview
            For Each s As String In filenames
                PreviewManager.Instance.DeletePreview(s)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Image counterpart of AddMediaItem. Duplicates are found with Rows.Find, which searches the
    ''' table's primary key, so this relies on the image table being keyed by file name; Find throws
    ''' on a table without a primary key. No buffer count is stored.
    ''' </summary>
    Private Function AddImageItem(ByVal filepath As String) As Boolean

        Dim datatable As DTImages = Main.DataManager.DataTableImages
        Dim bOverwriteExisting As Boolean = False
        Dim pmgr As PreviewManager = PreviewManager.Instance()

        Dim filename As String = System.IO.Path.GetFileName(filepath)
        Dim r As DataRow = datatable.Table.Rows.Find(filename)
        If (Not (IsNothing(r))) Then
            ';/ if file already in table, ask for overwrite or not
            If (True = bNeverOverwrite) Then
                Return True
            ElseIf (True = bAlwaysOverwrite) Then
                bOverwriteExisting = True
            Else
                Dim msg As String = "File " & filename & " is already in table. Overwrite?"
                DialogAskOverwrite.tbMessage.Text = msg
                DialogAskOverwrite.ShowDialog(Main)
                Me.Refresh()
                Select Case DialogAskOverwrite.Result
                    Case DialogAskOverwrite.CustomResult.Yes
                        bOverwriteExisting = True
                    Case DialogAskOverwrite.CustomResult.No
                        Return True
                    Case DialogAskOverwrite.CustomResult.YesToAll
                        bAlwaysOverwrite = True
                        bOverwriteExisting = True
                    Case DialogAskOverwrite.CustomResult.NoToall
                        bNeverOverwrite = True
                        Return True
                    Case Else
                        Return True
                End Select
            End If

        End If
        'generate preview
        Dim preview_path As String = pmgr.GenerateImagePreview(filepath)

        Dim bRollbackPreview As Boolean = False
        ' The image preview comes from GenerateImagePreview, and a failed commit deletes it again
        ' at the end, as in AddMediaItem.
        If (False = bOverwriteExisting) Then

            Dim nr As DataRow = datatable.Table.NewRow
            nr.Item(0) = filename 'DTMedia.file_name 'name
            nr.Item(1) = filepath  'DTMedia.file_path 'path
            Dim filesize As Long = GetFileSize(filepath)
            nr.Item(5) = filesize 'DTMedia.size 'file size
            nr.Item(9) = Utilities.FormatBigNumber(filesize) 'DTMedia.size_display 'file size display
            nr.Item(11) = preview_path 'DTMedia.preview_path 'preview path
            datatable.Table.Rows.Add(nr)
            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                bRollbackPreview = True
            End If

        Else
            ' r is the row found by Rows.Find. Writing column 0 sets the key to the same name it
            ' already had.
            r.Item(0) = filename 'DTMedia.file_name 'name
            r.Item(1) = filepath  'DTMedia.file_path 'path
            Dim filesize As Long = GetFileSize(filepath)
            r.Item(5) = filesize 'DTMedia.size 'file size
            r.Item(9) = Utilities.FormatBigNumber(filesize) 'DTMedia.size_display 'file size display
            Dim old_preview_path As String = If(IsDBNull(r.Item(11)), Nothing, CStr(r.Item(11)))
            r.Item(11) = preview_path 'DTMedia.preview_path 'preview path
            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                bRollbackPreview = True
            ElseIf (Not IsNothing(old_preview_path)) Then
                pmgr.DeletePreview(old_preview_path)
            End If

        End If
        If (True = bRollbackPreview) Then
            pmgr.DeletePreview(preview_path)
        End If

    End Function

    'public interface for adding images, to be used in UC preview panel 
    Public Sub ExternalImageAddFiles(ByVal owner As Windows.Forms.IWin32Window)
        ' Adds images for a caller outside this panel. Unlike ImageAddFiles, it sets no starting
        ' folder, does not check names for the four characters, leaves Main enabled and does not
        ' update the last-folder setting.
        Dim dlg As OpenFileDialog = New OpenFileDialog()
        Dim media_list As List(Of String) = New List(Of String)()

        dlg.Filter = "Image files |*.jpg;*.png;*.gif|All files|*.*"
        dlg.Multiselect = True

        Dim result As DialogResult = dlg.ShowDialog()
        If (result <> DialogResult.OK) Then
            Return
        End If

        Try
        ' The progress dialog is parented to owner rather than Main, so it stays over the calling
        ' window.
        DialogSimpleProgress.Show(owner)

        DialogSimpleProgress.ProgressBar1.Value = 0
        DialogSimpleProgress.ProgressBar1.Maximum = dlg.FileNames.Length
        ' Resets the shared overwrite flags, so a To All answer from an earlier batch, whichever
        ' path started it, does not apply here.
        bAlwaysOverwrite = False
        bNeverOverwrite = False
        For Each fname As String In dlg.FileNames
            DialogSimpleProgress.ProgressBar1.Increment(1)
            ' ExternalAddImageItem differs from AddImageItem only in the window used as owner for
            ' its prompt and error messages.
            ExternalAddImageItem(owner, fname)
        Next
        Finally
        DialogSimpleProgress.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same add-or-overwrite and rollback logic as AddImageItem, with the overwrite
    ''' prompt and database errors shown over owner. It shares the panel's overwrite flags, which
    ''' ExternalImageAddFiles resets for each batch.
    ''' </summary>
    Private Function ExternalAddImageItem(ByVal owner As Windows.Forms.IWin32Window, ByVal filepath As String) As Boolean

        Dim datatable As DTImages = Main.DataManager.DataTableImages
        Dim bOverwriteExisting As Boolean = False
        Dim pmgr As PreviewManager = PreviewManager.Instance()

        Dim filename As String = System.IO.Path.GetFileName(filepath)
        Dim r As DataRow = datatable.Table.Rows.Find(filename)
        If (Not (IsNothing(r))) Then
            ';/ if file already in table, ask for overwrite or not
            If (True = bNeverOverwrite) Then
                Return True
            ElseIf (True = bAlwaysOverwrite) Then
                bOverwriteExisting = True
            Else
                Dim msg As String = "File " & filename & " is already in table. Overwrite?"
                DialogAskOverwrite.tbMessage.Text = msg
                DialogAskOverwrite.ShowDialog(owner)
                ' Refresh repaints this panel, not the owner window, after the prompt closes.
                Me.Refresh()
                Select Case DialogAskOverwrite.Result
                    Case DialogAskOverwrite.CustomResult.Yes
                        bOverwriteExisting = True
                    Case DialogAskOverwrite.CustomResult.No
                        Return True
                    Case DialogAskOverwrite.CustomResult.YesToAll
                        bAlwaysOverwrite = True
                        bOverwriteExisting = True
                    Case DialogAskOverwrite.CustomResult.NoToall
                        bNeverOverwrite = True
                        Return True
                    Case Else
                        Return True
                End Select
            End If

        End If
        'generate preview
        Dim preview_path As String = pmgr.GenerateImagePreview(filepath)

        Dim bRollbackPreview As Boolean = False
        If (False = bOverwriteExisting) Then

            Dim nr As DataRow = datatable.Table.NewRow
            nr.Item(0) = filename 'DTMedia.file_name 'name
            nr.Item(1) = filepath  'DTMedia.file_path 'path
            Dim filesize As Long = GetFileSize(filepath)
            nr.Item(5) = filesize 'DTMedia.size 'file size
            nr.Item(9) = Utilities.FormatBigNumber(filesize) 'DTMedia.size_display 'file size display
            nr.Item(11) = preview_path 'DTMedia.preview_path 'preview path
            datatable.Table.Rows.Add(nr)
            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(owner, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                bRollbackPreview = True
            End If

        Else
            r.Item(0) = filename 'DTMedia.file_name 'name
            r.Item(1) = filepath  'DTMedia.file_path 'path
            Dim filesize As Long = GetFileSize(filepath)
            r.Item(5) = filesize 'DTMedia.size 'file size
            r.Item(9) = Utilities.FormatBigNumber(filesize) 'DTMedia.size_display 'file size display
            Dim old_preview_path As String = If(IsDBNull(r.Item(11)), Nothing, CStr(r.Item(11)))
            r.Item(11) = preview_path 'DTMedia.preview_path 'preview path
            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(owner, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                bRollbackPreview = True
            ElseIf (Not IsNothing(old_preview_path)) Then
                pmgr.DeletePreview(old_preview_path)
            End If

        End If
        If (True = bRollbackPreview) Then
            pmgr.DeletePreview(preview_path)
        End If

    End Function


    ''' <summary>
    ''' Music version of the add flow, restricted to .mp3 files. It has its own last-folder setting
    ''' and calls AddMusicItem for each file.
    ''' </summary>
    Private Sub MusicAddFiles()
        Dim dlg As OpenFileDialog = New OpenFileDialog()
        Dim media_list As List(Of String) = New List(Of String)()

        ' The filter offers only an .mp3 entry, with no All files choice.
        dlg.Filter = "MP3 files (*.mp3) |*.mp3"
        dlg.Multiselect = True
        dlg.RestoreDirectory = False
        dlg.InitialDirectory = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_Music)
        dlg.CheckPathExists = False

        Dim result As DialogResult = dlg.ShowDialog()
        If (result <> DialogResult.OK) Then
            Return
        End If

        'check file name for unsupported characters
        Const MAX_DISPLAY_NUMBER As Integer = 10
        Dim strInvalidFileName As String = ""
        Dim invalidCount As Integer = 0
        For Each s As String In dlg.FileNames
            If (0 <= s.IndexOfAny(New Char() {"&", "'", ";", ","})) Then
                invalidCount = invalidCount + 1
                strInvalidFileName = strInvalidFileName + String.Format("{0}{1}", s, ControlChars.NewLine)
                If (invalidCount >= MAX_DISPLAY_NUMBER) Then
                    strInvalidFileName = strInvalidFileName + "..." + ControlChars.NewLine
                    Exit For
                End If
            End If
        Next
        If (0 <> strInvalidFileName.Length) Then
            Dim msg As String = ""
            msg = "One or more file names have unsupported characters, please rename." + ControlChars.NewLine
            msg = msg + "Ampersand(&), comma(,), semicolon(;) and apostrophe(') are not allowed." + ControlChars.NewLine + ControlChars.NewLine
            msg = msg + strInvalidFileName
            CodeProject.Dialog.MsgBox.Show(Main, msg)
            Return
        End If
        'refresh display
        Me.Refresh()

        Main.Enabled = False
        Try


        DialogSimpleProgress.Show(Main)

        DialogSimpleProgress.ProgressBar1.Value = 0
        DialogSimpleProgress.ProgressBar1.Maximum = dlg.FileNames.Length
        bAlwaysOverwrite = False
        bNeverOverwrite = False
        For Each fname As String In dlg.FileNames
            DialogSimpleProgress.ProgressBar1.Increment(1)
            AddMusicItem(fname)
        Next
        Finally
        DialogSimpleProgress.Close()

        Main.Activate()
        Main.Enabled = True
        End Try

        If (0 <> dlg.FileNames.Count) Then
            Dim current_path As String = System.IO.Path.GetDirectoryName(dlg.FileNames.ElementAt(0))
            If (current_path <> My.Settings.LastFolder_Music) Then
                My.Settings.LastFolder_Music = current_path
                My.Settings.Save()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Adds or overwrites one music row. No preview file is made: column 11 gets an empty string,
    ''' and column 12 holds the duration from GetMP3Duration instead of a buffer count.
    ''' </summary>
    Private Function AddMusicItem(ByVal filepath As String) As Boolean

        Dim datatable As DTMusic = Main.DataManager.DataTableMusic
        Dim bOverwriteExisting As Boolean = False
        Dim pmgr As PreviewManager = PreviewManager.Instance()

        Dim filename As String = System.IO.Path.GetFileName(filepath)
        ' Music duplicates are also found by primary key with Rows.Find, so the music table must
        ' be keyed by file name too.
        Dim r As DataRow = datatable.Table.Rows.Find(filename)
        If (Not (IsNothing(r))) Then
            ';/ if file already in table, ask for overwrite or not
            If (True = bNeverOverwrite) Then
                Return True
            ElseIf (True = bAlwaysOverwrite) Then
                bOverwriteExisting = True
            Else
                Dim msg As String = "File " & filename & " is already in table. Overwrite?"
                DialogAskOverwrite.tbMessage.Text = msg
                DialogAskOverwrite.ShowDialog(Main)
                Me.Refresh()
                Select Case DialogAskOverwrite.Result
                    Case DialogAskOverwrite.CustomResult.Yes
                        bOverwriteExisting = True
                    Case DialogAskOverwrite.CustomResult.No
                        Return True
                    Case DialogAskOverwrite.CustomResult.YesToAll
                        bAlwaysOverwrite = True
                        bOverwriteExisting = True
                    Case DialogAskOverwrite.CustomResult.NoToall
                        bNeverOverwrite = True
                        Return True
                    Case Else
                        Return True
                End Select
            End If
        End If

        'retrieve duration from mp3
        Dim duration As Integer = 0
        ' Read once before branching, so the new-row path and the overwrite path store the same
        ' value.
        duration = pmgr.GetMP3Duration(filepath)

        If (False = bOverwriteExisting) Then
            Dim nr As DataRow = datatable.Table.NewRow
            nr.Item(0) = filename 'DTMedia.file_name 'name
            nr.Item(1) = filepath  'DTMedia.file_path 'path
            Dim filesize As Long = GetFileSize(filepath)
            nr.Item(5) = filesize 'DTMedia.size 'file size
            nr.Item(9) = Utilities.FormatBigNumber(filesize) 'DTMedia.size_display 'file size display
            ' An empty string rather than DBNull marks the absence of a preview; the music clear
            ' routines never read this column.
            nr.Item(11) = "" 'DTMedia.preview_path 'music has no preview
            nr.Item(12) = duration 'DTMedia.num_buffers 'unit is seconds
            datatable.Table.Rows.Add(nr)
            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                ' A failed commit only rejects the changes; with no preview file created, nothing
                ' else needs undoing.
                datatable.Table.RejectChanges()
            End If
        Else
            r.Item(0) = filename 'DTMedia.file_name 'name
            r.Item(1) = filepath  'DTMedia.file_path 'path
            Dim filesize As Long = GetFileSize(filepath)
            r.Item(5) = filesize 'DTMedia.size 'file size
            r.Item(9) = Utilities.FormatBigNumber(filesize) 'DTMedia.size_display 'file size display
            Dim old_preview_path As String = If(IsDBNull(r.Item(11)), Nothing, CStr(r.Item(11)))
            r.Item(11) = "" 'DTMedia.preview_path 'preview path
            r.Item(12) = duration 'DTMedia.num_buffers 
            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
            End If
        End If
    End Function

    ''' <summary>
    ''' Deletes the selected music rows after confirmation and commits. Unlike the video and image
    ''' versions, no preview paths are gathered, since music rows store none.
    ''' </summary>
    Private Sub MusicClearSelected()
        Dim sel_r As List(Of DataRow) = Main.DGVMusic.GetSelectedRows()
        Dim datatable As DTMusic = Main.DGVMusic.CCMDT
        If (Windows.Forms.DialogResult.Yes = CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete the selected item(s) from the table?  The actual file on computer will not be deleted.", "", MessageBoxButtons.YesNo)) Then

            For Each r As DataRow In sel_r
                r.Delete()
            Next

            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                Return
            End If

       End If
    End Sub

    ''' <summary>
    ''' Marks every music row deleted and commits, rejecting all pending table changes if the
    ''' database write fails.
    ''' </summary>
    Private Sub MusicClearAll()
        Dim datatable As DTMusic = Main.DGVMusic.CCMDT
        If (Windows.Forms.DialogResult.Yes = CodeProject.Dialog.MsgBox.Show(Me, "Are you sure you want to delete all the files from the table?  The actual files on computer will not be deleted.", "", MessageBoxButtons.YesNo)) Then


            For Each r As DataRow In datatable.Table.Rows
                r.Delete()
            Next

            Dim strErrorMsg As String = ""
            If (False = datatable.ApplyChangesToDB(strErrorMsg)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "database error! " + strErrorMsg, "")
                datatable.Table.RejectChanges()
                Return
            End If

       End If
    End Sub

End Class
