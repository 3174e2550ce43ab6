' Converts a Boolean binding value into a WPF Visibility. TriggerValue picks which Boolean hides
' the element, and IsHidden picks how it is hidden. Binding works one way only, since ConvertBack
' throws.
Imports System.Windows
Imports System.Windows.Data
Imports System.Globalization

Public Class AllPurposeBoolToVisConverter : Implements IValueConverter
    Private m_triggerValue As Boolean = False
    Private m_isHidden As Boolean

    Public Property TriggerValue() As Boolean
        Get
            Return m_triggerValue
        End Get
        Set(ByVal value As Boolean)
            m_triggerValue = value
        End Set
    End Property

    Public Property IsHidden() As Boolean
        Get
            Return m_isHidden
        End Get
        Set(ByVal value As Boolean)
            m_isHidden = value
        End Set
    End Property

    Private Function GetVisibility(ByVal value As Object) As Object
        ' A non-Boolean value gives DependencyProperty.UnsetValue, which WPF treats as the
        ' converter producing no value.
        If TypeOf value IsNot Boolean Then Return DependencyProperty.UnsetValue

        Dim boolValue As Boolean = CBool(value)
        ' AndAlso binds tighter than OrElse, so each branch means "value equals TriggerValue". A
        ' match gives Hidden (layout space kept) when IsHidden is set, or Collapsed when it is
        ' not. A mismatch gives Visible. For example, with TriggerValue False and IsHidden False,
        ' False gives Collapsed and True gives Visible.
        If (boolValue AndAlso TriggerValue AndAlso IsHidden OrElse
            boolValue = False AndAlso TriggerValue = False AndAlso IsHidden) Then
            Return Visibility.Hidden

        ElseIf (boolValue AndAlso TriggerValue AndAlso Not IsHidden OrElse
            boolValue = False AndAlso TriggerValue = False AndAlso Not IsHidden) Then
            Return Visibility.Collapsed
        Else
            Return Visibility.Visible
        End If
    End Function

    Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
        Return GetVisibility(value)
    End Function

    Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
