' Makes a folder under the current temp path and ensures it is empty, returning its full path or
' an empty string with errmsg set. Both public methods append a name to Path.GetTempPath(). They
' create the folder when it is absent and otherwise clear it through DeleteAllSubDirsAndFiles.
' Callers must check for an empty return before using the path, and errmsg is left unchanged on
' success.
Imports System.IO


Public Class TempFolder

    Public Shared Function CreateEmptyTempFolder(ByVal name As String, ByRef errmsg As String) As String
        Dim newName As String = name
        Dim tmpFolder As String = Path.GetTempPath()

        ' An empty name is refused because the combined path would be the temp folder itself,
        ' which the else branch would then empty.
        If name.Length = 0 Then
            errmsg = "Invalid name for folder"
            Return ""
        End If

        ' GetTempPath ends with a separator, so plain joining works: a temp path "C:\Temp\" with
        ' name "work" gives "C:\Temp\work".
        Dim newTmpFolder = [String].Format("{0}{1}", tmpFolder, newName)

        If Not Directory.Exists(newTmpFolder) Then
            Try
                Directory.CreateDirectory(newTmpFolder)
            Catch ex As Exception
                errmsg = "Failed to create temp directory"
                newTmpFolder = ""
            End Try
        Else
            If Not DeleteAllSubDirsAndFiles(newTmpFolder) Then
                errmsg = "Could not delete files from temp directory"
                newTmpFolder = ""
            End If
        End If

        Return newTmpFolder

    End Function

    Public Shared Function CreateEmptyRandomTempFolder(ByRef errmsg As String) As String

        ' A random name makes it unlikely that the folder already exists, but an existing one is
        ' still emptied below.
        Dim newName As String = Path.GetRandomFileName()
        Dim tmpFolder As String = Path.GetTempPath()
        Dim newTmpFolder = [String].Format("{0}{1}", tmpFolder, newName)


        If Not Directory.Exists(newTmpFolder) Then
            Try
                Directory.CreateDirectory(newTmpFolder)
            Catch ex As Exception
                errmsg = "Failed to create temp directory"
                newTmpFolder = ""
            End Try
        Else
            If Not DeleteAllSubDirsAndFiles(newTmpFolder) Then
                errmsg = "Could not delete files from temp directory"
                newTmpFolder = ""
            End If
        End If

        Return newTmpFolder
    End Function

    Private Shared Function DeleteAllSubDirsAndFiles(ByVal topDir As String) As Boolean

        Dim allGood As Boolean = True
        Try
            ' Subdirectories are removed recursively before loose files. The first failure stops
            ' the work and returns False, which can leave part of the content deleted.
            For Each d As String In Directory.GetDirectories(topDir)
                Directory.Delete(d, True)
            Next
            For Each f As String In Directory.GetFiles(topDir)
                File.Delete(f)
            Next
        Catch ex As Exception
            allGood = False
        End Try

        Return allGood

    End Function

End Class
