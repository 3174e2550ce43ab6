''' <summary>
''' Bits of WebsiteDef.BrowserOptions (the boptsMask the zones get).
''' </summary>
Public Enum BigOptions
    ''' <summary>
    ''' Aligns text vertically by line height or margin instead of vertical-align in a table cell.
    ''' </summary>
    UseDisplayTable = 2
End Enum
