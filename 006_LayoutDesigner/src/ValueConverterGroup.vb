' Chains WPF value converters: the group is a list of converters that also acts as one converter,
' passing each stage's output to the next in list order.
Imports System.Windows.Data
Imports System.Globalization

Public Class ValueConverterGroup
    Inherits List(Of IValueConverter)
    Implements IValueConverter

    Public Function Convert(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.Convert
        ' Aggregate starts from the bound value, so an empty group returns it unchanged; with A
        ' then B the result is B.Convert(A.Convert(value)).
        Return Me.Aggregate(value,
            Function(current, converter) converter.Convert(current, targetType, parameter, culture))
    End Function

    Public Function ConvertBack(ByVal value As Object, ByVal targetType As Type, ByVal parameter As Object, ByVal culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotImplementedException
    End Function
End Class
