''' <summary>
''' The FFmpeg sibling of MPlayerPreviewer, used for MP4 previews and MP3 lengths. Without an
''' FFmpeg executable at the given path nothing runs, and every result holds an empty duration.
''' </summary>
Public Class FFmpegPreviewer

    Public Enum FileProps
        ''' <summary>Length of the file in whole seconds, or "" when it is unknown.</summary>
        fp_duration_secs
    End Enum

    'Holds the path to ffmpeg, empty when it doesn't exist
    Private ffmpegPath As String = ""

    Sub New(ByVal pathToFFmpeg As String)
        If IO.File.Exists(pathToFFmpeg) Then
            ffmpegPath = pathToFFmpeg
        End If
    End Sub

    ''' <summary>
    ''' Writes frame_count stills named 00000001.jpg, 00000002.jpg... into OutDir, fitted into
    ''' 100x65 as MPlayer's previews are. The first is taken at start_percent of the length, each
    ''' next one step_secs later. Returns the file's properties; no stills are made when the
    ''' length is unknown.
    ''' </summary>
    Public Function MakePreviews(ByVal frame_count As Integer, ByVal start_percent As Integer, ByVal step_secs As Integer, ByVal videoFile As String, ByVal OutDir As String) As Dictionary(Of FileProps, String)
        Dim props As Dictionary(Of FileProps, String) = getFileProperties(videoFile)
        If props(FileProps.fp_duration_secs).Length <> 0 Then
            Dim seek_secs As Double = CInt(props(FileProps.fp_duration_secs)) * start_percent / 100.0
            For frame As Integer = 1 To frame_count
                Dim outFile As String = IO.Path.Combine(OutDir, String.Format("{0:00000000}.jpg", frame))
                Dim args As String = String.Format(Globalization.CultureInfo.InvariantCulture,
                    "-y -ss {0:0.###} -i ""{1}"" -frames:v 1 -vf scale=100:65:force_original_aspect_ratio=decrease ""{2}""",
                    seek_secs, ToolPath(videoFile), ToolPath(outFile))
                runFFmpegProcess(args)
                seek_secs += step_secs
            Next
        End If
        Return props
    End Function

    ''' <summary>
    ''' Reads the length from the "Duration: hh:mm:ss.xx" line FFmpeg prints for its input.
    ''' </summary>
    Public Function getFileProperties(ByVal filePath As String) As Dictionary(Of FileProps, String)
        Dim props As New Dictionary(Of FileProps, String)
        props.Add(FileProps.fp_duration_secs, "")

        Dim output As String = runFFmpegProcess(String.Format("-hide_banner -i ""{0}""", ToolPath(filePath)))
        Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(output, "Duration:\s*(\d+):(\d+):(\d+(?:\.\d+)?)")
        If m.Success Then
            Dim secs As Double = CInt(m.Groups(1).Value) * 3600 + CInt(m.Groups(2).Value) * 60 +
                Double.Parse(m.Groups(3).Value, Globalization.CultureInfo.InvariantCulture)
            props(FileProps.fp_duration_secs) = Convert.ToInt32(secs).ToString()
        End If
        Return props
    End Function

    ''' <summary>
    ''' Runs FFmpeg and returns what it wrote to stderr, where it reports; "" when there is no
    ''' FFmpeg. A run still going after 10 seconds is stopped.
    ''' </summary>
    Private Function runFFmpegProcess(ByVal args As String) As String
        Dim output As String = ""
        If ffmpegPath.Length <> 0 Then
            Using p As New Process()
                p.StartInfo.FileName = ToolPath(ffmpegPath)
                p.StartInfo.Arguments = "-nostdin " & args
                p.StartInfo.WorkingDirectory = IO.Path.GetDirectoryName(ToolPath(ffmpegPath))
                p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                p.StartInfo.CreateNoWindow = True
                p.StartInfo.UseShellExecute = False
                p.StartInfo.RedirectStandardError = True
                p.Start()
                Dim outputReader As System.Threading.Tasks.Task(Of String) = p.StandardError.ReadToEndAsync()
                If Not p.WaitForExit(10000) Then
                    p.Kill()
                End If
                output = outputReader.Result
            End Using
        End If
        Return output
    End Function

    ''' <summary>
    ''' The paths the program builds use "\"; FFmpeg gets them with this system's separator.
    ''' </summary>
    Private Shared Function ToolPath(ByVal p As String) As String
        Return p.Replace("\"c, IO.Path.DirectorySeparatorChar)
    End Function

End Class
