''' <summary>
''' Collects timers, function calls and free-form JavaScript lines in three separate stores, and
''' GenerateJSCode writes them all into the body of one initializePage function.
''' </summary>
Public Class JSOnload

    Private Class TimerObj
        Public Name As String
        Public timerHandler As String
        Public MilliSeconds As Integer
    End Class

    Private Class FunctionObj
        Public Name As String
        Public Parms As String
    End Class

    Private mTimerList As List(Of TimerObj)
    Private mFunctionList As List(Of FunctionObj)
    Private mGenericCode As String = ""

    Public Sub New()
        mTimerList = New List(Of TimerObj)
        mFunctionList = New List(Of FunctionObj)
    End Sub

    ''' <summary>
    ''' Every timer added here becomes a repeating setInterval call in the generated code.
    ''' </summary>
    Public Sub AddTimerInMilliSeconds(ByVal Name As String, ByVal timerHandler As String, ByVal ms As Integer)
        Dim mytimer As TimerObj

        mytimer = New TimerObj
        mytimer.Name = Name
        mytimer.timerHandler = timerHandler
        mytimer.MilliSeconds = ms

        mTimerList.Add(mytimer)
    End Sub

    ''' <summary>
    ''' Parms is copied verbatim between the parentheses, so AddFunction("show", "1,'a'") produces
    ''' show(1,'a');.
    ''' </summary>
    Public Sub AddFunction(ByVal Name As String, ByVal Parms As String)
        Dim myfunc As FunctionObj

        myfunc = New FunctionObj
        myfunc.Name = Name
        myfunc.Parms = Parms

        mFunctionList.Add(myfunc)
    End Sub

    Public Sub AddFunctionSet(ByVal Name As String, ByVal Parms As String)

    End Sub

    Public Sub AddGenericJSCode(ByVal code As String)
        ' Each call appends a CRLF, so every added piece lands on its own line.
        mGenericCode &= code & vbCrLf
    End Sub

    ''' <summary>
    ''' Removes only the timers; queued function calls and generic code remain.
    ''' </summary>
    Public Sub ClearTimers()
        mTimerList.Clear()
    End Sub

    Public Function GenerateJSCode() As String
        Dim myJSCode As String = ""

        ' Everything goes into one initializePage function: timers first, then function calls, then
        ' generic code, whatever order they were added in.
        myJSCode = "function initializePage()" & vbCrLf & "{" & vbCrLf

        For Each myTimer As TimerObj In mTimerList
            myJSCode &= "setInterval(" & myTimer.timerHandler & "," & myTimer.MilliSeconds & ");" & vbCrLf
        Next

        For Each myFunc As FunctionObj In mFunctionList
            myJSCode &= myFunc.Name & "(" & myFunc.Parms & ");" & vbCrLf
        Next

        myJSCode &= mGenericCode

        myJSCode &= "}" & vbCrLf

        Return myJSCode

    End Function
End Class
