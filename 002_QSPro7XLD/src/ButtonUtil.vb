''' <summary>
''' Publishing helper that turns a kiosk button setup into playlist files, layout HTML pages and
''' player configuration files under one destination folder.
''' </summary>
Public Class ButtonUtil

    ' ********* IMPORTANT NOTES ON CUSTOM BUTTONS PUBLISHING ********
    ' 1) There will be files in DT_Layout table that are used by the custom button 
    '    (these will be Playlists)
    '    the individual layout files for in the ButtonConfig file will be
    '    id from 1 to 7 with a 'type' of PLBPA.



    Private Const PL_NAME_TO_REPLACE As String = "___PL_NAME___"
    'method to gather import list from the button config object
    'this method will recurse: if import list has a playlist it will do the same kind of check - then create the list of associated files
    'by tagging these files we should be able to tell if it has the right time of play loop or one shot
    'this kind of tagging is being used in the public playlists page so we should be able to do the same here
    Public Shared Function DoPublish(ByVal MP500BC As MP500ButtonConfiguration, ByVal DestDir As String, ByRef VideosToCopy As List(Of String), ByRef ImagesToCopy As List(Of String), ByRef errList As List(Of String)) As Boolean
        'when copying complete - this will return a list of error messages (empty list if no errors)

        ' Here work up the list of videos and images that need publishing
        ' sequence is to perform a list of slots 0 to 7 the last one should be the idle
        'here publish a unique list of media and images that need to be copied
        Dim tmp_PlaylistAlreadyAdded As New List(Of String)


        'file copy to destination dir
        Dim pl_config As List(Of PlayListObj)
        ' Playlists found in the slot loop are only collected here; they are written to disk after
        ' every slot has been processed, and each one must carry a PLTag because that loop casts
        ' Tag to it.
        pl_config = New List(Of PlayListObj)

        Dim tmp_LayoutCopyList As New List(Of String)
        Dim client_warning As String = ""
        Dim data_row As DataRow, media_path As String

        Dim data_table_media As DTMedia = Main.DataManager.DataTableMedia
        Dim data_table_images As DTImages = Main.DataManager.DataTableImages
        Dim name_item As String = ""
        Dim desired_PlayMode As String = ""
        ' Scratch folder handed to AdjustLayoutCanvasExternalReferences for every layout; it is
        ' removed once, after the slot loop, so it must outlive all slots.
        Dim temporary_layout_directory As String = LayoutDesigner.FileIOUtils.MakeRandomTempDirectory
        Dim AllHtmlFileNames As New List(Of String)

        ' The three subfolders are created before anything else, and a failure here returns False
        ' at once without touching the media lists.
        Dim DestinationPlaylistSubDir As String = System.IO.Path.Combine(DestDir, "Playlist")
        If System.IO.Directory.Exists(DestinationPlaylistSubDir) = False Then
            Try
                System.IO.Directory.CreateDirectory(DestinationPlaylistSubDir)
            Catch ex As Exception
                'record a fail message
                errList.Add("Unable to create " & DestinationPlaylistSubDir)
                If System.IO.Directory.Exists(temporary_layout_directory) Then Util.DeleteDirAndSubDirs(temporary_layout_directory)
                Return False
            End Try
        End If


        Dim DestinationHtmlSubDir As String = System.IO.Path.Combine(DestDir, "Html")
        If System.IO.Directory.Exists(DestinationHtmlSubDir) = False Then
            Try
                System.IO.Directory.CreateDirectory(DestinationHtmlSubDir)
            Catch ex As Exception
                'record a fail message
                errList.Add("Unable to create " & DestinationHtmlSubDir)
                If System.IO.Directory.Exists(temporary_layout_directory) Then Util.DeleteDirAndSubDirs(temporary_layout_directory)
                Return False
            End Try
        End If


        Dim DestinationConfigSubDir As String = System.IO.Path.Combine(DestDir, "MP7XXConfig")
        If System.IO.Directory.Exists(DestinationConfigSubDir) = False Then
            Try
                System.IO.Directory.CreateDirectory(DestinationConfigSubDir)
            Catch ex As Exception
                'record a fail message
                errList.Add("Unable to create " & DestinationConfigSubDir)
                If System.IO.Directory.Exists(temporary_layout_directory) Then Util.DeleteDirAndSubDirs(temporary_layout_directory)
                Return False
            End Try
        End If




        ' Slots 0 to 7 are the buttons and slot 8 is the idle loop, so ButtonConfigurationList and
        ' ButtonSourceType must cover indexes 0 to 7.
        For index As Integer = 0 To 8
            Dim bIsIdleLoop As Boolean = False
            Dim bIsEnabled As Boolean = False
            Dim ButtonSourceType As MP500ButtonConfiguration.MP500SourceTypes
            'this is the process of loading 0..7 and then the last one is the loop.. 
            If index < 8 Then
                'so this is processing stuff for a button press
                Dim MP500SingleBC As MP500SingleButtonConfig = MP500BC.ButtonConfigurationList(index)
                ButtonSourceType = MP500BC.ButtonSourceType(index)
                bIsEnabled = MP500SingleBC.Enabled
                'this is determined by whether we are doing the idle loop or a button press
                bIsIdleLoop = False
                desired_PlayMode = MP500SingleBC.PlayMode
            Else
                'so this is processing stuff for an idle loop
                ButtonSourceType = MP500BC.IdleLoopSourceType
                bIsEnabled = MP500BC.IdleLoopConfiguration.Enabled
                'this is determined by whether we are doing the idle loop or a button press
                bIsIdleLoop = True
                desired_PlayMode = MP500BC.IdleLoopConfiguration.PlayMode

            End If


            ' A disabled slot adds no media, no playlist and no layout files.
            If bIsEnabled Then
                If ButtonSourceType = MP500ButtonConfiguration.MP500SourceTypes.video Then
                    'here need to publish a item for the button
                    'get show name from source type in button config
                    'find the matching media in our table
                    'add to collection
                    If bIsIdleLoop Then
                        name_item = MP500BC.IdleLoopConfiguration.SourceValue
                    Else
                        name_item = MP500BC.ButtonConfigurationList(index).SourceValue
                    End If

                    ' Lookup uses the table's primary key; a source name with no row adds nothing
                    ' and puts no entry in errList.
                    data_row = data_table_media.Table.Rows.Find(name_item)
                    If Not IsNothing(data_row) Then
                        media_path = data_table_media.GetData(data_row, 1, name_item)

                        ' Contains keeps the copy list free of duplicates across all slots,
                        ' including paths the caller put in before the call.
                        If Not VideosToCopy.Contains(media_path) Then
                            VideosToCopy.Add(media_path)
                        End If
                    Else
                        'error we can't find this
                        Debug.Assert(True)
                    End If
                ElseIf ButtonSourceType = MP500ButtonConfiguration.MP500SourceTypes.playlist Then
                    Dim scheduled_item_name As String
                    If bIsIdleLoop Then
                        scheduled_item_name = MP500BC.IdleLoopConfiguration.SourceValue
                    Else
                        scheduled_item_name = MP500BC.ButtonConfigurationList(index).SourceValue
                    End If

                    ' An empty playlist name skips the whole slot through Continue For, which also
                    ' skips any later work for this slot.
                    If scheduled_item_name.Length = 0 Then
                        Continue For
                    End If
                    'here need to publish a item for the button
                    'get show name from source type in button config
                    'find the matching media in our table
                    'add to collection
                    data_row = Main.DataManager.DataTablePlaylistInfo.Table.Rows.Find(scheduled_item_name)
                    Dim playlist_xml As String = ""
                    Dim pl_to_add, pl As PlayListObj
                    pl_to_add = New PlayListObj 'this is the playlist we will publish later
                    pl = New PlayListObj
                    ' If the playlist row is missing, nothing goes into pl_config, so no playlist
                    ' file is written for this slot.
                    If Not IsNothing(data_row) Then
                        playlist_xml = Main.DataManager.DataTablePlaylistInfo.GetData(data_row, 2, "")
                        ' Empty XML leaves pl_to_add as a new empty PlayListObj, which is still
                        ' tagged and added, so an empty playlist file is written.
                        If playlist_xml.Length <> 0 Then
                            pl_to_add = PlayListObj.DeSerialize(playlist_xml)
                            For index_item As Integer = 0 To pl_to_add.PlayList.Count - 1
                                Dim pl_item As PlaylistItem
                                Dim media_path_lookup As String
                                pl_item = pl_to_add.PlayList.Item(index_item)
                                If pl_item.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                    media_path_lookup = pl_item.FileName
                                    data_row = data_table_images.Table.Rows.Find(media_path_lookup)
                                    If Not IsNothing(data_row) Then
                                        media_path = data_table_media.GetData(data_row, 1, media_path_lookup)
                                        If Not ImagesToCopy.Contains(media_path) Then
                                            ImagesToCopy.Add(media_path)
                                        End If
                                    Else
                                        'error we can't find this
                                        Debug.Assert(True)
                                    End If
                                ElseIf pl_item.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                                    media_path_lookup = pl_item.FileName
                                    data_row = data_table_media.Table.Rows.Find(media_path_lookup)
                                    If Not IsNothing(data_row) Then
                                        media_path = data_table_media.GetData(data_row, 1, media_path_lookup)
                                        If Not VideosToCopy.Contains(media_path) Then
                                            VideosToCopy.Add(media_path)
                                        End If
                                    Else
                                        'error we can't find this
                                        Debug.Assert(True)
                                    End If
                                End If
                            Next index_item
                        End If
                        'now get the other info for the playlist
                        If bIsIdleLoop Then
                            ' For the idle loop this reads the same PlayMode that was copied into
                            ' desired_PlayMode above; only the exact text "loop" makes it loop.
                            If MP500BC.IdleLoopConfiguration.PlayMode = "loop" Then
                                pl_to_add.Tag = New PLTag(MP500ButtonConfiguration.GetLoopPLName, True)
                            Else
                                pl_to_add.Tag = New PLTag(MP500ButtonConfiguration.GetLoopPLName, False)
                            End If
                        Else
                            If desired_PlayMode = "loop" Then
                                pl_to_add.Tag = New PLTag(MP500ButtonConfiguration.GetButtonPLName(index), True)
                            Else
                                pl_to_add.Tag = New PLTag(MP500ButtonConfiguration.GetButtonPLName(index), False)
                            End If
                        End If

                        ' The tag name becomes the file name under the Playlist subfolder, so two
                        ' entries with the same name overwrite each other.
                        pl_config.Add(pl_to_add)
                    End If
                ElseIf ButtonSourceType = MP500ButtonConfiguration.MP500SourceTypes.playlist_layout Then
                    'click on something that runs a video on a layout that has a layer selection
                    'need to get the layer and all the locations of the resources that need to get published
                    Dim PLName As String = ""
                    ' These empty defaults mean that if the source string yields no playlist or
                    ' layout name, the matching section below is skipped.
                    Dim LayoutName As String = ""
                    Dim ScreenSurfaceDuration As Integer = 0
                    Dim PlaylistForLayoutsVideoName As String = ""
                    Dim ButtonPlaylistName As String = ""

                    If bIsIdleLoop Then
                        MP500ButtonConfiguration.ParsePlaylistLayoutString(MP500BC.IdleLoopConfiguration.SourceValue, PLName, LayoutName, ScreenSurfaceDuration)
                        ' Format with no arguments returns the literal text.
                        PlaylistForLayoutsVideoName = String.Format("PL_vidLoop")
                        ButtonPlaylistName = MP500ButtonConfiguration.GetLoopPLName
                    Else
                        Dim Socket_Obj As MP500SingleButtonConfig
                        Socket_Obj = MP500BC.ButtonConfigurationList(index)
                        MP500ButtonConfiguration.ParsePlaylistLayoutString(Socket_Obj.SourceValue, PLName, LayoutName, ScreenSurfaceDuration)
                        PlaylistForLayoutsVideoName = MP500ButtonConfiguration.GetButtonLayoutVideoPLName(index)
                        ButtonPlaylistName = MP500ButtonConfiguration.GetButtonPLName(index)
                        ' playlist that was created from a layer on a layout needs to get named by the button number
                        ' should just be able to copy it and then add it to the array of playlists to create..
                        ' may need a tag to determine whether the associated playlist is required to loop or not
                        ' one shot or loop, a playlist used for a layout can pass a 'false' value to loop and then the timer
                        ' will take care of ending the animation or whatever else is in the playlist.

                    End If


                    'First do the videos or imgages contained in the playlist for the layout 
                    'select the video that is currently playing - needs to find a way of putting that in the URL
                    'should be like  
                    'file:///C:/Program%20Files%20(x86)/QSPro.711/PlaylistEditor/pl_default_kiosk_config_default_4uhn/pl3BCUX8X.tnet

                    'so in the layout object we need to locate a zone that is of type 'Video' and then 
                    If PLName.Length <> 0 Then
                        'first find the playlist in Playlists
                        'then check each item for image or video and add it to the list of stuff to publish
                        Dim dataRowPL As DataRow
                        Dim dt_playlist As DTPlaylistInfo
                        dt_playlist = Main.DataManager.DataTablePlaylistInfo
                        dataRowPL = dt_playlist.Table.Rows.Find(PLName)
                        Dim playlist_xml As String
                        Dim pl_to_add, pl As PlayListObj
                        pl_to_add = New PlayListObj
                        pl = New PlayListObj
                        If Not IsNothing(dataRowPL) Then
                            playlist_xml = dt_playlist.GetData(dataRowPL, 2, "")
                            If playlist_xml.Length <> 0 Then
                                pl_to_add = PlayListObj.DeSerialize(playlist_xml)
                                For index_item As Integer = 0 To pl_to_add.PlayList.Count - 1
                                    Dim pl_item As PlaylistItem
                                    Dim media_path_lookup As String
                                    pl_item = pl_to_add.PlayList.Item(index_item)
                                    If pl_item.Type = PlaylistItem.PlaylistItemType.pliImage Then
                                        media_path_lookup = pl_item.FileName
                                        data_row = data_table_images.Table.Rows.Find(media_path_lookup)
                                        If Not IsNothing(data_row) Then
                                            media_path = data_table_media.GetData(data_row, 1, media_path_lookup)
                                            If Not ImagesToCopy.Contains(media_path) Then
                                                ImagesToCopy.Add(media_path)
                                            End If
                                        Else
                                            'error we can't find this
                                            Debug.Assert(True)
                                        End If
                                    ElseIf pl_item.Type = PlaylistItem.PlaylistItemType.pliVideo Then
                                        media_path_lookup = pl_item.FileName
                                        data_row = data_table_media.Table.Rows.Find(media_path_lookup)
                                        If Not IsNothing(data_row) Then
                                            media_path = data_table_media.GetData(data_row, 1, media_path_lookup)
                                            If Not VideosToCopy.Contains(media_path) Then
                                                VideosToCopy.Add(media_path)
                                            End If
                                        Else
                                            'error we can't find this
                                            Debug.Assert(True)
                                        End If
                                    End If
                                Next index_item
                            End If
                            'now get the other info for the playlist
                            If desired_PlayMode = "loop" Then
                                ' The layout video playlist is saved under
                                ' PlaylistForLayoutsVideoName, the same name written into this
                                ' slot's HTML page below, so the page and the file match.
                                pl_to_add.Tag = New PLTag(PlaylistForLayoutsVideoName, True)
                            Else
                                pl_to_add.Tag = New PLTag(PlaylistForLayoutsVideoName, False)
                            End If
                            pl_config.Add(pl_to_add)
                        End If
                    End If

                    'then publish the layout that references that item
                    'here, must ensure all the references are good
                    'also need to do the usual publish stuff
                    'search for the pl.tnet file in the /templates dir
                    If LayoutName.Length <> 0 Then
                        'find the layout with this name
                        Dim dtLayout As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
                        Dim dataRowLayoutName As DataRow = dtLayout.Table.Rows.Find(LayoutName)
                        Dim MyLayoutCanvas As LayoutLib.LayoutCanvas = Nothing
                        Dim CanvasLoadedOK As Boolean = False
                        Dim layout_file_mp700 As String = ""
                        Dim media_type_from_control_xml As String
                        ' A missing layout row is recorded as an error, but the slot carries on,
                        ' and any layout playlist already added above stays in pl_config.
                        If Not IsNothing(dataRowLayoutName) Then
                            'load layout
                            layout_file_mp700 = dtLayout.GetData(dataRowLayoutName, 2, "")
                            If layout_file_mp700.Length <> 0 Then
                                MyLayoutCanvas = LayoutLib.LayoutCanvas.DeSerialize(layout_file_mp700)
                                MyLayoutCanvas.CanvasName = LayoutName
                                CanvasLoadedOK = True
                            End If
                        Else
                            'problem - could not load Layout from database
                            errList.Add("Failed to read layout: " & LayoutName)
                        End If

                        If CanvasLoadedOK Then
                            'create the Html directory if not already created
                            'create html file with playlist to that in the tnet file in the pl object
                            'create htem file with the layer referencing that html page
                            'so in the pl object for the Layer we actually need a text link to pposititon
                            '
                            If (tmp_PlaylistAlreadyAdded.Contains(LayoutName) = False) Then
                                'need to add the layout that needs to get published
                                'get the control data and make sure all the paths and files are ok
                                media_type_from_control_xml = dtLayout.GetData(dataRowLayoutName, 3, "")
                                ' GoTo NextIteration leaves only this slot, so the remaining slots
                                ' and the final file writing still run.
                                If IsNothing(MyLayoutCanvas) Then
                                    'problem did not get the layout load correctly
                                    errList.Add("Invalid layout: " & LayoutName)
                                    GoTo NextIteration
                                End If
                                Dim load_canvas_result As Boolean = True
                                load_canvas_result = LayoutUtils.AdjustLayoutCanvasExternalReferences(MyLayoutCanvas, media_type_from_control_xml, temporary_layout_directory, client_warning)
                                If Not load_canvas_result Then
                                    errList.Add("Failed to read layout: " & LayoutName)
                                    GoTo NextIteration
                                End If

                                'having reolved the paths we can remove the stuff we do not need to publish:
                                For Each lz As LayoutLib.LayoutZone In MyLayoutCanvas.LayoutZones
                                    ' Only the first video zone gets the placeholder, and it is
                                    ' swapped for the slot's playlist name when the per slot page
                                    ' is written.
                                    If TypeOf lz Is LayoutLib.LZVideoMP700 Then
                                        Dim VLZ As LayoutLib.LZVideoMP700 = lz
                                        VLZ.PlaylistName = PL_NAME_TO_REPLACE
                                        Exit For
                                    End If
                                Next

                                'now create the Html stuff needed to support that layout

                                If LayoutUtils.ConvertLayoutToWebsite(MyLayoutCanvas, LayoutName, System.IO.Path.Combine(DestDir, "Html"), client_warning, "") = False Then
                                    'record a fail message
                                    errList.Add("Failed to create layout: " & LayoutName)
                                    GoTo NextIteration
                                End If

                                ' A layout is marked as done only after its page was generated, so
                                ' a failed layout is tried again by the next slot that uses it.
                                tmp_PlaylistAlreadyAdded.Add(LayoutName)
                            End If 'AlreadyAdded

                            'Need to change properties of the object from being a zone to being held in a layer
                            'so attach as tagged artifact or dynamically set by using an extension property
                            'now adjust the playlists
                            Dim name_html As String = String.Format("{0}.html", LayoutLib.WebsiteUtil.WebSafeName(LayoutName))

                            'now create the file name (html) that will be used to contain the refer3nce to the layout for the layer involved
                            Dim name_html_layer As String = String.Format("{0}_gpio{1}.html", LayoutLib.WebsiteUtil.WebSafeName(LayoutName), index + 1)

                            'now create the layer ref.
                            'create the html that references the member name

                            Dim StaticHtmlFilenameFullPath As String = System.IO.Path.Combine(DestDir, "Html", name_html)

                            Dim errstring As String = ""
                            Dim contents As String = LayoutLib.FileUtils.FileToString(StaticHtmlFilenameFullPath, errstring)
                            ' An empty or unreadable page is treated as not generated and recorded
                            ' in errList.
                            If contents.Length <> 0 Then
                                contents = contents.Replace(PL_NAME_TO_REPLACE, PlaylistForLayoutsVideoName)
                                If LayoutLib.FileUtils.StringToFile(contents, System.IO.Path.Combine(DestDir, "Html", name_html_layer), "") = False Then
                                    'record a fail message
                                    errList.Add("Failed to create: " & name_html_layer)
                                End If
                            Else
                                'record a fail message
                                'layout file not making to the destination directory 
                                errList.Add("Layout file not generated: " & LayoutName)
                            End If

                            'now create a tnet file that ref's the file name name_html
                            'in a buttonX.tnet file where the X is a 1 to 8 number
                            'notes that we can have 10 buttons on the MP700 for an MP500 though (not working on the MP3 right now)
                            'flow: actionid --> code determines the correct playlist to play from the 'gpio' signal in
                            Dim tnet_file_name As String = ButtonPlaylistName
                            Dim tnet_string As String = ""

                            tnet_string = "[Control]" & vbCrLf
                            tnet_string += String.Format("PlaylistVersion=2.0{0}", vbCrLf)
                            tnet_string += String.Format("[List]{0}", vbCrLf)
                            ' A duration of zero or less is written as 99999999; for example, 30
                            ' gives "ENTRY1 = BROWSER, Lobby_gpio3.html, duration=30".
                            If ScreenSurfaceDuration > 0 Then
                                tnet_string += String.Format("ENTRY1 = BROWSER, {0}, duration={1}{2}" & vbCrLf, name_html_layer, ScreenSurfaceDuration, vbCrLf)
                            Else
                                tnet_string += String.Format("ENTRY1 = BROWSER, {0}, duration={1}{2}", name_html_layer, TNETLoader.BROWSER_FOREVER_DURATION, vbCrLf)
                            End If
                            ' This file is named after the button or loop playlist, and a
                            ' pl_config entry with the same name written later would overwrite it.
                            If LayoutLib.FileUtils.StringToFile(tnet_string, System.IO.Path.Combine(DestDir, "Playlist", tnet_file_name), "") Then
                                tmp_LayoutCopyList.Add(DestDir & "\" & tnet_file_name)
                            End If

                        End If

                    End If

                End If
            End If



' The label sits inside the For loop, so a GoTo here moves on to the next slot.
NextIteration:
        Next 'sockets or idle
        'end of loop processing for sockets and idle
        'delete the temp layout dir
        If System.IO.Directory.Exists(temporary_layout_directory) Then
            ' Deleted only after all slots, because every layout's adjusted references were
            ' prepared in this folder.
            Util.DeleteDirAndSubDirs(temporary_layout_directory)
        End If
        ' Each collected playlist is written to DestDir\Playlist under its PLTag name; a failed
        ' write is recorded, and the rest still get written.
        For Each p As PlayListObj In pl_config
            'p is the item that needs to be converted using MakeTNETPlayList, all it needs is the spark information

            Dim TNET_Looped_Insert As String
            Dim PL_Name_Str As String = CType(p.Tag, PLTag).PLName
            'false = looped otherwise a one shot
            If CType(p.Tag, PLTag).bLoop Then
                TNET_Looped_Insert = TNETLoader.MakeTNETPlayList(p, 0, 0, 100, 100, False, "")
            Else
                TNET_Looped_Insert = TNETLoader.MakeTNETPlayList(p, 0, 0, 100, 100, True, "")
            End If

            ' The error text does not name the playlist, so several failures give identical
            ' entries.
            If Not LayoutLib.FileUtils.StringToFile(TNET_Looped_Insert, DestDir & "\Playlist\" & PL_Name_Str, client_warning) Then
                errList.Add("Failed to copy playlist")
            End If
        Next

        'copy tnet files for any layouts
        If Not LayoutLib.FileUtils.StringToFile(MP500BC.MakeMP700ConfigFile(), DestinationConfigSubDir & "\xappcfg.txt", client_warning) Then
            errList.Add("Failed to copy xappcfg.txt")
        End If
        'unpack mp700 stuff from getting a config file from the DB
        If Not LayoutLib.FileUtils.StringToFile(String.Format("StartUpItem,kiosk,xappcfg.txt{0}", vbLf), DestinationConfigSubDir & "\mp7xx.conf", client_warning) Then
            errList.Add("Failed to copy config file: mp7xx.conf")
        End If

        ' errList is never cleared here, so entries the caller passed in also make this return
        ' False.
        If errList.Count = 0 Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Carries the output file name and loop flag for each collected playlist; the constructor
    ''' always sets both fields, so the True default never applies.
    ''' </summary>
    Private Class PLTag
        Public PLName As String = ""
        Public bLoop As Boolean = True
        Public Sub New(ByVal Name As String, ByVal LoopIt As Boolean)
            PLName = Name
            bLoop = LoopIt
        End Sub

    End Class

End Class
