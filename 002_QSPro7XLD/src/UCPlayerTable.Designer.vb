<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCPlayerTable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCPlayerTable))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewColumn1 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn2 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn3 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewCheckBoxColumn2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewImageColumn2 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewColumn4 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn5 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn6 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewCheckBoxColumn3 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewImageColumn3 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewColumn7 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn8 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn9 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewCheckBoxColumn4 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewImageColumn4 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewColumn10 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn11 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn12 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewCheckBoxColumn5 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewImageColumn5 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewColumn13 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn14 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn15 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewCheckBoxColumn6 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewImageColumn6 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewColumn16 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn17 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn18 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewCheckBoxColumn8 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewImageColumn8 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewColumn22 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn23 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn24 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewCheckBoxColumn7 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewImageColumn7 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.DataGridViewColumn19 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn20 = New System.Windows.Forms.DataGridViewColumn()
        Me.DataGridViewColumn21 = New System.Windows.Forms.DataGridViewColumn()
        Me.PlayerTableContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.EditPlayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeletePlayersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveFromGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditGroupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PlayerDataGridView1 = New DataGridViewEx()
        Me.PlayerTableContextMenu.SuspendLayout()
        CType(Me.PlayerDataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images0"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images1"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images2"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images3"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images4"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images5"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images6"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images7"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images8"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images9"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images10"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images11"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images12"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images13"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images14"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images15"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images16"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images17"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images18"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("ImageList1.Images19"), System.Drawing.Image))
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "BD14691_.GIF")
        Me.ImageList1.Images.SetKeyName(1, "Folderclosed.gif")
        Me.ImageList1.Images.SetKeyName(2, "Folderopen.gif")
        Me.ImageList1.Images.SetKeyName(3, "warn16_1.gif")
        Me.ImageList1.Images.SetKeyName(4, "blck16_1.gif")
        Me.ImageList1.Images.SetKeyName(5, "alrt16_1.gif")
        Me.ImageList1.Images.SetKeyName(6, "blck16_1.gif")
        Me.ImageList1.Images.SetKeyName(7, "close12_1.gif")
        Me.ImageList1.Images.SetKeyName(8, "hlp16_1.gif")
        Me.ImageList1.Images.SetKeyName(9, "info16_1.gif")
        Me.ImageList1.Images.SetKeyName(10, "tip16_1.gif")
        Me.ImageList1.Images.SetKeyName(11, "no_comm_Icon_Lee.gif")
        Me.ImageList1.Images.SetKeyName(12, "error.gif")
        Me.ImageList1.Images.SetKeyName(13, "video_playing_Icon.gif")
        Me.ImageList1.Images.SetKeyName(14, "BlankSmall.png")
        Me.ImageList1.Images.SetKeyName(15, "Button_Convert.gif")
        Me.ImageList1.Images.SetKeyName(16, "alert.gif")
        Me.ImageList1.Images.SetKeyName(17, "warning.gif")
        Me.ImageList1.Images.SetKeyName(18, "no_video_playing_Icon.gif")
        Me.ImageList1.Images.SetKeyName(19, "no_comm_Icon.gif")
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn1.DataPropertyName = "Selected"
        Me.DataGridViewCheckBoxColumn1.HeaderText = ""
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.Width = 28
        '
        'DataGridViewImageColumn1
        '
        Me.DataGridViewImageColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Width = 28
        '
        'DataGridViewColumn1
        '
        Me.DataGridViewColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn1.DataPropertyName = "Label"
        Me.DataGridViewColumn1.HeaderText = "Label"
        Me.DataGridViewColumn1.Name = "DataGridViewColumn1"
        Me.DataGridViewColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn1.Width = 120
        '
        'DataGridViewColumn2
        '
        Me.DataGridViewColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn2.DataPropertyName = "ID"
        Me.DataGridViewColumn2.HeaderText = "Identfier (ID)"
        Me.DataGridViewColumn2.Name = "DataGridViewColumn2"
        Me.DataGridViewColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn2.Width = 120
        '
        'DataGridViewColumn3
        '
        Me.DataGridViewColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn3.DataPropertyName = "IP"
        Me.DataGridViewColumn3.HeaderText = "Ip Address"
        Me.DataGridViewColumn3.Name = "DataGridViewColumn3"
        Me.DataGridViewColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewCheckBoxColumn2
        '
        Me.DataGridViewCheckBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn2.DataPropertyName = "Selected"
        Me.DataGridViewCheckBoxColumn2.HeaderText = ""
        Me.DataGridViewCheckBoxColumn2.Name = "DataGridViewCheckBoxColumn2"
        Me.DataGridViewCheckBoxColumn2.Width = 28
        '
        'DataGridViewImageColumn2
        '
        Me.DataGridViewImageColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewImageColumn2.Name = "DataGridViewImageColumn2"
        Me.DataGridViewImageColumn2.Width = 28
        '
        'DataGridViewColumn4
        '
        Me.DataGridViewColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn4.DataPropertyName = "Label"
        Me.DataGridViewColumn4.HeaderText = "Label"
        Me.DataGridViewColumn4.Name = "DataGridViewColumn4"
        Me.DataGridViewColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn4.Width = 120
        '
        'DataGridViewColumn5
        '
        Me.DataGridViewColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn5.DataPropertyName = "ID"
        Me.DataGridViewColumn5.HeaderText = "Identfier (ID)"
        Me.DataGridViewColumn5.Name = "DataGridViewColumn5"
        Me.DataGridViewColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn5.Width = 120
        '
        'DataGridViewColumn6
        '
        Me.DataGridViewColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn6.DataPropertyName = "IP"
        Me.DataGridViewColumn6.HeaderText = "Ip Address"
        Me.DataGridViewColumn6.Name = "DataGridViewColumn6"
        Me.DataGridViewColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewCheckBoxColumn3
        '
        Me.DataGridViewCheckBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn3.DataPropertyName = "Selected"
        Me.DataGridViewCheckBoxColumn3.HeaderText = ""
        Me.DataGridViewCheckBoxColumn3.Name = "DataGridViewCheckBoxColumn3"
        Me.DataGridViewCheckBoxColumn3.Width = 28
        '
        'DataGridViewImageColumn3
        '
        Me.DataGridViewImageColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewImageColumn3.Name = "DataGridViewImageColumn3"
        Me.DataGridViewImageColumn3.Width = 28
        '
        'DataGridViewColumn7
        '
        Me.DataGridViewColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn7.DataPropertyName = "Label"
        Me.DataGridViewColumn7.HeaderText = "Label"
        Me.DataGridViewColumn7.Name = "DataGridViewColumn7"
        Me.DataGridViewColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn7.Width = 120
        '
        'DataGridViewColumn8
        '
        Me.DataGridViewColumn8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn8.DataPropertyName = "ID"
        Me.DataGridViewColumn8.HeaderText = "Identfier (ID)"
        Me.DataGridViewColumn8.Name = "DataGridViewColumn8"
        Me.DataGridViewColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn8.Width = 120
        '
        'DataGridViewColumn9
        '
        Me.DataGridViewColumn9.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn9.DataPropertyName = "IP"
        Me.DataGridViewColumn9.HeaderText = "Ip Address"
        Me.DataGridViewColumn9.Name = "DataGridViewColumn9"
        Me.DataGridViewColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewCheckBoxColumn4
        '
        Me.DataGridViewCheckBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn4.DataPropertyName = "Selected"
        Me.DataGridViewCheckBoxColumn4.HeaderText = ""
        Me.DataGridViewCheckBoxColumn4.Name = "DataGridViewCheckBoxColumn4"
        Me.DataGridViewCheckBoxColumn4.Width = 28
        '
        'DataGridViewImageColumn4
        '
        Me.DataGridViewImageColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewImageColumn4.Name = "DataGridViewImageColumn4"
        Me.DataGridViewImageColumn4.Width = 28
        '
        'DataGridViewColumn10
        '
        Me.DataGridViewColumn10.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn10.DataPropertyName = "Label"
        Me.DataGridViewColumn10.HeaderText = "Label"
        Me.DataGridViewColumn10.Name = "DataGridViewColumn10"
        Me.DataGridViewColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn10.Width = 120
        '
        'DataGridViewColumn11
        '
        Me.DataGridViewColumn11.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn11.DataPropertyName = "ID"
        Me.DataGridViewColumn11.HeaderText = "Identfier (ID)"
        Me.DataGridViewColumn11.Name = "DataGridViewColumn11"
        Me.DataGridViewColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn11.Width = 120
        '
        'DataGridViewColumn12
        '
        Me.DataGridViewColumn12.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn12.DataPropertyName = "IP"
        Me.DataGridViewColumn12.HeaderText = "Ip Address"
        Me.DataGridViewColumn12.Name = "DataGridViewColumn12"
        Me.DataGridViewColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewCheckBoxColumn5
        '
        Me.DataGridViewCheckBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn5.DataPropertyName = "Selected"
        Me.DataGridViewCheckBoxColumn5.HeaderText = ""
        Me.DataGridViewCheckBoxColumn5.Name = "DataGridViewCheckBoxColumn5"
        Me.DataGridViewCheckBoxColumn5.Width = 28
        '
        'DataGridViewImageColumn5
        '
        Me.DataGridViewImageColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewImageColumn5.Name = "DataGridViewImageColumn5"
        Me.DataGridViewImageColumn5.Width = 28
        '
        'DataGridViewColumn13
        '
        Me.DataGridViewColumn13.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn13.DataPropertyName = "Label"
        Me.DataGridViewColumn13.HeaderText = "Label"
        Me.DataGridViewColumn13.Name = "DataGridViewColumn13"
        Me.DataGridViewColumn13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn13.Width = 120
        '
        'DataGridViewColumn14
        '
        Me.DataGridViewColumn14.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn14.DataPropertyName = "ID"
        Me.DataGridViewColumn14.HeaderText = "Identfier (ID)"
        Me.DataGridViewColumn14.Name = "DataGridViewColumn14"
        Me.DataGridViewColumn14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn14.Width = 120
        '
        'DataGridViewColumn15
        '
        Me.DataGridViewColumn15.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn15.DataPropertyName = "IP"
        Me.DataGridViewColumn15.HeaderText = "Ip Address"
        Me.DataGridViewColumn15.Name = "DataGridViewColumn15"
        Me.DataGridViewColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewCheckBoxColumn6
        '
        Me.DataGridViewCheckBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn6.DataPropertyName = "Selected"
        Me.DataGridViewCheckBoxColumn6.HeaderText = ""
        Me.DataGridViewCheckBoxColumn6.Name = "DataGridViewCheckBoxColumn6"
        Me.DataGridViewCheckBoxColumn6.Width = 28
        '
        'DataGridViewImageColumn6
        '
        Me.DataGridViewImageColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewImageColumn6.Name = "DataGridViewImageColumn6"
        Me.DataGridViewImageColumn6.Width = 28
        '
        'DataGridViewColumn16
        '
        Me.DataGridViewColumn16.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn16.DataPropertyName = "Label"
        Me.DataGridViewColumn16.HeaderText = "Label"
        Me.DataGridViewColumn16.Name = "DataGridViewColumn16"
        Me.DataGridViewColumn16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn16.Width = 120
        '
        'DataGridViewColumn17
        '
        Me.DataGridViewColumn17.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn17.DataPropertyName = "ID"
        Me.DataGridViewColumn17.HeaderText = "Identfier (ID)"
        Me.DataGridViewColumn17.Name = "DataGridViewColumn17"
        Me.DataGridViewColumn17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn17.Width = 120
        '
        'DataGridViewColumn18
        '
        Me.DataGridViewColumn18.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn18.DataPropertyName = "IP"
        Me.DataGridViewColumn18.HeaderText = "Ip Address"
        Me.DataGridViewColumn18.Name = "DataGridViewColumn18"
        Me.DataGridViewColumn18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewCheckBoxColumn8
        '
        Me.DataGridViewCheckBoxColumn8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn8.DataPropertyName = "Selected"
        Me.DataGridViewCheckBoxColumn8.HeaderText = ""
        Me.DataGridViewCheckBoxColumn8.Name = "DataGridViewCheckBoxColumn8"
        Me.DataGridViewCheckBoxColumn8.Width = 28
        '
        'DataGridViewImageColumn8
        '
        Me.DataGridViewImageColumn8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewImageColumn8.Name = "DataGridViewImageColumn8"
        Me.DataGridViewImageColumn8.Width = 28
        '
        'DataGridViewColumn22
        '
        Me.DataGridViewColumn22.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn22.DataPropertyName = "Label"
        Me.DataGridViewColumn22.HeaderText = "Label"
        Me.DataGridViewColumn22.Name = "DataGridViewColumn22"
        Me.DataGridViewColumn22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn22.Width = 120
        '
        'DataGridViewColumn23
        '
        Me.DataGridViewColumn23.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn23.DataPropertyName = "ID"
        Me.DataGridViewColumn23.HeaderText = "Identfier (ID)"
        Me.DataGridViewColumn23.Name = "DataGridViewColumn23"
        Me.DataGridViewColumn23.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn23.Width = 120
        '
        'DataGridViewColumn24
        '
        Me.DataGridViewColumn24.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn24.DataPropertyName = "IP"
        Me.DataGridViewColumn24.HeaderText = "Ip Address"
        Me.DataGridViewColumn24.Name = "DataGridViewColumn24"
        Me.DataGridViewColumn24.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'DataGridViewCheckBoxColumn7
        '
        Me.DataGridViewCheckBoxColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewCheckBoxColumn7.DataPropertyName = "Selected"
        Me.DataGridViewCheckBoxColumn7.HeaderText = ""
        Me.DataGridViewCheckBoxColumn7.Name = "DataGridViewCheckBoxColumn7"
        Me.DataGridViewCheckBoxColumn7.Width = 28
        '
        'DataGridViewImageColumn7
        '
        Me.DataGridViewImageColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewImageColumn7.Name = "DataGridViewImageColumn7"
        Me.DataGridViewImageColumn7.Width = 28
        '
        'DataGridViewColumn19
        '
        Me.DataGridViewColumn19.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn19.DataPropertyName = "Label"
        Me.DataGridViewColumn19.HeaderText = "Label"
        Me.DataGridViewColumn19.Name = "DataGridViewColumn19"
        Me.DataGridViewColumn19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn19.Width = 120
        '
        'DataGridViewColumn20
        '
        Me.DataGridViewColumn20.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn20.DataPropertyName = "ID"
        Me.DataGridViewColumn20.HeaderText = "Identfier (ID)"
        Me.DataGridViewColumn20.Name = "DataGridViewColumn20"
        Me.DataGridViewColumn20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewColumn20.Width = 120
        '
        'DataGridViewColumn21
        '
        Me.DataGridViewColumn21.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewColumn21.DataPropertyName = "IP"
        Me.DataGridViewColumn21.HeaderText = "Ip Address"
        Me.DataGridViewColumn21.Name = "DataGridViewColumn21"
        Me.DataGridViewColumn21.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'PlayerTableContextMenu
        '
        Me.PlayerTableContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EditPlayerToolStripMenuItem, Me.DeletePlayersToolStripMenuItem, Me.AddToGroupToolStripMenuItem, Me.RemoveFromGroupToolStripMenuItem, Me.DeleteGroupToolStripMenuItem, Me.EditGroupToolStripMenuItem})
        Me.PlayerTableContextMenu.Name = "PlayerTableContextMenu"
        Me.PlayerTableContextMenu.Size = New System.Drawing.Size(185, 136)
        '
        'EditPlayerToolStripMenuItem
        '
        Me.EditPlayerToolStripMenuItem.Name = "EditPlayerToolStripMenuItem"
        Me.EditPlayerToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.EditPlayerToolStripMenuItem.Text = "Edit Player"
        '
        'DeletePlayersToolStripMenuItem
        '
        Me.DeletePlayersToolStripMenuItem.Name = "DeletePlayersToolStripMenuItem"
        Me.DeletePlayersToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.DeletePlayersToolStripMenuItem.Text = "Delete Player(s)"
        '
        'AddToGroupToolStripMenuItem
        '
        Me.AddToGroupToolStripMenuItem.Name = "AddToGroupToolStripMenuItem"
        Me.AddToGroupToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.AddToGroupToolStripMenuItem.Text = "Add To Group"
        '
        'RemoveFromGroupToolStripMenuItem
        '
        Me.RemoveFromGroupToolStripMenuItem.Name = "RemoveFromGroupToolStripMenuItem"
        Me.RemoveFromGroupToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.RemoveFromGroupToolStripMenuItem.Text = "Remove From Group"
        '
        'DeleteGroupToolStripMenuItem
        '
        Me.DeleteGroupToolStripMenuItem.Name = "DeleteGroupToolStripMenuItem"
        Me.DeleteGroupToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.DeleteGroupToolStripMenuItem.Text = "Delete Group"
        '
        'EditGroupToolStripMenuItem
        '
        Me.EditGroupToolStripMenuItem.Name = "EditGroupToolStripMenuItem"
        Me.EditGroupToolStripMenuItem.Size = New System.Drawing.Size(184, 22)
        Me.EditGroupToolStripMenuItem.Text = "Edit Group"
        '
        'PlayerDataGridView1
        '
        Me.PlayerDataGridView1.AllowUserToAddRows = False
        Me.PlayerDataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PlayerDataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlayerDataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.PlayerDataGridView1.Name = "PlayerDataGridView1"
        Me.PlayerDataGridView1.Size = New System.Drawing.Size(358, 580)
        Me.PlayerDataGridView1.TabIndex = 1
        '
        'UCPlayerTable
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PlayerDataGridView1)
        Me.Name = "UCPlayerTable"
        Me.Size = New System.Drawing.Size(358, 580)
        Me.PlayerTableContextMenu.ResumeLayout(False)
        CType(Me.PlayerDataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents DataGridViewCheckBoxColumn1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewColumn1 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn2 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn3 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewCheckBoxColumn2 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewImageColumn2 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewColumn4 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn5 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn6 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewCheckBoxColumn3 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewImageColumn3 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewColumn7 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn8 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn9 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewCheckBoxColumn4 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewImageColumn4 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewColumn10 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn11 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn12 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewCheckBoxColumn5 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewImageColumn5 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewColumn13 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn14 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn15 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewCheckBoxColumn6 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewImageColumn6 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewColumn16 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn17 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn18 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewCheckBoxColumn7 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewImageColumn7 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewColumn19 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn20 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn21 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewCheckBoxColumn8 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewImageColumn8 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents DataGridViewColumn22 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn23 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents DataGridViewColumn24 As System.Windows.Forms.DataGridViewColumn
    Friend WithEvents PlayerDataGridView1 As DataGridViewEx
    Friend WithEvents PlayerTableContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditPlayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeletePlayersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddToGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveFromGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditGroupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
