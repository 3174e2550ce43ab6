''' <summary>
''' Code that applies new dynamic data to a zone. It runs inside the page's update function, where
''' data holds the values by name (data['name']).
''' </summary>
Public Class JSCDynamicData

    Inherits JSComponent

    Protected JSCode As String = ""

    Public Sub New()
        myType = JSComponent.jscType.jsc_dynamic_data
    End Sub

    Public Sub SetCode(ByVal code As String)
        JSCode = code
    End Sub

    Public Overrides Function MakeJSCode() As String
        Return JSCode
    End Function 'MakeJSCode

End Class 'JSCDynamicData
