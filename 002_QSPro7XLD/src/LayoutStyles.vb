' Supplies default style settings for each kind of layout panel as ordered lists of name and value
' pairs. A Select Case on the panel type chooses which pairs are added to a fresh list, and that
' list is returned. The values are boxed into Object and mix several types: System.Drawing colors,
' plain strings, Integers, Booleans and Windows Forms Padding values. Callers must cast each value
' to its own type and look up entries by the exact key text used here. The instance keeps its own
' list of the same pair shape, created in the constructor.
Imports System.Windows.Forms
Imports LayoutLib
Imports System.Drawing
Imports System.Collections.Generic


Public Class LayoutStyles

#Region "Constructors and Destructor"
    '---------------------------------------------------------------------------------------
    ' Procedure: New
    ' DateTime:  6/30/2011 15:00
    ' Purpose:   Construct out LayoutStyle object
    '---------------------------------------------------------------------------------------
    Public Sub New()
        ' The list is created here, so the field is not Nothing once construction finishes.
        mSavedValues = New List(Of KeyValuePair(Of String, Object))
    End Sub

#End Region

#Region "Declarations"

    ''' <summary>
    ''' A List keeps pairs in the order they were added and accepts repeated names, unlike a
    ''' Dictionary. It has the same shape as the lists GetStyle returns.
    ''' </summary>
    Private mSavedValues As List(Of KeyValuePair(Of String, Object))

#End Region

#Region "Properties"


#End Region

#Region "Methods"

    '---------------------------------------------------------------------------------------
    ' Procedure: GetStyles
    ' DateTime:  5/2/2011 12:00
    ' Purpose:   Get the specific style declarations for the panel control specified.
    '---------------------------------------------------------------------------------------
    Public Shared Sub GetStyles(ByVal panelName As String)

    End Sub

    '---------------------------------------------------------------------------------------
    ' Procedure: GetStyle
    ' DateTime:  6/28/2011 09:33
    ' Purpose:   Return the key styles for each panel
    '---------------------------------------------------------------------------------------
    Private Shared Function GetStyle(ByVal styleName As String, ByVal panelType As String) As List(Of KeyValuePair(Of String, Object))
        ' A new list is built on every call, so a caller that adds or removes entries does not
        ' change what later calls return.
        Dim styles As New List(Of KeyValuePair(Of String, Object))
        Dim style As New KeyValuePair(Of String, Object)
        ' KeyValuePair is a structure, so assigning Nothing resets it to its default pair with a
        ' Nothing key and a Nothing value. Each case below overwrites it before every Add, so that
        ' default pair never reaches the list.
        style = Nothing
        ' VB Select Case does not fall through, so only one case runs. A panelType that matches no
        ' case adds nothing, and the empty list is returned, never Nothing.
        Select Case panelType
            Case "Clock"
                ' Clock gets ten entries. Its font size is a keyword string such as "Medium", not
                ' a number of points.
                style = New KeyValuePair(Of String, Object)("Background Color", Color.White)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Foreground Color", Color.Black)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Font Family", "Sans-Serif")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Font Size", "Medium")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Font Style", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Font Weight", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Background Image", "")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Margins", New System.Windows.Forms.Padding(0))
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Item Title Text Align", "Center")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Text Padding", New System.Windows.Forms.Padding(0, 0, 0, 0))
                styles.Add(style)
            ' Current Weather gets six entries: the two panel colors, one font family, margins, an
            ' update interval and a feed address.
            Case "Current Weather"
                style = New KeyValuePair(Of String, Object)("Background Color", Color.Blue)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Foreground Color", Color.White)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Font Family", "Sans-Serif")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Margins", New System.Windows.Forms.Padding(0))
                styles.Add(style)
                ' The interval is a boxed Integer, so a reader needs CInt or a cast to Integer,
                ' not a string parse.
                style = New KeyValuePair(Of String, Object)("Update Minutes", 60)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Weather Feed URL", "http://internaldemo")
                styles.Add(style)

            ' A case with no statements still counts as a match. Video, Text, Text Ticker, Image
            ' and Image Slide Show therefore leave the list empty, just as an unknown type does.
            Case "Video"

            Case "Text"

            Case "Text Ticker"

            Case "Image"

            Case "Image Slide Show"

            ' RSS Ticker builds 42 entries. After the two panel colors come four text parts (Main
            ' Title, Item Title, Description and Pub Date), each with the same eight attributes:
            ' family, size, style, weight, align, Y offset, enable and vertical align. Eight
            ' panel-wide settings follow them.
            Case "RSS Ticker"
                style = New KeyValuePair(Of String, Object)("Background Color", Color.Gray)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Foreground Color", Color.White)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Main Title Font Family", "Sans-Serif")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Main Title Font Size", "Large")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Main Title Font Style", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Main Title Font Weight", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Main Title Text Align", "left")
                styles.Add(style)
                ' Y Offset is an Integer. It is 0 for every text part except Description, which is
                ' set to 30.
                style = New KeyValuePair(Of String, Object)("Main Title Y Offset", 0)
                styles.Add(style)
                ' Enable values are Booleans. The main title and the publication date start
                ' disabled, while the item title and the description start enabled.
                style = New KeyValuePair(Of String, Object)("Main Title Enable", False)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Main Title Vertical Align", "top")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Item Title Font Family", "Sans-Serif")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Item Title Font Size", "Small")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Item Title Font Style", "normal")
                styles.Add(style)
                ' Text values are stored with the casing written here, which differs between
                ' entries ("Bold" here, "bold" for Menu Board, "Center" for Clock, "center" for
                ' Menu Board). Any comparison of these strings has to allow for that.
                style = New KeyValuePair(Of String, Object)("Item Title Font Weight", "Bold")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Item Title Text Align", "left")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Item Title Y Offset", 0)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Item Title Enable", True)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Item Title Vertical Align", "top")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Description Font Family", "Sans-Serif")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Description Font Size", "Small")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Description Font Style", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Description Font Weight", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Description Text Align", "left")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Description Y Offset", 30)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Description Enable", True)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Description Vertical Align", "top")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Pub Date Font Family", "Sans-Serif")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Pub Date Font Size", "Large")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Pub Date Font Style", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Pub Date Font Weight", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Pub Date Text Align", "left")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Pub Date Y Offset", 0)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Pub Date Enable", False)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Pub Date Vertical Align", "top")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Background Image", "")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("RSS Feed URL", "http://feeds.reuters.com/reuters/topNews?format=xml")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Duration", 20)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Margins", New System.Windows.Forms.Padding(0))
                styles.Add(style)

                ' The four-argument Padding constructor takes left, top, right and bottom, giving
                ' left 5, top 10, right 10 and bottom 0.
                style = New KeyValuePair(Of String, Object)("Text Padding", New System.Windows.Forms.Padding(5, 10, 10, 0))
                styles.Add(style)

                ' Max Characters and Duration are boxed Integers like Update Minutes.
                style = New KeyValuePair(Of String, Object)("Max Characters", 200)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Update Minutes", 60)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("User Defined Main Title", "")
                styles.Add(style)
            ' Menu Board builds 35 entries. After the two panel colors come a header block and a
            ' footer block of 13 keys each, then three list font keys and four panel-wide
            ' settings.
            Case "Menu Board"
                style = New KeyValuePair(Of String, Object)("Background Color", Color.Bisque)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Foreground Color", Color.Black)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Font Family", "Sans-Serif")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Font Size", "Medium")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Font Style", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Font Weight", "bold")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Text Align", "center")
                styles.Add(style)
                ' Height Percent is an Integer, 15 for both the header and the footer.
                style = New KeyValuePair(Of String, Object)("Header Height Percent", 15)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Enable", True)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Vertical Align", "Middle")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Text", "Header")
                styles.Add(style)

                ' The header and footer colors are separate keys from the panel-level Background
                ' and Foreground Color, so each band can be colored apart from the body.
                style = New KeyValuePair(Of String, Object)("Header Background Color", Color.BurlyWood)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Foreground Color", Color.White)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Background Image", "")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Header Text Padding", New System.Windows.Forms.Padding(0))
                styles.Add(style)

                style = New KeyValuePair(Of String, Object)("Footer Font Family", "Sans-Serif")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Font Size", "Medium")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Font Style", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Font Weight", "bold")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Text Align", "center")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Height Percent", 15)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Enable", True)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Vertical Align", "Middle")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Text", "Footer")
                styles.Add(style)

                style = New KeyValuePair(Of String, Object)("Footer Background Color", Color.BurlyWood)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Foreground Color", Color.White)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Background Image", "")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Footer Text Padding", New System.Windows.Forms.Padding(0))
                styles.Add(style)

                ' The list block has family, style and weight but no List Font Size key, so a
                ' lookup of that name finds nothing in this list.
                style = New KeyValuePair(Of String, Object)("List Font Family", "Sans-Serif")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("List Font Style", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("List Font Weight", "normal")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Duration", 20)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Margins", New System.Windows.Forms.Padding(0))
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Menu URL", "")
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Update Minutes", 60)
                styles.Add(style)
            ' The vertical and horizontal forecast cases give identical five-entry lists. They
            ' differ from Current Weather only by having no Font Family entry.
            Case "Weather Forecast (Vertical)"
                style = New KeyValuePair(Of String, Object)("Background Color", Color.Blue)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Foreground Color", Color.White)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Margins", New System.Windows.Forms.Padding(0))
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Update Minutes", 60)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Weather Feed URL", "http://internaldemo")
                styles.Add(style)

            Case "Weather Forecast (Horizontal)"
                style = New KeyValuePair(Of String, Object)("Background Color", Color.Blue)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Foreground Color", Color.White)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Margins", New System.Windows.Forms.Padding(0))
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Update Minutes", 60)
                styles.Add(style)
                style = New KeyValuePair(Of String, Object)("Weather Feed URL", "http://internaldemo")
                styles.Add(style)

        End Select

        ' The entries come back in the order they were added, which is the order the keys appear
        ' in each case above.
        Return styles

    End Function
#End Region

End Class
