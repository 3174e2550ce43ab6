''' <summary>
''' Registers FunctionName with the page's one date and time timer, which calls every registered
''' function each second with the td object (year, month 1-12, day, hours, hours12, mins, weekday
''' 0-6). The timer and the name arrays (CommonCode) go on the page once.
''' </summary>
Public Class JSCDateTimeSync

    Inherits JSComponent

    Public FunctionName As String = ""

    Public Sub New()
        myType = JSComponent.jscType.jsc_function
    End Sub

    Public Overrides Function MakeJSCode() As String
        Return "_cs_clocks.push(" & FunctionName & ");" & vbCrLf
    End Function 'MakeJSCode

    Friend Shared Function CommonCode() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("var _cs_clocks = [];")
        sb.AppendLine("var _cs_lmonths = ['', 'January', 'February', 'March', 'April', 'May', 'June', 'July', 'August', 'September', 'October', 'November', 'December'];")
        sb.AppendLine("var _cs_months = ['', 'Jan', 'Feb', 'Mar', 'Apr', 'May', 'Jun', 'Jul', 'Aug', 'Sep', 'Oct', 'Nov', 'Dec'];")
        sb.AppendLine("var _cs_ldays = ['Sunday', 'Monday', 'Tuesday', 'Wednesday', 'Thursday', 'Friday', 'Saturday'];")
        sb.AppendLine("var _cs_days = ['Sun', 'Mon', 'Tue', 'Wed', 'Thu', 'Fri', 'Sat'];")
        sb.AppendLine("var _cs_sdays = ['Su', 'Mo', 'Tu', 'We', 'Th', 'Fr', 'Sa'];")
        sb.AppendLine("function _cs_dateTimeSync() {")
        sb.AppendLine(" var d = new Date();")
        sb.AppendLine(" var h12 = d.getHours() % 12;")
        sb.AppendLine(" var td = { year: d.getFullYear(), month: d.getMonth() + 1, day: d.getDate(), hours: d.getHours(),")
        sb.AppendLine("   hours12: (h12 == 0) ? 12 : h12, mins: d.getMinutes(), weekday: d.getDay() };")
        sb.AppendLine(" for (var i = 0; i < _cs_clocks.length; i++) { _cs_clocks[i](td); }")
        sb.AppendLine("}")
        sb.AppendLine("$(document).ready(function(){ _cs_dateTimeSync(); setInterval(_cs_dateTimeSync, 1000); });")
        Return sb.ToString()
    End Function

End Class 'JSCDateTimeSync
