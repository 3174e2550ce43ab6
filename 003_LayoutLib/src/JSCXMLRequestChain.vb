Public Class JSCXMLRequestChain

    Inherits JSComponent

    Public Sub New()
        myType = JSComponent.jscType.jsc_xml_request_chain
    End Sub

    ''' <summary>
    ''' MakeJSCode generates our code
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Empty right now</remarks>
    Public Overrides Function MakeJSCode() As String
        ' No code is produced; callers get an empty string, never Nothing.
        Return ""
    End Function 'MakeJSCode


End Class 'JSCXMLRequestChain
