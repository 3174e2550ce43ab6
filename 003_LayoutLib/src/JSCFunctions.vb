Public Class JSCFunctions

    Inherits JSComponent

    ' internal variable JSCode and methods do all the work on building our code
    Protected JSCode As String

    ''' <summary>
    ''' Tags the component as a function block, so ComponentType tells it apart from other script
    ''' parts.
    ''' </summary>
    Public Sub New()
        myType = JSComponent.jscType.jsc_function
    End Sub


    ' setCode method is what outside callers should use to set the code
    ' if caller wants to add to code later, they should use appendCode
    '   which would preserve existing code
    Public Sub SetCode(ByVal code As String)
        JSCode = code
    End Sub


    ''' <summary>
    ''' Each line ends with CRLF, so repeated calls give one statement per line.
    ''' </summary>
    Public Sub AddLine(ByVal line As String)
        JSCode &= line & vbCrLf
    End Sub

    ' AppendCode is an additive process (preserves existing code)
    Public Sub AppendCode(ByVal code As String)
        JSCode &= code
    End Sub

    Public Sub ClearCode(ByVal code As String)
        JSCode = ""
    End Sub

    ' AppendCodeIndex is an additive process (preserves existing code)
    Public Sub AppendCodeIndex(ByVal code As String, ByVal spaceCount As String)
        JSCode &= code
    End Sub


    ''' <summary>
    ''' MakeJSCode is the method expected to be overriden by some inheriting classes
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function MakeJSCode() As String
        ' Returns Nothing until code has been set or appended; the text is passed through
        ' unchanged.
        Return JSCode
    End Function 'MakeJSCode


End Class 'JSCFunctions
