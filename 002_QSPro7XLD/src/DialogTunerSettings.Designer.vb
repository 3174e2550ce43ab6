<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogTunerSettings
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
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnGetTunerSettings = New System.Windows.Forms.Button()
        Me.tbTunerSettings = New System.Windows.Forms.TextBox()
        Me.gbTunerSettings = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.rbScannedTable = New System.Windows.Forms.RadioButton()
        Me.rbFixedTable = New System.Windows.Forms.RadioButton()
        Me.Mode = New System.Windows.Forms.GroupBox()
        Me.rbModeATSC = New System.Windows.Forms.RadioButton()
        Me.rbQAM64 = New System.Windows.Forms.RadioButton()
        Me.rbQAM256 = New System.Windows.Forms.RadioButton()
        Me.btnApplyTuner = New System.Windows.Forms.Button()
        Me.cbPlayer = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.gbScannedChannels = New System.Windows.Forms.GroupBox()
        Me.btnInitiateChannelScan = New System.Windows.Forms.Button()
        Me.btnReadScannedChannels = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tbTunerChannel = New System.Windows.Forms.TextBox()
        Me.btnPlayTuner = New System.Windows.Forms.Button()
        Me.gbPlayTuner = New System.Windows.Forms.GroupBox()
        Me.btnStopChannelScan = New System.Windows.Forms.Button()
        Me.btnResetScan = New System.Windows.Forms.Button()
        Me.btnClearMessages = New System.Windows.Forms.Button()
        Me.gbTunerSettings.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Mode.SuspendLayout()
        Me.gbScannedChannels.SuspendLayout()
        Me.gbPlayTuner.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(458, 453)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(67, 23)
        Me.btnExit.TabIndex = 1
        Me.btnExit.Text = "Exit"
        '
        'btnGetTunerSettings
        '
        Me.btnGetTunerSettings.Location = New System.Drawing.Point(409, 33)
        Me.btnGetTunerSettings.Name = "btnGetTunerSettings"
        Me.btnGetTunerSettings.Size = New System.Drawing.Size(139, 23)
        Me.btnGetTunerSettings.TabIndex = 45
        Me.btnGetTunerSettings.Text = "Get Tuner Settings"
        Me.btnGetTunerSettings.UseVisualStyleBackColor = True
        '
        'tbTunerSettings
        '
        Me.tbTunerSettings.Location = New System.Drawing.Point(15, 33)
        Me.tbTunerSettings.Name = "tbTunerSettings"
        Me.tbTunerSettings.ReadOnly = True
        Me.tbTunerSettings.Size = New System.Drawing.Size(386, 20)
        Me.tbTunerSettings.TabIndex = 44
        Me.tbTunerSettings.TabStop = False
        '
        'gbTunerSettings
        '
        Me.gbTunerSettings.Controls.Add(Me.GroupBox3)
        Me.gbTunerSettings.Controls.Add(Me.Mode)
        Me.gbTunerSettings.Controls.Add(Me.btnApplyTuner)
        Me.gbTunerSettings.Controls.Add(Me.tbTunerSettings)
        Me.gbTunerSettings.Controls.Add(Me.btnGetTunerSettings)
        Me.gbTunerSettings.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbTunerSettings.Location = New System.Drawing.Point(12, 57)
        Me.gbTunerSettings.Name = "gbTunerSettings"
        Me.gbTunerSettings.Size = New System.Drawing.Size(554, 186)
        Me.gbTunerSettings.TabIndex = 43
        Me.gbTunerSettings.TabStop = False
        Me.gbTunerSettings.Text = "Tuner Settings"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbScannedTable)
        Me.GroupBox3.Controls.Add(Me.rbFixedTable)
        Me.GroupBox3.Location = New System.Drawing.Point(303, 73)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(245, 54)
        Me.GroupBox3.TabIndex = 43
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Frequency Table Type"
        '
        'rbScannedTable
        '
        Me.rbScannedTable.AutoSize = True
        Me.rbScannedTable.Location = New System.Drawing.Point(112, 19)
        Me.rbScannedTable.Name = "rbScannedTable"
        Me.rbScannedTable.Size = New System.Drawing.Size(98, 17)
        Me.rbScannedTable.TabIndex = 1
        Me.rbScannedTable.Text = "Scanned Table"
        Me.rbScannedTable.UseVisualStyleBackColor = True
        '
        'rbFixedTable
        '
        Me.rbFixedTable.AutoSize = True
        Me.rbFixedTable.Checked = True
        Me.rbFixedTable.Location = New System.Drawing.Point(18, 20)
        Me.rbFixedTable.Name = "rbFixedTable"
        Me.rbFixedTable.Size = New System.Drawing.Size(80, 17)
        Me.rbFixedTable.TabIndex = 0
        Me.rbFixedTable.TabStop = True
        Me.rbFixedTable.Text = "Fixed Table"
        Me.rbFixedTable.UseVisualStyleBackColor = True
        '
        'Mode
        '
        Me.Mode.Controls.Add(Me.rbModeATSC)
        Me.Mode.Controls.Add(Me.rbQAM64)
        Me.Mode.Controls.Add(Me.rbQAM256)
        Me.Mode.Location = New System.Drawing.Point(15, 73)
        Me.Mode.Name = "Mode"
        Me.Mode.Size = New System.Drawing.Size(268, 54)
        Me.Mode.TabIndex = 42
        Me.Mode.TabStop = False
        Me.Mode.Text = "Mode"
        '
        'rbModeATSC
        '
        Me.rbModeATSC.AutoSize = True
        Me.rbModeATSC.Checked = True
        Me.rbModeATSC.Location = New System.Drawing.Point(20, 19)
        Me.rbModeATSC.Name = "rbModeATSC"
        Me.rbModeATSC.Size = New System.Drawing.Size(53, 17)
        Me.rbModeATSC.TabIndex = 39
        Me.rbModeATSC.TabStop = True
        Me.rbModeATSC.Text = "ATSC"
        Me.rbModeATSC.UseVisualStyleBackColor = True
        '
        'rbQAM64
        '
        Me.rbQAM64.AutoSize = True
        Me.rbQAM64.Location = New System.Drawing.Point(94, 19)
        Me.rbQAM64.Name = "rbQAM64"
        Me.rbQAM64.Size = New System.Drawing.Size(61, 17)
        Me.rbQAM64.TabIndex = 37
        Me.rbQAM64.Text = "QAM64"
        Me.rbQAM64.UseVisualStyleBackColor = True
        '
        'rbQAM256
        '
        Me.rbQAM256.AutoSize = True
        Me.rbQAM256.Location = New System.Drawing.Point(183, 19)
        Me.rbQAM256.Name = "rbQAM256"
        Me.rbQAM256.Size = New System.Drawing.Size(67, 17)
        Me.rbQAM256.TabIndex = 40
        Me.rbQAM256.Text = "QAM256"
        Me.rbQAM256.UseVisualStyleBackColor = True
        '
        'btnApplyTuner
        '
        Me.btnApplyTuner.Location = New System.Drawing.Point(15, 143)
        Me.btnApplyTuner.Name = "btnApplyTuner"
        Me.btnApplyTuner.Size = New System.Drawing.Size(172, 23)
        Me.btnApplyTuner.TabIndex = 37
        Me.btnApplyTuner.Text = "Apply Tuner Settings"
        Me.btnApplyTuner.UseVisualStyleBackColor = True
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(12, 25)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(464, 21)
        Me.cbPlayer.TabIndex = 47
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 48
        Me.Label7.Text = "Player "
        '
        'gbScannedChannels
        '
        Me.gbScannedChannels.Controls.Add(Me.btnInitiateChannelScan)
        Me.gbScannedChannels.Controls.Add(Me.btnReadScannedChannels)
        Me.gbScannedChannels.Location = New System.Drawing.Point(572, 57)
        Me.gbScannedChannels.Name = "gbScannedChannels"
        Me.gbScannedChannels.Size = New System.Drawing.Size(373, 85)
        Me.gbScannedChannels.TabIndex = 49
        Me.gbScannedChannels.TabStop = False
        Me.gbScannedChannels.Text = "Scanned Channels"
        '
        'btnInitiateChannelScan
        '
        Me.btnInitiateChannelScan.Location = New System.Drawing.Point(206, 33)
        Me.btnInitiateChannelScan.Name = "btnInitiateChannelScan"
        Me.btnInitiateChannelScan.Size = New System.Drawing.Size(143, 23)
        Me.btnInitiateChannelScan.TabIndex = 1
        Me.btnInitiateChannelScan.Text = "Initiate Channel Scan"
        Me.btnInitiateChannelScan.UseVisualStyleBackColor = True
        '
        'btnReadScannedChannels
        '
        Me.btnReadScannedChannels.Location = New System.Drawing.Point(12, 33)
        Me.btnReadScannedChannels.Name = "btnReadScannedChannels"
        Me.btnReadScannedChannels.Size = New System.Drawing.Size(172, 23)
        Me.btnReadScannedChannels.TabIndex = 0
        Me.btnReadScannedChannels.Text = "Read Scanned Channels"
        Me.btnReadScannedChannels.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 262)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 13)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "Messages"
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(12, 278)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(933, 161)
        Me.tbMessages.TabIndex = 50
        Me.tbMessages.WordWrap = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 13)
        Me.Label1.TabIndex = 53
        Me.Label1.Text = "Tuner Channel (ex. 14-1)"
        '
        'tbTunerChannel
        '
        Me.tbTunerChannel.Location = New System.Drawing.Point(12, 47)
        Me.tbTunerChannel.Name = "tbTunerChannel"
        Me.tbTunerChannel.Size = New System.Drawing.Size(121, 20)
        Me.tbTunerChannel.TabIndex = 52
        '
        'btnPlayTuner
        '
        Me.btnPlayTuner.Location = New System.Drawing.Point(206, 45)
        Me.btnPlayTuner.Name = "btnPlayTuner"
        Me.btnPlayTuner.Size = New System.Drawing.Size(143, 23)
        Me.btnPlayTuner.TabIndex = 54
        Me.btnPlayTuner.Text = "Play Tuner Now"
        Me.btnPlayTuner.UseVisualStyleBackColor = True
        '
        'gbPlayTuner
        '
        Me.gbPlayTuner.Controls.Add(Me.Label1)
        Me.gbPlayTuner.Controls.Add(Me.btnPlayTuner)
        Me.gbPlayTuner.Controls.Add(Me.tbTunerChannel)
        Me.gbPlayTuner.Location = New System.Drawing.Point(572, 148)
        Me.gbPlayTuner.Name = "gbPlayTuner"
        Me.gbPlayTuner.Size = New System.Drawing.Size(373, 93)
        Me.gbPlayTuner.TabIndex = 55
        Me.gbPlayTuner.TabStop = False
        Me.gbPlayTuner.Text = "Play Tuner"
        '
        'btnStopChannelScan
        '
        Me.btnStopChannelScan.Location = New System.Drawing.Point(713, 12)
        Me.btnStopChannelScan.Name = "btnStopChannelScan"
        Me.btnStopChannelScan.Size = New System.Drawing.Size(113, 23)
        Me.btnStopChannelScan.TabIndex = 2
        Me.btnStopChannelScan.Text = "Stop Scan"
        Me.btnStopChannelScan.UseVisualStyleBackColor = True
        Me.btnStopChannelScan.Visible = False
        '
        'btnResetScan
        '
        Me.btnResetScan.Location = New System.Drawing.Point(832, 12)
        Me.btnResetScan.Name = "btnResetScan"
        Me.btnResetScan.Size = New System.Drawing.Size(113, 23)
        Me.btnResetScan.TabIndex = 3
        Me.btnResetScan.Text = "Clear Scan Table"
        Me.btnResetScan.UseVisualStyleBackColor = True
        Me.btnResetScan.Visible = False
        '
        'btnClearMessages
        '
        Me.btnClearMessages.Location = New System.Drawing.Point(12, 445)
        Me.btnClearMessages.Name = "btnClearMessages"
        Me.btnClearMessages.Size = New System.Drawing.Size(110, 23)
        Me.btnClearMessages.TabIndex = 56
        Me.btnClearMessages.Text = "Clear Messages"
        Me.btnClearMessages.UseVisualStyleBackColor = True
        '
        'DialogTunerSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(960, 488)
        Me.Controls.Add(Me.btnClearMessages)
        Me.Controls.Add(Me.btnResetScan)
        Me.Controls.Add(Me.gbPlayTuner)
        Me.Controls.Add(Me.btnStopChannelScan)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.gbScannedChannels)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.gbTunerSettings)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogTunerSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Tuner Control"
        Me.gbTunerSettings.ResumeLayout(False)
        Me.gbTunerSettings.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Mode.ResumeLayout(False)
        Me.Mode.PerformLayout()
        Me.gbScannedChannels.ResumeLayout(False)
        Me.gbPlayTuner.ResumeLayout(False)
        Me.gbPlayTuner.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

End Sub
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnGetTunerSettings As System.Windows.Forms.Button
    Friend WithEvents tbTunerSettings As System.Windows.Forms.TextBox
    Friend WithEvents gbTunerSettings As System.Windows.Forms.GroupBox
    Friend WithEvents rbModeATSC As System.Windows.Forms.RadioButton
    Friend WithEvents btnApplyTuner As System.Windows.Forms.Button
    Friend WithEvents rbQAM64 As System.Windows.Forms.RadioButton
    Friend WithEvents rbQAM256 As System.Windows.Forms.RadioButton
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents rbScannedTable As System.Windows.Forms.RadioButton
    Friend WithEvents rbFixedTable As System.Windows.Forms.RadioButton
    Friend WithEvents Mode As System.Windows.Forms.GroupBox
    Friend WithEvents gbScannedChannels As System.Windows.Forms.GroupBox
    Friend WithEvents btnInitiateChannelScan As System.Windows.Forms.Button
    Friend WithEvents btnReadScannedChannels As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbTunerChannel As System.Windows.Forms.TextBox
    Friend WithEvents btnPlayTuner As System.Windows.Forms.Button
    Friend WithEvents gbPlayTuner As System.Windows.Forms.GroupBox
    Friend WithEvents btnResetScan As System.Windows.Forms.Button
    Friend WithEvents btnStopChannelScan As System.Windows.Forms.Button
    Friend WithEvents btnClearMessages As System.Windows.Forms.Button
End Class
