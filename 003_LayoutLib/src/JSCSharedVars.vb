Public Class JSCSharedVars

    Inherits JSComponent


    ' Our internal class for keeping track of all vars and default values
    Public Class VarDef
        Public varName As String = ""
        Public defaultVal As String = ""

        ''' <summary>
        ''' defaultVal is written verbatim as the JavaScript initializer, so a string value must
        ''' carry its own quotes.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal val As String)
            varName = name
            defaultVal = val
        End Sub
    End Class

    ' mvarList keeps track of all vars
    Private mvarList As List(Of VarDef)

    Public Sub New()
        myType = JSComponent.jscType.jsc_variable
        mvarList = New List(Of VarDef)
    End Sub

    ''' <summary>
    ''' AddVar introduces new shared var as a string to the list of vars
    ''' </summary>
    ''' <param name="varName"></param>
    ''' <param name="defaultVal"></param>
    ''' <remarks>default val must already be qualified with "u" or "s" prefixes</remarks>
    Public Sub AddVar(ByVal varName As String, ByVal defaultVal As String)
        Dim myvar As VarDef

        myvar = New VarDef(varName, defaultVal)
        ' Names are not checked for duplicates; adding the same name twice declares it twice.
        mvarList.Add(myvar)
    End Sub

    ''' <summary>
    ''' AddVar introduces new shared var as a preconstructed vardef
    ''' </summary>
    ''' <param name="vd"></param>
    Public Sub AddVar(ByVal vd As VarDef)
        mvarList.Add(vd)
    End Sub


    ''' <summary>
    ''' MakeJSCode generates our code
    ''' </summary>
    ''' <returns></returns>
    Public Overrides Function MakeJSCode() As String
        ' Builds one declaration per variable, in the order added; an empty list gives an empty
        ' string.
        Dim mycode As String

        mycode = ""

        For Each myvar As VarDef In mvarList
            ' Example: name count with default 0 gives "var count = 0;".
            mycode &= "var " & myvar.varName & " = " & myvar.defaultVal & ";" & vbCrLf
        Next

        Return mycode
    End Function 'MakeJSCode


End Class 'JSCSharedVars
