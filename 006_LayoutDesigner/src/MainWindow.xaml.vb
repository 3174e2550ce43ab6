''' <summary>
''' The layout designer. The host opens it with StartDesignerNewLayout or StartDesignerOpenLayout;
''' it shows the layout's zones as DesignerItems on a DesignerCanvas, where zones of the LayoutLib
''' kinds are added, moved, resized and deleted. Save writes the layout file and hands the layout
''' and its preview to the host through IQSInterface.
''' </summary>
Public Class MainWindow
    Inherits Window

    ''' <summary>
    ''' The preview given to the host is this many pixels on its longer side.
    ''' </summary>
    Private Const PREVIEW_SIZE As Integer = 160

    ''' <summary>
    ''' Each constructor sets this to the newest window, and Closed clears it only while it still
    ''' points at that window, so an older window closing after a newer one opened leaves it alone.
    ''' The static display setters and FontManager read it and do nothing when it is Nothing.
    ''' </summary>
    Public Shared Property Instance As MainWindow

    ''' <summary>
    ''' The layout being designed; its zones are the items' zone data.
    ''' </summary>
    Public Property Layout As LayoutLib.LayoutCanvas
    ''' <summary>
    ''' LoadLayout rebuilds this to hold exactly one Normal page, named after mQSL.LayoutName.
    ''' </summary>
    Public Property LayoutPagesList As New LayoutPageList

    ''' <summary>
    ''' Holds the layout as last opened or saved. SaveLayout compares its LayoutName to the typed
    ''' name to detect a rename, and replaces it only after the host accepts a save. It starts
    ''' empty, so a window made with New alone shows a blank name and description.
    ''' </summary>
    Private mQSL As New QSLayoutDescriptor("", "", "")
    ''' <summary>
    ''' Stays Nothing for a window made with New rather than through StartDesigner; SaveLayout then
    ''' refuses to save.
    ''' </summary>
    Private mQS As IQSInterface
    ''' <summary>
    ''' Defaults stay in use until StartDesigner replaces them. An empty LayoutFolder makes
    ''' SaveLayout use the layouts folder under GetUserAppDataPath.
    ''' </summary>
    Private mSettings As New LayoutDesignerSettings
    ''' <summary>
    ''' The default has interactivity off, so the constructor's LoadLayout offers only the zone
    ''' kinds that take no clicks.
    ''' </summary>
    Private mOptions As New LayoutDesignerOptions
    ''' <summary>
    ''' Where the opened layout file was unpacked; deleted when the window closes.
    ''' </summary>
    Private mTempDir As String = ""

    ''' <summary>
    ''' InitializeComponent must run before LoadLayout, which fills named controls. Loading an empty
    ''' canvas means the window always holds a layout, even before StartDesigner's own LoadLayout
    ''' replaces it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Instance = Me
        LoadLayout(New LayoutLib.LayoutCanvas)
    End Sub

    ''' <summary>
    ''' Opens the designer on a new layout of the target player's size (MP7XX: 1920 x 1080).
    ''' </summary>
    Public Shared Sub StartDesignerNewLayout(ByVal QSL As QSLayoutDescriptor, ByVal QS As IQSInterface, ByVal settings As LayoutDesignerSettings, ByVal options As LayoutDesignerOptions)
        ' For any other target player the canvas keeps the LayoutCanvas default size.
        Dim lc As New LayoutLib.LayoutCanvas
        If options.targetPlayer = "MP7XX" Then
            lc.CanvasWidth = 1920
            lc.CanvasHeight = 1080
        End If
        StartDesigner(QSL, QS, settings, options, lc, "")
    End Sub

    ''' <summary>
    ''' Opens the designer on the layout file of QSL.
    ''' </summary>
    Public Shared Sub StartDesignerOpenLayout(ByVal QSL As QSLayoutDescriptor, ByVal QS As IQSInterface, ByVal settings As LayoutDesignerSettings, ByVal options As LayoutDesignerOptions)
        ' Preset so the message still gives a reason when the temp folder cannot be made and
        ' ReadLayoutFile never runs.
        Dim errmsg As String = "Cannot create temporary folder"
        Dim tempDir As String = FileIOUtils.MakeRandomTempDirectory()
        Dim lc As LayoutLib.LayoutCanvas = Nothing
        If tempDir <> String.Empty Then
            ' ReadLayoutFile points the layout's files into tempDir, so the folder has to outlive
            ' this call. It is passed to the window, which deletes it on Closed.
            lc = LayoutCanvasConversion.ReadLayoutFile(QSL.LayoutFile, tempDir, errmsg)
        End If
        If IsNothing(lc) Then
            ' No window will own the folder on failure, so it is removed here. DeleteFolder
            ' ignores errors, so this also covers the case where no folder was made.
            LayoutCanvasConversion.DeleteFolder(tempDir)
            MessageBox.Show(String.Format("Unable to open layout {0}: {1}", QSL.LayoutName, errmsg), "Layout Designer")
            Return
        End If
        StartDesigner(QSL, QS, settings, options, lc, tempDir)
    End Sub

    ''' <summary>
    ''' The fields are set before LoadLayout because LoadLayout reads mQSL, mOptions and mSettings.
    ''' It replaces the empty canvas the constructor loaded with the defaults. ShowDialog keeps the
    ''' host's call waiting until the designer closes.
    ''' </summary>
    Private Shared Sub StartDesigner(ByVal QSL As QSLayoutDescriptor, ByVal QS As IQSInterface, ByVal settings As LayoutDesignerSettings, ByVal options As LayoutDesignerOptions, ByVal lc As LayoutLib.LayoutCanvas, ByVal tempDir As String)
        Dim win As New MainWindow
        win.mQSL = QSL
        win.mQS = QS
        win.mSettings = settings
        win.mOptions = options
        win.mTempDir = tempDir
        win.LoadLayout(lc)
        win.ShowDialog()
    End Sub

    ''' <summary>
    ''' The "0" format rounds to whole pixels, e.g. x = 12.6 shows "X: 13".
    ''' </summary>
    Public Shared Sub XYCoordDisplaySet(ByVal x As Double, ByVal y As Double)
        If Not IsNothing(Instance) Then
            Instance.tbXY.Text = String.Format("X: {0:0}  Y: {1:0}", x, y)
        End If
    End Sub

    Public Shared Sub WidthHeightDisplaySet(ByVal w As Double, ByVal h As Double)
        If Not IsNothing(Instance) Then
            Instance.tbWidthHeight.Text = String.Format("W: {0:0}  H: {1:0}", w, h)
        End If
    End Sub

    ''' <summary>
    ''' The designer's own folder under the user's application data.
    ''' </summary>
    Public Shared Function GetUserAppDataPath() As String
        ' SaveLayout puts layouts in a layouts subfolder of this path when the settings name no
        ' folder.
        Return IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "LayoutDesigner")
    End Function

    ''' <summary>
    ''' Shows lc: its canvas format and one item per zone.
    ''' </summary>
    Private Sub LoadLayout(ByVal lc As LayoutLib.LayoutCanvas)
        Layout = lc
        Title = String.Format("Layout Designer - {0}", mQSL.LayoutName)
        tbLayoutName.Text = mQSL.LayoutName
        tbLayoutDescription.Text = mQSL.LayoutDescription
        ' The offered kinds depend on enableInteractivity. Selecting the first entry means Add
        ' Zone has a kind ready without a user choice.
        cbZoneKind.ItemsSource = DesignerItemFactory.ZoneKinds(mOptions.enableInteractivity)
        cbZoneKind.SelectedIndex = 0

        ' The selection is cleared before the children go, so the selection service keeps none of
        ' the removed items.
        MyDesignerCanvas.SelectionService.ClearSelection()
        MyDesignerCanvas.Children.Clear()
        MyDesignerCanvas.CUserSettings = mSettings
        ' ApplyFormat sizes the canvas from the layout. The snap checkbox and the size text below
        ' read the canvas after it, so they must come later.
        MyDesignerCanvas.ApplyFormat(CanvasFormat.FromLayoutCanvas(lc))
        cbSnapToGrid.IsChecked = MyDesignerCanvas.CF.SnapToGrid
        ' Items are added in the layout's zone order, and SaveLayout later rebuilds that order
        ' from the items' Z-indices.
        For Each zone As LayoutLib.LayoutZone In lc.LayoutZones
            Dim di As DesignerItem = DesignerItemFactory.CreateDesignerItem(zone)
            If Not mSettings.ZoneInfoGridVisible Then
                MyDesignerCanvas.HideZoneInfoGrid(di)
            End If
            MyDesignerCanvas.Children.Add(di)
        Next
        tbCanvasSize.Text = String.Format("{0} x {1}", MyDesignerCanvas.Width, MyDesignerCanvas.Height)

        ' A loaded layout is always exactly one Normal page.
        LayoutPagesList.LayoutPages.Clear()
        LayoutPagesList.LayoutPages.Add(New LayoutPage(mQSL.LayoutName, "Normal"))
    End Sub

    ''' <summary>
    ''' A new zone of the chosen kind, named "Zone n", a quarter of the canvas at its top left.
    ''' </summary>
    Private Sub btnAddZone_Click(sender As Object, e As RoutedEventArgs) Handles btnAddZone.Click
        ' With no kind chosen there is nothing to create.
        If IsNothing(cbZoneKind.SelectedItem) Then
            Return
        End If
        Dim di As DesignerItem = DesignerItemFactory.CreateNewDesignerItem(CStr(cbZoneKind.SelectedItem))
        ' Only items whose zone data is a LayoutZone take part in naming; other items are skipped.
        Dim zoneNames As List(Of String) = (From item In MyDesignerCanvas.Children.OfType(Of DesignerItem)()
                                            Where TypeOf item.GetZoneData() Is LayoutLib.LayoutZone
                                            Select CType(item.GetZoneData(), LayoutLib.LayoutZone).Name).ToList()
        ' Finds the lowest free number. E.g. with "Zone 1" and "Zone 3" present, 1 is taken and 2
        ' is free, so the new zone is "Zone 2".
        Dim i As Integer = 1
        While zoneNames.Contains(String.Format("Zone {0}", i))
            i += 1
        End While
        CType(di.GetZoneData(), LayoutLib.LayoutZone).Name = String.Format("Zone {0}", i)
        ' The item is refreshed after the rename so it shows the new name.
        di.RefreshInfo()

        Canvas.SetLeft(di, 0)
        Canvas.SetTop(di, 0)
        ' On a 1920 x 1080 canvas the new zone is 480 x 270.
        di.Width = MyDesignerCanvas.Width / 4
        di.Height = MyDesignerCanvas.Height / 4
        ' The Z-index is the item count before the add, so the new item sorts after items with
        ' lower indices when SaveLayout orders zones by Z-index.
        Panel.SetZIndex(di, MyDesignerCanvas.Children.Count)
        If Not mSettings.ZoneInfoGridVisible Then
            MyDesignerCanvas.HideZoneInfoGrid(di)
        End If
        MyDesignerCanvas.Children.Add(di)
        ' The new zone is selected, so it can be moved or deleted at once.
        MyDesignerCanvas.SelectionService.SelectItem(di)
    End Sub

    Private Sub btnDeleteZone_Click(sender As Object, e As RoutedEventArgs) Handles btnDeleteZone.Click
        DeleteSelectedZones()
    End Sub

    Private Sub MainWindow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Delete is ignored while a TextBox has focus, so deleting text in the name or description
        ' fields does not remove zones.
        If e.Key = Key.Delete AndAlso Not TypeOf Keyboard.FocusedElement Is TextBox Then
            DeleteSelectedZones()
        End If
    End Sub

    Private Sub DeleteSelectedZones()
        ' Removing an item takes its zone out of the layout only at the next save, when SaveLayout
        ' rebuilds LayoutZones from the remaining items.
        For Each di As DesignerItem In MyDesignerCanvas.SelectionService.CurrentSelection
            MyDesignerCanvas.Children.Remove(di)
        Next
        ' The selection is cleared after the loop, so it holds none of the removed items.
        MyDesignerCanvas.SelectionService.ClearSelection()
    End Sub

    Private Sub cbSnapToGrid_Click(sender As Object, e As RoutedEventArgs) Handles cbSnapToGrid.Click
        ' An unset check state counts as off.
        MyDesignerCanvas.CF.SnapToGrid = cbSnapToGrid.IsChecked.GetValueOrDefault()
    End Sub

    ''' <summary>
    ''' A double-click on a button zone edits its commands and down state.
    ''' </summary>
    Private Sub DesignerItem_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' Double-clicks on zones other than buttons do nothing.
        Dim button As LayoutLib.LZButton = TryCast(CType(sender, DesignerItem).GetZoneData(), LayoutLib.LZButton)
        If Not IsNothing(button) Then
            EditCommands(button.ActionList, button.EOFActionList, button.DownState)
        End If
    End Sub

    ''' <summary>
    ''' The layout's start-up commands, run as the page loads, and its end-of-file commands.
    ''' </summary>
    Private Sub btnPageCommands_Click(sender As Object, e As RoutedEventArgs) Handles btnPageCommands.Click
        ' Passing Nothing as the state marks this as the page's commands, which have no down
        ' state.
        EditCommands(Layout.ActionList, Layout.EOFActionList, Nothing)
    End Sub

    ''' <summary>
    ''' ZPButton on a button's actions and down state, or on the page's actions when state is
    ''' Nothing. What it does not know as a command is left out and dropped on OK.
    ''' </summary>
    Private Sub EditCommands(ByVal actions As List(Of LayoutLib.LayoutClickAction), ByVal eofActions As List(Of LayoutLib.LayoutClickAction), ByVal state As LayoutLib.LayoutButtonState)
        ' zData is a working copy; the layout's lists and state change only if ZPButton returns
        ' True.
        Dim zData As New ZDButton
        ' Actions that ActionToCommand cannot match become Nothing and are filtered out. Because
        ' the lists are cleared on OK, those actions are lost then.
        zData.CommandStencilList.AddRange(From a In actions Select c = ActionToCommand(a) Where Not IsNothing(c))
        zData.EOFCommandStencilList.AddRange(From a In eofActions Select c = ActionToCommand(a) Where Not IsNothing(c))
        If Not IsNothing(state) Then
            zData.EnableDownStateForegroundColor = state.ApplyForegroundColor
            zData.DownStateForegroundColor = ToColor(state.ForegroundColor)
            zData.EnableDownStateBackgroundColor = state.ApplyBackgroundColor
            zData.DownStateBackgroundColor = ToColor(state.BackgroundColor)
            zData.EnableDownStateBorderColor = state.ApplyBorderColor
            zData.DownStateBorderColor = ToColor(state.BorderColor)
            zData.EnableDownStateOpacity = state.ApplyOpacity
            zData.DownStateOpacity = state.Opacity
            zData.EnableDownStateBackgroundImage = state.ApplyBackgroundImage
            zData.EnableDownStateOverlay = state.ApplyBackgroundOverlay
            zData.DownStateOverlayColor = ToColor(state.OverlayColor)
            zData.DownStateOverlayOpacity = state.OverlayOpacity
            zData.EnableDownStateShift = state.ApplyShift
            zData.DownStateRightShift = state.RightShift
            zData.DownStateDownShift = state.DownShift
        End If
        ' On cancel (False), the actions, EOF actions and state stay exactly as they were.
        If Not ZPButton.ShowWindow(Me, zData, mQS, False, IsNothing(state)) Then
            Return
        End If

        ' The lists are cleared and refilled in place, not replaced, because the callers passed
        ' the layout's or the button's own list objects.
        actions.Clear()
        actions.AddRange(zData.CommandStencilList.Select(AddressOf CommandToAction))
        eofActions.Clear()
        eofActions.AddRange(zData.EOFCommandStencilList.Select(AddressOf CommandToAction))
        ' The down state is copied back field for field, mirroring the copy into zData above.
        If Not IsNothing(state) Then
            state.ApplyForegroundColor = zData.EnableDownStateForegroundColor
            state.ForegroundColor = ToLayoutColor(zData.DownStateForegroundColor)
            state.ApplyBackgroundColor = zData.EnableDownStateBackgroundColor
            state.BackgroundColor = ToLayoutColor(zData.DownStateBackgroundColor)
            state.ApplyBorderColor = zData.EnableDownStateBorderColor
            state.BorderColor = ToLayoutColor(zData.DownStateBorderColor)
            state.ApplyOpacity = zData.EnableDownStateOpacity
            state.Opacity = zData.DownStateOpacity
            state.ApplyBackgroundImage = zData.EnableDownStateBackgroundImage
            state.ApplyBackgroundOverlay = zData.EnableDownStateOverlay
            state.OverlayColor = ToLayoutColor(zData.DownStateOverlayColor)
            state.OverlayOpacity = zData.DownStateOverlayOpacity
            state.ApplyShift = zData.EnableDownStateShift
            state.RightShift = zData.DownStateRightShift
            state.DownShift = zData.DownStateDownShift
        End If
    End Sub

    ''' <summary>
    ''' A player or network command is a call of the page's player plugin (embed MediaPlayerPlugin,
    ''' see 003's mp700_plugin_js); a page without the plugin (a PC browser) skips it.
    ''' </summary>
    Private Const PLUGIN_CALL As String = "  try {{ document.getElementById('MediaPlayerPlugin').{0}; }} catch (e) {{ }}"

    ''' <summary>
    ''' ZPButton's commands: the row template, the plugin call ({0} the command's parameter; none
    ''' for the navigation commands) and the kind of media the parameter names.
    ''' </summary>
    Private Shared ReadOnly CommandKinds As New Dictionary(Of String, String()) From {
        {ZPButton.Commands.GO_TO, {ZPButton.Templates.GO_TO_ACTION, "", ""}},
        {ZPButton.Commands.SHOW_ZONE_SET, {ZPButton.Templates.ZONE_SET_ACTION, "", ""}},
        {ZPButton.Commands.HIDE_ZONE_SET, {ZPButton.Templates.ZONE_SET_ACTION, "", ""}},
        {ZPButton.Commands.HIDE_ALL_ZONE_SETS, {ZPButton.Templates.SIMPLE_ACTION, "", ""}},
        {ZPButton.Commands.PLAY_VIDEO, {ZPButton.Templates.PLAY_ITEM_ACTION, "PlayVideo('{0}')", LayoutLib.ActionMediaReference.MT_VIDEO}},
        {ZPButton.Commands.PLAY_PLAYLIST, {ZPButton.Templates.PLAY_ITEM_ACTION, "PlayPlaylist('{0}')", LayoutLib.ActionMediaReference.MT_PLAYLIST}},
        {ZPButton.Commands.PLAY_IMAGE, {ZPButton.Templates.PLAY_ITEM_ACTION, "PlayImage('{0}')", LayoutLib.ActionMediaReference.MT_IMAGE}},
        {ZPButton.Commands.PLAY_AUDIO, {ZPButton.Templates.PLAY_ITEM_ACTION, "PlayAudio('{0}')", LayoutLib.ActionMediaReference.MT_MUSIC}},
        {ZPButton.Commands.STOP_PLAYBACK, {ZPButton.Templates.SIMPLE_ACTION, "Stop()", ""}},
        {ZPButton.Commands.PLAY_NEXT, {ZPButton.Templates.SIMPLE_ACTION, "PlayNext()", ""}},
        {ZPButton.Commands.PLAY_PREVIOUS, {ZPButton.Templates.SIMPLE_ACTION, "PlayPrevious()", ""}},
        {ZPButton.Commands.VOLUME_UP, {ZPButton.Templates.SIMPLE_ACTION, "VolumeUp()", ""}},
        {ZPButton.Commands.VOLUME_DOWN, {ZPButton.Templates.SIMPLE_ACTION, "VolumeDown()", ""}},
        {ZPButton.Commands.SET_VOLUME, {ZPButton.Templates.SET_VOLUME_ACTION, "SetVolume('{0}')", ""}},
        {ZPButton.Commands.MUTE, {ZPButton.Templates.SIMPLE_ACTION, "Mute()", ""}},
        {ZPButton.Commands.PAUSE, {ZPButton.Templates.SIMPLE_ACTION, "Pause()", ""}},
        {ZPButton.Commands.SEND_TCP, {ZPButton.Templates.SIMPLE_NETWORK_ACTION, "SendTCP('{0}')", ""}}}

    ''' <summary>
    ''' The LayoutLib action of a command; a play command's action lists the media it plays.
    ''' </summary>
    Private Shared Function CommandToAction(ByVal cs As CommandStencil) As LayoutLib.LayoutClickAction
        ' Navigation and zone-set commands map to their own action types. Every other command
        ' falls through to a generic script command built from CommandKinds.
        Select Case cs.Name
            Case ZPButton.Commands.GO_TO
                Return New LayoutLib.LCAGoTo With {.Url = cs.ParmText}
            Case ZPButton.Commands.SHOW_ZONE_SET
                Return New LayoutLib.LCAZoneSetChange With {.ShowZoneSets = New List(Of String) From {cs.ParmText}}
            Case ZPButton.Commands.HIDE_ZONE_SET
                Return New LayoutLib.LCAZoneSetChange With {.HideZoneSets = New List(Of String) From {cs.ParmText}}
            Case ZPButton.Commands.HIDE_ALL_ZONE_SETS
                Return New LayoutLib.LCAHideAllZoneSets
        End Select
        ' A command name missing from CommandKinds makes this lookup throw.
        Dim kind As String() = CommandKinds(cs.Name)
        ' E.g. PLAY_VIDEO with ParmText intro.mp4 gives "  try {
        ' document.getElementById('MediaPlayerPlugin').PlayVideo('intro.mp4'); } catch (e) { }".
        ' The doubled braces in PLUGIN_CALL are Format escapes. Calls without {0}, such as Stop(),
        ' ignore ParmText.
        Dim lca As New LayoutLib.LCAGenericCommands With {.Commands = String.Format(PLUGIN_CALL, String.Format(kind(1), cs.ParmText))}
        ' Only the play commands give a media type, so only their actions carry a media reference;
        ' PublishLayout collects these through GetActionMediaReferences.
        If kind(2).Length <> 0 Then
            lca.MediaReferences.Add(New LayoutLib.ActionMediaReference(cs.ParmText, kind(2), cs.ParmText))
        End If
        Return lca
    End Function

    ''' <summary>
    ''' The command an action of CommandToAction stands for, or Nothing.
    ''' </summary>
    Private Shared Function ActionToCommand(ByVal lca As LayoutLib.LayoutClickAction) As CommandStencil
        ' name stays Nothing when the action matches no known command, and the function then
        ' returns Nothing.
        Dim name As String = Nothing
        Dim parm As String = ""
        If TypeOf lca Is LayoutLib.LCAGoTo Then
            name = ZPButton.Commands.GO_TO
            parm = CType(lca, LayoutLib.LCAGoTo).Url
        ElseIf TypeOf lca Is LayoutLib.LCAZoneSetChange Then
            Dim zsc As LayoutLib.LCAZoneSetChange = CType(lca, LayoutLib.LCAZoneSetChange)
            ' A change with both show and hide names counts as Show. The parameter is the first
            ' show name, or else the first hide name.
            name = If(zsc.ShowZoneSets.Count <> 0, ZPButton.Commands.SHOW_ZONE_SET, ZPButton.Commands.HIDE_ZONE_SET)
            parm = zsc.ShowZoneSets.Concat(zsc.HideZoneSets).FirstOrDefault()
        ElseIf TypeOf lca Is LayoutLib.LCAHideAllZoneSets Then
            name = ZPButton.Commands.HIDE_ALL_ZONE_SETS
        ElseIf TypeOf lca Is LayoutLib.LCAGenericCommands Then
            ' Only kinds with a plugin call can appear as generic commands. The call text is
            ' formatted with its own "{0}" left in, then escaped. Regex.Escape turns "{" into
            ' "\{", so "\{0}" is replaced by a capture group. The result is anchored at both ends,
            ' so the whole script must match.
            For Each kind As KeyValuePair(Of String, String()) In CommandKinds.Where(Function(k) k.Value(1).Length <> 0)
                Dim pattern As String = Text.RegularExpressions.Regex.Escape(String.Format(PLUGIN_CALL, kind.Value(1))).Replace("\{0}", "(.*)")
                Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(CType(lca, LayoutLib.LCAGenericCommands).Commands, "^" & pattern & "$")
                ' Each pattern names a different plugin function, so at most one kind matches, and
                ' the group yields the parameter, e.g. intro.mp4 back from PlayVideo('intro.mp4').
                If m.Success Then
                    name = kind.Key
                    parm = m.Groups(1).Value
                End If
            Next
        End If
        If IsNothing(name) Then
            Return Nothing
        End If
        ' The stencil's row template comes from the first entry of CommandKinds for that command.
        Return New CommandStencil(name, name, Colors.White, Colors.Blue, CommandKinds(name)(0)) With {.ParmText = parm}
    End Function

    ''' <summary>
    ''' Alpha and all three channels are copied one to one, so a round trip through the editor keeps
    ''' the colour.
    ''' </summary>
    Private Shared Function ToColor(ByVal lc As LayoutLib.LayoutColor) As Color
        Return Color.FromArgb(lc.LColor.A, lc.LColor.R, lc.LColor.G, lc.LColor.B)
    End Function

    Private Shared Function ToLayoutColor(ByVal c As Color) As LayoutLib.LayoutColor
        Return New LayoutLib.LayoutColor(System.Drawing.Color.FromArgb(c.A, c.R, c.G, c.B))
    End Function

    Private Sub btnSave_Click(sender As Object, e As RoutedEventArgs) Handles btnSave.Click
        Dim errmsg As String = ""
        ' errmsg holds the reason set by SaveLayout or by WriteLayoutFile or the host that it
        ' calls.
        If SaveLayout(errmsg) Then
            MessageBox.Show(Me, "Layout saved.", "Layout Designer")
        Else
            MessageBox.Show(Me, "Save failed: " & errmsg, "Layout Designer")
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Takes the zones' places, sizes and order from the items, writes the layout to a new file in
    ''' the layout folder and hands it to the host, which drops the file it replaces.
    ''' </summary>
    Private Function SaveLayout(ByRef errmsg As String) As Boolean
        ' The trimmed text is both the name that is checked and the name that is saved.
        Dim name As String = tbLayoutName.Text.Trim()
        If IsNothing(mQS) Then
            errmsg = "there is no program to save the layout to"
            Return False
        End If
        If name.Length = 0 Then
            errmsg = "the layout needs a name"
            Return False
        End If
        ' A changed name must not take over another layout.
        If name <> mQSL.LayoutName AndAlso mQS.CheckIfExists(name) Then
            errmsg = String.Format("a layout named {0} already exists", name)
            Return False
        End If

        ' Items are ordered by Z-index, so LayoutZones and DisplayIndex follow the stacking order:
        ' the lowest item gets DisplayIndex 0.
        Dim items As List(Of DesignerItem) = MyDesignerCanvas.Children.OfType(Of DesignerItem)().OrderBy(Function(di) Panel.GetZIndex(di)).ToList()
        ' LayoutZones is rebuilt from the items on the canvas, which is how zones added and
        ' deleted in the designer reach the layout.
        Layout.LayoutZones.Clear()
        For Each di As DesignerItem In items
            Dim zone As LayoutLib.LayoutZone = TryCast(di.GetZoneData(), LayoutLib.LayoutZone)
            If Not IsNothing(zone) Then
                ' CInt rounds to the nearest integer, e.g. a left of 10.6 is stored as 11.
                zone.LeftX = CInt(Canvas.GetLeft(di))
                zone.TopY = CInt(Canvas.GetTop(di))
                zone.Width = CInt(di.Width)
                zone.Height = CInt(di.Height)
                zone.DisplayIndex = Layout.LayoutZones.Count
                Layout.LayoutZones.Add(zone)
            End If
        Next
        ' The name is set before the file is written, so the serialized canvas carries it.
        Layout.CanvasName = name

        Dim folder As String = mSettings.LayoutFolder
        If folder.Length = 0 Then
            folder = IO.Path.Combine(GetUserAppDataPath(), "layouts")
        End If
        ' A random name means each save writes a new file and never overwrites the one the host
        ' holds.
        Dim ldfile As String = IO.Path.Combine(folder, IO.Path.ChangeExtension(IO.Path.GetRandomFileName(), ".ld"))
        Try
            IO.Directory.CreateDirectory(folder)
        Catch ex As Exception
            errmsg = ex.Message
            Return False
        End Try
        ' WriteLayoutFile copies files from where the layout's references point now. For an opened
        ' layout that is mTempDir, which is why that folder is kept until the window closes.
        If Not LayoutCanvasConversion.WriteLayoutFile(Layout, ldfile, errmsg) Then
            Return False
        End If

        ' The scale fits the longer rendered side to PREVIEW_SIZE. E.g. a 1920 x 1080 canvas gives
        ' 160 / 1920 ≈ 0.083, so the preview is about 160 x 90.
        Dim scale As Double = PREVIEW_SIZE / Math.Max(MyDesignerCanvas.ActualWidth, MyDesignerCanvas.ActualHeight)
        Dim preview As System.Drawing.Bitmap = RealViewImage.MakeRealViewImage(MyDesignerCanvas, MyDesignerCanvas.CF, scale)
        Dim qsl As New QSLayoutDescriptor(name, tbLayoutDescription.Text, ldfile)
        ' If the host rejects the save, the file just written is deleted so it is not left behind.
        ' The host's errmsg is kept, and any error from the delete is ignored.
        If Not mQS.SaveLayoutDesign(qsl, Layout, preview, errmsg) Then
            Try
                IO.File.Delete(ldfile)
            Catch ex As Exception
            End Try
            Return False
        End If

        ' mQSL changes only after the host accepts the save, so the next save checks for a rename
        ' against the name actually saved.
        mQSL = qsl
        Title = String.Format("Layout Designer - {0}", name)
        Return True
    End Function

    Private Sub MainWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' Only a window opened on a layout file has a temp folder to remove.
        If mTempDir <> String.Empty Then
            LayoutCanvasConversion.DeleteFolder(mTempDir)
        End If
        ' Leaves Instance alone if a newer window has already replaced it.
        If Instance Is Me Then
            Instance = Nothing
        End If
    End Sub
End Class
