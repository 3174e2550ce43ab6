''' <summary>
''' class that contains information about column width
''' for table = for mobile format 
''' </summary>
''' <remarks></remarks>
Public Class LayoutTableColumnWidth
    ''' <summary>
    ''' Unit that Width is measured in.
    ''' </summary>
    Public Enum WidthUnitTypes
        pixels
        percent
    End Enum

    Public AutoSize As Boolean = True
    ''' <summary>
    ''' Width is read against WidthUnit, so 50 means either 50 pixels or 50 percent.
    ''' </summary>
    Public Width As Integer = 0
    Public WidthUnit As WidthUnitTypes = WidthUnitTypes.pixels

    Public Sub New()
        ' nullcontructor
    End Sub

    Public Sub New(auto_size As Boolean, col_width As Integer, width_unit As WidthUnitTypes)
        MyBase.New()
        AutoSize = auto_size
        Width = col_width
        WidthUnit = width_unit
    End Sub

End Class
