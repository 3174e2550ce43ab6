<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogPreviewOptions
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbRotateNone = New System.Windows.Forms.RadioButton()
        Me.rbRotatePortrait = New System.Windows.Forms.RadioButton()
        Me.rbRotateCW = New System.Windows.Forms.RadioButton()
        Me.rbRotateCCW = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.nudScale = New System.Windows.Forms.NumericUpDown()
        Me.chkbHideScrollBars = New System.Windows.Forms.CheckBox()
        Me.chkbMinifyHTML = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.nudScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(157, 230)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 4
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
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbRotateNone)
        Me.GroupBox1.Controls.Add(Me.rbRotatePortrait)
        Me.GroupBox1.Controls.Add(Me.rbRotateCW)
        Me.GroupBox1.Controls.Add(Me.rbRotateCCW)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(291, 118)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Video Rotation"
        '
        'rbRotateNone
        '
        Me.rbRotateNone.AutoSize = True
        Me.rbRotateNone.Location = New System.Drawing.Point(12, 20)
        Me.rbRotateNone.Name = "rbRotateNone"
        Me.rbRotateNone.Size = New System.Drawing.Size(51, 17)
        Me.rbRotateNone.TabIndex = 0
        Me.rbRotateNone.Text = "None"
        Me.rbRotateNone.UseVisualStyleBackColor = True
        '
        'rbRotatePortrait
        '
        Me.rbRotatePortrait.AutoSize = True
        Me.rbRotatePortrait.Location = New System.Drawing.Point(12, 43)
        Me.rbRotatePortrait.Name = "rbRotatePortrait"
        Me.rbRotatePortrait.Size = New System.Drawing.Size(189, 17)
        Me.rbRotatePortrait.TabIndex = 1
        Me.rbRotatePortrait.Text = "Counter-rotate for a portrait layout"
        Me.rbRotatePortrait.UseVisualStyleBackColor = True
        '
        'rbRotateCW
        '
        Me.rbRotateCW.AutoSize = True
        Me.rbRotateCW.Location = New System.Drawing.Point(12, 66)
        Me.rbRotateCW.Name = "rbRotateCW"
        Me.rbRotateCW.Size = New System.Drawing.Size(73, 17)
        Me.rbRotateCW.TabIndex = 2
        Me.rbRotateCW.Text = "Clockwise"
        Me.rbRotateCW.UseVisualStyleBackColor = True
        '
        'rbRotateCCW
        '
        Me.rbRotateCCW.AutoSize = True
        Me.rbRotateCCW.Location = New System.Drawing.Point(12, 89)
        Me.rbRotateCCW.Name = "rbRotateCCW"
        Me.rbRotateCCW.Size = New System.Drawing.Size(113, 17)
        Me.rbRotateCCW.TabIndex = 3
        Me.rbRotateCCW.Text = "Counter-clockwise"
        Me.rbRotateCCW.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 143)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Scale (%)"
        '
        'nudScale
        '
        Me.nudScale.Location = New System.Drawing.Point(100, 141)
        Me.nudScale.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.nudScale.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudScale.Name = "nudScale"
        Me.nudScale.Size = New System.Drawing.Size(60, 20)
        Me.nudScale.TabIndex = 1
        Me.nudScale.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'chkbHideScrollBars
        '
        Me.chkbHideScrollBars.AutoSize = True
        Me.chkbHideScrollBars.Location = New System.Drawing.Point(15, 172)
        Me.chkbHideScrollBars.Name = "chkbHideScrollBars"
        Me.chkbHideScrollBars.Size = New System.Drawing.Size(98, 17)
        Me.chkbHideScrollBars.TabIndex = 2
        Me.chkbHideScrollBars.Text = "Hide scroll bars"
        Me.chkbHideScrollBars.UseVisualStyleBackColor = True
        '
        'chkbMinifyHTML
        '
        Me.chkbMinifyHTML.AutoSize = True
        Me.chkbMinifyHTML.Location = New System.Drawing.Point(15, 195)
        Me.chkbMinifyHTML.Name = "chkbMinifyHTML"
        Me.chkbMinifyHTML.Size = New System.Drawing.Size(85, 17)
        Me.chkbMinifyHTML.TabIndex = 3
        Me.chkbMinifyHTML.Text = "Minify HTML"
        Me.chkbMinifyHTML.UseVisualStyleBackColor = True
        '
        'DialogPreviewOptions
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(315, 271)
        Me.Controls.Add(Me.chkbMinifyHTML)
        Me.Controls.Add(Me.chkbHideScrollBars)
        Me.Controls.Add(Me.nudScale)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogPreviewOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preview Options"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.nudScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbRotateNone As System.Windows.Forms.RadioButton
    Friend WithEvents rbRotatePortrait As System.Windows.Forms.RadioButton
    Friend WithEvents rbRotateCW As System.Windows.Forms.RadioButton
    Friend WithEvents rbRotateCCW As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents nudScale As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkbHideScrollBars As System.Windows.Forms.CheckBox
    Friend WithEvents chkbMinifyHTML As System.Windows.Forms.CheckBox

End Class
