Imports System.IO
Imports System.Threading

''' <summary>
''' Copies a list of files into one folder on a thread-pool thread, reporting through events. The
''' events are raised on that worker thread, so Windows Forms handlers must marshal to the UI thread
''' before touching controls.
''' </summary>
Public Class FileCopier

    ''' <summary>
    ''' Cancel flag shared by the caller and the worker and changed through Interlocked. False and
    ''' True are stored as 0 and -1.
    ''' </summary>
    Private m_bCancel As Integer = False       'Thread safe

    'Parameters handed to the copy thread
    Private Class ThreadParms
        Public Sources As List(Of String)
        Public DestDir As String
    End Class

    'Event to notify clients on completion of copy operation 
    'Returns the following: boolean (true if successful, false if not), list of error strings, if any
    Public Event CopyComplete(ByVal success As Boolean, ByVal errlist As List(Of String))

    'Event to update clients on progress
    'Three values are returned: current file being copied, overall progress (0-100) across all files
    'and progress (0-100) of the current file
    Public Event ProgressUpdate(ByVal filename As String, _
                                ByVal overallProgressPct As Integer, _
                                ByVal fileProgressPct As Integer)


    '****************************************************************
    ' Call this routine to start the copy operation
    ' it returns immediately to the caller.
    ' The files are copied in a separate thread.
    ' Errors are reported in a list through CopyComplete
    ' parameter:  SourceFiles (list of full pathnames)
    '             destFolder - copy to this folder
    Public Sub DoCopy(ByVal SourceFiles As List(Of String), _
                      ByVal destFolder As String)

        'put parms in class to avoid passing too many params on stack
        Dim args As ThreadParms = New ThreadParms()
        args.DestDir = destFolder
        args.Sources = SourceFiles

        'start the copy op in separate thread
        m_bCancel = False
        ' The flag is cleared just before queueing, so a Cancel from an earlier run does not stop
        ' this one. The call returns at once.
        ThreadPool.QueueUserWorkItem(AddressOf CopyFilesThread, args)
    End Sub

    ' Use this to clear any latched cancel
    Public Sub ClearCancel()
        Interlocked.Exchange(m_bCancel, False)
    End Sub
    ' Use this to cancel copy operation
    '   Note the asynch nature of the copy operation makes it not certain when copy ops will actually stop.
    Public Sub Cancel()
        ' Only requests a stop. The worker checks after each chunk, so the current write finishes
        ' and the partial destination file stays.
        Interlocked.Exchange(m_bCancel, True)
    End Sub
    ' Use this to test for cancel status
    Private Function IsCanceled() As Boolean
        Return Interlocked.Read(m_bCancel)
    End Function

    '*************************************************
    'This runs in a separate thread
    Private Sub CopyFilesThread(ByVal args As ThreadParms)

        Dim errlist As New List(Of String)   'This will hold any error strings
        Dim DestFolder As String = args.DestDir

        Dim Filelist As New List(Of String)
        Dim TotalNumBytes As Long = 0
        Dim TotalBytesCopied As Long = 0

        'Check for destination folder
        If Not Directory.Exists(DestFolder) Then
            ' A missing destination ends the run with this one error before any source is checked.
            errlist.Add("Destination directory does not exist: " + DestFolder)
            RaiseEvent CopyComplete(False, errlist)
            Return
        End If

        'First figure out how many files need to be copied 
        For Each pathname As String In args.Sources
            Dim fi As New FileInfo(pathname)

            ' Missing sources are reported but the rest still copy. The totals count only existing
            ' files, so overall progress can reach 100 while errors are pending.
            If Not fi.Exists Then
                errlist.Add("File not found, " + pathname)
            Else
                TotalNumBytes += fi.Length
                Filelist.Add(pathname)
            End If
        Next

        'FILE COPY OPERATION FOR A SINGLE PLAYLIST STARTS HERE

        'Copy each file
        For Each srcFilename As String In Filelist
            ' Sources with the same file name from different folders land on the same path;
            ' FileMode.Create truncates an existing file.
            Dim destFilename As String = DestFolder + "\" + Path.GetFileName(srcFilename)
            Dim errstring As String
            Dim fileProgressPct As Integer       'value (0-100) indicates percent progress in copying a single file
            Dim overallProgressPct As Integer    'value (0-100) indicates percent progress in copying all files

            Dim filename As String = Path.GetFileName(destFilename)

            'Open files for read and write
            Dim instream As FileStream = Nothing
            Dim outstream As FileStream = Nothing
            Try
                instream = New FileStream(srcFilename, FileMode.Open)
                outstream = New FileStream(destFilename, FileMode.Create)


                'Now read input files x bytes at a time and copy to
                'the output stream until all of each file has been copied.
                'XferSize specifies the number of bytes read and written
                'in each pass of the copy loop.
                'The last pass copies whatever bytes remain
                'at the end
                'NumBytes is the total size of the input file
                'BytesCopied keeps track of how many bytes are already copied
                Dim NumBytes As Long = instream.Length
                Dim BytesCopied As Long = 0

                'ten kilobytes
                Const XferSize = 1024 * 10
                'Set aside a chunk of memory to hold data read during the copy loop
                Dim buf(XferSize) As Byte

                'loop which copies one chunk to the output stream each time we loop.
                Do While instream.Position < NumBytes
                    'BytesRead tells us how many bytes actually got read
                    Dim BytesRead As Integer = instream.Read(buf, 0, XferSize)
                    ' Writes only the bytes actually read; the last Read of a file is usually
                    ' shorter than XferSize.
                    outstream.Write(buf, 0, BytesRead)

                    BytesCopied += BytesRead
                    TotalBytesCopied += BytesRead

                    'calc relative (to file or set of files) % completed
                    fileProgressPct = CType((BytesCopied * 100) / NumBytes, Integer)
                    ' The Long product is divided as Double and rounded by CType. 30 MB copied of
                    ' a 120 MB set gives 25.
                    overallProgressPct = CType((TotalBytesCopied * 100) / TotalNumBytes, Integer)

                    ' Raised once per chunk, about every 10 KB, on the worker thread.
                    RaiseEvent ProgressUpdate(filename, overallProgressPct, fileProgressPct)

                    'might be canceled by user
                    If IsCanceled() Then
                        Exit Do
                    End If
                Loop

                outstream.Flush()
                outstream.Close()
                instream.Close()
            Catch ex As Exception
                ' The error is recorded and the loop moves on to the next file.
                errstring = "Failed to copy, " + srcFilename + " to " + destFilename
                errlist.Add(errstring)
                Continue For
            Finally
                If instream IsNot Nothing Then instream.Close()
                If outstream IsNot Nothing Then
                    Try
                        outstream.Close()
                    Catch
                    End Try
                End If
            End Try

            ' Checked after the file's streams close. A cancel adds one error entry, ends the run,
            ' and makes CopyComplete report failure.
            If IsCanceled() Then
                errlist.Add("Copying operation canceled")
                Exit For
            End If

        Next

        ' Success only when nothing was recorded, including missing sources and cancel.
        If errlist.Count <> 0 Then
            RaiseEvent CopyComplete(False, errlist)
        Else
            RaiseEvent CopyComplete(True, errlist)
        End If
    End Sub
    'FILE COPY OPERATION FOR A SINGLE PLAYLIST ENDS HERE

End Class
