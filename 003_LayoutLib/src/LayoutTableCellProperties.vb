Imports System.Xml.Serialization

''' <summary>
''' Grid of per-cell formatting, held as a list of rows each holding a list of cells, and
''' bounded to MAXROWS by MAXCOLS.
''' </summary>
Public Class LayoutTableCellProperties
    ' internal cell properties is a 2D array of 100 x 20 cells
    ' ElseWhere these are stored as a list ... 
    Public Const MAXROWS As Integer = 100
    Public Const MAXCOLS As Integer = 20

    ' numbers of rows and columns of table text
    Public _colcount As Integer = 0
    ''' <summary>
    ''' These counts are public fields so XML can hold them, because NumOfRows and NumOfCols are
    ''' marked XmlIgnore.
    ''' </summary>
    Public _rowcount As Integer = 0

    Public CellProperties As New List(Of LayoutTableCellPropertiesRow)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' constructor to create copy 
    ''' </summary>
    ''' <param name="cellProps"></param>
    ''' <remarks></remarks>
    Public Sub New(cellProps As LayoutTableCellProperties)
        MyBase.New()
        _colcount = cellProps._colcount
        _rowcount = cellProps._rowcount

        ' Each row goes through the row copy constructor so the new grid gets its own row
        ' lists.
        For Each row As LayoutTableCellPropertiesRow In cellProps.CellProperties
            Dim newRow As New LayoutTableCellPropertiesRow(row)
            Me.CellProperties.Add(newRow)
        Next

    End Sub


    ''' <summary>
    ''' Each new row gets _colcount new cells, so the column count in force decides how wide
    ''' added rows are.
    ''' </summary>
    Private Sub AddRows(rowcount As Integer)
        ' not public so dont check for valid range ... 
        For i As Integer = 0 To rowcount - 1
            Dim row As New LayoutTableCellPropertiesRow()

            For c As Integer = 0 To _colcount - 1
                Dim lcp As New LayoutTableCell()
                row.ColumnCellProperties.Add(lcp)
            Next
            CellProperties.Add(row)
        Next
    End Sub

    <XmlIgnore>
    Friend Property NumOfRows() As Integer
        Get
            Return _rowcount
        End Get
        Set(value As Integer)
            ' Out-of-range values are clamped, not rejected: 150 becomes 100 and -3 becomes 0.
            If value > MAXROWS Then value = MAXROWS
            If value < 0 Then value = 0
            If _rowcount <> value Then
                If value > _rowcount Then
                    ' add rows
                    AddRows(value - _rowcount)
                Else
                    ' remove rows
                    Dim num As Integer = _rowcount - value
                    ' Rows are removed from the end: going from 10 rows to 7 removes indexes 7
                    ' to 9.
                    CellProperties.RemoveRange(CellProperties.Count - num, num)
                End If
                _rowcount = value
            End If
        End Set
    End Property

    <XmlIgnore>
    Friend Property NumOfCols() As Integer
        Get
            Return _colcount
        End Get
        Set(value As Integer)
            If value > MAXCOLS Then value = MAXCOLS
            If value < 0 Then value = 0

            ' With no rows there are no cell lists to resize, so only the count is stored;
            ' rows added later get this many cells.
            If _rowcount = 0 Then
                Me._colcount = value
                Exit Property
            End If

            ' if _colcount has changed add or remove from each row
            If _colcount <> value Then
                If value > _colcount Then
                    Dim num As Integer = value - _colcount
                    For Each row In CellProperties
                        For i As Integer = 0 To num - 1
                            Dim lcp As New LayoutTableCell()
                            row.ColumnCellProperties.Add(lcp)
                        Next
                    Next
                Else
                    Dim num As Integer = _colcount - value
                    ' removeAt equals the new count, so going from 20 columns to 15 removes
                    ' indexes 15 to 19 in every row.
                    Dim removeAt As Integer = _colcount - num

                    For Each row In CellProperties
                        row.ColumnCellProperties.RemoveRange(removeAt, num)
                    Next
                End If
                _colcount = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Gets the TableText from the table.
    ''' </summary>
    ''' <param name="zeroBasedRow">Zero Based:  Row Number</param>
    ''' <param name="zeroBasedCol">Zero Based:  Col Number</param>
    ''' <returns></returns>
    ''' <remarks>This method MUST only be called when it is known that a cell has been defined</remarks>
    Function GetTableCellProperties(zeroBasedRow As Integer, zeroBasedCol As Integer) As LayoutTableCell

        Dim res As LayoutTableCell

        ' An index past the end throws ApplicationException; a negative index reaches the list
        ' indexer, which throws its own exception.
        If (zeroBasedRow < CellProperties.Count) AndAlso
                (zeroBasedCol < CellProperties(zeroBasedRow).ColumnCellProperties.Count) Then
            res = CellProperties(zeroBasedRow).ColumnCellProperties(zeroBasedCol)
        Else
            Throw New ApplicationException("illegal index for LayoutTableDef.GetTableCellProperties")
        End If
        Return res
    End Function


    Public Sub SetCellProperties(zeroBasedRow As Integer, zeroBasedCol As Integer, lcp As LayoutTableCell)
        ' Unlike the getter, an index out of range is ignored without an error.
        If (zeroBasedRow < CellProperties.Count) AndAlso
                (zeroBasedCol < CellProperties(zeroBasedRow).ColumnCellProperties.Count) Then
            ' The given cell object is stored as is, not copied.
            CellProperties(zeroBasedRow).ColumnCellProperties(zeroBasedCol) = lcp
        End If
    End Sub


    ''' <summary>
    ''' Set All cells in column = lcp
    ''' </summary>
    ''' <param name="zeroBasedCol"></param>
    ''' <param name="lcp"></param>
    ''' <remarks></remarks>
    Public Sub SetCellPropertiesOnColumn(zeroBasedCol As Integer, lcp As LayoutTableCell)
        For Each row In CellProperties
            ' A column at or past _colcount is ignored; every row receives the same lcp
            ' instance.
            If (zeroBasedCol < _colcount) Then
                row.ColumnCellProperties(zeroBasedCol) = lcp
            End If
        Next
    End Sub


    ''' <summary>
    ''' Set All Cells in row = lcp
    ''' </summary>
    ''' <param name="zeroBasedRow"></param>
    ''' <param name="lcp"></param>
    ''' <remarks></remarks>
    Public Sub SetCellPropertiesOnRow(zeroBasedRow As Integer, lcp As LayoutTableCell)

        ' A row at or past _rowcount is ignored; every cell of the row receives the same lcp
        ' instance.
        If zeroBasedRow < _rowcount Then
            Dim row As LayoutTableCellPropertiesRow = CellProperties(zeroBasedRow)
            For i = 0 To row.ColumnCellProperties.Count - 1
                row.ColumnCellProperties(i) = lcp
            Next
        End If
    End Sub


End Class
