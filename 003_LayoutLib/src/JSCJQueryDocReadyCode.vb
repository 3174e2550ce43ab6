''' <summary>
''' Code run once the page is ready: $(document).ready(function(){ ... });
''' </summary>
Public Class JSCJQueryDocReadyCode

    Inherits JSCJQuery

    Protected JSCode As String = ""

    Public Sub SetCode(ByVal code As String)
        JSCode = code
    End Sub

    Public Overrides Function MakeJSCode() As String
        Return "$(document).ready(function(){" & vbCrLf & JSCode & vbCrLf & "});" & vbCrLf
    End Function 'MakeJSCode

End Class 'JSCJQueryDocReadyCode
