''' <summary>
''' Page settings for one website. The defaults describe a 1024x768 page at offset 0,0.
''' </summary>
Public Class WebsiteDef

    ' common definitions
    Public AbsoluteCoords As Boolean = True
    Public wsType As WebsiteCreator.WebSiteTypes = WebsiteCreator.WebSiteTypes.WEBSITE_NORMAL
    Public Height As Integer = 768
    Public Width As Integer = 1024
    Public LeftXOffset As Integer = 0
    Public TopYOffset As Integer = 0
    Public baseName As String = "html"
    Public HtmlTitle As String = "title"
    Public BrowserOptions As Integer = 1
    Public EditModeAllZones As Boolean = False
    ''' <summary>
    ''' Each instance starts with its own empty list. The field is public and writable, so it may
    ''' also be set to Nothing, and Copy keeps Nothing as Nothing instead of failing.
    ''' </summary>
    Public EditModeZones As New List(Of String)
    Public WebKitRotate90 As Boolean = False
    Public HideCursor As Boolean = True
    Public HideScrollbars As Boolean = True
    Public SharedOverlay As Boolean = False
    Public UseFontFace As Boolean = False
    Public DisableTextSelection As Boolean = True

    ' mp700/android definitions
    Public LayoutOption As WebsiteCreator.WebsiteLayoutOptions = WebsiteCreator.WebsiteLayoutOptions.ABSOLUTE_POSITIONING
    Public TemplateName As String = "template"
    Public UseZoneName As Boolean = False
    Public PageName As String = ""

    ''' <summary>
    ''' Any new field must be added here as well, or copies will carry that field's default.
    ''' </summary>
    Friend Function Copy() As WebsiteDef
        ' Strings, integers, booleans and enum values are carried over directly, which is enough
        ' because none of them can be changed in place. Only EditModeZones gets a fresh list. For
        ' example, if the source holds zones A and B and the copy later adds C, the source still
        ' holds just A and B. The zone strings themselves are shared between the two lists, which
        ' is harmless because strings are immutable.
        Return New WebsiteDef With {.AbsoluteCoords = Me.AbsoluteCoords,
                                    .wsType = Me.wsType,
                                    .Height = Me.Height,
                                    .Width = Me.Width,
                                    .LeftXOffset = Me.LeftXOffset,
                                    .TopYOffset = Me.TopYOffset,
                                    .baseName = Me.baseName,
                                    .HtmlTitle = Me.HtmlTitle,
                                    .BrowserOptions = Me.BrowserOptions,
                                    .EditModeAllZones = Me.EditModeAllZones,
                                    .EditModeZones = If(Me.EditModeZones Is Nothing, Nothing, New List(Of String)(Me.EditModeZones)),
                                    .WebKitRotate90 = Me.WebKitRotate90,
                                    .HideCursor = Me.HideCursor,
                                    .HideScrollbars = Me.HideScrollbars,
                                    .SharedOverlay = Me.SharedOverlay,
                                    .UseFontFace = Me.UseFontFace,
                                    .DisableTextSelection = Me.DisableTextSelection,
                                    .LayoutOption = Me.LayoutOption,
                                    .TemplateName = Me.TemplateName,
                                    .UseZoneName = Me.UseZoneName,
                                    .PageName = Me.PageName}
    End Function
End Class
