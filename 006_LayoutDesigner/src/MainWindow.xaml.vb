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

    Public Shared Property Instance As MainWindow

    ''' <summary>
    ''' The layout being designed; its zones are the items' zone data.
    ''' </summary>
    Public Property Layout As LayoutLib.LayoutCanvas
    Public Property LayoutPagesList As New LayoutPageList

    Private mQSL As New QSLayoutDescriptor("", "", "")
    Private mQS As IQSInterface
    Private mSettings As New LayoutDesignerSettings
    Private mOptions As New LayoutDesignerOptions
    ''' <summary>
    ''' Where the opened layout file was unpacked; deleted when the window closes.
    ''' </summary>
    Private mTempDir As String = ""

    Public Sub New()
        InitializeComponent()
        Instance = Me
        LoadLayout(New LayoutLib.LayoutCanvas)
    End Sub

    ''' <summary>
    ''' Opens the designer on a new layout of the target player's size (MP7XX: 1920 x 1080).
    ''' </summary>
    Public Shared Sub StartDesignerNewLayout(ByVal QSL As QSLayoutDescriptor, ByVal QS As IQSInterface, ByVal settings As LayoutDesignerSettings, ByVal options As LayoutDesignerOptions)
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
        Dim errmsg As String = "Cannot create temporary folder"
        Dim tempDir As String = FileIOUtils.MakeRandomTempDirectory()
        Dim lc As LayoutLib.LayoutCanvas = Nothing
        If tempDir <> String.Empty Then
            lc = LayoutCanvasConversion.ReadLayoutFile(QSL.LayoutFile, tempDir, errmsg)
        End If
        If IsNothing(lc) Then
            LayoutCanvasConversion.DeleteFolder(tempDir)
            MessageBox.Show(String.Format("Unable to open layout {0}: {1}", QSL.LayoutName, errmsg), "Layout Designer")
            Return
        End If
        StartDesigner(QSL, QS, settings, options, lc, tempDir)
    End Sub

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
        cbZoneKind.ItemsSource = DesignerItemFactory.ZoneKinds(mOptions.enableInteractivity)
        cbZoneKind.SelectedIndex = 0

        MyDesignerCanvas.SelectionService.ClearSelection()
        MyDesignerCanvas.Children.Clear()
        MyDesignerCanvas.CUserSettings = mSettings
        MyDesignerCanvas.ApplyFormat(CanvasFormat.FromLayoutCanvas(lc))
        cbSnapToGrid.IsChecked = MyDesignerCanvas.CF.SnapToGrid
        For Each zone As LayoutLib.LayoutZone In lc.LayoutZones
            Dim di As DesignerItem = DesignerItemFactory.CreateDesignerItem(zone)
            If Not mSettings.ZoneInfoGridVisible Then
                MyDesignerCanvas.HideZoneInfoGrid(di)
            End If
            MyDesignerCanvas.Children.Add(di)
        Next
        tbCanvasSize.Text = String.Format("{0} x {1}", MyDesignerCanvas.Width, MyDesignerCanvas.Height)

        LayoutPagesList.LayoutPages.Clear()
        LayoutPagesList.LayoutPages.Add(New LayoutPage(mQSL.LayoutName, "Normal"))
    End Sub

    ''' <summary>
    ''' A new zone of the chosen kind, named "Zone n", a quarter of the canvas at its top left.
    ''' </summary>
    Private Sub btnAddZone_Click(sender As Object, e As RoutedEventArgs) Handles btnAddZone.Click
        If IsNothing(cbZoneKind.SelectedItem) Then
            Return
        End If
        Dim di As DesignerItem = DesignerItemFactory.CreateNewDesignerItem(CStr(cbZoneKind.SelectedItem))
        Dim zoneNames As List(Of String) = (From item In MyDesignerCanvas.Children.OfType(Of DesignerItem)()
                                            Where TypeOf item.GetZoneData() Is LayoutLib.LayoutZone
                                            Select CType(item.GetZoneData(), LayoutLib.LayoutZone).Name).ToList()
        Dim i As Integer = 1
        While zoneNames.Contains(String.Format("Zone {0}", i))
            i += 1
        End While
        CType(di.GetZoneData(), LayoutLib.LayoutZone).Name = String.Format("Zone {0}", i)
        di.RefreshInfo()

        Canvas.SetLeft(di, 0)
        Canvas.SetTop(di, 0)
        di.Width = MyDesignerCanvas.Width / 4
        di.Height = MyDesignerCanvas.Height / 4
        Panel.SetZIndex(di, MyDesignerCanvas.Children.Count)
        If Not mSettings.ZoneInfoGridVisible Then
            MyDesignerCanvas.HideZoneInfoGrid(di)
        End If
        MyDesignerCanvas.Children.Add(di)
        MyDesignerCanvas.SelectionService.SelectItem(di)
    End Sub

    Private Sub btnDeleteZone_Click(sender As Object, e As RoutedEventArgs) Handles btnDeleteZone.Click
        DeleteSelectedZones()
    End Sub

    Private Sub MainWindow_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Key = Key.Delete AndAlso Not TypeOf Keyboard.FocusedElement Is TextBox Then
            DeleteSelectedZones()
        End If
    End Sub

    Private Sub DeleteSelectedZones()
        For Each di As DesignerItem In MyDesignerCanvas.SelectionService.CurrentSelection
            MyDesignerCanvas.Children.Remove(di)
        Next
        MyDesignerCanvas.SelectionService.ClearSelection()
    End Sub

    Private Sub cbSnapToGrid_Click(sender As Object, e As RoutedEventArgs) Handles cbSnapToGrid.Click
        MyDesignerCanvas.CF.SnapToGrid = cbSnapToGrid.IsChecked.GetValueOrDefault()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As RoutedEventArgs) Handles btnSave.Click
        Dim errmsg As String = ""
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

        Dim items As List(Of DesignerItem) = MyDesignerCanvas.Children.OfType(Of DesignerItem)().OrderBy(Function(di) Panel.GetZIndex(di)).ToList()
        Layout.LayoutZones.Clear()
        For Each di As DesignerItem In items
            Dim zone As LayoutLib.LayoutZone = TryCast(di.GetZoneData(), LayoutLib.LayoutZone)
            If Not IsNothing(zone) Then
                zone.LeftX = CInt(Canvas.GetLeft(di))
                zone.TopY = CInt(Canvas.GetTop(di))
                zone.Width = CInt(di.Width)
                zone.Height = CInt(di.Height)
                zone.DisplayIndex = Layout.LayoutZones.Count
                Layout.LayoutZones.Add(zone)
            End If
        Next
        Layout.CanvasName = name

        Dim folder As String = mSettings.LayoutFolder
        If folder.Length = 0 Then
            folder = IO.Path.Combine(GetUserAppDataPath(), "layouts")
        End If
        Dim ldfile As String = IO.Path.Combine(folder, IO.Path.ChangeExtension(IO.Path.GetRandomFileName(), ".ld"))
        Try
            IO.Directory.CreateDirectory(folder)
        Catch ex As Exception
            errmsg = ex.Message
            Return False
        End Try
        If Not LayoutCanvasConversion.WriteLayoutFile(Layout, ldfile, errmsg) Then
            Return False
        End If

        Dim scale As Double = PREVIEW_SIZE / Math.Max(MyDesignerCanvas.ActualWidth, MyDesignerCanvas.ActualHeight)
        Dim preview As System.Drawing.Bitmap = RealViewImage.MakeRealViewImage(MyDesignerCanvas, MyDesignerCanvas.CF, scale)
        Dim qsl As New QSLayoutDescriptor(name, tbLayoutDescription.Text, ldfile)
        If Not mQS.SaveLayoutDesign(qsl, Layout, preview, errmsg) Then
            Try
                IO.File.Delete(ldfile)
            Catch ex As Exception
            End Try
            Return False
        End If

        mQSL = qsl
        Title = String.Format("Layout Designer - {0}", name)
        Return True
    End Function

    Private Sub MainWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        If mTempDir <> String.Empty Then
            LayoutCanvasConversion.DeleteFolder(mTempDir)
        End If
        If Instance Is Me Then
            Instance = Nothing
        End If
    End Sub
End Class
