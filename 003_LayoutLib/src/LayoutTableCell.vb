' Holds one table cell's text styling (font, alignment, padding and colours), each paired with a
' UseDefault flag. Nothing here reads the flags. The copy constructor copies them and
' SetAsDefaultCell sets them all back to True. Padding and colours are copied into new objects, so
' editing a copy leaves its source untouched.
Imports System.Drawing

''' <summary>
''' Class to store table cell properties such as font and background color.
''' </summary>
''' <remarks>This class does not have code to deal with the Use... properties. Some default value must exist for the
''' other properties especially for the text tests to function.</remarks>
Public Class LayoutTableCell
    ''' <summary>
    ''' Every flag starts True, the same state SetAsDefaultCell restores.
    ''' </summary>
    Public UseDefaultFontFamily As Boolean = True
    Public UseDefaultFontStyle As Boolean = True
    Public UseDefaultFontWeight As Boolean = True
    Public UseDefaultFontSize As Boolean = True
    Public UseDefaultAlignHoriz As Boolean = True
    Public UseDefaultAlignVert As Boolean = True
    Public UseDefaultTextPadding As Boolean = True
    Public UseDefaultBackgroundColor As Boolean = True
    Public UseDefaultForegroundColor As Boolean = True

    ''' <summary>
    ''' These values are kept even while the matching flag is True, so a cell always has concrete
    ''' styling, by default white size-20 sans-serif text on black, aligned left and middle, with no
    ''' padding.
    ''' </summary>
    Public FontFamily As String = "sans-serif"
    Public FontSize As Integer = 20
    Public FontWeight As String = "normal"
    Public FontStyle As String = "normal"
    Public AlignHoriz As LayoutTextProperties.HorizontalAlignments = LayoutTextProperties.HorizontalAlignments.left
    Public AlignVert As LayoutTextProperties.VerticalAlignments = LayoutTextProperties.VerticalAlignments.middle
    Public TextPadding As New LayoutPadding(0, 0, 0, 0)
    Public BackgroundColor As New LayoutColor(Color.Black)
    Public ForegroundColor As New LayoutColor(Color.White)

    Public Sub New()

    End Sub
    ''' <summary>
    ''' tableCell must not be null; strings and enums are assigned directly, which is harmless
    ''' because neither can be changed through the copy.
    ''' </summary>
    Public Sub New(tableCell As LayoutTableCell)
        Me.UseDefaultFontFamily = tableCell.UseDefaultFontFamily
        Me.UseDefaultFontStyle = tableCell.UseDefaultFontStyle
        Me.UseDefaultFontWeight = tableCell.UseDefaultFontWeight
        Me.UseDefaultFontSize = tableCell.UseDefaultFontSize
        Me.UseDefaultAlignHoriz = tableCell.UseDefaultAlignHoriz
        Me.UseDefaultTextPadding = tableCell.UseDefaultTextPadding
        Me.UseDefaultBackgroundColor = tableCell.UseDefaultBackgroundColor
        Me.UseDefaultForegroundColor = tableCell.UseDefaultForegroundColor
        Me.UseDefaultAlignVert = tableCell.UseDefaultAlignVert
        Me.FontFamily = tableCell.FontFamily
        Me.FontSize = tableCell.FontSize
        Me.FontWeight = tableCell.FontWeight
        Me.FontStyle = tableCell.FontStyle
        Me.AlignHoriz = tableCell.AlignHoriz
        Me.AlignVert = tableCell.AlignVert
        Me.TextPadding = New LayoutPadding(tableCell.TextPadding)
        Me.BackgroundColor = New LayoutColor(tableCell.BackgroundColor)
        Me.ForegroundColor = New LayoutColor(tableCell.ForegroundColor)


    End Sub
    ''' <summary>
    ''' set all use -default flags to true.
    ''' </summary>
    Public Sub SetAsDefaultCell()
        ' Only the flags change; the stored font, alignment, padding and colour values stay as
        ' they were.
        UseDefaultFontFamily = True
        UseDefaultFontStyle = True
        UseDefaultFontWeight = True
        UseDefaultFontSize = True
        UseDefaultAlignHoriz = True
        UseDefaultAlignVert = True
        UseDefaultTextPadding = True
        UseDefaultBackgroundColor = True
        UseDefaultForegroundColor = True
    End Sub


End Class
