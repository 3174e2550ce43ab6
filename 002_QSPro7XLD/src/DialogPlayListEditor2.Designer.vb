<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogPlayListEditor2
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogPlayListEditor2))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnCMSelectNone = New System.Windows.Forms.Button()
        Me.btnCMSelectAll = New System.Windows.Forms.Button()
        Me.btnSelectNone = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnClearSelected = New System.Windows.Forms.Button()
        Me.btnMoveRight = New System.Windows.Forms.Button()
        Me.tbPlaylistName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbDescription = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnSortAsc = New System.Windows.Forms.Button()
        Me.btnSortDesc = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.rbShowVideos = New System.Windows.Forms.RadioButton()
        Me.rbShowImages = New System.Windows.Forms.RadioButton()
        Me.rbShowBoth = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbChannels = New System.Windows.Forms.RadioButton()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetDurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.btnApplyImageDuration = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbImageDuration = New System.Windows.Forms.TextBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.ColumnHeader4 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = DirectCast(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.rbMusic = New System.Windows.Forms.RadioButton()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(446, 118)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(39, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Playlist"
        '
        'btnCMSelectNone
        '
        Me.btnCMSelectNone.AutoSize = True
        Me.btnCMSelectNone.Image = CType(resources.GetObject("btnCMSelectNone.Image"), System.Drawing.Image)
        Me.btnCMSelectNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCMSelectNone.Location = New System.Drawing.Point(761, 102)
        Me.btnCMSelectNone.Name = "btnCMSelectNone"
        Me.btnCMSelectNone.Size = New System.Drawing.Size(59, 28)
        Me.btnCMSelectNone.TabIndex = 16
        Me.btnCMSelectNone.Text = "None"
        Me.btnCMSelectNone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCMSelectNone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCMSelectNone.UseVisualStyleBackColor = True
        '
        'btnCMSelectAll
        '
        Me.btnCMSelectAll.AutoSize = True
        Me.btnCMSelectAll.Image = CType(resources.GetObject("btnCMSelectAll.Image"), System.Drawing.Image)
        Me.btnCMSelectAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCMSelectAll.Location = New System.Drawing.Point(701, 102)
        Me.btnCMSelectAll.Name = "btnCMSelectAll"
        Me.btnCMSelectAll.Size = New System.Drawing.Size(44, 28)
        Me.btnCMSelectAll.TabIndex = 15
        Me.btnCMSelectAll.Text = "All"
        Me.btnCMSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCMSelectAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnCMSelectAll.UseVisualStyleBackColor = True
        '
        'btnSelectNone
        '
        Me.btnSelectNone.AutoSize = True
        Me.btnSelectNone.Image = CType(resources.GetObject("btnSelectNone.Image"), System.Drawing.Image)
        Me.btnSelectNone.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectNone.Location = New System.Drawing.Point(325, 102)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.Size = New System.Drawing.Size(59, 28)
        Me.btnSelectNone.TabIndex = 12
        Me.btnSelectNone.Text = "None"
        Me.btnSelectNone.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSelectNone.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSelectNone.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.AutoSize = True
        Me.btnSelectAll.Image = CType(resources.GetObject("btnSelectAll.Image"), System.Drawing.Image)
        Me.btnSelectAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSelectAll.Location = New System.Drawing.Point(262, 102)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(44, 28)
        Me.btnSelectAll.TabIndex = 11
        Me.btnSelectAll.Text = "All"
        Me.btnSelectAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSelectAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(680, 565)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Save"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(753, 565)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.AutoSize = True
        Me.btnClearAll.Image = CType(resources.GetObject("btnClearAll.Image"), System.Drawing.Image)
        Me.btnClearAll.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearAll.Location = New System.Drawing.Point(679, 498)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(47, 29)
        Me.btnClearAll.TabIndex = 20
        Me.btnClearAll.Text = "All"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearAll.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnClearSelected
        '
        Me.btnClearSelected.AutoSize = True
        Me.btnClearSelected.Image = CType(resources.GetObject("btnClearSelected.Image"), System.Drawing.Image)
        Me.btnClearSelected.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnClearSelected.Location = New System.Drawing.Point(744, 497)
        Me.btnClearSelected.Name = "btnClearSelected"
        Me.btnClearSelected.Size = New System.Drawing.Size(76, 29)
        Me.btnClearSelected.TabIndex = 21
        Me.btnClearSelected.Text = "Selected"
        Me.btnClearSelected.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnClearSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnClearSelected.UseVisualStyleBackColor = True
        '
        'btnMoveRight
        '
        Me.btnMoveRight.Image = CType(resources.GetObject("btnMoveRight.Image"), System.Drawing.Image)
        Me.btnMoveRight.Location = New System.Drawing.Point(394, 279)
        Me.btnMoveRight.Name = "btnMoveRight"
        Me.btnMoveRight.Size = New System.Drawing.Size(44, 32)
        Me.btnMoveRight.TabIndex = 22
        Me.btnMoveRight.UseVisualStyleBackColor = True
        '
        'tbPlaylistName
        '
        Me.tbPlaylistName.Location = New System.Drawing.Point(334, 12)
        Me.tbPlaylistName.Name = "tbPlaylistName"
        Me.tbPlaylistName.Size = New System.Drawing.Size(270, 20)
        Me.tbPlaylistName.TabIndex = 23
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(248, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Playlist Name"
        '
        'tbDescription
        '
        Me.tbDescription.Location = New System.Drawing.Point(334, 38)
        Me.tbDescription.Multiline = True
        Me.tbDescription.Name = "tbDescription"
        Me.tbDescription.Size = New System.Drawing.Size(270, 41)
        Me.tbDescription.TabIndex = 25
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(258, 38)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Description"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'btnUp
        '
        Me.btnUp.AutoSize = True
        Me.btnUp.Image = CType(resources.GetObject("btnUp.Image"), System.Drawing.Image)
        Me.btnUp.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnUp.Location = New System.Drawing.Point(449, 498)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(102, 28)
        Me.btnUp.TabIndex = 27
        Me.btnUp.Text = "Move Up"
        Me.btnUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnUp.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnUp.UseVisualStyleBackColor = True
        '
        'btnDown
        '
        Me.btnDown.AutoSize = True
        Me.btnDown.Image = CType(resources.GetObject("btnDown.Image"), System.Drawing.Image)
        Me.btnDown.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDown.Location = New System.Drawing.Point(567, 498)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(95, 28)
        Me.btnDown.TabIndex = 28
        Me.btnDown.Text = "Move Down"
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDown.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnDown.UseVisualStyleBackColor = True
        '
        'btnSortAsc
        '
        Me.btnSortAsc.AutoSize = True
        Me.btnSortAsc.Image = CType(resources.GetObject("btnSortAsc.Image"), System.Drawing.Image)
        Me.btnSortAsc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSortAsc.Location = New System.Drawing.Point(557, 102)
        Me.btnSortAsc.Name = "btnSortAsc"
        Me.btnSortAsc.Size = New System.Drawing.Size(56, 28)
        Me.btnSortAsc.TabIndex = 29
        Me.btnSortAsc.Text = "Sort"
        Me.btnSortAsc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSortAsc.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSortAsc.UseVisualStyleBackColor = True
        '
        'btnSortDesc
        '
        Me.btnSortDesc.AutoSize = True
        Me.btnSortDesc.Image = CType(resources.GetObject("btnSortDesc.Image"), System.Drawing.Image)
        Me.btnSortDesc.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSortDesc.Location = New System.Drawing.Point(629, 102)
        Me.btnSortDesc.Name = "btnSortDesc"
        Me.btnSortDesc.Size = New System.Drawing.Size(56, 28)
        Me.btnSortDesc.TabIndex = 30
        Me.btnSortDesc.Text = "Sort"
        Me.btnSortDesc.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnSortDesc.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btnSortDesc.UseVisualStyleBackColor = True
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Location = New System.Drawing.Point(24, 565)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(67, 23)
        Me.btnSaveAs.TabIndex = 31
        Me.btnSaveAs.Text = "Save As"
        Me.btnSaveAs.UseVisualStyleBackColor = True
        Me.btnSaveAs.Visible = False
        '
        'rbShowVideos
        '
        Me.rbShowVideos.AutoSize = True
        Me.rbShowVideos.Checked = True
        Me.rbShowVideos.Location = New System.Drawing.Point(8, 22)
        Me.rbShowVideos.Name = "rbShowVideos"
        Me.rbShowVideos.Size = New System.Drawing.Size(57, 17)
        Me.rbShowVideos.TabIndex = 34
        Me.rbShowVideos.Text = "Videos"
        Me.rbShowVideos.UseVisualStyleBackColor = True
        '
        'rbShowImages
        '
        Me.rbShowImages.AutoSize = True
        Me.rbShowImages.Location = New System.Drawing.Point(8, 45)
        Me.rbShowImages.Name = "rbShowImages"
        Me.rbShowImages.Size = New System.Drawing.Size(59, 17)
        Me.rbShowImages.TabIndex = 35
        Me.rbShowImages.Text = "Images"
        Me.rbShowImages.UseVisualStyleBackColor = True
        '
        'rbShowBoth
        '
        Me.rbShowBoth.AutoSize = True
        Me.rbShowBoth.Location = New System.Drawing.Point(87, 23)
        Me.rbShowBoth.Name = "rbShowBoth"
        Me.rbShowBoth.Size = New System.Drawing.Size(115, 17)
        Me.rbShowBoth.TabIndex = 36
        Me.rbShowBoth.Text = "Videos and Images"
        Me.rbShowBoth.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbMusic)
        Me.GroupBox1.Controls.Add(Me.rbChannels)
        Me.GroupBox1.Controls.Add(Me.rbShowVideos)
        Me.GroupBox1.Controls.Add(Me.rbShowBoth)
        Me.GroupBox1.Controls.Add(Me.rbShowImages)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(24, 31)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(219, 97)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Media List"
        '
        'rbChannels
        '
        Me.rbChannels.AutoSize = True
        Me.rbChannels.Location = New System.Drawing.Point(87, 46)
        Me.rbChannels.Name = "rbChannels"
        Me.rbChannels.Size = New System.Drawing.Size(69, 17)
        Me.rbChannels.TabIndex = 37
        Me.rbChannels.Text = "Channels"
        Me.rbChannels.UseVisualStyleBackColor = True
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetDurationToolStripMenuItem, Me.RemoveToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(161, 48)
        '
        'SetDurationToolStripMenuItem
        '
        Me.SetDurationToolStripMenuItem.Name = "SetDurationToolStripMenuItem"
        Me.SetDurationToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.SetDurationToolStripMenuItem.Text = "Set Duration"
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(160, 22)
        Me.RemoveToolStripMenuItem.Text = "Remove"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnApplyImageDuration)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.tbImageDuration)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(619, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(201, 84)
        Me.GroupBox2.TabIndex = 38
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Image/Channel Duration"
        '
        'btnApplyImageDuration
        '
        Me.btnApplyImageDuration.Location = New System.Drawing.Point(6, 45)
        Me.btnApplyImageDuration.Name = "btnApplyImageDuration"
        Me.btnApplyImageDuration.Size = New System.Drawing.Size(180, 24)
        Me.btnApplyImageDuration.TabIndex = 2
        Me.btnApplyImageDuration.Text = "Apply to Selected Items"
        Me.btnApplyImageDuration.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(62, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Seconds (0=play always)"
        '
        'tbImageDuration
        '
        Me.tbImageDuration.Location = New System.Drawing.Point(7, 19)
        Me.tbImageDuration.Name = "tbImageDuration"
        Me.tbImageDuration.Size = New System.Drawing.Size(49, 20)
        Me.tbImageDuration.TabIndex = 0
        Me.tbImageDuration.Text = "30"
        '
        'ListView1
        '
        Me.ListView1.AllowDrop = True
        Me.ListView1.BackColor = System.Drawing.Color.OldLace
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(24, 136)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(360, 356)
        Me.ListView1.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListView1.TabIndex = 39
        Me.ListView1.UseCompatibleStateImageBehavior = False
        '
        'ListView2
        '
        Me.ListView2.AllowDrop = True
        Me.ListView2.BackColor = System.Drawing.Color.OldLace
        Me.ListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.ListView2.HideSelection = False
        Me.ListView2.Location = New System.Drawing.Point(449, 136)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(371, 356)
        Me.ListView2.TabIndex = 40
        Me.ListView2.UseCompatibleStateImageBehavior = False
        '
        'rbMusic
        '
        Me.rbMusic.AutoSize = True
        Me.rbMusic.Location = New System.Drawing.Point(8, 71)
        Me.rbMusic.Name = "rbMusic"
        Me.rbMusic.Size = New System.Drawing.Size(88, 17)
        Me.rbMusic.TabIndex = 38
        Me.rbMusic.Text = "Music ( mp3 )"
        Me.rbMusic.UseVisualStyleBackColor = True
        '
        'DialogPlayListEditor2
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(832, 608)
        Me.Controls.Add(Me.ListView2)
        Me.Controls.Add(Me.ListView1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSaveAs)
        Me.Controls.Add(Me.btnSortDesc)
        Me.Controls.Add(Me.btnSortAsc)
        Me.Controls.Add(Me.btnDown)
        Me.Controls.Add(Me.btnUp)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.tbDescription)
        Me.Controls.Add(Me.tbPlaylistName)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.btnMoveRight)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.btnClearSelected)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnCMSelectNone)
        Me.Controls.Add(Me.btnCMSelectAll)
        Me.Controls.Add(Me.btnSelectNone)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogPlayListEditor2"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Playlist Editor"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnCMSelectNone As System.Windows.Forms.Button
    Friend WithEvents btnCMSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectNone As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnClearSelected As System.Windows.Forms.Button
    Friend WithEvents btnMoveRight As System.Windows.Forms.Button
    Friend WithEvents tbPlaylistName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnSortAsc As System.Windows.Forms.Button
    Friend WithEvents btnSortDesc As System.Windows.Forms.Button
    Friend WithEvents btnSaveAs As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbShowVideos As System.Windows.Forms.RadioButton
    Friend WithEvents rbShowBoth As System.Windows.Forms.RadioButton
    Friend WithEvents rbShowImages As System.Windows.Forms.RadioButton
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SetDurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnApplyImageDuration As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbImageDuration As System.Windows.Forms.TextBox
    Friend WithEvents rbChannels As System.Windows.Forms.RadioButton
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ListView2 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents rbMusic As System.Windows.Forms.RadioButton

End Class
