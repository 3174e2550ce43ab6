<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogSetup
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
        Me.gbServer = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.chkbAutoDetect = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbServerIP = New System.Windows.Forms.TextBox()
        Me.chkbFastUploading = New System.Windows.Forms.CheckBox()
        Me.gbVideoMode = New System.Windows.Forms.GroupBox()
        Me.rbVideoModeNormal = New System.Windows.Forms.RadioButton()
        Me.rbVideoModeFill = New System.Windows.Forms.RadioButton()
        Me.gbTools = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tbMPlayerPath = New System.Windows.Forms.TextBox()
        Me.btnBrowseMPlayer = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tbFFmpegPath = New System.Windows.Forms.TextBox()
        Me.btnBrowseFFmpeg = New System.Windows.Forms.Button()
        Me.chkbCheckForUpdates = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.gbServer.SuspendLayout()
        Me.gbVideoMode.SuspendLayout()
        Me.gbTools.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbServer
        '
        Me.gbServer.Controls.Add(Me.Label1)
        Me.gbServer.Controls.Add(Me.txtPort)
        Me.gbServer.Controls.Add(Me.chkbAutoDetect)
        Me.gbServer.Controls.Add(Me.Label2)
        Me.gbServer.Controls.Add(Me.tbServerIP)
        Me.gbServer.Location = New System.Drawing.Point(12, 12)
        Me.gbServer.Name = "gbServer"
        Me.gbServer.Size = New System.Drawing.Size(430, 100)
        Me.gbServer.TabIndex = 0
        Me.gbServer.TabStop = False
        Me.gbServer.Text = "HTTP Server"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Port"
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(120, 19)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(80, 20)
        Me.txtPort.TabIndex = 1
        '
        'chkbAutoDetect
        '
        Me.chkbAutoDetect.AutoSize = True
        Me.chkbAutoDetect.Location = New System.Drawing.Point(13, 47)
        Me.chkbAutoDetect.Name = "chkbAutoDetect"
        Me.chkbAutoDetect.Size = New System.Drawing.Size(248, 17)
        Me.chkbAutoDetect.TabIndex = 2
        Me.chkbAutoDetect.Text = "Detect server IP address automatically"
        Me.chkbAutoDetect.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 73)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Server IP address"
        '
        'tbServerIP
        '
        Me.tbServerIP.Location = New System.Drawing.Point(120, 70)
        Me.tbServerIP.Name = "tbServerIP"
        Me.tbServerIP.Size = New System.Drawing.Size(150, 20)
        Me.tbServerIP.TabIndex = 4
        '
        'chkbFastUploading
        '
        Me.chkbFastUploading.AutoSize = True
        Me.chkbFastUploading.Location = New System.Drawing.Point(15, 120)
        Me.chkbFastUploading.Name = "chkbFastUploading"
        Me.chkbFastUploading.Size = New System.Drawing.Size(362, 17)
        Me.chkbFastUploading.TabIndex = 1
        Me.chkbFastUploading.Text = "Fast Uploading (player Application Manager v115 or later)"
        Me.chkbFastUploading.UseVisualStyleBackColor = True
        '
        'gbVideoMode
        '
        Me.gbVideoMode.Controls.Add(Me.rbVideoModeNormal)
        Me.gbVideoMode.Controls.Add(Me.rbVideoModeFill)
        Me.gbVideoMode.Location = New System.Drawing.Point(12, 145)
        Me.gbVideoMode.Name = "gbVideoMode"
        Me.gbVideoMode.Size = New System.Drawing.Size(430, 48)
        Me.gbVideoMode.TabIndex = 2
        Me.gbVideoMode.TabStop = False
        Me.gbVideoMode.Text = "Video Mode"
        '
        'rbVideoModeNormal
        '
        Me.rbVideoModeNormal.AutoSize = True
        Me.rbVideoModeNormal.Checked = True
        Me.rbVideoModeNormal.Location = New System.Drawing.Point(13, 20)
        Me.rbVideoModeNormal.Name = "rbVideoModeNormal"
        Me.rbVideoModeNormal.Size = New System.Drawing.Size(56, 17)
        Me.rbVideoModeNormal.TabIndex = 0
        Me.rbVideoModeNormal.TabStop = True
        Me.rbVideoModeNormal.Text = "Normal"
        Me.rbVideoModeNormal.UseVisualStyleBackColor = True
        '
        'rbVideoModeFill
        '
        Me.rbVideoModeFill.AutoSize = True
        Me.rbVideoModeFill.Location = New System.Drawing.Point(120, 20)
        Me.rbVideoModeFill.Name = "rbVideoModeFill"
        Me.rbVideoModeFill.Size = New System.Drawing.Size(44, 17)
        Me.rbVideoModeFill.TabIndex = 1
        Me.rbVideoModeFill.Text = "Fill"
        Me.rbVideoModeFill.UseVisualStyleBackColor = True
        '
        'gbTools
        '
        Me.gbTools.Controls.Add(Me.Label3)
        Me.gbTools.Controls.Add(Me.tbMPlayerPath)
        Me.gbTools.Controls.Add(Me.btnBrowseMPlayer)
        Me.gbTools.Controls.Add(Me.Label4)
        Me.gbTools.Controls.Add(Me.tbFFmpegPath)
        Me.gbTools.Controls.Add(Me.btnBrowseFFmpeg)
        Me.gbTools.Location = New System.Drawing.Point(12, 201)
        Me.gbTools.Name = "gbTools"
        Me.gbTools.Size = New System.Drawing.Size(430, 80)
        Me.gbTools.TabIndex = 3
        Me.gbTools.TabStop = False
        Me.gbTools.Text = "Preview Tools"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(42, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "MPlayer"
        '
        'tbMPlayerPath
        '
        Me.tbMPlayerPath.Location = New System.Drawing.Point(70, 19)
        Me.tbMPlayerPath.Name = "tbMPlayerPath"
        Me.tbMPlayerPath.Size = New System.Drawing.Size(315, 20)
        Me.tbMPlayerPath.TabIndex = 1
        '
        'btnBrowseMPlayer
        '
        Me.btnBrowseMPlayer.Location = New System.Drawing.Point(391, 17)
        Me.btnBrowseMPlayer.Name = "btnBrowseMPlayer"
        Me.btnBrowseMPlayer.Size = New System.Drawing.Size(30, 23)
        Me.btnBrowseMPlayer.TabIndex = 2
        Me.btnBrowseMPlayer.Text = "..."
        Me.btnBrowseMPlayer.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 50)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "FFmpeg"
        '
        'tbFFmpegPath
        '
        Me.tbFFmpegPath.Location = New System.Drawing.Point(70, 47)
        Me.tbFFmpegPath.Name = "tbFFmpegPath"
        Me.tbFFmpegPath.Size = New System.Drawing.Size(315, 20)
        Me.tbFFmpegPath.TabIndex = 4
        '
        'btnBrowseFFmpeg
        '
        Me.btnBrowseFFmpeg.Location = New System.Drawing.Point(391, 45)
        Me.btnBrowseFFmpeg.Name = "btnBrowseFFmpeg"
        Me.btnBrowseFFmpeg.Size = New System.Drawing.Size(30, 23)
        Me.btnBrowseFFmpeg.TabIndex = 5
        Me.btnBrowseFFmpeg.Text = "..."
        Me.btnBrowseFFmpeg.UseVisualStyleBackColor = True
        '
        'chkbCheckForUpdates
        '
        Me.chkbCheckForUpdates.AutoSize = True
        Me.chkbCheckForUpdates.Location = New System.Drawing.Point(15, 292)
        Me.chkbCheckForUpdates.Name = "chkbCheckForUpdates"
        Me.chkbCheckForUpdates.Size = New System.Drawing.Size(188, 17)
        Me.chkbCheckForUpdates.TabIndex = 4
        Me.chkbCheckForUpdates.Text = "Check for updates at startup"
        Me.chkbCheckForUpdates.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(296, 343)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 5
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'DialogSetup
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(454, 384)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.chkbCheckForUpdates)
        Me.Controls.Add(Me.gbTools)
        Me.Controls.Add(Me.gbVideoMode)
        Me.Controls.Add(Me.chkbFastUploading)
        Me.Controls.Add(Me.gbServer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogSetup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup"
        Me.gbServer.ResumeLayout(False)
        Me.gbServer.PerformLayout()
        Me.gbVideoMode.ResumeLayout(False)
        Me.gbVideoMode.PerformLayout()
        Me.gbTools.ResumeLayout(False)
        Me.gbTools.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbServer As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents chkbAutoDetect As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbServerIP As System.Windows.Forms.TextBox
    Friend WithEvents chkbFastUploading As System.Windows.Forms.CheckBox
    Friend WithEvents gbVideoMode As System.Windows.Forms.GroupBox
    Friend WithEvents rbVideoModeNormal As System.Windows.Forms.RadioButton
    Friend WithEvents rbVideoModeFill As System.Windows.Forms.RadioButton
    Friend WithEvents gbTools As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbMPlayerPath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseMPlayer As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tbFFmpegPath As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowseFFmpeg As System.Windows.Forms.Button
    Friend WithEvents chkbCheckForUpdates As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
