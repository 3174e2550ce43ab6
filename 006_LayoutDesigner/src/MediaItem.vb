''' <summary>
''' A media item a published layout uses (Name, and MediaType "video", "image", "music" or
''' "playlist"): a LayoutLib.ActionMediaReference under the name the publish results carry.
''' </summary>
Public Class MediaItem
    Inherits LayoutLib.ActionMediaReference

    Public Sub New(ByVal amr As LayoutLib.ActionMediaReference)
        MyBase.New(amr.Key, amr.MediaType, amr.Name, amr.FileName)
    End Sub
End Class
