''' <summary>
''' Lists the font faces the open layout uses.
''' </summary>
Public Class FontManager
    Inherits Window

    Public Sub New()
        Title = "Font Manager"
        Width = 400
        Height = 300
        WindowStartupLocation = WindowStartupLocation.CenterOwner
        Dim fonts As New ListBox
        ' With no designer window open, the list stays empty.
        If Not IsNothing(MainWindow.Instance) Then
            For Each ffd As LayoutLib.FontFaceDef In MainWindow.Instance.Layout.FontFaceDefs
                ' Each entry is the family followed by the font file's name without its folder,
                ' e.g. "Arial (arial.ttf)".
                fonts.Items.Add(String.Format("{0} ({1})", ffd.FontFamily, IO.Path.GetFileName(ffd.FontFile)))
            Next
        End If
        Content = fonts
    End Sub
End Class
