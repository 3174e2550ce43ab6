<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogFileUploader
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
        Me.btnSendFile = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbCE7XXApp = New System.Windows.Forms.RadioButton()
        Me.rbPlaylist = New System.Windows.Forms.RadioButton()
        Me.rbConfig = New System.Windows.Forms.RadioButton()
        Me.rbMusic = New System.Windows.Forms.RadioButton()
        Me.rbPicture = New System.Windows.Forms.RadioButton()
        Me.rbVideo = New System.Windows.Forms.RadioButton()
        Me.rbHtml = New System.Windows.Forms.RadioButton()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbPlayer = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbByIP = New System.Windows.Forms.RadioButton()
        Me.rbByMAC = New System.Windows.Forms.RadioButton()
        Me.rbByName = New System.Windows.Forms.RadioButton()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.cboxStorageType = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSendFile
        '
        Me.btnSendFile.Location = New System.Drawing.Point(11, 169)
        Me.btnSendFile.Name = "btnSendFile"
        Me.btnSendFile.Size = New System.Drawing.Size(145, 23)
        Me.btnSendFile.TabIndex = 72
        Me.btnSendFile.Text = "Upload Files"
        Me.btnSendFile.UseVisualStyleBackColor = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(11, 148)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(610, 15)
        Me.ProgressBar1.TabIndex = 71
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbCE7XXApp)
        Me.GroupBox1.Controls.Add(Me.rbPlaylist)
        Me.GroupBox1.Controls.Add(Me.rbConfig)
        Me.GroupBox1.Controls.Add(Me.rbMusic)
        Me.GroupBox1.Controls.Add(Me.rbPicture)
        Me.GroupBox1.Controls.Add(Me.rbVideo)
        Me.GroupBox1.Controls.Add(Me.rbHtml)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 69)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(610, 65)
        Me.GroupBox1.TabIndex = 73
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "File Type"
        '
        'rbCE7XXApp
        '
        Me.rbCE7XXApp.AutoSize = True
        Me.rbCE7XXApp.Checked = True
        Me.rbCE7XXApp.Location = New System.Drawing.Point(489, 28)
        Me.rbCE7XXApp.Name = "rbCE7XXApp"
        Me.rbCE7XXApp.Size = New System.Drawing.Size(81, 17)
        Me.rbCE7XXApp.TabIndex = 25
        Me.rbCE7XXApp.TabStop = True
        Me.rbCE7XXApp.Text = "CE7XX App"
        Me.rbCE7XXApp.UseVisualStyleBackColor = True
        '
        'rbPlaylist
        '
        Me.rbPlaylist.AutoSize = True
        Me.rbPlaylist.Location = New System.Drawing.Point(339, 28)
        Me.rbPlaylist.Name = "rbPlaylist"
        Me.rbPlaylist.Size = New System.Drawing.Size(57, 17)
        Me.rbPlaylist.TabIndex = 24
        Me.rbPlaylist.Text = "Playlist"
        Me.rbPlaylist.UseVisualStyleBackColor = True
        '
        'rbConfig
        '
        Me.rbConfig.AutoSize = True
        Me.rbConfig.Location = New System.Drawing.Point(415, 28)
        Me.rbConfig.Name = "rbConfig"
        Me.rbConfig.Size = New System.Drawing.Size(55, 17)
        Me.rbConfig.TabIndex = 23
        Me.rbConfig.Text = "Config"
        Me.rbConfig.UseVisualStyleBackColor = True
        '
        'rbMusic
        '
        Me.rbMusic.AutoSize = True
        Me.rbMusic.Location = New System.Drawing.Point(267, 28)
        Me.rbMusic.Name = "rbMusic"
        Me.rbMusic.Size = New System.Drawing.Size(53, 17)
        Me.rbMusic.TabIndex = 22
        Me.rbMusic.Text = "Music"
        Me.rbMusic.UseVisualStyleBackColor = True
        '
        'rbPicture
        '
        Me.rbPicture.AutoSize = True
        Me.rbPicture.Location = New System.Drawing.Point(190, 28)
        Me.rbPicture.Name = "rbPicture"
        Me.rbPicture.Size = New System.Drawing.Size(58, 17)
        Me.rbPicture.TabIndex = 21
        Me.rbPicture.Text = "Picture"
        Me.rbPicture.UseVisualStyleBackColor = True
        '
        'rbVideo
        '
        Me.rbVideo.AutoSize = True
        Me.rbVideo.Location = New System.Drawing.Point(119, 28)
        Me.rbVideo.Name = "rbVideo"
        Me.rbVideo.Size = New System.Drawing.Size(52, 17)
        Me.rbVideo.TabIndex = 20
        Me.rbVideo.Text = "Video"
        Me.rbVideo.UseVisualStyleBackColor = True
        '
        'rbHtml
        '
        Me.rbHtml.AutoSize = True
        Me.rbHtml.Location = New System.Drawing.Point(15, 28)
        Me.rbHtml.Name = "rbHtml"
        Me.rbHtml.Size = New System.Drawing.Size(85, 17)
        Me.rbHtml.TabIndex = 19
        Me.rbHtml.Text = "Layout (html)"
        Me.rbHtml.UseVisualStyleBackColor = True
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(11, 198)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(610, 247)
        Me.tbMessages.TabIndex = 74
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 17)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 76
        Me.Label2.Text = "Player"
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(12, 33)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(396, 21)
        Me.cbPlayer.TabIndex = 75
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbByIP)
        Me.GroupBox2.Controls.Add(Me.rbByMAC)
        Me.GroupBox2.Controls.Add(Me.rbByName)
        Me.GroupBox2.Location = New System.Drawing.Point(421, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 48)
        Me.GroupBox2.TabIndex = 84
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Player Sort"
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
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(523, 464)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(4)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(100, 23)
        Me.btnExit.TabIndex = 85
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'cboxStorageType
        '
        Me.cboxStorageType.FormattingEnabled = True
        Me.cboxStorageType.Location = New System.Drawing.Point(443, 171)
        Me.cboxStorageType.Name = "cboxStorageType"
        Me.cboxStorageType.Size = New System.Drawing.Size(178, 21)
        Me.cboxStorageType.TabIndex = 86
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(366, 174)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(71, 13)
        Me.Label1.TabIndex = 87
        Me.Label1.Text = "Storage Type"
        '
        'DialogFileUploader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(636, 500)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboxStorageType)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnSendFile)
        Me.Controls.Add(Me.ProgressBar1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogFileUploader"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "File Uploader"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSendFile As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbCE7XXApp As System.Windows.Forms.RadioButton
    Friend WithEvents rbPlaylist As System.Windows.Forms.RadioButton
    Friend WithEvents rbConfig As System.Windows.Forms.RadioButton
    Friend WithEvents rbMusic As System.Windows.Forms.RadioButton
    Friend WithEvents rbPicture As System.Windows.Forms.RadioButton
    Friend WithEvents rbVideo As System.Windows.Forms.RadioButton
    Friend WithEvents rbHtml As System.Windows.Forms.RadioButton
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbByIP As System.Windows.Forms.RadioButton
    Friend WithEvents rbByMAC As System.Windows.Forms.RadioButton
    Friend WithEvents rbByName As System.Windows.Forms.RadioButton
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents cboxStorageType As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
