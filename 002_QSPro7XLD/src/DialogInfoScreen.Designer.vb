<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogInfoScreen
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
        Me.OK_Button = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnLoadInfo = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.clbPlayers = New System.Windows.Forms.CheckedListBox
        Me.tbMessage = New System.Windows.Forms.TextBox
        Me.btnRemoveInfo = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(430, 404)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(503, 404)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnLoadInfo
        '
        Me.btnLoadInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnLoadInfo.Location = New System.Drawing.Point(186, 404)
        Me.btnLoadInfo.Name = "btnLoadInfo"
        Me.btnLoadInfo.Size = New System.Drawing.Size(155, 23)
        Me.btnLoadInfo.TabIndex = 1
        Me.btnLoadInfo.Text = "Show Identify Screens"
        Me.btnLoadInfo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Check one or more players"
        '
        'clbPlayers
        '
        Me.clbPlayers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.clbPlayers.CheckOnClick = True
        Me.clbPlayers.ColumnWidth = 250
        Me.clbPlayers.FormattingEnabled = True
        Me.clbPlayers.Location = New System.Drawing.Point(12, 28)
        Me.clbPlayers.MultiColumn = True
        Me.clbPlayers.Name = "clbPlayers"
        Me.clbPlayers.Size = New System.Drawing.Size(558, 199)
        Me.clbPlayers.Sorted = True
        Me.clbPlayers.TabIndex = 10
        Me.clbPlayers.ThreeDCheckBoxes = True
        '
        'tbMessage
        '
        Me.tbMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbMessage.Location = New System.Drawing.Point(12, 233)
        Me.tbMessage.MaxLength = 1000000
        Me.tbMessage.Multiline = True
        Me.tbMessage.Name = "tbMessage"
        Me.tbMessage.ReadOnly = True
        Me.tbMessage.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbMessage.Size = New System.Drawing.Size(558, 162)
        Me.tbMessage.TabIndex = 19
        Me.tbMessage.TabStop = False
        '
        'btnRemoveInfo
        '
        Me.btnRemoveInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveInfo.Location = New System.Drawing.Point(12, 404)
        Me.btnRemoveInfo.Name = "btnRemoveInfo"
        Me.btnRemoveInfo.Size = New System.Drawing.Size(155, 23)
        Me.btnRemoveInfo.TabIndex = 20
        Me.btnRemoveInfo.Text = "Remove Info Screens"
        Me.btnRemoveInfo.UseVisualStyleBackColor = True
        Me.btnRemoveInfo.Visible = False
        '
        'DialogInfoScreen
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(588, 444)
        Me.Controls.Add(Me.btnRemoveInfo)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.tbMessage)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.clbPlayers)
        Me.Controls.Add(Me.btnLoadInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(487, 480)
        Me.Name = "DialogInfoScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Player Identify Screens"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnLoadInfo As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents clbPlayers As System.Windows.Forms.CheckedListBox
    Friend WithEvents tbMessage As System.Windows.Forms.TextBox
    Friend WithEvents btnRemoveInfo As System.Windows.Forms.Button

End Class
