''' <summary>
''' Font and alignment of a zone's text. The alignment names are written as they are into CSS
''' (text-align, vertical-align), hence lower case.
''' </summary>
Public Class LayoutTextProperties
    Public Enum HorizontalAlignments
        left = 0
        center = 1
        right = 2
    End Enum

    Public Enum VerticalAlignments
        top = 0
        middle = 1
        bottom = 2
    End Enum

    Public FontFamily As String = "sans-serif"
    Public FontSize As Integer = 20
    Public FontWeight As String = "normal"
    Public FontStyle As String = "normal"
    Public AlignHoriz As HorizontalAlignments = HorizontalAlignments.left
    Public AlignVert As VerticalAlignments = VerticalAlignments.top

    Public Sub New()
    End Sub

    Public Sub New(ByVal family As String, ByVal size As Integer, ByVal weight As String, ByVal style As String, ByVal h As HorizontalAlignments, ByVal v As VerticalAlignments)
        FontFamily = family
        FontSize = size
        FontWeight = weight
        FontStyle = style
        AlignHoriz = h
        AlignVert = v
    End Sub

    ''' <summary>
    ''' A copy whose font size is scaled like a height.
    ''' </summary>
    Public Function ConvertCoordinates(ByVal cc As CoordConvert) As LayoutTextProperties
        Return New LayoutTextProperties(FontFamily, cc.ConvertHeight(FontSize), FontWeight, FontStyle, AlignHoriz, AlignVert)
    End Function

    ''' <summary>
    ''' A CSS font-family value: each family whose name holds a space is put in single quotes
    ''' (the value may stand inside a double-quoted style attribute).
    ''' </summary>
    Public Shared Function htmlSafeFontFamily(ByVal family As String) As String
        Dim names As New List(Of String)
        For Each part As String In family.Split(","c)
            Dim n As String = part.Trim()
            If n.Contains(" ") AndAlso Not n.StartsWith("'") AndAlso Not n.StartsWith("""") Then
                n = "'" & n & "'"
            End If
            names.Add(n)
        Next
        Return String.Join(", ", names)
    End Function

    Public Shared Function HorizontalAlignmentToString(ByVal h As HorizontalAlignments) As String
        Return h.ToString()
    End Function

    Public Shared Function VerticalAlignmentToString(ByVal v As VerticalAlignments) As String
        Return v.ToString()
    End Function
End Class
