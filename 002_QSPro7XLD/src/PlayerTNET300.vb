Imports System.Collections.Generic
Imports System.Data
Imports LayoutLib


''' <summary>
''' Each public operation points the shared loader's events at this instance, sets up the status
''' dialog, hands the request to the dialog and then blocks on ShowDialog until the user closes it.
''' </summary>
Public Class PlayerTNET300
    Private Loader As TNETLoader
    Private DStatus As DialogStatus
    Private DFileManager As DialogFileManager
    Private m_ResultList As List(Of PlayerObj)
    Private m_FilePath As String
    Private m_ServerPort As String
    Private MainForm As Main

    Private savedRandomDir As String = ""

    Sub New()
        Loader = Main.TNETLoader
        MainForm = Main
    End Sub

    ReadOnly Property ResultList() As List(Of PlayerObj)
        Get
            ' An unset list gives a new empty list on every call, so items added to the returned
            ' list are not kept.
            If m_ResultList Is Nothing Then
                Return New List(Of PlayerObj)
            Else
                Return m_ResultList
            End If
        End Get
    End Property

    Private Sub CancelRequested()
        DStatus.AddMessage("Canceling operation ...", False)
        Loader.Cancel()
    End Sub

    Sub Initialize(ByVal serverFilePath As String, ByVal serverPort As Integer)
        m_FilePath = serverFilePath
        ' The port is kept as a string and converted back to Integer when each request is built.
        ' Because it comes from an Integer, that conversion always round-trips.
        m_ServerPort = CType(serverPort, String)
    End Sub


    Function StopPlayer(ByVal players As List(Of PlayerObj)) As Boolean
        ' The handler must be registered before the dialog starts the request, or early events
        ' from this operation would go to whichever handler was set last.
        Loader.SetTLEventHandler(AddressOf TLEventHandler)

        ' TLEventHandler writes to DStatus, so it has to be assigned before any loader event can
        ' arrive.
        DStatus = DialogStatus
        DStatus.SetTitle("Stop Player")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        ' OK stays disabled until ETOperationComplete turns it back on.
        DStatus.EnableOKButton(False)

        Dim resultList As New List(Of PlayerObj)

        Dim args As New TNETLoader.StatusData
        args.players = players

        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.stop_play, args)
        DStatus.ShowDialog()
    End Function


    Sub FileManager(ByVal player As PlayerObj)
        DialogFileManager.ShowFileManager(player, "Player File Manager", "")
    End Sub

    Private Sub TLEventHandler(ByVal eo As TNETLoader.TLEventObj)
        Select Case eo.EventType

            Case TNETLoader.TLEventType.ETError
                DStatus.AddMessage(eo.Message, False)

            Case TNETLoader.TLEventType.ETMessage
                DStatus.AddMessage(eo.Message, False)

            Case TNETLoader.TLEventType.ETProgressCounter
                Dim pcd As TNETLoader.ProgressCounterData = CType(eo.EventTypeData, TNETLoader.ProgressCounterData)
                DStatus.AddMessage("... " & pcd.HumanReadableBytes & " (" & pcd.Percent & ")", False)


            Case TNETLoader.TLEventType.ETOperationComplete
                DStatus.AddMessage(vbCrLf & eo.Message, False)
                DStatus.EnableOKButton(True)

                ' The temp directory made for layout images in LoadPlay is removed only once the
                ' loader reports completion, because the load reads the images from it until then.
                ' Clearing the field means a later completion cannot delete it a second time.
                If savedRandomDir <> String.Empty Then
                    Util.DeleteDirAndSubDirs(savedRandomDir)
                    savedRandomDir = ""
                End If

            Case TNETLoader.TLEventType.ETPlayListLoaded
                'if the play list was loaded on to this particular player then see if it was
                'successful or not
                MainForm.UpdateLastLoadedPlayList(eo.Player)

            Case TNETLoader.TLEventType.ETFilesOnPlayer
                Dim fpd As TNETLoader.FilesOnPlayerData = CType(eo.EventTypeData, TNETLoader.FilesOnPlayerData)

            Case TNETLoader.TLEventType.ET_smart_get_files
                Dim sgf As TNETLoader.ed_smart_get_files = CType(eo.EventTypeData, TNETLoader.ed_smart_get_files)
                ' A player already in sync records nothing. Only out-of-sync players get their
                ' on-player file list saved.
                If sgf.inSync = True Then
                    Return
                End If

                Dim elo As New ExistingListObj(sgf.filesOnPlayer)
                ' The sync state is keyed by MAC address, and LoadPlay reads it back by the same
                ' key through IsSync.
                PlayerDataObj.Instance.SetExistingListSync(eo.PlayerMACAddress, elo)

            Case TNETLoader.TLEventType.ET_layout_loaded
                'if the layout was loaded on to this particular player then see if it was
                'successful or not
                MainForm.UpdateLastLoadedLayout(eo.Player)

            Case TNETLoader.TLEventType.ET_command_progress
                Dim ecp As TNETLoader.ed_command_progress = CType(eo.EventTypeData, TNETLoader.ed_command_progress)
                DStatus.SetProgressBar(ecp.progressPercent)


        End Select
    End Sub

    ''' <summary>
    ''' An unknown playlist name still sends an empty playlist. An unknown template name or empty
    ''' layout XML sends the players with the template disabled.
    ''' </summary>
    Sub LoadPlay(ByVal players As List(Of PlayerObj), ByVal plname As String, ByVal templateName As String)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)

        DStatus = DialogStatus
        DStatus.SetTitle("Load/Play")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        '----get the playlist-------
        Dim bIsBrowserDetected As Boolean = False
        Dim DTLP As DTPlaylistInfo = Main.DataManager.DataTablePlaylistInfo
        Dim dr As DataRow = DTLP.Table.Rows.Find(plname)
        Dim PL As New PlayListObj
        If IsNothing(dr) = False Then
            ' Column 2 holds the playlist XML. An empty value leaves PL as an empty playlist.
            Dim xmlPL As String = CStr(DTLP.GetData(dr, 2, ""))  'we are only interested in the playlist right now
            If xmlPL.Length > 0 Then
                Dim DTMedia As DTMedia = Main.DataManager.DataTableMedia
                Dim DTImages As DTImages = Main.DataManager.DataTableImages
                Dim DTChannels As DTChannelInfo = Main.DataManager.DataTableChannelInfo
                Dim DTMusic As DTMusic = Main.DataManager.DataTableMusic


                'This playlist contains the short file names of the media. So, we'll
                'need to convert them to fully qualified path names
                PL = PlayListObj.DeSerialize(xmlPL)
                Dim fromPLItem As PlaylistItem
                ' Items are replaced by index, which is why this is a For loop rather than For
                ' Each. Image entries keep Duration, but video and music entries are rebuilt with
                ' only Type and FileName, so their Duration and channelData go back to the
                ' defaults.
                For iLoop As Integer = 0 To PL.PlayList.Count - 1
                    fromPLItem = PL.PlayList(iLoop)

                    If (fromPLItem.Type = PlaylistItem.PlaylistItemType.pliImage) Then
                        Dim fileName As String = fromPLItem.FileName
                        Dim dr_image As DataRow = DTImages.Table.Rows.Find(fileName)
                        Dim toPLItem As PlaylistItem = New PlaylistItem
                        toPLItem.Type = PlaylistItem.PlaylistItemType.pliImage
                        toPLItem.Duration = fromPLItem.Duration

                        ' When the short name has no row in the table, the entry keeps the short
                        ' name unchanged rather than being dropped.
                        If IsNothing(dr_image) = False Then
                            toPLItem.FileName = CType(DTMedia.GetData(dr_image, 1, fileName), String)
                            PL.PlayList(iLoop) = toPLItem
                        Else
                            toPLItem.FileName = fileName
                            PL.PlayList(iLoop) = toPLItem
                        End If
                    ElseIf (fromPLItem.Type = PlaylistItem.PlaylistItemType.pliVideo) Then
                        Dim fileName As String = fromPLItem.FileName
                        Dim dr_Media As DataRow = DTMedia.Table.Rows.Find(fileName)
                        Dim toPLItem As PlaylistItem = New PlaylistItem
                        toPLItem.Type = PlaylistItem.PlaylistItemType.pliVideo
                        If IsNothing(dr_Media) = False Then
                            toPLItem.FileName = CType(DTMedia.GetData(dr_Media, 1, fileName), String)
                            PL.PlayList(iLoop) = toPLItem
                        Else
                            toPLItem.FileName = fileName
                            PL.PlayList(iLoop) = toPLItem
                        End If
                    ElseIf (fromPLItem.Type = PlaylistItem.PlaylistItemType.pliMusic) Then
                        Dim fileName As String = fromPLItem.FileName
                        Dim dr_Music As DataRow = DTMusic.Table.Rows.Find(fileName)
                        Dim toPLItem As PlaylistItem = New PlaylistItem
                        toPLItem.Type = PlaylistItem.PlaylistItemType.pliMusic
                        If IsNothing(dr_Music) = False Then
                            toPLItem.FileName = CType(DTMedia.GetData(dr_Music, 1, fileName), String)
                            PL.PlayList(iLoop) = toPLItem
                        Else
                            toPLItem.FileName = fileName
                            PL.PlayList(iLoop) = toPLItem
                        End If

                    ElseIf (fromPLItem.Type = PlaylistItem.PlaylistItemType.pliChannelTuner) Then
                        ' Channel entries carry their settings in channelData, so they are copied
                        ' whole instead of being rebuilt from FileName.
                        Dim toPLItem As PlaylistItem = fromPLItem.Copy()
                        PL.PlayList(iLoop) = toPLItem

                    ElseIf (fromPLItem.Type = PlaylistItem.PlaylistItemType.pliChannelBrowser) Then
                        Dim toPLItem As PlaylistItem = fromPLItem.Copy()
                        PL.PlayList(iLoop) = toPLItem
                        bIsBrowserDetected = True

                    ElseIf (fromPLItem.Type = PlaylistItem.PlaylistItemType.pliChannelStream) Then
                        Dim toPLItem As PlaylistItem = fromPLItem.Copy()
                        PL.PlayList(iLoop) = toPLItem
                    End If
                Next
            End If
        End If


        '-----retrieve the template -------
        Dim DTTemplates As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
        Dim dt As DataRow = DTTemplates.Table.Rows.Find(templateName)
        Dim LC As LayoutCanvas = Nothing
        Dim bUsingTemplate As Boolean = False
        If IsNothing(dt) = False Then
            Dim formatTag As String = CType(DTTemplates.GetData(dt, 3, ""), String)
            ' A format tag starting with "<?xml" means the layout is used as stored. Any other tag
            ' sends the layout through AdjustLayoutCanvasExternalReferences, which points its
            ' files at a new temp directory.
            If formatTag.StartsWith("<?xml") Then
                Dim xmlTemplate As String = CType(DTTemplates.GetData(dt, 2, ""), String)  'we are only interested in the LC right now
                If xmlTemplate.Length > 0 Then
                    LC = LayoutCanvas.DeSerialize(xmlTemplate)
                    LC.CanvasName = templateName
                    bUsingTemplate = True
                End If
            Else
                Dim xmlTemplate As String = CType(DTTemplates.GetData(dt, 2, ""), String)  'we are only interested in the LC right now
                If xmlTemplate.Length > 0 Then
                    LC = LayoutCanvas.DeSerialize(xmlTemplate)
                    LC.CanvasName = templateName
                    bUsingTemplate = True

                    Dim errs As String = ""
                    'copy into TEMP dir the files (images) of the layout
                    'we do this because the original files may be altered with a COPY -> PASTE operation in the layout
                    'Therefore, we will end up publishing the altered layout when in fact we wanted to publish the original
                    'to remedy that we simply make copies of the images into the publish dir when we do the real publish
                    Dim tmpRandomDir As String = LayoutDesigner.FileIOUtils.MakeRandomTempDirectory
                    ' TLEventHandler deletes this directory on ETOperationComplete and then clears
                    ' this field.
                    savedRandomDir = tmpRandomDir
                    LayoutUtils.AdjustLayoutCanvasExternalReferences(LC, formatTag, tmpRandomDir, errs)
                End If
            End If
        End If

        '---set it all up for LOAD PLAY operation!----
        For Each player As PlayerObj In players
            ' Every player in the list gets the same PlayListObj and LayoutCanvas instance, so a
            ' later change to one player's playlist or template object shows up on all of them.
            player.InSync = PlayerDataObj.Instance.IsSync(player.MACAddress())
            player.PlayList = PL
            If bUsingTemplate = True Then
                player.TemplateEnabled = True
                player.Template = LC
            Else
                ' Template is left as it was but ignored while TemplateEnabled is False.
                player.TemplateEnabled = False
            End If
        Next


        '---send it to the loader to do the work!-----
        Dim args As New TNETLoader.args_load_play
        args.players = players
        args.serverFilePath = m_FilePath
        args.ServerPort = CType(m_ServerPort, Integer)
        ' In auto mode the IP is left empty and the loader is told to detect the server address
        ' itself.
        If Main.IsAutoIP = True Then
            args.ServerIP = ""
            args.bAutoDetectServerIP = True
        Else
            args.ServerIP = Main.UserIP
            args.bAutoDetectServerIP = False
        End If
        args.bDeleteFilesNotInPlayList = False  'this resets the player and clears the play list no matter what the user says
        args.bDoNotLoop = False  'this puts the play list in LOOP mode no matter what the user says
        args.forceUpdate = False
        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.load_play, args)
        DStatus.ShowDialog()
    End Sub

    Sub Disable6ButtonConfig(ByVal players As List(Of PlayerObj))
        Loader.SetTLEventHandler(AddressOf TLEventHandler)

        DStatus = DialogStatus
        DStatus.SetTitle("Disable 6 Button Configuration")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)


        Dim args As New TNETLoader.args_stop_button_interface
        args.players = players

        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.stop_button_interface, args)
        DStatus.ShowDialog()
    End Sub


    Function StopScheduler(ByVal players As List(Of PlayerObj)) As Boolean
        Loader.SetTLEventHandler(AddressOf TLEventHandler)

        DStatus = DialogStatus
        DStatus.SetTitle("Stop Scheulder")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        '---send it to the loader to do the work!-----
        Dim args As New TNETLoader.args_stop_scheduler
        args.players = players

        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.stop_scheduler, args)
        DStatus.ShowDialog()
    End Function


    Sub LoadSchedule(ByVal players As List(Of PlayerObj), ByVal scheduleName As String)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)

        DStatus = DialogStatus
        DStatus.SetTitle("Load Schedule")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        '----get it from the database---
        Dim DTS As DTScheduleInfo2 = Main.DataManager.DataTableScheduleInfo2
        Dim dr As DataRow = DTS.Table.Rows.Find(scheduleName)
        ' The status dialog is already set up at this point but is never shown when the schedule
        ' is missing.
        If IsNothing(dr) = True Then
            CodeProject.Dialog.MsgBox.Show("Schedule not found!", "")
            Return
        End If
        Dim xmlWLP As String = CStr(DTS.GetData(dr, 2, ""))
        Dim wlp As WebLoaderProject2 = WebLoaderProject2.DeSerialize(xmlWLP)

        '---now gather up all the media references---
        Dim vidsToCopy As New List(Of String)
        Dim imagesToCopy As New List(Of String)
        Dim musicToCopy As New List(Of String)

        'create temp dir for publishing
        Dim urlName As String = "qs700"
        ' This is a fixed folder name under the user temp path, and LoadButtonConfiguration uses
        ' the same folder. An existing folder is handed to Util.DeleteDirAndSubDirs so files from
        ' an earlier publish are not sent again.
        Dim tempDir = System.IO.Path.GetTempPath() & urlName
        If System.IO.Directory.Exists(tempDir) = False Then
            Try
                System.IO.Directory.CreateDirectory(tempDir)
            Catch ex As Exception
                CodeProject.Dialog.MsgBox.Show("Failed to create temp directory!", "")
                Exit Sub
            End Try
        Else
            Util.DeleteDirAndSubDirs(tempDir)
        End If

        'now, have the SchedulerUtil create the scheduler file in that temp dir
        Dim errlist As New List(Of String)
        ' DoPublish2 fills the three media lists and adds any problems to errlist. A single error
        ' aborts before the players or the loader are touched.
        SchedulerUtil.DoPublish2(scheduleName, wlp, tempDir, vidsToCopy, imagesToCopy, musicToCopy, errlist)

        If errlist.Count <> 0 Then
            Dim errMsg As String = "ERROR: Failed to publish schedule for loading" & vbCrLf
            For Each line As String In errlist
                errMsg &= line & vbCrLf
            Next
            CodeProject.Dialog.MsgBox.Show(errMsg)
            Return
        End If

        For Each player As PlayerObj In players
            player.PlayList = New PlayListObj  'we zero out the playlist for all these players since that's managed
            'by the scheduler. otherwise you may end up loading different playlists while the scheduler 
            'is running. that can lead to confusion.
            player.TemplateEnabled = False 'reset the 9 button template
            player.Template = Nothing
        Next


        Dim args As New TNETLoader.args_load_scheduler
        args.players = players
        args.serverFilePath = m_FilePath
        args.ServerPort = CType(m_ServerPort, Integer)
        If Main.IsAutoIP = True Then
            args.ServerIP = ""
            args.bAutoDetectServerIP = True
        Else
            args.ServerIP = Main.UserIP
            args.bAutoDetectServerIP = False
        End If
        args.bDeleteFilesNotInPlayList = False  'this resets the player and clears the play list no matter what the user says
        args.bDoNotLoop = False  'this puts the play list in LOOP mode no matter what the user says
        args.forceUpdate = False

        'now add in the requirements of the scheduler to push scheduler to player first
        args.VideosToCopy = vidsToCopy
        args.ImagesToCopy = imagesToCopy
        args.MusicToCopy = musicToCopy
        args.schedulePublishDir = tempDir

        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.load_scheduler, args)
        DStatus.ShowDialog()


    End Sub

    ''' <summary>
    ''' This follows the same steps as LoadSchedule, but ButtonUtil produces the published files and
    ''' there is no music list.
    ''' </summary>
    Sub LoadButtonConfiguration(ByVal players As List(Of PlayerObj), ByVal MP700BC As MP500ButtonConfiguration)
        Loader.SetTLEventHandler(AddressOf TLEventHandler)

        DStatus = DialogStatus
        DStatus.SetTitle("Load Button Configuration")
        DStatus.SetInitialMessage("")
        DStatus.SetCancelRequestHandler(AddressOf CancelRequested)
        DStatus.EnableOKButton(False)

        '---now gather up all the media references---
        Dim vidsToCopy As New List(Of String)
        Dim imagesToCopy As New List(Of String)

        'create temp dir for publishing
        Dim urlName As String = "qs700"
        Dim tempDir = System.IO.Path.GetTempPath() & urlName
        If System.IO.Directory.Exists(tempDir) = False Then
            Try
                System.IO.Directory.CreateDirectory(tempDir)
            Catch ex As Exception
                CodeProject.Dialog.MsgBox.Show("Failed to create temp directory!", "")
                Exit Sub
            End Try
        Else
            Util.DeleteDirAndSubDirs(tempDir)
        End If

        'now, have the ButtonUtil create the button configuration file in that temp dir
        Dim errlist As New List(Of String)
        ButtonUtil.DoPublish(MP700BC, tempDir, vidsToCopy, imagesToCopy, errlist)


        If errlist.Count <> 0 Then
            Dim errMsg As String = "ERROR: Failed to publish button configuration for loading" & vbCrLf
            For Each line As String In errlist
                errMsg &= line & vbCrLf
            Next
            CodeProject.Dialog.MsgBox.Show(errMsg)
            Return
        End If

        For Each player As PlayerObj In players
            player.PlayList = New PlayListObj  'we zero out the playlist for all these players since that's managed
            'by the scheduler. otherwise you may end up loading different playlists while the scheduler 
            'is running. that can lead to confusion.
            player.TemplateEnabled = False 'reset the 9 button template
            player.Template = Nothing
        Next


        Dim args As New TNETLoader.args_load_button_configuration
        args.players = players
        args.serverFilePath = m_FilePath
        args.ServerPort = CType(m_ServerPort, Integer)
        If Main.IsAutoIP = True Then
            args.ServerIP = ""
            args.bAutoDetectServerIP = True
        Else
            args.ServerIP = Main.UserIP
            args.bAutoDetectServerIP = False
        End If
        args.bDeleteFilesNotInPlayList = False  'this resets the player and clears the play list no matter what the user says
        args.bDoNotLoop = False  'this puts the play list in LOOP mode no matter what the user says
        args.forceUpdate = False

        'now add in the requirements of the scheduler to push scheduler to player first
        args.VideosToCopy = vidsToCopy
        args.ImagesToCopy = imagesToCopy
        args.buttonConfigPublishDir = tempDir

        DStatus.SetLoaderRequest(Loader, TNETLoader.Commands.load_button_configuration, args)
        DStatus.ShowDialog()


    End Sub

End Class

''' <summary>
''' Type defaults to pliVideo, so an item read from XML without a Type element is treated as video.
''' </summary>
Public Class PlaylistItem
    Public FileName As String = ""
    Public Type As PlaylistItemType = PlaylistItemType.pliVideo
    Public Duration As Integer = 0

    '-----channel info------
    Public channelData As String = ""

    ''' <summary>
    ''' Every field is a string, Integer or enum value, so the copy shares no mutable state with the
    ''' source item.
    ''' </summary>
    Public Function Copy() As PlaylistItem
        Dim pli As New PlaylistItem
        pli.FileName = FileName
        pli.Type = Type
        pli.Duration = Duration
        pli.channelData = channelData
        Return pli
    End Function

    Overrides Function ToString() As String
        ' A Type value outside the enum falls through to "Unknown".
        Dim str As String = "Unknown"

        Select Case Type
            Case PlaylistItemType.pliVideo
                str = "Video"
            Case PlaylistItemType.pliImage
                str = "Image"
            Case PlaylistItemType.pliChannelTuner
                str = "Channel - Tuner"
            Case PlaylistItemType.pliChannelStream
                str = "Channel - Stream"
            Case PlaylistItemType.pliChannelBrowser
                str = "Channel - Browser(http)"
            Case PlaylistItemType.pliMusic
                str = "Music"
        End Select
        Return str
    End Function

    ''' <summary>
    ''' XmlSerializer writes enum values by member name, so renaming a member breaks playlists
    ''' already stored as XML.
    ''' </summary>
    Public Enum PlaylistItemType
        pliVideo
        pliImage
        pliChannelTuner
        pliChannelStream
        pliChannelBrowser
        pliMusic
    End Enum
End Class

Public Class PlayListObj
    Private m_Name As String = ""
    Private m_PL As New List(Of PlaylistItem)
    Private m_Tag As Object

    Sub New()
    End Sub

    ''' <summary>
    ''' The list passed in is stored by reference, not copied, so later changes to it by the caller
    ''' show up here.
    ''' </summary>
    Sub New(ByVal Name As String, ByVal PList As List(Of PlaylistItem))
        m_Name = Name
        m_PL = PList
    End Sub

    Public Property PlayListName() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
        End Set
    End Property

    Public Property PlayList() As List(Of PlaylistItem)
        Get
            Return m_PL
        End Get
        Set(ByVal Value As List(Of PlaylistItem))
            m_PL = Value
        End Set
    End Property


    ''' <summary>
    ''' This is a deep copy of the items, so editing the copy does not touch the original. Tag is
    ''' not carried over.
    ''' </summary>
    Function Copy() As PlayListObj
        Dim backUpPO As New PlayListObj
        backUpPO.m_Name = PlayListName
        For Each pli As PlaylistItem In m_PL
            Dim item As PlaylistItem = pli.Copy
            backUpPO.m_PL.Add(item)
        Next
        Return backUpPO
    End Function


    ''' <summary>
    ''' XmlSerializer writes the public properties PlayListName and PlayList. The private fields are
    ''' reached only through those properties.
    ''' </summary>
    Function Serialize() As String
        'Created to interface with the DAL
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(PlayListObj))
        Dim writer As New System.IO.StringWriter
        serializer.Serialize(writer, Me)
        Return writer.ToString
    End Function


    ''' <summary>
    ''' Any failure to parse, including an empty or malformed string, yields an empty PlayListObj
    ''' rather than an exception. Callers therefore cannot tell bad XML apart from an empty
    ''' playlist.
    ''' </summary>
    Shared Function DeSerialize(ByVal xmlString As String) As PlayListObj
        Dim DeSer As PlayListObj
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(PlayListObj))
        Dim reader As New System.IO.StringReader(xmlString)
        Try
            DeSer = CType(serializer.Deserialize(reader), PlayListObj)
        Catch ex As Exception
            DeSer = New PlayListObj
        End Try
        reader.Close()
        Return DeSer
    End Function


    ''' <summary>
    ''' XmlIgnore keeps Tag out of Serialize and DeSerialize. A deserialized playlist always has Tag
    ''' = Nothing.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property Tag() As Object
        Get
            Return Me.m_Tag
        End Get
        Set(ByVal value As Object)
            Me.m_Tag = value
        End Set
    End Property

End Class
