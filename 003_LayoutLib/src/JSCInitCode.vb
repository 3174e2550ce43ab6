Public Class JSCInitCode

    Inherits JSComponent

    ' internal variable JSCode and methods do all the work on building our code
    Protected JSCode As String

    ''' <summary>
    ''' Tags the component as page initialization code.
    ''' </summary>
    Public Sub New()
        myType = JSComponent.jscType.jsc_init_code
    End Sub


    ' setCode method is what outside callers should use to set the code
    ' if caller wants to add to code later, they should use appendCode
    '   which would preserve existing code
    Public Sub SetCode(ByVal code As String)
        JSCode = code
    End Sub

    ''' <summary>
    ''' MakeJSCode is the method expected to be overriden by some inheriting classes
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function MakeJSCode() As String
        ' Returns Nothing until SetCode has run; the text is passed through unchanged.
        Return JSCode
    End Function 'MakeJSCode


End Class 'JSCInitCode
