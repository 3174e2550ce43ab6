' A modal WPF dialog that edits either a button's click commands, end-of-file commands and
' pressed-state look, or a page's startup commands. ShowWindow builds the dialog, fills the
' command palettes, and copies the ZDButton's lists and down-state values into the dialog's own
' bindable properties. It then shows the dialog and copies those values back into zData only when
' the dialog returns True. While the dialog is open, palette stencils dropped on icActions are
' inserted as shallow copies, and per-item controls find their owning CommandStencil through the
' visual tree to delete it or set its parameter.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Public Class ZPButton
    Inherits Window

    ''' <summary>
    ''' Template key strings passed as the last CommandStencil argument. Several commands share one
    ''' key; for example, Play Video, Play Playlist, Play Image and Play Audio all use
    ''' PLAY_ITEM_ACTION.
    ''' </summary>
    Public Class Templates
        Public Const GO_TO_ACTION As String = "GoToActionTemplate"
        Public Const ZONE_SET_ACTION As String = "ZoneSetActionTemplate"
        Public Const SIMPLE_ACTION As String = "SimpleActionTemplate"
        Public Const PLAY_ITEM_ACTION As String = "PlayItemActionTemplate"
        Public Const SET_VOLUME_ACTION As String = "SetVolumeActionTemplate"
        Public Const SIMPLE_NETWORK_ACTION As String = "SimpleNetworkActionTemplate"

        Public Const SINGLE_PARAMETER_ACTION As String = "SingleParameterActionTemplate"

    End Class

    ''' <summary>
    ''' Command names that the Select Case handlers below compare against CommandStencil.Name. They
    ''' must stay equal to the first argument of the stencils built in ShowWindow, or the
    ''' comparisons stop matching.
    ''' </summary>
    Public Class Commands
        Public Const GO_TO As String = "Go To"
        Public Const SHOW_ZONE_SET As String = "Show Zone Set"
        Public Const HIDE_ZONE_SET As String = "Hide Zone Set"
        Public Const HIDE_ALL_ZONE_SETS As String = "Hide All Zone Sets"
        Public Const PLAY_VIDEO As String = "Play Video"
        Public Const PLAY_PLAYLIST As String = "Play Playlist"
        Public Const STOP_PLAYBACK As String = "Stop Playback"
        Public Const PLAY_IMAGE As String = "Play Image"
        Public Const PLAY_NEXT As String = "Play Next"
        Public Const PLAY_PREVIOUS As String = "Play Previous"
        Public Const VOLUME_UP As String = "Volume Up"
        Public Const VOLUME_DOWN As String = "Volume Down"
        Public Const SET_VOLUME As String = "Set Volume"
        Public Const MUTE As String = "Mute"
        Public Const PAUSE As String = "Pause"
        Public Const PLAY_AUDIO As String = "Play Audio"

        'This is really a Page level command (not a button level command)
        Public Const PLAY_LAYOUT As String = "Play Layout"

        'Network commands
        Public Const SEND_TCP As String = "Send TCP"
        Public Const SEND_UDP As String = "Send UDP"
        Public Const SEND_HTTP As String = "Send HTTP"

    End Class

    ''' <summary>
    ''' Shared routed commands for the per-item delete and help buttons, handled by the
    ''' ActionItemDelete_ and ActionItemHelp_ methods below.
    ''' </summary>
    Public Shared ActionItemDelete As RoutedCommand = New RoutedCommand
    Public Shared ActionItemHelp As RoutedCommand = New RoutedCommand

    ''' <summary>
    ''' Shared, so every dialog instance sees the same lists; each ShowWindow call clears them and
    ''' refills them from the owner's layout pages.
    ''' </summary>
    Public Shared Property ZoneSetList As List(Of String) = New List(Of String)
    Public Shared Property GoToItemList As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Palette of navigation and zone-set stencils, refilled on each ShowWindow call on a fresh
    ''' dialog.
    ''' </summary>
    Public Property CommandStencils As New ObservableCollection(Of CommandStencil)

    Public Property PlayerCommandStencils As New ObservableCollection(Of CommandStencil)
    ''' <summary>
    ''' Working list of the button's click commands; ShowWindow fills it from
    ''' zData.CommandStencilList and writes it back only when the dialog ends with OK.
    ''' </summary>
    Public Property ActionCommandStencils As New ObservableCollection(Of CommandStencil)
    ''' <summary>
    ''' Working list of the end-of-file commands, loaded and saved the same way as
    ''' ActionCommandStencils.
    ''' </summary>
    Public Property EOFCommandStencils As New ObservableCollection(Of CommandStencil)
    Public Property NetworkCommandStencils As New ObservableCollection(Of CommandStencil)

    'Down state properties
    Public Property DownStateForegroundColor As Color = Colors.Black
    ''' <summary>
    ''' ShowWindow overwrites all eight down-state values from zData before the dialog opens, so
    ''' these initial values never reach the user through ShowWindow.
    ''' </summary>
    Public Property DownStateBackgroundColor As Color = Colors.Black
    Public Property DownStateBorderColor As Color = Colors.Black
    Public Property DownStateOpacity As Double = 1
    Public Property DownStateOverlayOpacity As Double = 1
    Public Property DownStateOverlayColor As Color = Colors.Black
    Public Property DownStateRightShift As Integer = 0
    Public Property DownStateDownShift As Integer = 0

    'Selection lists
    Private VideoNames As New List(Of String)
    ''' <summary>
    ''' Replaced in ShowWindow by sorted lists from QS, then used by ComboBox1_DropDownOpened to
    ''' fill a stencil's combo box.
    ''' </summary>
    Private PlaylistNames As New List(Of String)
    Private ImageNames As New List(Of String)
    Private AudioFileNames As New List(Of String)

    ''' <summary>
    ''' Collapsed in page mode so the down-state settings are hidden for startup scripts.
    ''' </summary>
    Public Property DownStateVisibility As Visibility = Visibility.Visible

    'Dynamic window properties
    Public Property ClickCommandTitle As String = "Button Click Commands"
    ''' <summary>
    ''' Set from the pageMode argument; HelpBtn_Click reads it to pick the help topic.
    ''' </summary>
    Private isPageMode As Boolean = False

    ''' <summary>
    ''' Returns True only when the user confirms with OK; zData is then updated in place. QS
    ''' supplies the media name lists, projectMode decides whether the navigation tab is shown, and
    ''' pageMode switches the dialog between button properties and page startup script.
    ''' </summary>
    Public Shared Function ShowWindow(ByVal owner As MainWindow, ByRef zData As ZDButton, ByVal QS As IQSInterface, ByVal projectMode As Boolean, ByVal pageMode As Boolean) As Boolean

        Dim _dlg As New ZPButton
        _dlg.Owner = owner
        ' The dialog is its own DataContext, so bindings resolve against its properties and
        ' collections.
        _dlg.DataContext = _dlg

        'Populate the list of command stencils.
        _dlg.CommandStencils.Add(New CommandStencil("Go To", "Go to Command", Colors.White, Colors.Blue, ZPButton.Templates.GO_TO_ACTION))
        _dlg.CommandStencils.Add(New CommandStencil("Show Zone Set", "Go to Command", Colors.White, Colors.Blue, ZPButton.Templates.ZONE_SET_ACTION))
        _dlg.CommandStencils.Add(New CommandStencil("Hide Zone Set", "Go to Command", Colors.White, Colors.Blue, ZPButton.Templates.ZONE_SET_ACTION))
        _dlg.CommandStencils.Add(New CommandStencil("Hide All Zone Sets", "Go to Command", Colors.White, Colors.Blue, ZPButton.Templates.SIMPLE_ACTION))

        _dlg.PlayerCommandStencils.Add(New CommandStencil("Play Video", "Play Video", Colors.White, Colors.Blue, ZPButton.Templates.PLAY_ITEM_ACTION))
        _dlg.PlayerCommandStencils.Add(New CommandStencil("Play Playlist", "Play Playlist", Colors.White, Colors.Blue, ZPButton.Templates.PLAY_ITEM_ACTION))
        _dlg.PlayerCommandStencils.Add(New CommandStencil("Stop Playback", "Stop Playback", Colors.White, Colors.Blue, ZPButton.Templates.SIMPLE_ACTION))
        _dlg.PlayerCommandStencils.Add(New CommandStencil("Play Image", "Play Image", Colors.White, Colors.Blue, ZPButton.Templates.PLAY_ITEM_ACTION))

        _dlg.PlayerCommandStencils.Add(New CommandStencil("Play Next", "Play Next", Colors.White, Colors.Blue, ZPButton.Templates.SIMPLE_ACTION))
        _dlg.PlayerCommandStencils.Add(New CommandStencil("Play Previous", "Play Previous", Colors.White, Colors.Blue, ZPButton.Templates.SIMPLE_ACTION))
        _dlg.PlayerCommandStencils.Add(New CommandStencil("Volume Up", "Volume Up", Colors.White, Colors.Blue, ZPButton.Templates.SIMPLE_ACTION))
        _dlg.PlayerCommandStencils.Add(New CommandStencil("Volume Down", "Volume Down", Colors.White, Colors.Blue, ZPButton.Templates.SIMPLE_ACTION))
        ' Set Volume starts with a parameter of 50; because dropped items are shallow copies of
        ' this stencil, each new Set Volume command begins at 50.
        Dim volumeStencil As CommandStencil = New CommandStencil("Set Volume", "Set Volume", Colors.White, Colors.Blue, ZPButton.Templates.SET_VOLUME_ACTION)
        volumeStencil.ParmText = "50"
        _dlg.PlayerCommandStencils.Add(volumeStencil)
        _dlg.PlayerCommandStencils.Add(New CommandStencil("Mute", "Mute", Colors.White, Colors.Blue, ZPButton.Templates.SIMPLE_ACTION))

        _dlg.PlayerCommandStencils.Add(New CommandStencil("Pause", "Pause", Colors.White, Colors.Blue, ZPButton.Templates.SIMPLE_ACTION))
        ' After this last Add, the palette is replaced by a new collection ordered by Name, so for
        ' example Mute comes before Pause, which comes before Play Audio.
        _dlg.PlayerCommandStencils.Add(New CommandStencil("Play Audio", "Play Audio", Colors.White, Colors.Blue, ZPButton.Templates.PLAY_ITEM_ACTION))

        'Sort the palette commands
        _dlg.PlayerCommandStencils = New ObservableCollection(Of CommandStencil)(_dlg.PlayerCommandStencils.OrderBy(Function(cs) cs.Name))

        'Setup network commands
        _dlg.NetworkCommandStencils.Add(New CommandStencil("Send TCP", "Send TCP Packet", Colors.White, Colors.Blue, ZPButton.Templates.SIMPLE_NETWORK_ACTION))

        ' Holds the return value; it becomes True only in the OK branch.
        Dim rc As Boolean = False

        '*****************************************
        'Configure dialog for button or page level commands.
        '*****************************************
        If projectMode Then
            'In project mode allow navigation
            _dlg.TabItem_Navigation.Visibility = Windows.Visibility.Visible
            ' Index 0 is assumed to be the navigation tab, so project mode opens on it.
            _dlg.TabControl_Commands.SelectedIndex = 0
        Else
            'Otherwise do not allow navigation
            _dlg.TabItem_Navigation.Visibility = Windows.Visibility.Collapsed
            ' With the navigation tab collapsed, selection moves to index 1 so a visible tab is
            ' active.
            _dlg.TabControl_Commands.SelectedIndex = 1
        End If

        'Go To, Zone Set combo boxes get filled here
        '------------------------------------------
        ZoneSetList.Clear()
        ' Clearing both shared lists first keeps repeated calls from accumulating duplicate page
        ' names.
        GoToItemList.Clear()

        ' Pages typed ZoneSet fill the zone-set list and pages typed Normal fill the Go To list;
        ' pages of any other type appear in neither.
        For Each item In owner.LayoutPagesList.LayoutPages
            If item.LayoutPageTypeName = "ZoneSet" Then
                ZoneSetList.Add(item.LayoutName)
            ElseIf item.LayoutPageTypeName = "Normal" Then
                GoToItemList.Add(item.LayoutName)
            End If
        Next

        Dim zoneSetListCount = ZoneSetList.Count
        Dim goToItemListCount = GoToItemList.Count

        '****************************
        'Existing Button Commands
        '****************************
        _dlg.ActionCommandStencils.Clear()
        ' These lists hold the same stencil objects as zData. Adding and removing items stays
        ' local until OK, but a parameter set on an existing stencil changes that shared object
        ' directly.
        For Each item In zData.CommandStencilList
            _dlg.ActionCommandStencils.Add(item)
        Next

        _dlg.EOFCommandStencils.Clear()
        For Each item In zData.EOFCommandStencilList
            _dlg.EOFCommandStencils.Add(item)
        Next

        'DownState Front End
        '--------------------
        _dlg.DownStateForegroundColor = zData.DownStateForegroundColor
        _dlg.DownStateBackgroundColor = zData.DownStateBackgroundColor
        _dlg.DownStateBorderColor = zData.DownStateBorderColor
        _dlg.DownStateOpacity = zData.DownStateOpacity

        'Enable down state aspects based on the parent button settings
        _dlg.DSForeground.IsChecked = zData.EnableDownStateForegroundColor
        _dlg.DSBackground.IsChecked = zData.EnableDownStateBackgroundColor
        _dlg.DSBorderColor.IsChecked = zData.EnableDownStateBorderColor
        _dlg.DSOpacity.IsChecked = zData.EnableDownStateOpacity
        _dlg.DSOverlay.IsChecked = zData.EnableDownStateOverlay
        _dlg.DownStateOverlayColor = zData.DownStateOverlayColor
        _dlg.DownStateOverlayOpacity = zData.DownStateOverlayOpacity
        _dlg.DSShift.IsChecked = zData.EnableDownStateShift
        _dlg.DownStateRightShift = zData.DownStateRightShift
        _dlg.DownStateDownShift = zData.DownStateDownShift

        'Set up the lists of names for player commands
        '----------------------------------------------
        _dlg.VideoNames = QS.GetVideoNames()
        ' Each QS list replaces the field's empty default and is sorted in place with the default
        ' string comparison, so the combo boxes list names alphabetically.
        _dlg.VideoNames.Sort()

        _dlg.AudioFileNames = QS.GetAudioFileNames()
        _dlg.AudioFileNames.Sort()

        _dlg.PlaylistNames = QS.GetPlaylistNames()
        _dlg.PlaylistNames.Sort()

        _dlg.ImageNames = QS.GetImageNames()
        _dlg.ImageNames.Sort()

        'Show and modify dialog for page based startup script
        '-----------------------------------------------------
        _dlg.isPageMode = pageMode
        ' Page mode retitles the window and the command section and hides the down-state section
        ' through DownStateVisibility.
        If pageMode Then
            _dlg.Title = "Page Startup Script"
            _dlg.ClickCommandTitle = "Startup Commands"
            _dlg.DownStateVisibility = Windows.Visibility.Collapsed
        Else
            _dlg.Title = "Button Properties"
            _dlg.ClickCommandTitle = "Button Click Commands"
            _dlg.DownStateVisibility = Windows.Visibility.Visible

        End If

        ' ShowDialog returns a nullable Boolean; only a DialogResult of True (set by
        ' OKButton_Click) passes this test. Cancel or closing the window skips the write-back, so
        ' zData's lists and down-state values stay as they were.
        If _dlg.ShowDialog = True Then

            'Get click command stencils
            '-------------------------
            zData.CommandStencilList.Clear()
            ' Replaces the button's click list with the edited working list, keeping the order the
            ' user arranged.
            For Each item In _dlg.ActionCommandStencils
                zData.CommandStencilList.Add(item)
            Next

            'Get eof command stencils
            '------------------------
            zData.EOFCommandStencilList.Clear()
            For Each item In _dlg.EOFCommandStencils
                zData.EOFCommandStencilList.Add(item)
            Next

            'DownState Back End
            '------------------
            zData.EnableDownStateForegroundColor = _dlg.DSForeground.IsChecked
            zData.EnableDownStateBackgroundColor = _dlg.DSBackground.IsChecked
            zData.EnableDownStateBorderColor = _dlg.DSBorderColor.IsChecked
            zData.EnableDownStateOpacity = _dlg.DSOpacity.IsChecked
            zData.EnableDownStateBackgroundImage = False 'Always false for now
            zData.DownStateForegroundColor = _dlg.DownStateForegroundColor
            zData.DownStateBackgroundColor = _dlg.DownStateBackgroundColor
            zData.DownStateBorderColor = _dlg.DownStateBorderColor
            zData.DownStateOpacity = _dlg.DownStateOpacity
            zData.EnableDownStateOverlay = _dlg.DSOverlay.IsChecked
            zData.DownStateOverlayColor = _dlg.DownStateOverlayColor
            zData.DownStateOverlayOpacity = _dlg.DownStateOverlayOpacity
            zData.EnableDownStateShift = _dlg.DSShift.IsChecked
            zData.DownStateRightShift = _dlg.DownStateRightShift
            zData.DownStateDownShift = _dlg.DownStateDownShift

            ' Reached only after every edited value has been copied into zData.
            rc = True
            System.Diagnostics.Debug.WriteLine("Click command")
        Else
            rc = False
        End If

        Return rc
    End Function

    Private Sub SelectZoneSetButton_Click(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub SelectZoneSetButton_Closed(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub SelectZoneSetButton_Opened(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub SelectPageButton_Click(sender As Object, e As RoutedEventArgs)
        Dim rawData As Object = e.OriginalSource
    End Sub

    Private Sub SelectPageButton_Closed(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub SelectPageButton_Opened(sender As Object, e As RoutedEventArgs)
    End Sub

    ''' <summary>
    ''' Always reports the command as available, so every item's delete button stays enabled;
    ''' Handled stops the query from routing further.
    ''' </summary>
    Private Sub ActionItemDelete_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    ''' <summary>
    ''' The command parameter is expected to be the ItemsControl that hosts the clicked item.
    ''' ContainerFromElement maps the clicked element to its item container, whose Content is the
    ''' stencil. The stencil is removed from both working lists; removing an object a list does not
    ''' contain leaves that list unchanged, so one handler serves both the click and end-of-file
    ''' lists.
    ''' </summary>
    Private Sub ActionItemDelete_Executed(sender As Object, e As ExecutedRoutedEventArgs)
        Dim itemsControl As ItemsControl = e.Parameter

        Dim sourceVisual As Visual = TryCast(e.OriginalSource, Visual)
        Dim _contentPresenter As ContentPresenter = _
            TryCast(itemsControl.ContainerFromElement(sourceVisual), FrameworkElement)

        'Get the command stencil, if there is one.
        Dim _scs As CommandStencil = TryCast(_contentPresenter.Content, CommandStencil)
        If Not IsNothing(_scs) Then
            ActionCommandStencils.Remove(_scs)
            EOFCommandStencils.Remove(_scs)
        End If
    End Sub

    ''' <summary>
    ''' Always enabled, like delete; the Executed handler below does nothing.
    ''' </summary>
    Private Sub ActionItemHelp_CanExecute(sender As Object, e As CanExecuteRoutedEventArgs)
        e.CanExecute = True
        e.Handled = True
    End Sub

    Private Sub ActionItemHelp_Executed(sender As Object, e As ExecutedRoutedEventArgs)
    End Sub

    ''' <summary>
    ''' Ends any drag tracked by DragDropHelper when the left button goes down on this element.
    ''' </summary>
    Private Sub PreviewMouseLeftButtonDown_StopDrag(sender As Object, e As Input.MouseButtonEventArgs)
        LayoutDesigner.DragDropListBox.DragDropHelper.StopDrag()
    End Sub

    ''' <summary>
    ''' Finds the stencil behind the sending list box and stores the list box's selected item as the
    ''' stencil's parameter.
    ''' </summary>
    Private Sub DropDownListBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        'Set the parameter value of the command stencil for the selected item in the list.
        Dim itemsControl As ItemsControl = VisualTreeExtensions.FindAncestorOrSelf(Of ItemsControl)(sender)
        Dim sourceVisual As Visual = TryCast(sender, Visual)
        Dim _contentPresenter As ContentPresenter = _
            TryCast(itemsControl.ContainerFromElement(sourceVisual), FrameworkElement)

        'Get the command stencil, if there is one.
        Dim _scs As CommandStencil = TryCast(_contentPresenter.Content, CommandStencil)
        If Not IsNothing(_scs) Then
            Dim _cbo As ListBox = TryCast(sender, ListBox)
            ' SelectedItem is an Object converted to the string parameter; when the selection is
            ' cleared it is Nothing, and ParmText becomes Nothing.
            _scs.ParmText = _cbo.SelectedItem

        End If

    End Sub

    ''' <summary>
    ''' Handles a palette stencil dropped onto the action list. The stencil is read from the
    ''' "DragDropItemsControl" data format, and a ShallowCopy is inserted at the drop index reported
    ''' by DragDropHelper. Each drop therefore yields its own stencil object, and the palette entry
    ''' keeps its own ParmText, such as 50 for Set Volume.
    ''' </summary>
    Private Sub icActions_PreviewDrop(sender As Object, e As DragEventArgs) Handles icActions.PreviewDrop
        Dim obj As Object = e.Data.GetData("DragDropItemsControl")
        ' The flags are combined bitwise and the result is treated as a Boolean, so the branch
        ' runs whenever the Copy bit is set in Effects.
        If (e.Effects And DragDropEffects.Copy) Then
            Dim command As CommandStencil = TryCast(obj, CommandStencil)
            If Not IsNothing(command) Then
                Dim newCommand As CommandStencil = command.ShallowCopy()
                Dim index As Integer = DragDropListBox.DragDropHelper.CurrentIndex()
                DragDropListBox.Utilities.InsertItemInItemsControl(icActions, newCommand, index)
                e.Effects = DragDropEffects.None
            End If
        End If
    End Sub

    ''' <summary>
    ''' A DialogResult of True makes ShowDialog return True in ShowWindow, which triggers the
    ''' write-back into zData.
    ''' </summary>
    Private Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
        Me.DialogResult = True
        Me.Close()

    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        ' A DialogResult of False makes ShowWindow skip the write-back and return False.
        Me.DialogResult = False
        Me.Close()

    End Sub

    Private Sub DropDownListBox_PreviewMouseLeftButtonUp(sender As Object, e As Input.MouseButtonEventArgs)
        Dim _ic As ItemsControl = icActions
    End Sub

    ''' <summary>
    ''' Any change to minimized or maximized is reverted at once, so the dialog always stays at its
    ''' normal size.
    ''' </summary>
    Private Sub Window_StateChanged(sender As Object, e As EventArgs) Handles MyBase.StateChanged
        If Me.WindowState <> WindowState.Normal Then
            Me.WindowState = WindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' Only a Play Playlist stencil opens a name picker. An empty result from RunDialog leaves the
    ''' existing parameter unchanged.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs)
        Dim _csData As CommandStencil = GetCommandStencilFromChild(sender)
        If Not IsNothing(_csData) Then
            Dim _buttonList As List(Of String)
            Select Case _csData.Name
                Case Commands.PLAY_PLAYLIST
                    _buttonList = New List(Of String)
                    _buttonList.Add("Am I sad")
                    _buttonList.Add("I want a party")
                    _buttonList.Add("loser!")
                    _buttonList.Add("loser2!")
                    _buttonList.Add("wha did I pick?")

                    Dim s As String = DialogNameList.RunDialog(MainWindow.Instance, _buttonList)
                    If s <> String.Empty Then
                        _csData.ParmText = s
                    End If

                Case Commands.PLAY_VIDEO
                Case Commands.PLAY_IMAGE
                Case Commands.PLAY_AUDIO
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing when sender is not a Visual. Otherwise it climbs to the nearest
    ''' ItemsControl, maps sender to its item container, and returns that container's Content as a
    ''' CommandStencil, or Nothing if the content is not a stencil.
    ''' </summary>
    Private Function GetCommandStencilFromChild(sender As Object) As CommandStencil
        Dim itemsControl As ItemsControl = VisualTreeExtensions.FindAncestorOrSelf(Of ItemsControl)(sender)
        Dim sourceVisual As Visual = TryCast(sender, Visual)
        If Not IsNothing(sourceVisual) Then
            Dim _contentPresenter As ContentPresenter = TryCast(itemsControl.ContainerFromElement(sourceVisual), FrameworkElement)

            Return TryCast(_contentPresenter.Content, CommandStencil)

        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Fills the combo box on its first opening only: an existing selection or any existing items
    ''' skip the fill, so reopening never adds duplicates. The stencil's name picks the source; for
    ''' example, a Play Video stencil gets VideoNames. A stencil of any other name leaves the box
    ''' empty.
    ''' </summary>
    Private Sub ComboBox1_DropDownOpened(sender As Object, e As EventArgs)
        Dim _cb As ComboBox = CType(sender, ComboBox)
        ' The search starts from the combo box's parent rather than from the combo box itself.
        Dim _csData As CommandStencil = GetCommandStencilFromChild(_cb.GetParent)
        If Not IsNothing(_csData) AndAlso _cb.SelectedIndex < 0 AndAlso _cb.Items.Count <= 0 Then

            Select Case _csData.Name
                Case Commands.PLAY_PLAYLIST

                    'use playlist name list
                    For Each _s In PlaylistNames
                        _cb.Items.Add(_s)
                    Next

                Case Commands.PLAY_VIDEO

                    'Use normal video names
                    For Each _s In VideoNames
                        _cb.Items.Add(_s)
                    Next


                Case Commands.PLAY_IMAGE
                    For Each _s In ImageNames
                        _cb.Items.Add(_s)
                    Next

                Case Commands.PLAY_AUDIO
                    For Each _s In AudioFileNames
                        _cb.Items.Add(_s)
                    Next

            End Select

        End If
    End Sub

    ''' <summary>
    ''' Mirrors the chosen entry into the combo box's Text. With no SelectedValuePath set,
    ''' SelectedValue is the selected name itself.
    ''' </summary>
    Private Sub ComboBox1_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim _cb As ComboBox = CType(sender, ComboBox)
        _cb.Text = _cb.SelectedValue

    End Sub


    ''' <summary>
    ''' Page mode and button mode open different help topic keys.
    ''' </summary>
    Private Sub HelpBtn_Click(sender As Object, e As RoutedEventArgs) Handles HelpBtn.Click
        If isPageMode Then
            HelpWindowManager.ShowHelpWindow("StartupScriptProperties_Help")
        Else
            HelpWindowManager.ShowHelpWindow("ButtonZoneProperties_Help")

        End If
    End Sub
End Class
