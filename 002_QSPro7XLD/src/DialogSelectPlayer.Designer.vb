<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSelectPlayer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogSelectPlayer))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.clbPlayers = New System.Windows.Forms.CheckedListBox()
        Me.btnStop = New System.Windows.Forms.Button()
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog()
        Me.cboxTemplate = New System.Windows.Forms.ComboBox()
        Me.lblPlaylist = New System.Windows.Forms.Label()
        Me.cboxPlaylist = New System.Windows.Forms.ComboBox()
        Me.lblTemplate = New System.Windows.Forms.Label()
        Me.btnLoadPlayer = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.btnSelectNone = New System.Windows.Forms.Button()
        Me.btnPickLayout = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(686, 426)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 32)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Exit"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 58)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Check one or more players"
        '
        'clbPlayers
        '
        Me.clbPlayers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbPlayers.CheckOnClick = True
        Me.clbPlayers.ColumnWidth = 250
        Me.clbPlayers.FormattingEnabled = True
        Me.clbPlayers.HorizontalScrollbar = True
        Me.clbPlayers.Location = New System.Drawing.Point(12, 77)
        Me.clbPlayers.MultiColumn = True
        Me.clbPlayers.Name = "clbPlayers"
        Me.clbPlayers.Size = New System.Drawing.Size(741, 229)
        Me.clbPlayers.Sorted = True
        Me.clbPlayers.TabIndex = 5
        Me.clbPlayers.ThreeDCheckBoxes = True
        '
        'btnStop
        '
        Me.btnStop.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnStop.Image = CType(resources.GetObject("btnStop.Image"), System.Drawing.Image)
        Me.btnStop.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnStop.Location = New System.Drawing.Point(117, 426)
        Me.btnStop.Name = "btnStop"
        Me.btnStop.Size = New System.Drawing.Size(65, 32)
        Me.btnStop.TabIndex = 19
        Me.btnStop.Text = "Stop"
        Me.btnStop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStop.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnStop.UseVisualStyleBackColor = True
        '
        'cboxTemplate
        '
        Me.cboxTemplate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxTemplate.FormattingEnabled = True
        Me.cboxTemplate.Location = New System.Drawing.Point(12, 389)
        Me.cboxTemplate.Name = "cboxTemplate"
        Me.cboxTemplate.Size = New System.Drawing.Size(632, 21)
        Me.cboxTemplate.TabIndex = 27
        '
        'lblPlaylist
        '
        Me.lblPlaylist.AutoSize = True
        Me.lblPlaylist.Location = New System.Drawing.Point(9, 322)
        Me.lblPlaylist.Name = "lblPlaylist"
        Me.lblPlaylist.Size = New System.Drawing.Size(78, 13)
        Me.lblPlaylist.TabIndex = 26
        Me.lblPlaylist.Text = "Playlist to Load"
        '
        'cboxPlaylist
        '
        Me.cboxPlaylist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboxPlaylist.FormattingEnabled = True
        Me.cboxPlaylist.Location = New System.Drawing.Point(12, 338)
        Me.cboxPlaylist.Name = "cboxPlaylist"
        Me.cboxPlaylist.Size = New System.Drawing.Size(741, 21)
        Me.cboxPlaylist.TabIndex = 25
        '
        'lblTemplate
        '
        Me.lblTemplate.AutoSize = True
        Me.lblTemplate.Location = New System.Drawing.Point(9, 373)
        Me.lblTemplate.Name = "lblTemplate"
        Me.lblTemplate.Size = New System.Drawing.Size(78, 13)
        Me.lblTemplate.TabIndex = 24
        Me.lblTemplate.Text = "Layout to Load"
        '
        'btnLoadPlayer
        '
        Me.btnLoadPlayer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLoadPlayer.AutoSize = True
        Me.btnLoadPlayer.Image = CType(resources.GetObject("btnLoadPlayer.Image"), System.Drawing.Image)
        Me.btnLoadPlayer.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnLoadPlayer.Location = New System.Drawing.Point(12, 426)
        Me.btnLoadPlayer.Name = "btnLoadPlayer"
        Me.btnLoadPlayer.Size = New System.Drawing.Size(86, 32)
        Me.btnLoadPlayer.TabIndex = 28
        Me.btnLoadPlayer.Text = "Load/Play"
        Me.btnLoadPlayer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnLoadPlayer.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnLoadPlayer.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(587, 48)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectAll.TabIndex = 29
        Me.btnSelectAll.Text = "Select All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'btnSelectNone
        '
        Me.btnSelectNone.Location = New System.Drawing.Point(678, 48)
        Me.btnSelectNone.Name = "btnSelectNone"
        Me.btnSelectNone.Size = New System.Drawing.Size(75, 23)
        Me.btnSelectNone.TabIndex = 30
        Me.btnSelectNone.Text = "Select None"
        Me.btnSelectNone.UseVisualStyleBackColor = True
        '
        'btnPickLayout
        '
        Me.btnPickLayout.Location = New System.Drawing.Point(678, 387)
        Me.btnPickLayout.Name = "btnPickLayout"
        Me.btnPickLayout.Size = New System.Drawing.Size(75, 23)
        Me.btnPickLayout.TabIndex = 31
        Me.btnPickLayout.Text = "Pick"
        Me.btnPickLayout.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(707, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "NOTE: Use of this dialog is no longer necessary. You can now highlight multiple p" & _
            "layers in the player table and issue Load/Play from the main screen."
        '
        'DialogSelectPlayer
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(778, 484)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnPickLayout)
        Me.Controls.Add(Me.btnSelectNone)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.btnLoadPlayer)
        Me.Controls.Add(Me.cboxTemplate)
        Me.Controls.Add(Me.lblPlaylist)
        Me.Controls.Add(Me.cboxPlaylist)
        Me.Controls.Add(Me.lblTemplate)
        Me.Controls.Add(Me.btnStop)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.clbPlayers)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(450, 392)
        Me.Name = "DialogSelectPlayer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Multi-Player Operations"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents clbPlayers As System.Windows.Forms.CheckedListBox
    Friend WithEvents btnStop As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents cboxTemplate As System.Windows.Forms.ComboBox
    Friend WithEvents lblPlaylist As System.Windows.Forms.Label
    Friend WithEvents cboxPlaylist As System.Windows.Forms.ComboBox
    Friend WithEvents lblTemplate As System.Windows.Forms.Label
    Friend WithEvents btnLoadPlayer As System.Windows.Forms.Button
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnSelectNone As System.Windows.Forms.Button
    Friend WithEvents btnPickLayout As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
