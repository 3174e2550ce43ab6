''' <summary>
''' Walks up the element tree.
''' </summary>
Public Module VisualTreeExtensions

    ''' <summary>
    ''' The nearest element of type T at or above obj, or Nothing.
    ''' </summary>
    Public Function FindAncestorOrSelf(Of T As DependencyObject)(ByVal obj As DependencyObject) As T
        While Not IsNothing(obj)
            Dim found As T = TryCast(obj, T)
            If Not IsNothing(found) Then
                Return found
            End If
            obj = obj.GetParent()
        End While
        Return Nothing
    End Function

    ''' <summary>
    ''' The visual parent, or the logical parent of an element that is not a Visual.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetParent(ByVal obj As DependencyObject) As DependencyObject
        If TypeOf obj Is Visual Then
            Return VisualTreeHelper.GetParent(obj)
        End If
        Return LogicalTreeHelper.GetParent(obj)
    End Function
End Module
