<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogCE7XXApps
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
		Me.cbPlayer = New System.Windows.Forms.ComboBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.lbAllApps = New System.Windows.Forms.ListBox
		Me.btnGetAppList = New System.Windows.Forms.Button
		Me.tbRunningApp = New System.Windows.Forms.TextBox
		Me.btnGetRunning = New System.Windows.Forms.Button
		Me.btnStartSelected = New System.Windows.Forms.Button
		Me.btnDEBUGSelected = New System.Windows.Forms.Button
		Me.Label1 = New System.Windows.Forms.Label
		Me.tbDebugServer = New System.Windows.Forms.TextBox
		Me.gbAppDevelopment = New System.Windows.Forms.GroupBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.btnStopApp = New System.Windows.Forms.Button
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.btnSendFile = New System.Windows.Forms.Button
		Me.Label4 = New System.Windows.Forms.Label
		Me.btnExit = New System.Windows.Forms.Button
		Me.btnDeleteSelected = New System.Windows.Forms.Button
		Me.btnDeleteAll = New System.Windows.Forms.Button
		Me.btnClearStartUp = New System.Windows.Forms.Button
		Me.btnSetAsStartup = New System.Windows.Forms.Button
		Me.rbByIP = New System.Windows.Forms.RadioButton
		Me.rbByName = New System.Windows.Forms.RadioButton
		Me.rbByMAC = New System.Windows.Forms.RadioButton
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.btnGetStartUp = New System.Windows.Forms.Button
		Me.tbStartUp = New System.Windows.Forms.TextBox
		Me.Label5 = New System.Windows.Forms.Label
		Me.gbAppDevelopment.SuspendLayout()
		Me.GroupBox1.SuspendLayout()
		Me.SuspendLayout()
		'
		'cbPlayer
		'
		Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbPlayer.FormattingEnabled = True
		Me.cbPlayer.Location = New System.Drawing.Point(12, 25)
		Me.cbPlayer.Name = "cbPlayer"
		Me.cbPlayer.Size = New System.Drawing.Size(441, 21)
		Me.cbPlayer.TabIndex = 56
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(9, 9)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(36, 13)
		Me.Label2.TabIndex = 57
		Me.Label2.Text = "Player"
		'
		'lbAllApps
		'
		Me.lbAllApps.FormattingEnabled = True
		Me.lbAllApps.Location = New System.Drawing.Point(12, 77)
		Me.lbAllApps.Name = "lbAllApps"
		Me.lbAllApps.Size = New System.Drawing.Size(263, 316)
		Me.lbAllApps.TabIndex = 58
		'
		'btnGetAppList
		'
		Me.btnGetAppList.Location = New System.Drawing.Point(291, 77)
		Me.btnGetAppList.Name = "btnGetAppList"
		Me.btnGetAppList.Size = New System.Drawing.Size(145, 23)
		Me.btnGetAppList.TabIndex = 59
		Me.btnGetAppList.Text = "Get App List"
		Me.btnGetAppList.UseVisualStyleBackColor = True
		'
		'tbRunningApp
		'
		Me.tbRunningApp.Location = New System.Drawing.Point(469, 96)
		Me.tbRunningApp.Name = "tbRunningApp"
		Me.tbRunningApp.ReadOnly = True
		Me.tbRunningApp.Size = New System.Drawing.Size(289, 20)
		Me.tbRunningApp.TabIndex = 60
		'
		'btnGetRunning
		'
		Me.btnGetRunning.Location = New System.Drawing.Point(469, 122)
		Me.btnGetRunning.Name = "btnGetRunning"
		Me.btnGetRunning.Size = New System.Drawing.Size(115, 23)
		Me.btnGetRunning.TabIndex = 61
		Me.btnGetRunning.Text = "Get Running App"
		Me.btnGetRunning.UseVisualStyleBackColor = True
		'
		'btnStartSelected
		'
		Me.btnStartSelected.Location = New System.Drawing.Point(290, 132)
		Me.btnStartSelected.Name = "btnStartSelected"
		Me.btnStartSelected.Size = New System.Drawing.Size(146, 23)
		Me.btnStartSelected.TabIndex = 62
		Me.btnStartSelected.Text = "Start Selected App"
		Me.btnStartSelected.UseVisualStyleBackColor = True
		'
		'btnDEBUGSelected
		'
		Me.btnDEBUGSelected.Location = New System.Drawing.Point(9, 72)
		Me.btnDEBUGSelected.Name = "btnDEBUGSelected"
		Me.btnDEBUGSelected.Size = New System.Drawing.Size(136, 23)
		Me.btnDEBUGSelected.TabIndex = 63
		Me.btnDEBUGSelected.Text = "DEBUG Selected App"
		Me.btnDEBUGSelected.UseVisualStyleBackColor = True
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(6, 30)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(175, 13)
		Me.Label1.TabIndex = 65
		Me.Label1.Text = "Debug Server IP (Development PC)"
		'
		'tbDebugServer
		'
		Me.tbDebugServer.Location = New System.Drawing.Point(9, 46)
		Me.tbDebugServer.Name = "tbDebugServer"
		Me.tbDebugServer.Size = New System.Drawing.Size(136, 20)
		Me.tbDebugServer.TabIndex = 64
		'
		'gbAppDevelopment
		'
		Me.gbAppDevelopment.Controls.Add(Me.Label1)
		Me.gbAppDevelopment.Controls.Add(Me.btnDEBUGSelected)
		Me.gbAppDevelopment.Controls.Add(Me.tbDebugServer)
		Me.gbAppDevelopment.Location = New System.Drawing.Point(331, 320)
		Me.gbAppDevelopment.Name = "gbAppDevelopment"
		Me.gbAppDevelopment.Size = New System.Drawing.Size(293, 103)
		Me.gbAppDevelopment.TabIndex = 66
		Me.gbAppDevelopment.TabStop = False
		Me.gbAppDevelopment.Text = "Application Development"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.Location = New System.Drawing.Point(12, 61)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(118, 13)
		Me.Label3.TabIndex = 67
		Me.Label3.Text = "CE 7XX Application List"
		'
		'btnStopApp
		'
		Me.btnStopApp.Location = New System.Drawing.Point(643, 122)
		Me.btnStopApp.Name = "btnStopApp"
		Me.btnStopApp.Size = New System.Drawing.Size(115, 23)
		Me.btnStopApp.TabIndex = 68
		Me.btnStopApp.Text = "Stop App"
		Me.btnStopApp.UseVisualStyleBackColor = True
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(290, 261)
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(468, 15)
		Me.ProgressBar1.TabIndex = 69
		'
		'btnSendFile
		'
		Me.btnSendFile.Location = New System.Drawing.Point(290, 282)
		Me.btnSendFile.Name = "btnSendFile"
		Me.btnSendFile.Size = New System.Drawing.Size(145, 23)
		Me.btnSendFile.TabIndex = 70
		Me.btnSendFile.Text = "Upload Application"
		Me.btnSendFile.UseVisualStyleBackColor = True
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.Location = New System.Drawing.Point(466, 77)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(102, 13)
		Me.Label4.TabIndex = 71
		Me.Label4.Text = "Running Application"
		'
		'btnExit
		'
		Me.btnExit.Location = New System.Drawing.Point(659, 400)
		Me.btnExit.Margin = New System.Windows.Forms.Padding(4)
		Me.btnExit.Name = "btnExit"
		Me.btnExit.Size = New System.Drawing.Size(100, 23)
		Me.btnExit.TabIndex = 74
		Me.btnExit.Text = "Exit"
		Me.btnExit.UseVisualStyleBackColor = True
		'
		'btnDeleteSelected
		'
		Me.btnDeleteSelected.Location = New System.Drawing.Point(11, 400)
		Me.btnDeleteSelected.Name = "btnDeleteSelected"
		Me.btnDeleteSelected.Size = New System.Drawing.Size(136, 23)
		Me.btnDeleteSelected.TabIndex = 75
		Me.btnDeleteSelected.Text = "Delete Selected App"
		Me.btnDeleteSelected.UseVisualStyleBackColor = True
		'
		'btnDeleteAll
		'
		Me.btnDeleteAll.Location = New System.Drawing.Point(157, 400)
		Me.btnDeleteAll.Name = "btnDeleteAll"
		Me.btnDeleteAll.Size = New System.Drawing.Size(118, 23)
		Me.btnDeleteAll.TabIndex = 76
		Me.btnDeleteAll.Text = "Delete All Apps"
		Me.btnDeleteAll.UseVisualStyleBackColor = True
		'
		'btnClearStartUp
		'
		Me.btnClearStartUp.Location = New System.Drawing.Point(643, 213)
		Me.btnClearStartUp.Name = "btnClearStartUp"
		Me.btnClearStartUp.Size = New System.Drawing.Size(115, 23)
		Me.btnClearStartUp.TabIndex = 79
		Me.btnClearStartUp.Text = "Clear Start-Up"
		Me.btnClearStartUp.UseVisualStyleBackColor = True
		'
		'btnSetAsStartup
		'
		Me.btnSetAsStartup.Location = New System.Drawing.Point(290, 187)
		Me.btnSetAsStartup.Name = "btnSetAsStartup"
		Me.btnSetAsStartup.Size = New System.Drawing.Size(146, 23)
		Me.btnSetAsStartup.TabIndex = 78
		Me.btnSetAsStartup.Text = "Set Selected as Start-Up"
		Me.btnSetAsStartup.UseVisualStyleBackColor = True
		'
		'rbByIP
		'
		Me.rbByIP.AutoSize = True
		Me.rbByIP.Checked = True
		Me.rbByIP.Location = New System.Drawing.Point(11, 25)
		Me.rbByIP.Name = "rbByIP"
		Me.rbByIP.Size = New System.Drawing.Size(35, 17)
		Me.rbByIP.TabIndex = 80
		Me.rbByIP.TabStop = True
		Me.rbByIP.Text = "IP"
		Me.rbByIP.UseVisualStyleBackColor = True
		'
		'rbByName
		'
		Me.rbByName.AutoSize = True
		Me.rbByName.Location = New System.Drawing.Point(69, 25)
		Me.rbByName.Name = "rbByName"
		Me.rbByName.Size = New System.Drawing.Size(53, 17)
		Me.rbByName.TabIndex = 81
		Me.rbByName.Text = "Name"
		Me.rbByName.UseVisualStyleBackColor = True
		'
		'rbByMAC
		'
		Me.rbByMAC.AutoSize = True
		Me.rbByMAC.Location = New System.Drawing.Point(145, 25)
		Me.rbByMAC.Name = "rbByMAC"
		Me.rbByMAC.Size = New System.Drawing.Size(48, 17)
		Me.rbByMAC.TabIndex = 82
		Me.rbByMAC.Text = "MAC"
		Me.rbByMAC.UseVisualStyleBackColor = True
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.rbByIP)
		Me.GroupBox1.Controls.Add(Me.rbByMAC)
		Me.GroupBox1.Controls.Add(Me.rbByName)
		Me.GroupBox1.Location = New System.Drawing.Point(469, 9)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(200, 48)
		Me.GroupBox1.TabIndex = 83
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Player Sort"
		'
		'btnGetStartUp
		'
		Me.btnGetStartUp.Location = New System.Drawing.Point(469, 213)
		Me.btnGetStartUp.Name = "btnGetStartUp"
		Me.btnGetStartUp.Size = New System.Drawing.Size(115, 23)
		Me.btnGetStartUp.TabIndex = 84
		Me.btnGetStartUp.Text = "Get Start-Up"
		Me.btnGetStartUp.UseVisualStyleBackColor = True
		'
		'tbStartUp
		'
		Me.tbStartUp.Location = New System.Drawing.Point(469, 187)
		Me.tbStartUp.Name = "tbStartUp"
		Me.tbStartUp.ReadOnly = True
		Me.tbStartUp.Size = New System.Drawing.Size(289, 20)
		Me.tbStartUp.TabIndex = 85
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.Location = New System.Drawing.Point(466, 171)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(101, 13)
		Me.Label5.TabIndex = 86
		Me.Label5.Text = "Start-Up Application"
		'
		'DialogCE7XXApps
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.AutoScroll = True
		Me.AutoSize = True
		Me.ClientSize = New System.Drawing.Size(777, 445)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.tbStartUp)
		Me.Controls.Add(Me.btnGetStartUp)
		Me.Controls.Add(Me.GroupBox1)
		Me.Controls.Add(Me.btnClearStartUp)
		Me.Controls.Add(Me.btnSetAsStartup)
		Me.Controls.Add(Me.btnDeleteAll)
		Me.Controls.Add(Me.btnDeleteSelected)
		Me.Controls.Add(Me.btnExit)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.btnSendFile)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.btnStopApp)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.gbAppDevelopment)
		Me.Controls.Add(Me.btnStartSelected)
		Me.Controls.Add(Me.btnGetRunning)
		Me.Controls.Add(Me.tbRunningApp)
		Me.Controls.Add(Me.btnGetAppList)
		Me.Controls.Add(Me.lbAllApps)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.cbPlayer)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DialogCE7XXApps"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "CE 7XX Application Manager"
		Me.gbAppDevelopment.ResumeLayout(False)
		Me.gbAppDevelopment.PerformLayout()
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents lbAllApps As System.Windows.Forms.ListBox
	Friend WithEvents btnGetAppList As System.Windows.Forms.Button
	Friend WithEvents tbRunningApp As System.Windows.Forms.TextBox
	Friend WithEvents btnGetRunning As System.Windows.Forms.Button
	Friend WithEvents btnStartSelected As System.Windows.Forms.Button
	Friend WithEvents btnDEBUGSelected As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents tbDebugServer As System.Windows.Forms.TextBox
	Friend WithEvents gbAppDevelopment As System.Windows.Forms.GroupBox
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents btnStopApp As System.Windows.Forms.Button
	Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Friend WithEvents btnSendFile As System.Windows.Forms.Button
	Friend WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents btnExit As System.Windows.Forms.Button
	Friend WithEvents btnDeleteSelected As System.Windows.Forms.Button
	Friend WithEvents btnDeleteAll As System.Windows.Forms.Button
	Friend WithEvents btnClearStartUp As System.Windows.Forms.Button
	Friend WithEvents btnSetAsStartup As System.Windows.Forms.Button
	Friend WithEvents rbByIP As System.Windows.Forms.RadioButton
	Friend WithEvents rbByName As System.Windows.Forms.RadioButton
	Friend WithEvents rbByMAC As System.Windows.Forms.RadioButton
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents btnGetStartUp As System.Windows.Forms.Button
	Friend WithEvents tbStartUp As System.Windows.Forms.TextBox
	Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
