''' <summary>
''' One table row of cell properties; the copy constructor copies every cell.
''' </summary>
Public Class LayoutTableCellPropertiesRow
    Public ColumnCellProperties As New List(Of LayoutTableCell)

    Public Sub New()

    End Sub

    Public Sub New(row As LayoutTableCellPropertiesRow)
        For Each cell As LayoutTableCell In row.ColumnCellProperties
            Me.ColumnCellProperties.Add(New LayoutTableCell(cell))
        Next
    End Sub
End Class
