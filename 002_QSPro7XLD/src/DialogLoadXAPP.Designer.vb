<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogLoadXAPP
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
        Me.Label8 = New System.Windows.Forms.Label()
        Me.tbMessage = New System.Windows.Forms.TextBox()
        Me.tbApplicationFile = New System.Windows.Forms.TextBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnLoadApp = New System.Windows.Forms.Button()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnEraseApplication = New System.Windows.Forms.Button()
        Me.cbPlayer = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbXAPPVersion = New System.Windows.Forms.TextBox()
        Me.btnGetVersion = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(11, 168)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(55, 13)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Messages"
        '
        'tbMessage
        '
        Me.tbMessage.Location = New System.Drawing.Point(13, 183)
        Me.tbMessage.Margin = New System.Windows.Forms.Padding(4)
        Me.tbMessage.MaxLength = 1000000
        Me.tbMessage.Multiline = True
        Me.tbMessage.Name = "tbMessage"
        Me.tbMessage.ReadOnly = True
        Me.tbMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessage.Size = New System.Drawing.Size(603, 102)
        Me.tbMessage.TabIndex = 22
        Me.tbMessage.TabStop = False
        '
        'tbApplicationFile
        '
        Me.tbApplicationFile.Location = New System.Drawing.Point(13, 26)
        Me.tbApplicationFile.Margin = New System.Windows.Forms.Padding(4)
        Me.tbApplicationFile.Name = "tbApplicationFile"
        Me.tbApplicationFile.Size = New System.Drawing.Size(488, 20)
        Me.tbApplicationFile.TabIndex = 24
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(518, 295)
        Me.btnExit.Margin = New System.Windows.Forms.Padding(4)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(100, 28)
        Me.btnExit.TabIndex = 46
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(223, 295)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 28)
        Me.btnCancel.TabIndex = 45
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnLoadApp
        '
        Me.btnLoadApp.Location = New System.Drawing.Point(14, 295)
        Me.btnLoadApp.Margin = New System.Windows.Forms.Padding(4)
        Me.btnLoadApp.Name = "btnLoadApp"
        Me.btnLoadApp.Size = New System.Drawing.Size(183, 28)
        Me.btnLoadApp.TabIndex = 44
        Me.btnLoadApp.Text = "Load Application To Player"
        Me.btnLoadApp.UseVisualStyleBackColor = True
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(516, 24)
        Me.btnBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(100, 23)
        Me.btnBrowse.TabIndex = 47
        Me.btnBrowse.Text = "Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(57, 13)
        Me.Label1.TabIndex = 48
        Me.Label1.Text = "X-APP File"
        '
        'btnEraseApplication
        '
        Me.btnEraseApplication.Location = New System.Drawing.Point(349, 295)
        Me.btnEraseApplication.Name = "btnEraseApplication"
        Me.btnEraseApplication.Size = New System.Drawing.Size(143, 28)
        Me.btnEraseApplication.TabIndex = 54
        Me.btnEraseApplication.Text = "Erase Application"
        Me.btnEraseApplication.UseVisualStyleBackColor = True
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(13, 78)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(348, 21)
        Me.cbPlayer.TabIndex = 55
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 63)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 56
        Me.Label2.Text = "Player"
        '
        'tbXAPPVersion
        '
        Me.tbXAPPVersion.Location = New System.Drawing.Point(13, 131)
        Me.tbXAPPVersion.Name = "tbXAPPVersion"
        Me.tbXAPPVersion.ReadOnly = True
        Me.tbXAPPVersion.Size = New System.Drawing.Size(348, 20)
        Me.tbXAPPVersion.TabIndex = 63
        '
        'btnGetVersion
        '
        Me.btnGetVersion.Location = New System.Drawing.Point(397, 129)
        Me.btnGetVersion.Name = "btnGetVersion"
        Me.btnGetVersion.Size = New System.Drawing.Size(219, 23)
        Me.btnGetVersion.TabIndex = 64
        Me.btnGetVersion.Text = "Get Player Current XAPP Version"
        Me.btnGetVersion.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 115)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 13)
        Me.Label4.TabIndex = 65
        Me.Label4.Text = "Current Version"
        '
        'DialogLoadXAPP
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(640, 342)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnGetVersion)
        Me.Controls.Add(Me.tbXAPPVersion)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.btnEraseApplication)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnLoadApp)
        Me.Controls.Add(Me.tbApplicationFile)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.tbMessage)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogLoadXAPP"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Load Application (X-APP)"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents tbMessage As System.Windows.Forms.TextBox
    Friend WithEvents tbApplicationFile As System.Windows.Forms.TextBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnLoadApp As System.Windows.Forms.Button
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEraseApplication As System.Windows.Forms.Button
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tbXAPPVersion As System.Windows.Forms.TextBox
    Friend WithEvents btnGetVersion As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
