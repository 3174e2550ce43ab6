Imports System.Drawing
Imports System.Xml.Serialization

''' <summary>
''' A colour that saves to XML as its ARGB value in hex (System.Drawing.Color itself does not
''' serialize). A new LayoutColor is black.
''' </summary>
Public Class LayoutColor
    <XmlIgnore()> Public LColor As Color = Color.Black

    Public Sub New()
    End Sub

    Public Sub New(ByVal c As Color)
        LColor = c
    End Sub

    Public Sub New(ByVal lc As LayoutColor)
        LColor = lc.LColor
    End Sub

    ''' <summary>
    ''' The saved form, e.g. FF000000 for black.
    ''' </summary>
    <XmlAttribute("argb")> Public Property ARGB() As String
        Get
            Return LColor.ToArgb().ToString("X8")
        End Get
        Set(ByVal value As String)
            LColor = Color.FromArgb(Integer.Parse(value, Globalization.NumberStyles.HexNumber))
        End Set
    End Property

    Public ReadOnly Property IsTransparent() As Boolean
        Get
            Return LColor.A = 0
        End Get
    End Property

    Public Function ToSystemColor() As Color
        Return LColor
    End Function

    ''' <summary>
    ''' The CSS value: #rrggbb, or transparent for a colour with no alpha.
    ''' </summary>
    Public Function ToHTMLHex() As String
        Return ColorUtils.ColorToHTMLHex(LColor)
    End Function
End Class
