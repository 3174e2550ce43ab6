' Holds a flat list of file entries, each with a name, a size and an integer file-type code. The
' list converts to and from SmartFileList and serialises to XML through ObjectSerializer. The
' SmartFileList constructor and GetSmartFileList are inverses, carrying the type in each item's
' Tag. Removal matches on both name and type.
Imports System.Xml.Serialization
Imports LayoutLib
Imports PlayerMP7XX

Public Class ExistingListObj
    Public Enum MP500FileTypes
        Video
        Audio
        Picture
        Playlist
        Browser
    End Enum

    Private m_Files As New List(Of FileItem)

    Public Class FileItem
        Public Name As String
        Public Size As Long
        ''' <summary>
        ''' Stored as Integer rather than MP500FileTypes. Zero means Video, which is also the value
        ''' when no type is set.
        ''' </summary>
        Public MP500Type As Integer
    End Class

    ''' <summary>
    ''' XML deserialisation needs a parameterless constructor. It starts with an empty list.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal PList As SmartFileList)
        Dim tmpfile As FileItem
        For Each f As SmartFileItem In PList.List
            tmpfile = New FileItem
            tmpfile.Name = f.Name
            tmpfile.Size = f.Size
            ' A Nothing Tag leaves MP500Type at 0, which is Video. Otherwise Convert.ToInt32
            ' converts the tag and throws if it cannot.
            If Not IsNothing(f.Tag) Then
                tmpfile.MP500Type = Convert.ToInt32(f.Tag)
            End If
            m_Files.Add(tmpfile)
        Next
    End Sub

    Public Property FileList() As List(Of FileItem)
        Get
            ' Returns the live list, so changes made through it alter this object.
            Return m_Files
        End Get
        Set(ByVal Value As List(Of FileItem))
            m_Files = Value
        End Set
    End Property

    Public Sub AddFile(ByVal fname As String, ByVal fsize As Long, ByVal [type] As MP500FileTypes)
        Dim f As New FileItem
        f.Name = fname
        f.Size = fsize
        f.MP500Type = CInt([type])
        m_Files.Add(f)
    End Sub

    Public Function TotalFileSize() As Long
        Dim total As Long = 0
        For Each f As FileItem In m_Files
            ' An empty list gives 0.
            total += f.Size
        Next
        Return total
    End Function

    Public Sub RemoveFile(ByVal name As String, ByVal FileType As MP500FileTypes)
        Dim RemoveList As New List(Of FileItem)
        For Each f As FileItem In m_Files
            If f.Name = name AndAlso FileType = f.MP500Type Then
                RemoveList.Add(f)
                ' Only the first file matching both name and type is removed. Removal happens
                ' after the loop because a List cannot change while For Each enumerates it.
                Exit For
            End If
        Next
        For Each RMf As FileItem In RemoveList
            m_Files.Remove(RMf)
        Next
    End Sub

    Public Sub RemoveFiles(ByVal sfl As SmartFileList)
        Dim RemoveList As New List(Of FileItem)
        For Each f As FileItem In m_Files
            For Each sf As SmartFileItem In sfl.List
                ' Tag is unboxed as MP500FileTypes, so it must hold that enum or its Integer
                ' value, as GetSmartFileList writes.
                Dim FileType As MP500FileTypes = DirectCast(sf.Tag, MP500FileTypes)
                If f.Name = sf.Name AndAlso FileType = f.MP500Type Then
                    RemoveList.Add(f)
                    ' Stops at the first matching entry so each file is queued only once. Every
                    ' existing file that matches any entry is removed.
                    Exit For
                End If
            Next
        Next
        For Each RMf As FileItem In RemoveList
            m_Files.Remove(RMf)
        Next
    End Sub

    Public Sub RemoveAll()
        m_Files.Clear()
    End Sub

    Public Function GetSmartFileList() As SmartFileList
        Dim SFL As New SmartFileList
        For Each f As FileItem In m_Files
            Dim SMF As New SmartFileItem(f.Name, f.Size)
            ' The type goes back into Tag as an Integer, which the SmartFileList constructor reads
            ' back.
            SMF.Tag = f.MP500Type
            SFL.Add(SMF)
        Next
        Return SFL
    End Function

    Public Function Serialize() As String
        Return ObjectSerializer.Serialize(Me, "ExistingListObj")
    End Function

    Public Function Serialize(ByVal extraTypes As List(Of Type)) As String
        ' extraTypes must not be Nothing, since ToArray is called on it.
        Return ObjectSerializer.Serialize(Me, "ExistingListObj", extraTypes.ToArray)
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As ExistingListObj
        Return CType(ObjectSerializer.DeSerialize(GetType(ExistingListObj), xmlString), ExistingListObj)
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String, ByVal extraTypes As List(Of Type)) As ExistingListObj
        ' As with Serialize, extraTypes must not be Nothing.
        Return CType(ObjectSerializer.DeSerialize(GetType(ExistingListObj), xmlString, "ExistingListObj", extraTypes.ToArray), ExistingListObj)
    End Function
End Class
