<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSetVideoOutput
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
        Me.cbPlayer = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.cbResolution = New System.Windows.Forms.ComboBox()
        Me.lblCurrentVideo = New System.Windows.Forms.Label()
        Me.txtCurrentRes = New System.Windows.Forms.TextBox()
        Me.btnGetCurrent = New System.Windows.Forms.Button()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rb1080p = New System.Windows.Forms.RadioButton()
        Me.rb1080i = New System.Windows.Forms.RadioButton()
        Me.rb720p = New System.Windows.Forms.RadioButton()
        Me.rbCustom = New System.Windows.Forms.RadioButton()
        Me.gbVideoOutput = New System.Windows.Forms.GroupBox()
        Me.rb1024 = New System.Windows.Forms.RadioButton()
        Me.gbModulator = New System.Windows.Forms.GroupBox()
        Me.rb1366 = New System.Windows.Forms.RadioButton()
        Me.btnApplyBrowser = New System.Windows.Forms.Button()
        Me.tbBrowserRes = New System.Windows.Forms.TextBox()
        Me.btnGetModulatorSettings = New System.Windows.Forms.Button()
        Me.lblCurrentModulator = New System.Windows.Forms.Label()
        Me.rb1920 = New System.Windows.Forms.RadioButton()
        Me.gbVideoOutput.SuspendLayout()
        Me.gbModulator.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(12, 26)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(421, 21)
        Me.cbPlayer.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Player "
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(284, 490)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(437, 80)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(172, 23)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Apply Video Output"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'cbResolution
        '
        Me.cbResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbResolution.FormattingEnabled = True
        Me.cbResolution.Location = New System.Drawing.Point(76, 57)
        Me.cbResolution.Name = "cbResolution"
        Me.cbResolution.Size = New System.Drawing.Size(222, 21)
        Me.cbResolution.TabIndex = 3
        '
        'lblCurrentVideo
        '
        Me.lblCurrentVideo.AutoSize = True
        Me.lblCurrentVideo.Location = New System.Drawing.Point(9, 56)
        Me.lblCurrentVideo.Name = "lblCurrentVideo"
        Me.lblCurrentVideo.Size = New System.Drawing.Size(106, 13)
        Me.lblCurrentVideo.TabIndex = 29
        Me.lblCurrentVideo.Text = "Current Video Output"
        '
        'txtCurrentRes
        '
        Me.txtCurrentRes.Location = New System.Drawing.Point(12, 72)
        Me.txtCurrentRes.Name = "txtCurrentRes"
        Me.txtCurrentRes.ReadOnly = True
        Me.txtCurrentRes.Size = New System.Drawing.Size(421, 20)
        Me.txtCurrentRes.TabIndex = 30
        Me.txtCurrentRes.TabStop = False
        '
        'btnGetCurrent
        '
        Me.btnGetCurrent.Location = New System.Drawing.Point(449, 70)
        Me.btnGetCurrent.Name = "btnGetCurrent"
        Me.btnGetCurrent.Size = New System.Drawing.Size(172, 23)
        Me.btnGetCurrent.TabIndex = 2
        Me.btnGetCurrent.Text = "Get Video Output"
        Me.btnGetCurrent.UseVisualStyleBackColor = True
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(12, 388)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(615, 96)
        Me.tbMessages.TabIndex = 5
        Me.tbMessages.WordWrap = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 372)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(25, 13)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Log"
        '
        'rb1080p
        '
        Me.rb1080p.AutoSize = True
        Me.rb1080p.Checked = True
        Me.rb1080p.Location = New System.Drawing.Point(10, 25)
        Me.rb1080p.Name = "rb1080p"
        Me.rb1080p.Size = New System.Drawing.Size(104, 17)
        Me.rb1080p.TabIndex = 33
        Me.rb1080p.TabStop = True
        Me.rb1080p.Text = "HDMI (1080p60)"
        Me.rb1080p.UseVisualStyleBackColor = True
        '
        'rb1080i
        '
        Me.rb1080i.AutoSize = True
        Me.rb1080i.Location = New System.Drawing.Point(133, 25)
        Me.rb1080i.Name = "rb1080i"
        Me.rb1080i.Size = New System.Drawing.Size(100, 17)
        Me.rb1080i.TabIndex = 34
        Me.rb1080i.Text = "HDMI (1080i60)"
        Me.rb1080i.UseVisualStyleBackColor = True
        '
        'rb720p
        '
        Me.rb720p.AutoSize = True
        Me.rb720p.Location = New System.Drawing.Point(256, 25)
        Me.rb720p.Name = "rb720p"
        Me.rb720p.Size = New System.Drawing.Size(98, 17)
        Me.rb720p.TabIndex = 35
        Me.rb720p.Text = "HDMI (720p60)"
        Me.rb720p.UseVisualStyleBackColor = True
        '
        'rbCustom
        '
        Me.rbCustom.AutoSize = True
        Me.rbCustom.Location = New System.Drawing.Point(10, 58)
        Me.rbCustom.Name = "rbCustom"
        Me.rbCustom.Size = New System.Drawing.Size(60, 17)
        Me.rbCustom.TabIndex = 36
        Me.rbCustom.Text = "Custom"
        Me.rbCustom.UseVisualStyleBackColor = True
        '
        'gbVideoOutput
        '
        Me.gbVideoOutput.Controls.Add(Me.rb1080p)
        Me.gbVideoOutput.Controls.Add(Me.rbCustom)
        Me.gbVideoOutput.Controls.Add(Me.cbResolution)
        Me.gbVideoOutput.Controls.Add(Me.rb720p)
        Me.gbVideoOutput.Controls.Add(Me.rb1080i)
        Me.gbVideoOutput.Controls.Add(Me.btnApply)
        Me.gbVideoOutput.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbVideoOutput.Location = New System.Drawing.Point(12, 111)
        Me.gbVideoOutput.Name = "gbVideoOutput"
        Me.gbVideoOutput.Size = New System.Drawing.Size(615, 109)
        Me.gbVideoOutput.TabIndex = 37
        Me.gbVideoOutput.TabStop = False
        Me.gbVideoOutput.Text = "Video Output"
        '
        'rb1024
        '
        Me.rb1024.AutoSize = True
        Me.rb1024.Location = New System.Drawing.Point(326, 33)
        Me.rb1024.Name = "rb1024"
        Me.rb1024.Size = New System.Drawing.Size(78, 17)
        Me.rb1024.TabIndex = 37
        Me.rb1024.Text = "1024 x 768"
        Me.rb1024.UseVisualStyleBackColor = True
        '
        'gbModulator
        '
        Me.gbModulator.Controls.Add(Me.rb1920)
        Me.gbModulator.Controls.Add(Me.rb1366)
        Me.gbModulator.Controls.Add(Me.btnApplyBrowser)
        Me.gbModulator.Controls.Add(Me.rb1024)
        Me.gbModulator.ForeColor = System.Drawing.SystemColors.ControlText
        Me.gbModulator.Location = New System.Drawing.Point(12, 294)
        Me.gbModulator.Name = "gbModulator"
        Me.gbModulator.Size = New System.Drawing.Size(615, 75)
        Me.gbModulator.TabIndex = 38
        Me.gbModulator.TabStop = False
        Me.gbModulator.Text = "Browser Resolution (Layouts and HTML)"
        '
        'rb1366
        '
        Me.rb1366.AutoSize = True
        Me.rb1366.Location = New System.Drawing.Point(178, 33)
        Me.rb1366.Name = "rb1366"
        Me.rb1366.Size = New System.Drawing.Size(78, 17)
        Me.rb1366.TabIndex = 39
        Me.rb1366.Text = "1366 x 768"
        Me.rb1366.UseVisualStyleBackColor = True
        '
        'btnApplyBrowser
        '
        Me.btnApplyBrowser.Location = New System.Drawing.Point(437, 46)
        Me.btnApplyBrowser.Name = "btnApplyBrowser"
        Me.btnApplyBrowser.Size = New System.Drawing.Size(172, 23)
        Me.btnApplyBrowser.TabIndex = 37
        Me.btnApplyBrowser.Text = "Apply Browser Resolution"
        Me.btnApplyBrowser.UseVisualStyleBackColor = True
        '
        'tbBrowserRes
        '
        Me.tbBrowserRes.Location = New System.Drawing.Point(12, 260)
        Me.tbBrowserRes.Name = "tbBrowserRes"
        Me.tbBrowserRes.ReadOnly = True
        Me.tbBrowserRes.Size = New System.Drawing.Size(421, 20)
        Me.tbBrowserRes.TabIndex = 39
        Me.tbBrowserRes.TabStop = False
        '
        'btnGetModulatorSettings
        '
        Me.btnGetModulatorSettings.Location = New System.Drawing.Point(449, 258)
        Me.btnGetModulatorSettings.Name = "btnGetModulatorSettings"
        Me.btnGetModulatorSettings.Size = New System.Drawing.Size(172, 23)
        Me.btnGetModulatorSettings.TabIndex = 40
        Me.btnGetModulatorSettings.Text = "Get Browser Resolution"
        Me.btnGetModulatorSettings.UseVisualStyleBackColor = True
        '
        'lblCurrentModulator
        '
        Me.lblCurrentModulator.AutoSize = True
        Me.lblCurrentModulator.Location = New System.Drawing.Point(9, 244)
        Me.lblCurrentModulator.Name = "lblCurrentModulator"
        Me.lblCurrentModulator.Size = New System.Drawing.Size(135, 13)
        Me.lblCurrentModulator.TabIndex = 41
        Me.lblCurrentModulator.Text = "Current Browser Resolution"
        '
        'rb1920
        '
        Me.rb1920.AutoSize = True
        Me.rb1920.Checked = True
        Me.rb1920.Location = New System.Drawing.Point(30, 33)
        Me.rb1920.Name = "rb1920"
        Me.rb1920.Size = New System.Drawing.Size(84, 17)
        Me.rb1920.TabIndex = 40
        Me.rb1920.Text = "1920 x 1080"
        Me.rb1920.UseVisualStyleBackColor = True
        '
        'DialogSetVideoOutput
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(643, 525)
        Me.Controls.Add(Me.lblCurrentModulator)
        Me.Controls.Add(Me.btnGetModulatorSettings)
        Me.Controls.Add(Me.tbBrowserRes)
        Me.Controls.Add(Me.gbModulator)
        Me.Controls.Add(Me.gbVideoOutput)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.btnGetCurrent)
        Me.Controls.Add(Me.txtCurrentRes)
        Me.Controls.Add(Me.lblCurrentVideo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.Label7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSetVideoOutput"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Video Output"
        Me.gbVideoOutput.ResumeLayout(False)
        Me.gbVideoOutput.PerformLayout()
        Me.gbModulator.ResumeLayout(False)
        Me.gbModulator.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents cbResolution As System.Windows.Forms.ComboBox
    Friend WithEvents lblCurrentVideo As System.Windows.Forms.Label
    Friend WithEvents txtCurrentRes As System.Windows.Forms.TextBox
    Friend WithEvents btnGetCurrent As System.Windows.Forms.Button
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rb1080p As System.Windows.Forms.RadioButton
    Friend WithEvents rb1080i As System.Windows.Forms.RadioButton
    Friend WithEvents rb720p As System.Windows.Forms.RadioButton
    Friend WithEvents rbCustom As System.Windows.Forms.RadioButton
    Friend WithEvents gbVideoOutput As System.Windows.Forms.GroupBox
    Friend WithEvents rb1024 As System.Windows.Forms.RadioButton
    Friend WithEvents gbModulator As System.Windows.Forms.GroupBox
    Friend WithEvents btnApplyBrowser As System.Windows.Forms.Button
    Friend WithEvents rb1366 As System.Windows.Forms.RadioButton
    Friend WithEvents tbBrowserRes As System.Windows.Forms.TextBox
    Friend WithEvents btnGetModulatorSettings As System.Windows.Forms.Button
    Friend WithEvents lblCurrentModulator As System.Windows.Forms.Label
    Friend WithEvents rb1920 As System.Windows.Forms.RadioButton
End Class
