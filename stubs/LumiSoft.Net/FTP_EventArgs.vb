' Stand-in for the event data of LumiSoft.Net.FTP.Server (an outside networking library).
Namespace FTP.Server

    ''' <summary>A login; the handler sets Validated to let the user in.</summary>
    Public Class AuthUser_EventArgs
        Inherits EventArgs
        Public Validated As Boolean = False
    End Class

    ''' <summary>
    ''' A file or folder the client asks for. Name is its path below the FTP root, starting with "/". The handler fills
    ''' DirInfo (table "DirInfo": Name, Date, Size, IsDirectory), supplies FileStream for a download or upload (the server
    ''' closes it), or sets Validated to False to refuse.
    ''' </summary>
    Public Class FileSysEntry_EventArgs
        Inherits EventArgs
        Public ReadOnly Name As String
        Public ReadOnly DirInfo As DataSet
        Public FileStream As Stream = Nothing
        Public Validated As Boolean = True

        Friend Sub New(ByVal name As String)
            Me.Name = name
            DirInfo = New DataSet()
            Dim t As DataTable = DirInfo.Tables.Add("DirInfo")
            t.Columns.Add("Name", GetType(String))
            t.Columns.Add("Date", GetType(Date))
            t.Columns.Add("Size", GetType(Long))
            t.Columns.Add("IsDirectory", GetType(Boolean))
        End Sub
    End Class

    ''' <summary>Progress of an upload; raised while it runs and once with Complete set when it ends.</summary>
    Public Class UploadProgress_EventArgs
        Inherits EventArgs
        Public ReadOnly FileName As String
        Public ReadOnly BytesUploaded As Long
        Public ReadOnly Complete As Boolean
        Public ReadOnly [Error] As Boolean

        Friend Sub New(ByVal fileName As String, ByVal bytesUploaded As Long, ByVal complete As Boolean, ByVal isError As Boolean)
            Me.FileName = fileName
            Me.BytesUploaded = bytesUploaded
            Me.Complete = complete
            Me.Error = isError
        End Sub
    End Class

End Namespace
