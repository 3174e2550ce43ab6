''' <summary>
''' Publishes a schedule to a folder the user picks, typically an SD card, and shows progress while
''' its media files are copied. Load fills the schedule list and hooks up a FileCopier. The Publish
''' button checks the target folder, saves it as the last used folder, disables the inputs and calls
''' DoPublish. DoPublish resolves the schedule, copies pictures at once into a Picture subfolder,
''' and hands videos and music to the copier for Video and Music subfolders. CopyComplete then
''' re-enables the dialog and reports the result. While the inputs are disabled, mbAllowClose blocks
''' closing, and a close attempt offers to cancel the copier instead.
''' </summary>
Public Class DialogSchedulePublish
    ''' <summary>
    ''' The single instance that RunDialog shows, so field values such as the initial schedule are
    ''' set on this object rather than on the caller's instance.
    ''' </summary>
    Private Shared DLG As New DialogSchedulePublish

    ''' <summary>
    ''' Kept in step with the inputs by EnableItems and read by FormClosing, so the form can be
    ''' closed exactly when the inputs are enabled.
    ''' </summary>
    Private mbAllowClose As Boolean = True 'no closing while doing copy

    ''' <summary>
    ''' Nonzero once Cancel has run. DoPublish checks it only once, after the picture copy.
    ''' </summary>
    Private m_bCancel As Integer = 0
    Private mLayoutTempPaths As List(Of String)

    ''' <summary>
    ''' Set by RunDialog before the dialog is shown and read at Load to preselect that schedule.
    ''' </summary>
    Private m_InitialSchedule As String = ""

    ''' <summary>
    ''' Created at Load. Its ProgressUpdate and CopyComplete events drive the progress bar and the
    ''' end of a publish, and the handlers marshal to the UI thread with Invoke when needed.
    ''' </summary>
    Private mFC As FileCopier

    Private m_LastRoot As String = ""


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click

        ' Done automatically

    End Sub


    ''' <summary>
    ''' Works on the shared DLG, not Me, and returns whatever DialogResult that form closes with.
    ''' </summary>
    Public Function RunDialog(ByVal initialSchedule As String) As System.Windows.Forms.DialogResult

        DLG.m_InitialSchedule = initialSchedule
        Return DLG.ShowDialog()

    End Function

    Private Sub DialogSchedulePublish_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        FillSchedules(m_InitialSchedule)

        Me.ProgressBar1.Value = 0

        mFC = New FileCopier
        AddHandler mFC.CopyComplete, AddressOf CopyComplete
        ' AddressOf UpdateProgress binds to whichever of the two overloads matches the
        ' ProgressUpdate event's signature.
        AddHandler mFC.ProgressUpdate, AddressOf UpdateProgress

    End Sub

    Private Sub FillSchedules(ByVal initialSchedule As String)


        ' A fresh item holding only the wanted name. The IndexOf lookup below finds it in the list
        ' only if CBoxItem equality matches on that name.
        Dim listVal As New CBoxItem(initialSchedule, "", Nothing)

        Dim coll As New List(Of CBoxItem)
        Me.cboxSchedule.Items.Clear()


        For Each R As DataRow In Main.DataManager.DataTableScheduleInfo2.Table.Rows
            ' Missing values come back as "?", so every row still yields an item.
            Dim n As String = Main.DataManager.DataTableScheduleInfo2.GetData(R, DTScheduleInfo2.cIndex.schedule_name, "?")
            Dim f As String = Main.DataManager.DataTableScheduleInfo2.GetData(R, DTScheduleInfo2.cIndex.description, "?")
            Dim s As New CBoxItem(n, CBoxItem.MakeFriendlyName(n, f), Nothing)

            coll.Add(s)

        Next

        ' Sort the items.
        Dim item_comparer As New CBoxItem.CBoxItemComparer
        coll.Sort(item_comparer)

        ' Add the items to the ComboBox.
        Me.cboxSchedule.Items.AddRange(coll.ToArray)

        Dim idx As Integer = -1

        If Not IsNothing(listVal) Then idx = Me.cboxSchedule.Items.IndexOf(listVal)


        ' Falls back to the first sorted item when the initial schedule is absent. For example,
        ' with 3 rows and an unknown name, idx becomes 0; with no rows, nothing is selected and
        ' DoPublish later reports that the schedule was not found.
        If idx < 0 Then
            If Main.DataManager.DataTableScheduleInfo2.Table.Rows.Count <> 0 Then
                idx = 0
            End If

        End If
        If idx >= 0 Then Me.cboxSchedule.SelectedIndex = idx


    End Sub



    Private Sub btnCopyToFlashDrive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPublish.Click

        Using FBD As New FolderBrowserDialog

        FBD.ShowNewFolderButton = True
        FBD.Description = "Select empty SD card (or empty folder) where schedule and video and layout files are to be copied."

        ' Starts browsing from the saved last folder, as resolved by LastFolderSupport.
        FBD.SelectedPath = LastFolderSupport.GetLastFolder(My.Settings.LastFolder_SchedulePublish)

        If FBD.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim di As New IO.DirectoryInfo(FBD.SelectedPath)

            ' Any file at any depth, even inside a subfolder, triggers the overwrite warning.
            Dim fiArr As IO.FileInfo() = GetAccessibleFiles(di).ToArray()

            ' has at least one file
            If fiArr.Length <> 0 Then
                Dim msg As String = "Warning! Destination contains files. Some files may be overwritten."

                Dim res As DialogResult = CodeProject.Dialog.MsgBox.Show(Me, msg, _
                                                      "", MessageBoxButtons.OKCancel)
                If res = DialogResult.Cancel Then
                    Return
                End If

            End If

            ' Only writes and saves the setting when the folder actually changed.
            If Not My.Settings.LastFolder_SchedulePublish = FBD.SelectedPath Then
                My.Settings.LastFolder_SchedulePublish = FBD.SelectedPath
                My.Settings.Save()

            End If

            ' Inputs are disabled before publishing. A False result means no async copy is
            ' running, so they are re-enabled here; on True they stay disabled until CopyComplete
            ' runs.
            EnableItems(False)

            If Not DoPublish(FBD.SelectedPath) Then
                EnableItems(True)
            End If

            ' Recorded whatever the outcome of the publish.
            m_LastRoot = FBD.SelectedPath

        End If
        End Using

    End Sub


    ' Lists files at any depth, skipping folders that cannot be read.
    Friend Shared Function GetAccessibleFiles(ByVal di As IO.DirectoryInfo) As List(Of IO.FileInfo)
        ' If GetFiles is refused, this level contributes nothing. If it is GetDirectories that is
        ' refused, the files already listed are kept. For example, a root with 2 files and one
        ' locked subfolder returns those 2 files. Exceptions other than
        ' UnauthorizedAccessException propagate.
        Dim files As New List(Of IO.FileInfo)
        Try
            files.AddRange(di.GetFiles("*.*"))
            For Each subDir As IO.DirectoryInfo In di.GetDirectories()
                files.AddRange(GetAccessibleFiles(subDir))
            Next
        Catch ex As UnauthorizedAccessException
        End Try
        Return files
    End Function

    ' Converts from something like "abc.xml - 7/7/2009 9:03:18 PM" to "abc.xml"
    Private Function GetPLNameFromFriendlyName(ByVal FriendlyName As String) As String

        ' Cuts at the first " - ". Requiring idx > 0 leaves a name that starts with " - "
        ' unchanged, and "a.xml - x" becomes "a.xml".
        Dim idx As Integer = FriendlyName.IndexOf(" - ")
        Dim plname As String = FriendlyName
        If idx > 0 Then
            plname = FriendlyName.Remove(idx)

        End If
        Return plname

    End Function

    Private Delegate Sub UpdateProgressDelgate(ByVal percent As Integer)

    Public Sub UpdateProgress(ByVal percent As Integer)
        ' Invoke blocks the calling thread until the UI thread has set the bar. The value must lie
        ' within the bar's Minimum and Maximum, or setting Value throws.
        If Me.InvokeRequired Then
            Dim d As New UpdateProgressDelgate(AddressOf UpdateProgress)

            Me.Invoke(d, New Object() {percent})
        Else

            Me.ProgressBar1.Value = percent
        End If
    End Sub

    Private Sub EnableItems(ByVal enable As Boolean)

        Me.cboxSchedule.Enabled = enable
        Me.lblPlaylist.Enabled = enable
        Me.tbHelp.Enabled = enable

        Me.btnPublish.Enabled = enable

        Me.mbAllowClose = enable

    End Sub

    Private Sub DialogSchedulePublish_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' While publishing, the close is always refused. Answering Yes only asks the copier to
        ' cancel, and the form becomes closable again once EnableItems(True) runs.
        If Me.mbAllowClose = False Then
            e.Cancel = True
            If CodeProject.Dialog.MsgBox.Show(Me, "Cancel publish?", _
            "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                Me.mFC.Cancel()
            End If
        End If

    End Sub

    Private Sub CopyFileWithProgress(ByVal src As String, ByVal dest As String)

        ' FileMode.Create truncates an existing destination file before the byte-by-byte copy.
        Using sr As New IO.FileStream(src, IO.FileMode.Open)
        Using ds As New IO.FileStream(dest, IO.FileMode.Create)

        ' The loop index runs 0 to Length-1, so an empty source runs no iterations.
        Dim sz As Long = sr.Length - 1

        For i As Long = 0 To sz

            ds.WriteByte(CByte(sr.ReadByte))

            ' Reports every 1000 bytes using floating division. For a 5000-byte file, sz is 4999
            ' and i=1000 gives CInt(100000/4999) = 20. The last report is at i=4000 (80), not 100.
            If (i Mod 1000) = 0 Then
                UpdateProgress(CInt((i * 100) / sz))
            End If

        Next
        End Using
        End Using

    End Sub


#Region "Multithreaded operations"

    Private Class ThreadParms
        Public plo As PlayListObj

        Public DestDir As String

        Public lcanvas As LayoutLib.LayoutCanvas

        Public enableTemplate As Boolean

    End Class

    Public Sub Cancel()
        ' Boolean True converts to -1, which IsCanceled treats as cancelled because only nonzero
        ' is tested.
        System.Threading.Interlocked.Exchange(m_bCancel, True)
    End Sub

    Public Function IsCanceled() As Boolean
        Return (System.Threading.Interlocked.Read(m_bCancel) <> 0)

    End Function

#End Region

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        HelpManager.ShowHelp(IO.Path.Combine("publishing", "index.html#publishing-schedules"))


    End Sub

#Region "Copy with Progress"

    Private Delegate Sub UpdateProgressDelegate(ByVal filename As String, ByVal totalPercent As Integer, ByVal filePercent As Integer)


    ''' <summary>
    ''' Only totalPercent reaches the bar; filename and filePercent are ignored.
    ''' </summary>
    Public Sub UpdateProgress(ByVal filename As String, ByVal totalPercent As Integer, ByVal filePercent As Integer)
        If Me.InvokeRequired Then
            Dim d As New UpdateProgressDelegate(AddressOf UpdateProgress)
            Me.Invoke(d, New Object() {filename, totalPercent, filePercent})

        Else
            Me.ProgressBar1.Value = totalPercent
        End If
    End Sub

    Private Delegate Sub CopyCompleteDelegate(ByVal success As Boolean, ByVal errlist As List(Of String))


    ''' <summary>
    ''' Runs at the end of an async copy via the copier's event. DoPublish also calls it directly
    ''' when there is nothing to copy asynchronously.
    ''' </summary>
    Public Sub CopyComplete(ByVal success As Boolean, ByVal errlist As List(Of String))

        If Me.InvokeRequired Then
            Dim d As New CopyCompleteDelegate(AddressOf CopyComplete)
            Me.Invoke(d, New Object() {success, errlist})
        Else

            ' Forces the bar to 100 and re-enables the inputs, which also allows closing again.
            UpdateProgress(100)
            EnableItems(True)


            If Not success Then

                Dim msg As String = ""
                ' Errors are joined one per line. A failure with an empty list shows an empty
                ' message.
                For Each line As String In errlist
                    msg += line
                    msg += vbCrLf
                Next

                DialogLongMessage.SetTitleAndMessage("Publish error!", msg)
                DialogLongMessage.ShowDialog()


            Else

                Dim res As DialogResult = CodeProject.Dialog.MsgBox.Show("Published succeeded!", "")

            End If

        End If

    End Sub

#End Region

#Region "Public"

    ''' <summary>
    ''' Returns True only when a video or music copy was started on mFC. Every other path returns
    ''' False, including the no-copy path, which has already reported success through CopyComplete.
    ''' </summary>
    Private Function DoPublish(ByVal DestDir As String) As Boolean

        Dim log As New List(Of String)

        ' Find the schedule
        If IsNothing(Me.cboxSchedule.SelectedItem) Then
            Dim resNone As DialogResult = CodeProject.Dialog.MsgBox.Show("Schedule not found, publish failed!", "")
            Return False
        End If
        ' The item's Name is the raw schedule name, used unchanged as the primary key for
        ' Rows.Find, which needs the table to have a primary key.
        Dim plFriendlyName As String = CType(Me.cboxSchedule.SelectedItem, CBoxItem).Name
        Dim plName As String = plFriendlyName

        Dim dt As DTScheduleInfo2 = Main.DataManager.DataTableScheduleInfo2
        Dim R As DataRow = dt.Table.Rows.Find(plName)

        If IsNothing(R) Then
            ' Not found?
            Dim res As DialogResult = CodeProject.Dialog.MsgBox.Show("Schedule not found, publish failed!", "")
            Return False
        End If

        ' The schedule itself is stored serialized in the row. An absent value is passed as "".
        Dim p2 As WebLoaderProject2 = WebLoaderProject2.DeSerialize(dt.GetData(R, DTScheduleInfo2.cIndex.schedule_data, ""))

        Dim fileList As New List(Of String)
        Dim fileListPicture As New List(Of String)
        Dim musicList As New List(Of String)


        ' Fills the video, picture and music lists, and logs problems in log. Any log entry aborts
        ' the publish before anything is copied into subfolders.
        SchedulerUtil.DoPublish2(plFriendlyName, p2, DestDir, fileList, fileListPicture, musicList, log)

        If log.Count <> 0 Then

            EnableItems(True)

            Dim msg As String = ""
            For Each line As String In log
                msg += line
                msg += vbCrLf
            Next

            DialogLongMessage.SetTitleAndMessage("Publish error!", msg)
            DialogLongMessage.ShowDialog()

            Return False

        End If


        Dim destDirError As Boolean = False

        ' verify output dir
        Try
            ' A malformed path makes the constructor throw, and a missing folder gives Exists =
            ' False. Both cases are reported the same way.
            Dim di As New IO.DirectoryInfo(DestDir)

            If Not di.Exists Then
                destDirError = True
            End If

        Catch ex As Exception
            destDirError = True
        End Try

        If destDirError Then
            DialogLongMessage.SetTitleAndMessage("Publish error!", "Error reading ouput directory " & DestDir)
            DialogLongMessage.ShowDialog()
            Return False

        End If


        ' Shared by the Picture, Video and Music steps. Once set it stays set, so later steps skip
        ' their copy and the next check returns False.
        Dim dirCreate As Boolean = False

        If fileListPicture.Count <> 0 Then
            Dim pictureDirectory = (String.Format("{0}\Picture", DestDir))

            ' Create picture subdirectory if necessary
            If Not System.IO.Directory.Exists(pictureDirectory) Then

                Try
                    System.IO.Directory.CreateDirectory(pictureDirectory)

                Catch ex As Exception
                    log.Add(String.Format("Failed to create {0} directory: ", pictureDirectory))
                    dirCreate = True

                End Try

            End If

            ' copy pictures with synchronous copy
            For Each pictureFilePath In fileListPicture
                Dim pictureFileName = System.IO.Path.GetFileName(pictureFilePath)

                Try
                    ' Synchronous on the UI thread, overwriting existing files. Only the file name
                    ' is kept, so two pictures with the same name from different folders end up as
                    ' one file, the later one winning. A failed copy is logged and the loop moves
                    ' on.
                    System.IO.File.Copy(pictureFilePath, _
                        String.Format("{0}\{1}", pictureDirectory, pictureFileName), True)

                Catch ex As Exception
                    log.Add(String.Format("Unable to copy {0} ", pictureFilePath))

                End Try
            Next

        End If

        ' The only cancel check in this method, between the picture copy and the async copies.
        If IsCanceled() Then
            Return False

        End If

        If dirCreate Then
            Dim res As DialogResult = CodeProject.Dialog.MsgBox.Show("Failed to create directory!", "")

            Return (False)

        End If

        ' Start copying the checked files async

        If fileList.Count <> 0 Then

            ' First make the 'Video' dir
            Dim videoDirectory = (String.Format("{0}\Video", DestDir))

            ' Create video subdirectoy if necessary
            If Not System.IO.Directory.Exists(videoDirectory) Then

                Try
                    System.IO.Directory.CreateDirectory(videoDirectory)

                Catch ex As Exception
                    log.Add(String.Format("Failed to create {0} directory: ", videoDirectory))
                    dirCreate = True

                End Try

            End If

            If dirCreate = False Then

                ' ClearCancel is called before each DoCopy so the copier starts from a fresh
                ' cancel state.
                Me.mFC.ClearCancel()

                ' Returns while the copy runs; completion and errors arrive through CopyComplete.
                Me.mFC.DoCopy(fileList, videoDirectory)

            End If

        End If

        If dirCreate Then
            Dim res As DialogResult = CodeProject.Dialog.MsgBox.Show("Failed to create directory!", "")
            Return (False)

        End If

        ' Start music copying the checked files async

        If musicList.Count <> 0 Then

            ' First make the 'Music' dir
            Dim MusicDirectory = (String.Format("{0}\Music", DestDir))

            ' Create music subdirectory if necessary
            If Not System.IO.Directory.Exists(MusicDirectory) Then

                Try
                    System.IO.Directory.CreateDirectory(MusicDirectory)

                Catch ex As Exception
                    log.Add(String.Format("Failed to create {0} directory: ", MusicDirectory))
                    dirCreate = True

                End Try

            End If

            If dirCreate = False Then

                Me.mFC.ClearCancel()

                ' Music is queued on the same copier after the videos.
                Me.mFC.DoCopy(musicList, MusicDirectory)

            End If


        End If

        If dirCreate Then
            Dim res As DialogResult = CodeProject.Dialog.MsgBox.Show("Failed to create directory!", "")
            Return (False)

        End If

        ' With no async work, completion is reported at once. Returning False makes the caller
        ' re-enable the inputs, which CopyComplete has already done.
        If fileList.Count = 0 AndAlso musicList.Count = 0 Then
            ' no copys
            CopyComplete(True, New List(Of String))
            Return (False)
        End If


        ' The inputs stay disabled and closing stays blocked until the copier raises CopyComplete.
        Return (True)

    End Function

#End Region

End Class
