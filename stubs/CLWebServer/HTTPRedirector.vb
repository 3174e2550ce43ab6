' Stand-in for CLWebServer.HTTPRedirector (the maker's file server library): maps request names to local files or to
' inline text.
''' <summary>
''' The names a web server answers: each maps to a local file or to inline text. A name not added maps to the file
''' of that name in the server folder.
''' </summary>
Public Class HTTPRedirector

    Private ReadOnly serverFilePath As String
    Private ReadOnly entries As New Dictionary(Of String, KeyValuePair(Of String, Boolean))(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal serverFilePath As String)
        Me.serverFilePath = serverFilePath
    End Sub

    ''' <summary>Maps name to a file path, or to the text itself when isString is True.</summary>
    Public Sub Add(ByVal name As String, ByVal pathOrText As String, ByVal isString As Boolean)
        SyncLock entries
            entries(name) = New KeyValuePair(Of String, Boolean)(pathOrText, isString)
        End SyncLock
    End Sub

    Public Sub Clear()
        SyncLock entries
            entries.Clear()
        End SyncLock
    End Sub

    Public Function IsString(ByVal name As String) As Boolean
        SyncLock entries
            Return entries.ContainsKey(name) AndAlso entries(name).Value
        End SyncLock
    End Function

    ''' <summary>The mapped file path or inline text; for a name not added, the file of that name in the server folder.</summary>
    Public Function GetFileAndPath(ByVal name As String) As String
        SyncLock entries
            If entries.ContainsKey(name) Then Return entries(name).Key
        End SyncLock
        Return Path.Combine(serverFilePath, Path.GetFileName(name))
    End Function

End Class
