' Publishes a button configuration to a folder or SD card that the user picks, then copies the
' video and image files it refers to into Video and Picture subfolders there. The folder chosen in
' btnCopyToFlashDrive_Click goes to DoCopy. DoCopy runs ButtonUtil.DoPublish, which also fills the
' lists of media files. It then disables the controls and queues CopyFilesThread on the thread
' pool. The worker reports back through UpdateProgress and CopyFilesComplete, which both move
' their work onto the UI thread with Invoke. DoCopy and the worker share m_bCancel, which the
' worker checks before each file.
Imports CodeProject.Dialog
Imports System.ComponentModel
Imports System.IO
Imports System.Threading

Public Class DialogButtonUSBLoader

    ''' <summary>
    ''' RunDialog stores the configuration on this shared instance and shows it, so the instance
    ''' RunDialog is called on only serves as an entry point.
    ''' </summary>
    SHARED DLG As DialogButtonUSBLoader = new DialogButtonUSBLoader()                      ' Singleton instance

    Private mButtonConfig As MP500ButtonConfiguration
    ''' <summary>
    ''' Set to False while a copy runs; FormClosing cancels any close until CopyFilesComplete sets
    ''' it back to True.
    ''' </summary>
    Private mbAllowClose As Boolean = True

    Public Function RunDialog(Cfg As MP500ButtonConfiguration) As DialogResult
        DLG.mButtonConfig = Cfg
        Return DLG.ShowDialog()
    End Function

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub btnCopyToFlashDrive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyToFlashDrive.Click

        Using FBD As New FolderBrowserDialog

        FBD.ShowNewFolderButton = True
        FBD.Description = "Select empty SD card (or empty folder) where button configuration and video files are to be copied."
        If FBD.ShowDialog() = DialogResult.OK Then
            Dim DirInfo As New DirectoryInfo(FBD.SelectedPath)
            ' OrElse short-circuits, so the overwrite warning appears only for a non-empty
            ' destination, and the copy goes ahead unless the user picks Cancel.
            If DialogSchedulePublish.GetAccessibleFiles(DirInfo).Count = 0 OrElse _
                MsgBox.Show(Me, "Warning! Destination contains files. Some files may be overwritten.", "", MessageBoxButtons.OKCancel) <> DialogResult.Cancel Then
                DoCopy(FBD.SelectedPath)
            End If
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Publishes first because DoPublish fills videoFileList and imageFileList, which drive the
    ''' copy. A False result with an empty error list still goes on to copy.
    ''' </summary>
    Private Sub DoCopy(DestDir As String)

        Dim DataTableMedia = Main.DataManager.DataTableMedia()
        Dim DataTableImage = Main.DataManager.DataTableImages()

        Dim fileList As New List(Of String)
        Dim PLList As New List(Of String)
        Dim PLnames As New List(Of PlayListObj)
        Dim plSrcName As New List(Of String)
        Dim plDestName As New List(Of String)

        Dim videoFileList As New List(Of String)
        Dim imageFileList As New List(Of String)
        Dim errList As New List(Of String)

        If Not ButtonUtil.DoPublish(Me.mButtonConfig, DestDir, videoFileList, imageFileList, errList) Then
            If errList.Count <> 0 Then
                Dim errstr = "ERROR: Failed to publish button configuration" & vbNewLine
                For Each str As String In errList
                    errstr = errstr & str & vbNewLine
                Next
                MsgBox.Show(errstr)
                Exit Sub
            End If
        End If

       
        ' Maximum 100 matches the percentages the worker sends through UpdateProgress.
        ProgressBar1.Value = 0
        ProgressBar1.Maximum = 100

        ' Disabling before queueing the worker blocks a second copy and closing the form; only
        ' CopyFilesComplete enables them again.
        EnableItems(False)

        Dim ThreadArgs As New ThreadParms
        ThreadArgs.DestDir = DestDir
        ThreadArgs.imageFileList = imageFileList
        ThreadArgs.videoFileList = videoFileList

        ' Cleared before the worker starts so that an earlier Cancel does not stop the new copy.
        m_bCancel = 0
        ThreadPool.QueueUserWorkItem(AddressOf CopyFilesThread, ThreadArgs)
    End Sub

    Private Sub DialogButtonUSBLoader_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ProgressBar1.Value = 0
    End Sub

    Private Sub EnableItems(enable As Boolean)
        tbHelp.Enabled = enable
        btnCopyToFlashDrive.Enabled = enable
        mbAllowClose = enable
    End Sub

    Private Sub DialogButtonUSBLoader_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not mbAllowClose Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Carries the destination and file lists from DoCopy to the pool thread as the work item's
    ''' state object.
    ''' </summary>
    Private Class ThreadParms
        Public DestDir As String = ""
        Public videoFileList As List(Of String)
        Public imageFileList As List(Of String)
    End Class

    Private Class PLTag
        Public PLName As String = ""
        Public bLoop As Boolean = True
        Public Sub New(Name As String, LoopIt As Boolean)
            PLName = Name
            bLoop = LoopIt
        End Sub
    End Class

    ''' <summary>
    ''' Copies one byte at a time and reports a percent every 1000 bytes; fileLen is the last byte
    ''' index, so for a 5001-byte file fileLen is 5000 and I=2000 reports 40.
    ''' </summary>
    Private Sub CopyFileWithProgress(src As String, dest As String)

        Using srcStream = New FileStream(src, FileMode.Open)     ' Src FileStream
        Using destStream = New FileStream(dest, FileMode.Create) ' Dest FileStream
        Dim fileLen As Long = srcStream.Length - 1
        For I = 0 To fileLen
            destStream.WriteByte(CByte(srcStream.ReadByte))      ' Copy Byte
            If I Mod 1000 = 0 Then UpdateProgress(CInt(I * 100 / fileLen))
        Next
        End Using
        End Using
    End Sub

    Private Delegate Sub UpdateProgressDelgate(percent As Integer)

    ''' <summary>
    ''' When called from the worker, Invoke runs this on the UI thread and blocks the worker until
    ''' the bar is set.
    ''' </summary>
    Public Sub UpdateProgress(percent As Integer)
        If Me.InvokeRequired Then
            Dim d As New UpdateProgressDelgate(AddressOf UpdateProgress)
            Me.Invoke(d, New Object() {percent})
        Else
            ProgressBar1.Value = percent
        End If
    End Sub

    Private Delegate Sub CopyFilesCompleteDelegate(errList As List(Of String))

    ''' <summary>
    ''' Each early exit of CopyFilesThread and its normal end call this once. On the UI thread it
    ''' enables the controls, which allows closing again, then lists the collected errors or reports
    ''' success.
    ''' </summary>
    Public Sub CopyFilesComplete(errList As List(Of String))
        If Me.InvokeRequired Then
            Dim d As New CopyFilesCompleteDelegate(AddressOf CopyFilesComplete)
            Me.Invoke(d, New Object() {errList})
        Else
            EnableItems(True)
            If errList.Count <> 0 Then
                Dim estr = ""
                For Each str As String In errList
                    estr = estr & str & vbNewLine
                Next
                MsgBox.Show("Copy failed :" & vbNewLine & estr, "")
            Else
                MsgBox.Show("Copy successful!", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies keep their file names and overwrite existing files. Missing or failing files are
    ''' recorded and skipped, and only a folder that can't be created or a cancel request ends the
    ''' run early. The file copies share 90 percent of the bar: with 3 videos and 1 image,
    ''' totalFiles is 4, so 2 copied files give 2*90/4 = 45.
    ''' </summary>
    Private Sub CopyFilesThread(args As ThreadParms)

        Dim errList As New list(Of String)
        ' The dest dir is the topmost folder created by the user. Create Video and Picture folders.
        Dim DestDir As String = args.DestDir
        Dim destVdir As String = DestDir & "\Video"

        If Not Directory.Exists(destVdir) Then

            Try

                Directory.CreateDirectory(destVdir)

            Catch ex As Exception

                errList.Add("Unable to create " & destVdir)
                CopyFilesComplete(errList)
                Exit Sub
            End Try

        End If

        Dim totalFiles As Integer = args.videoFileList.Count + args.imageFileList.Count
        Dim totalCopied As Integer = 0
        For Each vname In args.videoFileList
            ' Checked only between files, so a file already being copied finishes first.
            If IsCanceled() Then
                errList.Add("Operation canceled")
                CopyFilesComplete(errList)
                Exit Sub
            End If

            ' A skipped file is not counted in totalCopied, so the bar can stay below 90 until the
            ' final jump to 100.
            If Not New FileInfo(vname).Exists() Then
                errList.Add("File not found, " & vname)
                Continue For
            End If
            Dim destvName As String = destVdir & "\" & Path.GetFileName(vname)

            Try

                ' True overwrites an existing destination file, as the warning in
                ' btnCopyToFlashDrive_Click told the user.
                File.Copy(vname, destvName, True)

            Catch ex As Exception

                errList.Add("Failed to copy, " & vname & " to " & destvName)
                Continue For
            End Try
            totalCopied += 1
            UpdateProgress(CInt(totalCopied * 90 / totalFiles))
        Next

        ' The Picture folder is created only after all videos are handled, so a failure here ends
        ' the run with the videos already copied.
        Dim destPDir As String = DestDir & "\Picture"
        If Not Directory.Exists(destPDir) Then

            Try

                Directory.CreateDirectory(destPDir)

            Catch ex As Exception
                errList.Add("Unable to create " & destPDir)
                CopyFilesComplete(errList)
                Exit Sub
            End Try

        End If

        For Each iname In args.imageFileList
            If IsCanceled() Then
                errList.Add("Operation canceled")
                CopyFilesComplete(errList)
                Exit Sub
            End If

            If Not New FileInfo(iname).Exists() Then
                errList.Add("File not found, " & iname)
                Continue For
            End If
            Dim destiName As String = destPDir & "\" & Path.GetFileName(iname)
            Try

                File.Copy(iname, destiName, True)

            Catch ex As Exception

                errList.Add("Failed to copy, " & iname & " to " & destiName)
                Continue For
            End Try
            totalCopied += 1
            UpdateProgress(CInt(totalCopied * 90 / totalFiles))
        Next

        ' Jumps to 100 after the 90 percent share used by the file copies.
        UpdateProgress(100)
        CopyFilesComplete(errList)
    End Sub


    ''' <summary>
    ''' Nonzero means a cancel was requested; DoCopy clears it and the worker reads it through
    ''' IsCanceled.
    ''' </summary>
    Private m_bCancel As Integer = 0


    ''' <summary>
    ''' Stores True back into the Integer field, where it becomes -1, which IsCanceled treats as
    ''' nonzero.
    ''' </summary>
    Public Sub Cancel()
        Dim Dummy As Object = m_bCancel
        Interlocked.Exchange(Dummy, True)
        m_bCancel = Dummy
    End Sub

    Public Function IsCanceled() As Boolean
        Dim Dummy As Object = m_bCancel
        If Interlocked.Read(Dummy) <> 0 Then
            m_bCancel = Dummy
            Return True
        End If
        m_bCancel = Dummy
        Return False
    End Function

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' Opens the help page section for publishing the button setup.
        HelpManager.ShowHelp(Path.Combine("publishing", "index.html#publishing-the-button-setup"))
    End Sub

    ''' <summary>
    ''' Deletes each subdirectory of topDir with all its contents; files directly in topDir are
    ''' kept, and exceptions are caught and ignored.
    ''' </summary>
    Private Function DeleteAllSubDirsAndFiles(ByVal topDir As String) As Boolean
        Dim bRet As Boolean = True

        Try
            Dim dirs As String()
            dirs = Directory.GetDirectories(topDir)

            For Each dir As String In dirs
                Directory.Delete(dir, True)
            Next

        Catch ex As Exception
        End Try

        Return bRet
    End Function
End Class
