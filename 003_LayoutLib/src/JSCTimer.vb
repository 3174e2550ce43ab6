''' <summary>
''' Emits one tab-indented JavaScript line that runs HandlerName after TimerMS milliseconds. It uses
''' setTimeout once when OneTime is set and setInterval repeatedly otherwise.
''' </summary>
Public Class JSCTimer

    Inherits JSComponent

    ''' <summary>
    ''' Inserted into the script unquoted, so it must be a function name or expression that is valid
    ''' in JavaScript.
    ''' </summary>
    Public HandlerName As String
    Public TimerMS As Integer
    Private mOneTime As Boolean = False

    Public Sub New()
        myType = JSComponent.jscType.jsc_timer
    End Sub

    Public Property OneTime() As Boolean
        Get
            Return mOneTime
        End Get
        Set(ByVal value As Boolean)
            mOneTime = value
        End Set
    End Property

    ''' <summary>
    ''' MakeJSCode generates our code
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function MakeJSCode() As String
        Dim mycode As String = ""

        If mOneTime Then
            mycode = vbTab & "setTimeout(" & HandlerName & "," & TimerMS & ");" & vbCrLf
        Else
            mycode = vbTab & "setInterval(" & HandlerName & "," & TimerMS & ");" & vbCrLf
        End If

        Return mycode
    End Function 'MakeJSCode


End Class 'JSCTimer
