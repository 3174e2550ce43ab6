''' <summary>
''' Makes new folders with random names for scratch work.
''' </summary>
Public Class FileIOUtils

    ''' <summary>
    ''' A new empty folder under the system temp folder, or "" when it cannot be made.
    ''' </summary>
    Public Shared Function MakeRandomTempDirectory() As String
        Return MakeRandomDirectory(IO.Path.GetTempPath())
    End Function

    Public Shared Function MakeRandomDirectory(ByVal TopLevel As String) As String

        Dim madedir As Boolean = True
        ' GetRandomFileName gives a name with no directory part, so the new folder is always
        ' directly under TopLevel.
        Dim DirName As String = IO.Path.Combine(TopLevel, IO.Path.GetRandomFileName)

        Try
            If Not IO.Directory.Exists(DirName) Then
                IO.Directory.CreateDirectory(DirName)
            Else
                madedir = False
            End If
        Catch ex As Exception
            madedir = False
        End Try

        If madedir = True Then
            Return DirName
        Else
            ' An empty string is the only failure signal, covering both a name collision and any
            ' exception.
            Return String.Empty
        End If
    End Function
End Class
