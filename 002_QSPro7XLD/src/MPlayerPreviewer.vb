Imports System.Collections
Imports System.Collections.Specialized
Imports System.IO

Public Class MPlayerPreviewer

#Region "Fields"
    'Field to hold a reference to the Process
    Private ReadOnly m_mPlayerProcess As Process
    'Holds the path to MPlayer.exe
    Private mPlayerPath As String
    'flag to determine if the path to the output file is relative
    'If relative then we need to return the filename, otherwise we return 
    'the fully qualified filename
    Private m_outputPathIsRelative As Boolean = True
    'Holds property list from mplayer "Identify"
    Private m_allProperties As New SortedList
    'Constants
    Private ReadOnly m_fileInfoArguments As String = "-vo null -ao null -frames 0 -identify -really-quiet"
#End Region
    Sub New(ByVal pathToMPlayer As String)

        m_mPlayerProcess = New Process()
        If Not File.Exists(pathToMPlayer) Then
            mPlayerPath = ""
        Else
            mPlayerPath = pathToMPlayer
            m_mPlayerProcess.StartInfo.FileName = mPlayerPath
            m_mPlayerProcess.StartInfo.WorkingDirectory = Path.GetDirectoryName(mPlayerPath)
            m_mPlayerProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            m_mPlayerProcess.StartInfo.CreateNoWindow = True
            m_mPlayerProcess.StartInfo.RedirectStandardInput = False
            m_mPlayerProcess.StartInfo.RedirectStandardOutput = True
            m_mPlayerProcess.StartInfo.RedirectStandardError = False
            m_mPlayerProcess.StartInfo.UseShellExecute = False
        End If
    End Sub
    Public Function MakePreviews(ByVal frame_count As Integer, ByVal seek_time As Integer, ByVal step_time As String, ByVal videoFile As String, ByVal OutDir As String) As String

        Dim args As String = " -frames " & frame_count
        args &= " -ss " & seek_time
        args &= " -sstep " & step_time
        args &= " -nosound -really-quiet -msglevel all=-1"
        If String.IsNullOrEmpty(mPlayerPath) Then
            Return ""
        End If
        Dim mplayerDir As String = Path.GetDirectoryName(mPlayerPath)
        ' The working directory is MPlayer's folder, so outdir is passed relative to it. Example:
        ' MPlayer in C:\tools\mplayer and OutDir C:\tools\thumbs gives "..\thumbs"; the same
        ' folder gives an empty result, which becomes ".".
        Dim relativeDir As String = relativePathTo(mplayerDir, OutDir)
        If relativeDir.Length = 0 Then
            relativeDir = "."
        End If
        args &= " -vo jpeg:outdir=" & Chr(34) & relativeDir & Chr(34)
        args &= " -zoom"
        args &= " -vf dsize=100:65:2,scale=:::::::1 "
        args &= Chr(34) & videoFile & Chr(34)

        Return runMplayerProcess(args)


    End Function
    Private Function runMplayerProcess(ByVal mPlayerArguments As String) As String
        Dim output As String = ""
        ' FileName stays empty when the constructor found no MPlayer executable; then nothing runs
        ' and an empty string is returned.
        If Not String.IsNullOrEmpty(m_mPlayerProcess.StartInfo.FileName) Then
            ' One Process object is reused, and every call restarts it with new arguments.
            m_mPlayerProcess.StartInfo.Arguments = mPlayerArguments
            m_mPlayerProcess.Start()
            ' Output is read in the background while waiting, so a full stdout pipe cannot block
            ' MPlayer while this side waits, and the 10000 ms limit applies from the start.
            Dim outputReader As System.Threading.Tasks.Task(Of String) = m_mPlayerProcess.StandardOutput.ReadToEndAsync()
            If Not m_mPlayerProcess.WaitForExit(10000) Then
                If Not m_mPlayerProcess.HasExited Then
                    m_mPlayerProcess.Kill()
                End If
            End If
            output = outputReader.Result

        End If

        Return output
    End Function
    ''' <summary>
    ''' Converts to absolute path to relative path
    ''' </summary>
    ''' <param name="fromDirectory">path actually pointing to a directory</param>
    ''' <param name="toPath">can be dir or file</param>
    Public Function relativePathTo(ByVal fromDirectory As String, ByVal toPath As String) As String

        Dim directorySeparatorChar As Char = System.IO.Path.DirectorySeparatorChar
        Dim relativePath As String

        If fromDirectory Is Nothing Then

            Throw New System.ArgumentNullException("fromDirectory")

        End If

        If toPath Is Nothing Then

            Throw New System.ArgumentNullException("toPath")

        End If

        ' Paths on different roots, such as two drives, have no relative form, so toPath is
        ' returned unchanged.
        If System.IO.Path.IsPathRooted(fromDirectory) AndAlso System.IO.Path.IsPathRooted(toPath) Then

            If String.Compare(System.IO.Path.GetPathRoot(fromDirectory), System.IO.Path.GetPathRoot(toPath), True) <> 0 Then

                m_outputPathIsRelative = False
                Return toPath

            End If

        End If

        Dim relativePathCollection As New System.Collections.Specialized.StringCollection()

        Dim fromDirectories As String() = fromDirectory.Split(directorySeparatorChar)

        Dim toPathDirectories As String() = toPath.Split(directorySeparatorChar)

        Dim length As Integer = System.Math.Min(fromDirectories.Length, toPathDirectories.Length)

        Dim lastCommonRoot As Integer = -1

        ' find common root

        For x As Integer = 0 To length - 1

            ' Segments are compared case-insensitively.
            If String.Compare(fromDirectories(x), toPathDirectories(x), True) <> 0 Then

                Exit For

            End If

            lastCommonRoot = x

        Next

        ' No common first segment also means no relative form.
        If lastCommonRoot = -1 Then

            m_outputPathIsRelative = False

            Return toPath

        End If

        ' add relative folders in from path

        For x As Integer = lastCommonRoot + 1 To fromDirectories.Length - 1

            ' Empty segments, such as the one after a trailing separator, add no "..".
            If (fromDirectories(x).Length > 0) Then

                relativePathCollection.Add("..")

            End If

        Next

        ' add to folders to path

        For x As Integer = lastCommonRoot + 1 To toPathDirectories.Length - 1

            relativePathCollection.Add(toPathDirectories(x))

        Next

        ' create relative path

        Dim relativeParts(relativePathCollection.Count - 1) As String
        relativePathCollection.CopyTo(relativeParts, 0)

        relativePath = String.Join(Path.DirectorySeparatorChar.ToString, relativeParts)

        Return relativePath

    End Function
    ''' <summary>
    ''' return the audio properties
    ''' </summary>
    ''' <returns>sortedList with audio_ properties as keys</returns>
    Public Function getAudioProperties(ByVal filePath As String) As SortedList
        Dim audioProperties As New SortedList
        getProperties(filePath, "audio_", audioProperties)
        Return audioProperties
    End Function
    ''' <summary>
    ''' return the Video properties
    ''' </summary>
    ''' <returns>sortedList with video_ properties as keys</returns>
    Public Function getVideoProperties(ByVal filePath As String) As SortedList
        Dim videoProperties As New SortedList
        getProperties(filePath, "video_", videoProperties)
        Return videoProperties
    End Function
    ''' <summary>
    ''' return all properties except audio and video
    ''' </summary>
    ''' <returns>sortedList excluding audio_ and video_ properties</returns>
    Public Function getFileProperties(ByVal filePath As String) As SortedList
        Dim fileProperties As New SortedList
        getProperties(filePath, Nothing, fileProperties)
        Return fileProperties
    End Function
    Private Sub getProperties(ByVal filePath As String, ByVal propertiesFilter As String, ByRef properties As SortedList)

        getAllProperties(filePath)

        For Each key As String In m_allProperties.Keys
            ' With no filter, every key except those starting with audio_ or video_ is returned.
            If String.IsNullOrEmpty(propertiesFilter) Then
                ' Add all the properties except audio_ and video_ to the collection
                If Not key.StartsWith("video_") AndAlso Not key.StartsWith("audio_") Then
                    If Not properties.ContainsKey(key) Then
                        properties.Add(key, m_allProperties(key))
                    End If
                End If
            Else
                ' if a filter specified then add any properties that match the filter
                If key.StartsWith(propertiesFilter) Then
                    ' The filter prefix is removed from the key, so getVideoProperties returns
                    ' "video_width" as "width".
                    If Not properties.ContainsKey(key.Replace(propertiesFilter, "")) Then
                        properties.Add(key.Replace(propertiesFilter, ""), m_allProperties(key))
                    End If
                End If
            End If

        Next
    End Sub
    Private Sub getAllProperties(ByVal filePath As String)
        Dim property_name_value() As String = Nothing
        Dim playerOutput As String = ""
        m_allProperties = New SortedList
        Dim videoFile As String = filePath
        ' -identify with null outputs and zero frames prints stream properties without playing the
        ' file. Each property getter runs MPlayer again and replaces m_allProperties.
        playerOutput = runMplayerProcess(String.Format("{0} ""{1}""", m_fileInfoArguments, videoFile))
        If playerOutput <> "" Then
            For Each line As String In playerOutput.Split(New String() {Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
                ' A line such as "ID_VIDEO_WIDTH=640" becomes key "video_width" with value "640".
                ' Key and value are both lowercased, and the first value seen for a key wins.
                If line.ToLower.StartsWith("id") Then
                    property_name_value = line.ToLower.Replace("id_", "").Split("=".ToCharArray)
                    If Not m_allProperties.ContainsKey(property_name_value(0)) Then
                        m_allProperties.Add(property_name_value(0), property_name_value(1))
                    End If
                End If
            Next

        End If
    End Sub
End Class
