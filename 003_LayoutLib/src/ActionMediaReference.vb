''' <summary>
''' Holds a media item reference as plain public fields: a key, a media type, a display name and an
''' optional file name. The MT_ constants supply the type strings. The three-argument constructor
''' leaves FileName empty, and the parameterless one leaves every field empty.
''' </summary>
Public Class ActionMediaReference
    Public Key As String = ""
    Public MediaType As String = ""
    Public Name As String = ""
    Public FileName As String = ""

    Public Const MT_VIDEO As String = "video"
    Public Const MT_IMAGE As String = "image"
    Public Const MT_MUSIC As String = "music"
    Public Const MT_PLAYLIST As String = "playlist"
    Public Const MT_LAYOUT As String = "layout"

    Public Sub New(ByVal Key As String, ByVal Type As String, ByVal Name As String)
        Me.Key = Key
        Me.MediaType = Type
        Me.Name = Name
    End Sub
    Public Sub New(ByVal Key As String, ByVal Type As String, ByVal Name As String, ByVal FileName As String)
        Me.Key = Key
        Me.MediaType = Type
        Me.Name = Name
        Me.FileName = FileName
    End Sub
    Public Sub New()

    End Sub
End Class
