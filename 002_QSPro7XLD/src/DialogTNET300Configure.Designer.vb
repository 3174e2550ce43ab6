<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogTNET300Configure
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtCurrentRes = New System.Windows.Forms.TextBox()
        Me.btnGetCurrent = New System.Windows.Forms.Button()
        Me.tbMessages = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.rb1080p = New System.Windows.Forms.RadioButton()
        Me.rb1080i = New System.Windows.Forms.RadioButton()
        Me.rb720p = New System.Windows.Forms.RadioButton()
        Me.rbCustom = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbPlayer
        '
        Me.cbPlayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPlayer.FormattingEnabled = True
        Me.cbPlayer.Location = New System.Drawing.Point(11, 26)
        Me.cbPlayer.Name = "cbPlayer"
        Me.cbPlayer.Size = New System.Drawing.Size(323, 21)
        Me.cbPlayer.TabIndex = 0
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(11, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(39, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Player "
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(194, 383)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(340, 121)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(114, 23)
        Me.btnApply.TabIndex = 4
        Me.btnApply.Text = "Set Resolution"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'cbResolution
        '
        Me.cbResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbResolution.FormattingEnabled = True
        Me.cbResolution.Location = New System.Drawing.Point(93, 102)
        Me.cbResolution.Name = "cbResolution"
        Me.cbResolution.Size = New System.Drawing.Size(222, 21)
        Me.cbResolution.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(94, 13)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Current Resolution"
        '
        'txtCurrentRes
        '
        Me.txtCurrentRes.Location = New System.Drawing.Point(14, 72)
        Me.txtCurrentRes.Name = "txtCurrentRes"
        Me.txtCurrentRes.ReadOnly = True
        Me.txtCurrentRes.Size = New System.Drawing.Size(320, 20)
        Me.txtCurrentRes.TabIndex = 30
        Me.txtCurrentRes.TabStop = False
        '
        'btnGetCurrent
        '
        Me.btnGetCurrent.Location = New System.Drawing.Point(340, 70)
        Me.btnGetCurrent.Name = "btnGetCurrent"
        Me.btnGetCurrent.Size = New System.Drawing.Size(114, 23)
        Me.btnGetCurrent.TabIndex = 2
        Me.btnGetCurrent.Text = "Get Resolution"
        Me.btnGetCurrent.UseVisualStyleBackColor = True
        '
        'tbMessages
        '
        Me.tbMessages.Location = New System.Drawing.Point(12, 266)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessages.Size = New System.Drawing.Size(442, 111)
        Me.tbMessages.TabIndex = 5
        Me.tbMessages.WordWrap = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 250)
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
        Me.rb1080i.Location = New System.Drawing.Point(10, 51)
        Me.rb1080i.Name = "rb1080i"
        Me.rb1080i.Size = New System.Drawing.Size(100, 17)
        Me.rb1080i.TabIndex = 34
        Me.rb1080i.Text = "HDMI (1080i60)"
        Me.rb1080i.UseVisualStyleBackColor = True
        '
        'rb720p
        '
        Me.rb720p.AutoSize = True
        Me.rb720p.Location = New System.Drawing.Point(10, 77)
        Me.rb720p.Name = "rb720p"
        Me.rb720p.Size = New System.Drawing.Size(98, 17)
        Me.rb720p.TabIndex = 35
        Me.rb720p.Text = "HDMI (720p60)"
        Me.rb720p.UseVisualStyleBackColor = True
        '
        'rbCustom
        '
        Me.rbCustom.AutoSize = True
        Me.rbCustom.Location = New System.Drawing.Point(10, 103)
        Me.rbCustom.Name = "rbCustom"
        Me.rbCustom.Size = New System.Drawing.Size(60, 17)
        Me.rbCustom.TabIndex = 36
        Me.rbCustom.Text = "Custom"
        Me.rbCustom.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rb1080p)
        Me.GroupBox1.Controls.Add(Me.rbCustom)
        Me.GroupBox1.Controls.Add(Me.cbResolution)
        Me.GroupBox1.Controls.Add(Me.rb720p)
        Me.GroupBox1.Controls.Add(Me.rb1080i)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(13, 111)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(321, 131)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "New Resolution"
        '
        'DialogTNET300Configure
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(462, 418)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbMessages)
        Me.Controls.Add(Me.btnGetCurrent)
        Me.Controls.Add(Me.txtCurrentRes)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cbPlayer)
        Me.Controls.Add(Me.Label7)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogTNET300Configure"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set Resolution"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbPlayer As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents cbResolution As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtCurrentRes As System.Windows.Forms.TextBox
    Friend WithEvents btnGetCurrent As System.Windows.Forms.Button
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents rb1080p As System.Windows.Forms.RadioButton
    Friend WithEvents rb1080i As System.Windows.Forms.RadioButton
    Friend WithEvents rb720p As System.Windows.Forms.RadioButton
    Friend WithEvents rbCustom As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
