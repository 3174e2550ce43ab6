' Walks a folder path up toward its root to find the nearest folder that exists. Empty or Nothing
' input gives an empty string, and a path that exists or ends in ":\" comes back unchanged.
Imports System.IO

Public Class LastFolderSupport
    Public Shared Function GetLastFolder(ByVal suggestedFolder As String) As String

        If IsNothing(suggestedFolder) Then Return ""
        If suggestedFolder = String.Empty Then Return ""

        If Directory.Exists(suggestedFolder) OrElse suggestedFolder.EndsWith(":\") Then Return suggestedFolder

        Dim foundExisting As Boolean = False
        Dim testStr As String = suggestedFolder
        Dim repStr As String = suggestedFolder
        Dim returnStr As String = suggestedFolder

        ' Example: "C:\Data\Old\Gone\" with only C:\Data existing first loses its trailing "\".
        ' GetDirectoryName then gives C:\Data\Old, which is missing and is kept as repStr, and
        ' then C:\Data, which is returned. A Nothing parent or an exception returns the input
        ' unchanged.
        Do
            Try
                If testStr.EndsWith("\") Then
                    repStr = testStr.Remove(suggestedFolder.Length - 1)
                End If

                testStr = Path.GetDirectoryName(repStr)

                If Not IsNothing(testStr) Then
                    If Directory.Exists(testStr) Then
                        suggestedFolder = testStr
                        foundExisting = True
                    Else
                        If testStr = repStr Then
                            suggestedFolder = repStr
                            foundExisting = True
                        Else
                            repStr = testStr
                        End If
                    End If
                Else
                    foundExisting = True
                End If

            Catch ex As Exception
                suggestedFolder = returnStr
                foundExisting = True
            End Try
        Loop Until foundExisting

        Return suggestedFolder
    End Function
End Class
