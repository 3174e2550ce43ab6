' Two list-of-strings wrappers show "<...>" in a property grid when they hold entries and stay
' blank when empty, and a UITypeEditor gives such properties a modal edit button. When that button
' is used, EditValue checks for a Windows Forms editor service and hands the current value to
' DialogPlayListProperty.Edit, returning whatever it gives back.
Imports System.Collections.Generic
Imports System.Drawing.Design

Imports System.ComponentModel

Public Class PlaylistFiles

    Private mList As List(Of String)

    Public Sub New()
        mList = New List(Of String)()
    End Sub

    ''' <summary>
    ''' Keeps the caller's list itself, not a copy, so later changes through Value are seen by both.
    ''' </summary>
    Public Sub New(ByVal lst As List(Of String))
        mList = lst
    End Sub

    Public Property Value() As List(Of String)
        Get
            Return mList
        End Get
        Set(ByVal value As List(Of String))
            mList = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' IIf returns Object, so ToString turns the chosen text back into a String.
        Return IIf(mList.Count = 0, "", "<...>").ToString()
    End Function

End Class

' PlayListEditor implements a System.Drawing.Design.UITypeEditor
Public Class PlayListEditor
    Inherits UITypeEditor
    Private service As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Sub New()
    End Sub 'New

    Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object

        If context IsNot Nothing AndAlso context.Instance IsNot Nothing AndAlso provider IsNot Nothing Then

            service = DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)


            ' The service is only checked here; without one the value is returned unchanged.
            If service IsNot Nothing Then
                ' The value must be a PlaylistFiles or Nothing, or DirectCast throws.
                Return DialogPlayListProperty.Edit(DirectCast(value, PlaylistFiles), "Edit " + context.PropertyDescriptor.DisplayName)
            End If
        End If
        Return value
    End Function 'EditValue

    Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
        If context IsNot Nothing AndAlso context.Instance IsNot Nothing Then
            ' Modal makes the property grid show an ellipsis button that calls EditValue.
            Return UITypeEditorEditStyle.Modal
        End If
        Return MyBase.GetEditStyle(context)
    End Function 'GetEditStyle

End Class

Public Class TextList

    Private mList As List(Of String)

    Public Sub New()
        mList = New List(Of String)()
    End Sub

    ''' <summary>
    ''' As in PlaylistFiles, the given list is shared, not copied.
    ''' </summary>
    Public Sub New(ByVal lst As List(Of String))
        mList = lst
    End Sub

    Public Property Value() As List(Of String)
        Get
            Return mList
        End Get
        Set(ByVal value As List(Of String))
            mList = value
        End Set
    End Property

    Public Overrides Function ToString() As String
        Return IIf(mList.Count = 0, "", "<...>").ToString()
    End Function

End Class
