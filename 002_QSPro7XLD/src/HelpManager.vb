Imports System.IO

Public Class HelpManager

    ''' <summary>
    ''' An empty startFile opens index.html; any other value is taken as a path under HelpFiles\site
    ''' beside the executable.
    ''' </summary>
    Public Shared Sub ShowHelp(ByVal startFile As String)

        Dim baseDirname As String = Path.Combine(Application.StartupPath, "HelpFiles", "site")
        Dim filepath As String = ""

        ' A "#section" after the page goes into the URI's fragment: a file path made into a URI
        ' keeps "#" as part of the file name.
        Dim anchor As String = If(startFile.Contains("#"), startFile.Substring(startFile.IndexOf("#"c)), "")
        startFile = startFile.Substring(0, startFile.Length - anchor.Length)

        If startFile = String.Empty Then
            filepath = Path.Combine(baseDirname, "index.html")
        Else
            filepath = Path.Combine(baseDirname, startFile)
        End If


        DialogWebHelp.RunDialog(New Uri(filepath).AbsoluteUri & anchor)

    End Sub

    Public Shared Sub ShowHelp()
        ShowHelp("")
    End Sub

End Class
