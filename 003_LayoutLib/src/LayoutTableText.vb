Option Strict On
Imports System.Xml.Serialization

''' <summary>
''' One table row of cell strings; the copy constructor builds a new list, and strings cannot be
''' changed in place.
''' </summary>
Public Class LayoutTableTextRow
    Public ColumnText As New List(Of String)

    Public Sub New()

    End Sub

    Public Sub New(text As LayoutTableTextRow)
        For Each s As String In text.ColumnText
            Me.ColumnText.Add(s)
        Next
    End Sub
End Class

'XML helper class to hold 2 dimensional List of strings
Public Class LayoutTableText
    ' implemented as list
    ' elsewhere table is considered as 2-D array of rows and columns
    ' => setting 1st coordinate is row
    ' => setting the 2nd coordinate is col
    '
    ' internal table Text is 2d array of strings of 100 x 20  ( num. row x num of cols)
    Public Const MAXROWS As Integer = 100
    ''' <summary>
    ''' Same limits as LayoutTableCellProperties, so the text grid and the cell formatting grid
    ''' can be kept the same size.
    ''' </summary>
    Public Const MAXCOLS As Integer = 20

    ' numbers of rows and columns of table text
    Public _colcount As Integer = 0
    ''' <summary>
    ''' Public fields so XML can hold the counts, because the NumOfRows and NumOfCols properties
    ''' are marked XmlIgnore.
    ''' </summary>
    Public _rowcount As Integer = 0

    'this is the list where the table text is stored .
    Public TextData As New List(Of LayoutTableTextRow)

    Public Sub New()
    End Sub

    Public Sub New(tableText As LayoutTableText)

        _colcount = tableText._colcount
        _rowcount = tableText._rowcount
        For Each row As LayoutTableTextRow In tableText.TextData
            Dim newRow As New LayoutTableTextRow(row)
            TextData.Add(newRow)
        Next
    End Sub


    ''' <summary>
    ''' New cells are filled with empty strings, so reading a new cell returns "" rather than
    ''' throwing.
    ''' </summary>
    Private Sub AddRows(rowcount As Integer)
        ' not public so dont check for valid range ... 
        For i As Integer = 0 To rowcount - 1
            Dim row As New LayoutTableTextRow()

            For c As Integer = 0 To _colcount - 1
                row.ColumnText.Add("")
            Next
            TextData.Add(row)
        Next
    End Sub

    <XmlIgnore>
    Friend Property NumOfRows() As Integer
        Get
            Return _rowcount
        End Get
        Set(value As Integer)
            ' Clamped, not rejected: 150 becomes 100 and -3 becomes 0.
            If value > MAXROWS Then value = MAXROWS
            If value < 0 Then value = 0
            If (_rowcount <> value) Then
                If value > _rowcount Then
                    ' add rows
                    AddRows(value - _rowcount)
                Else
                    ' remove rows
                    Dim num As Integer = _rowcount - value
                    ' Rows are removed from the end: going from 10 rows to 7 removes indexes 7
                    ' to 9.
                    TextData.RemoveRange(TextData.Count - num, num)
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
            ' Unlike LayoutTableCellProperties there is no early exit for zero rows; with
            ' TextData empty the loops do nothing and only the count changes.
            If value > MAXCOLS Then value = MAXCOLS
            If value < 0 Then value = 0
            ' if _colcount has changed add or remove from each row
            If _colcount <> value Then
                If value > _colcount Then
                    Dim num As Integer = value - _colcount
                    For Each row In TextData
                        For i As Integer = 0 To num - 1
                            row.ColumnText.Add("")
                        Next
                    Next
                Else
                    Dim num As Integer = _colcount - value
                    ' removeAt equals the new count, so going from 20 columns to 15 removes
                    ' indexes 15 to 19 in every row.
                    Dim removeAt As Integer = _colcount - num
                    If removeAt < 0 Then removeAt = 0
                    For Each row In TextData
                        row.ColumnText.RemoveRange(removeAt, num)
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
    Function GetTableText(zeroBasedRow As Integer, zeroBasedCol As Integer) As String

        Dim res As String

        ' An index past the end throws; a negative index reaches the list indexer, which
        ' throws its own exception.
        If (zeroBasedRow < TextData.Count) AndAlso (zeroBasedCol < TextData(zeroBasedRow).ColumnText.Count) Then
            res = TextData(zeroBasedRow).ColumnText(zeroBasedCol)
        Else
            Throw New ApplicationException("illegal index for TableText.GetTableText")
        End If
        Return res
    End Function

    Public Sub SetTableText(zeroBasedRow As Integer, zeroBasedCol As Integer, text As String)
        ' Unlike GetTableText, an index out of range is ignored without an error.
        If (zeroBasedRow < TextData.Count) AndAlso (zeroBasedCol < TextData(zeroBasedRow).ColumnText.Count) Then
            TextData(zeroBasedRow).ColumnText(zeroBasedCol) = text
        End If
    End Sub

    ''' <summary>
    ''' Serialize the table
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Done via XML here, because I think its easier to make XML Save Fiale and the Serialiaztion work together</remarks>
    Public Function Serialize() As String
        ' Members marked XmlIgnore are left out of the XML, so the table travels only through
        ' its public fields.
        Return ObjectSerializer.Serialize(Me, "TableText")
    End Function


    ''' <summary>
    ''' DeSerialize an XML string as te Table
    ''' </summary>
    ''' <param name="xmlString"></param>
    ''' <returns></returns>
    ''' <remarks>Done via XML here, because I think its easier to make XML Save Fiale and the Serialiaztion work together</remarks>
    Public Shared Function DeSerialize(xmlString As String) As LayoutTableText
        Return CType(ObjectSerializer.DeSerialize(GetType(LayoutTableText), xmlString),
        LayoutTableText)
    End Function

End Class
