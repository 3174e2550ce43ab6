''' <summary>
''' The page's end-of-file handler: gDorsatiaEOFHandler runs the canvas EOF actions
''' (DefaultHandlerCode, set by WebsiteCreator), dorsatiaEOFHandler is the one in force (buttons
''' replace it), and mediaEndOfFile() is what the player calls when its media ends. One per page.
''' </summary>
Public Class JSCEofHandler

    Inherits JSComponent

    Public DefaultHandlerCode As String = ""

    Public Sub New()
        myType = JSComponent.jscType.jsc_eof_handler
    End Sub

    Public Overrides Function MakeJSCode() As String
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("var gDorsatiaEOFHandler = function() {")
        sb.AppendLine(DefaultHandlerCode)
        sb.AppendLine("};")
        sb.AppendLine("var dorsatiaEOFHandler = gDorsatiaEOFHandler;")
        sb.AppendLine("function mediaEndOfFile() { if (dorsatiaEOFHandler) { dorsatiaEOFHandler(); } }")
        Return sb.ToString()
    End Function 'MakeJSCode

End Class 'JSCEofHandler
