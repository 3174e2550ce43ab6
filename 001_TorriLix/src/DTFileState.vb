''' <summary>
''' Builds a five-column file-state table whose filetype and filestate columns hold the integer
''' values of FileTypes and FileStates. After the base constructor runs, _new adds the columns and
''' then sets their defaults. A fresh row therefore starts as an fs_unknown, ft_video file with an
''' empty name and zero sizes.
''' </summary>
Public Class DTFileState
    Inherits ZENVAFENDataTable
    ''' <summary>
    ''' The numbers are explicit and are stored as Int32 in the filestate column, so existing values
    ''' must keep their numbers when states are added.
    ''' </summary>
    Public Enum FileStates
        fs_pending = 0
        fs_queued = 1
        fs_downloading = 2
        fs_complete = 3
        fs_download_error = 4
        fs_unknown = 5
    End Enum
    Public Enum FileTypes
        ft_audio = 0
        ft_video = 1
        ft_picture = 2
        ft_browser = 3
        ft_playlist = 4
    End Enum

    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.new()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_filestate"
        mDT.Columns.Add(cIndex.filename.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.filesize.ToString, GetType(System.Int64))
        mDT.Columns.Add(cIndex.filetype.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.filestate.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.dl_bytes.ToString, GetType(System.Int64))

        'default values
        mDT.Columns(cIndex.filename).DefaultValue = ""
        ' Defaults are set by ordinal through cIndex, so they must come after the Add calls that
        ' create those columns.
        mDT.Columns(cIndex.filesize).DefaultValue = 0
        mDT.Columns(cIndex.filetype).DefaultValue = FileTypes.ft_video
        mDT.Columns(cIndex.filestate).DefaultValue = FileStates.fs_unknown
        mDT.Columns(cIndex.dl_bytes).DefaultValue = 0
    End Sub

    Public Enum cIndex
        filename
        filesize
        filetype
        filestate
        dl_bytes
    End Enum
End Class
