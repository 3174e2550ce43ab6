''' <summary>
''' Runs a modal window that manages named collections of custom zones stored under a per-user
''' MyZones folder. ShowWindow creates the window, sets its owner, calls GetCustomZoneCollection
''' with the requested set name and shows it as a dialog. In memory, the collections live in
''' ZoneCollections, keyed by display name. On disk, each collection has a randomly named folder and
''' a sibling "&lt;code&gt;.cl" file holding the serialized collection. AddCollection creates the
''' folder and file before it adds the dictionary entry. DeleteCollection removes the folder and
''' then the file, and drops the entry only if both steps succeed.
''' </summary>
Class CustomZoneManager
    Private Shared ManagerInitialized As Boolean = False
    ''' <summary>
    ''' Keys are display names compared with the default ordinal, case-sensitive string comparer, so
    ''' "News" and "news" are separate collections.
    ''' </summary>
    Private ZoneCollections As New Dictionary(Of String, CustomZoneCollection)
    Public Shared Sub ShowWindow(ByVal owner As System.Windows.Window, ByVal ccollection As String)
        Dim FM As New CustomZoneManager
        FM.Owner = owner
        FM.GetCustomZoneCollection(ccollection)
        FM.ShowDialog()
    End Sub

    Public Shared Function MyCustomZonePath() As String
        ' The result ends in a separator, for example "<appdata>\MyZones\", and both the
        ' collection folders and the .cl files sit directly in it.
        Return String.Format("{0}\{1}\", MainWindow.GetUserAppDataPath, "MyZones")
    End Function

    Private Function CollectionExists(ByVal CollectioName As String) As Boolean
        Return ZoneCollections.ContainsKey(CollectioName)
    End Function

    Private Function AddCollection(ByVal CollectionName As String, ByRef errmsg As String) As Boolean
        If CollectionExists(CollectionName) Then
            errmsg = "Collection already exists"
            Return False
        End If

        ' An empty string from MakeRandomDirectory is treated as failure to create the folder.
        Dim FolderName As String = FileIOUtils.MakeRandomDirectory(MyCustomZonePath())

        If FolderName = String.Empty Then
            errmsg = String.Format("Failed to create folder for collection in {0}", MyCustomZonePath)
            Return False
        End If

        ' The last segment of the new folder path becomes the collection code, which also names
        ' the .cl file.
        Dim collectionCode = IO.Path.GetFileName(FolderName)

        Dim czc As New CustomZoneCollection(collectionCode, CollectionName, "")

        If Not LayoutLib.FileUtils.StringToFile(czc.SerializeMe.ToString,
                                     IO.Path.Combine(MyCustomZonePath, String.Format("{0}.cl", collectionCode)), errmsg) Then
            ' Any message set by StringToFile is replaced with this generic one.
            errmsg = "failed to create collection info file"
            Return False
        End If

        ZoneCollections.Add(CollectionName, czc)
        Return True
    End Function

    ''' <summary>
    ''' Returns True when the name is not in the dictionary, so deleting an unknown collection
    ''' counts as success.
    ''' </summary>
    Private Function DeleteCollection(ByVal CollectionName As String, ByRef errmsg As String) As Boolean
        If CollectionExists(CollectionName) Then
            Dim czc = ZoneCollections(CollectionName)
            Dim path As String = IO.Path.Combine(MyCustomZonePath, czc.FolderName)
            Dim SuccessFlag As Boolean = True
            Try

                If IO.Directory.Exists(path) Then
                    ' A recursive Directory.Delete removes the folder together with its files.
                    ' Any exception lands in the catch and is reported as failure.
                    IO.Directory.Delete(path, True)
                End If
                ' File.Delete does not throw when the file is already absent, so a missing .cl
                ' file does not cause failure.
                IO.File.Delete(String.Format("{0}.cl", IO.Path.Combine(MyCustomZonePath, czc.FolderName)))
            Catch ex As Exception
                SuccessFlag = False
            End Try
            ' The entry is dropped from the dictionary only when deleting the files succeeded.
            If SuccessFlag Then
                ZoneCollections.Remove(CollectionName)
            End If
            If SuccessFlag = False Then
                errmsg = "error deleting collection"
                Return False
            End If
        End If
        Return True
    End Function

    Public Sub GetCustomZoneCollection(ByVal CustomZoneSetName As String)

    End Sub

    Public Sub AddZone(ByVal CollectionName As String, ByVal CZ As CustomZone)

    End Sub

    Public Sub DeleteZone()

    End Sub
    Private Sub InitializeCustomZones()
    End Sub
End Class
