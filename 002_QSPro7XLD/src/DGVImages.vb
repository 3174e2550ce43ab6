''' <summary>
''' Grid of the Images panel over tbl_images. tbl_images has the same column names as tbl_media,
''' so it is the video grid over the images table.
''' </summary>
Public Class DGVImages
    Inherits DGVVideos

    Sub New(ByVal dgview As DataGridView, ByVal baseTable As TorriLix.ZENVAFENDataTable)
        MyBase.New(dgview, baseTable)
    End Sub

End Class
