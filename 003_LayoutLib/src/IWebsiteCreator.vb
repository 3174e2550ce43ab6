''' <summary>
''' Builds website components for a site type, coordinate conversion, file prefix and edit mode.
''' </summary>
Public Interface IWebsiteCreator
    Function CreateWebsiteComponents(ByVal websiteType As WebsiteCreator.WebSiteTypes, ByVal boptsMask As Integer, ByVal cc As CoordConvert, ByVal outputFilePrefix As String, ByVal EditMode As Boolean) As WebsiteComponents
End Interface
