' Keeps a shared, most-recent-first list of file paths, capped at RecentListMax entries, and
' persists it as XML through ZCXml and FileUtils. Load fills the list from a file, AddFile updates
' it, and Save writes it back.
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Imports LayoutLib


Public Class RecentFileList
    Public Shared RecentList As New List(Of String)
    Public Shared RecentListMax As Integer = 10


    ''' <summary>
    ''' An existing entry is moved to the front rather than duplicated, and the comparison is
    ''' case-sensitive. When the list grows past the cap, the oldest entries are cut, so adding an
    ''' eleventh path to ten removes the last one.
    ''' </summary>
    Public Shared Sub AddFile(ByVal filename As String)
        If RecentList.Contains(filename) Then
            RecentList.Remove(filename)
        End If

        RecentList.Insert(0, filename)
        If RecentList.Count > RecentListMax Then
            RecentList.RemoveRange(RecentListMax, RecentList.Count - RecentListMax)
        End If
    End Sub

    Public Shared Sub ClearAll()
        RecentList.Clear()
    End Sub

    ''' <summary>
    ''' An empty file leaves the list unchanged. If reading the RecentList element throws, the file
    ''' is deleted, and any error from the deletion is ignored.
    ''' </summary>
    Public Shared Sub Load(filename As String)
        Dim XMLText As String = FileUtils.FileToString(filename)
        Dim retryVersion As Boolean = False
        If XMLText.Length = 0 Then
            Return
        End If

        Dim xDoc = XElement.Parse(XMLText)
        Try
            ZCXml.ParseXElement(xDoc.Element("RecentList"), RecentList)
        Catch
            retryVersion = True
        End Try
        If retryVersion Then
            Try
                File.Delete(filename)
            Catch
            End Try
        End If
        Return

    End Sub

    Public Shared Sub Save(filename As String)
        Dim RecentFileString = New XElement("RecentFileList",
                                   ZCXml.CreateXElement("RecentList", RecentList)
                              ).ToString

        FileUtils.StringToFile(RecentFileString, filename)
    End Sub

    ''' <summary>
    ''' Paths over 50 characters lose their first five characters and gain a "..." prefix, so a
    ''' 60-character path becomes 58 characters.
    ''' </summary>
    Public Shared Function ConvertToFriendlyName(Filename As String)
        Dim returnedName As String = Filename
        If Filename.Count > 50 Then
            'C: xxxxx
            returnedName = Filename.Substring(5, Filename.Length - 5)
            returnedName = returnedName.Insert(0, "...")
        End If
        Return returnedName
    End Function
End Class
