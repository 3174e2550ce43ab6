<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogDailyScheduleCopy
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
        Me.btnSunday = New System.Windows.Forms.Button()
        Me.btnMonday = New System.Windows.Forms.Button()
        Me.btnTuesday = New System.Windows.Forms.Button()
        Me.btnWednesday = New System.Windows.Forms.Button()
        Me.btnThursday = New System.Windows.Forms.Button()
        Me.btnFriday = New System.Windows.Forms.Button()
        Me.btnSaturday = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnSunday
        '
        Me.btnSunday.Location = New System.Drawing.Point(12, 12)
        Me.btnSunday.Name = "btnSunday"
        Me.btnSunday.Size = New System.Drawing.Size(75, 23)
        Me.btnSunday.TabIndex = 1
        Me.btnSunday.Text = "Sunday"
        Me.btnSunday.UseVisualStyleBackColor = True
        '
        'btnMonday
        '
        Me.btnMonday.Location = New System.Drawing.Point(108, 12)
        Me.btnMonday.Name = "btnMonday"
        Me.btnMonday.Size = New System.Drawing.Size(75, 23)
        Me.btnMonday.TabIndex = 2
        Me.btnMonday.Text = "Monday"
        Me.btnMonday.UseVisualStyleBackColor = True
        '
        'btnTuesday
        '
        Me.btnTuesday.Location = New System.Drawing.Point(204, 12)
        Me.btnTuesday.Name = "btnTuesday"
        Me.btnTuesday.Size = New System.Drawing.Size(75, 23)
        Me.btnTuesday.TabIndex = 3
        Me.btnTuesday.Text = "Tuesday"
        Me.btnTuesday.UseVisualStyleBackColor = True
        '
        'btnWednesday
        '
        Me.btnWednesday.Location = New System.Drawing.Point(300, 12)
        Me.btnWednesday.Name = "btnWednesday"
        Me.btnWednesday.Size = New System.Drawing.Size(75, 23)
        Me.btnWednesday.TabIndex = 4
        Me.btnWednesday.Text = "Wednesday"
        Me.btnWednesday.UseVisualStyleBackColor = True
        '
        'btnThursday
        '
        Me.btnThursday.Location = New System.Drawing.Point(12, 41)
        Me.btnThursday.Name = "btnThursday"
        Me.btnThursday.Size = New System.Drawing.Size(75, 23)
        Me.btnThursday.TabIndex = 5
        Me.btnThursday.Text = "Thursday"
        Me.btnThursday.UseVisualStyleBackColor = True
        '
        'btnFriday
        '
        Me.btnFriday.Location = New System.Drawing.Point(108, 41)
        Me.btnFriday.Name = "btnFriday"
        Me.btnFriday.Size = New System.Drawing.Size(75, 23)
        Me.btnFriday.TabIndex = 6
        Me.btnFriday.Text = "Friday"
        Me.btnFriday.UseVisualStyleBackColor = True
        '
        'btnSaturday
        '
        Me.btnSaturday.Location = New System.Drawing.Point(204, 41)
        Me.btnSaturday.Name = "btnSaturday"
        Me.btnSaturday.Size = New System.Drawing.Size(75, 23)
        Me.btnSaturday.TabIndex = 7
        Me.btnSaturday.Text = "Saturday"
        Me.btnSaturday.UseVisualStyleBackColor = True
        '
        'DialogDailyScheduleCopy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(406, 80)
        Me.Controls.Add(Me.btnSaturday)
        Me.Controls.Add(Me.btnFriday)
        Me.Controls.Add(Me.btnThursday)
        Me.Controls.Add(Me.btnWednesday)
        Me.Controls.Add(Me.btnTuesday)
        Me.Controls.Add(Me.btnMonday)
        Me.Controls.Add(Me.btnSunday)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogDailyScheduleCopy"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy To"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnSunday As System.Windows.Forms.Button
    Friend WithEvents btnMonday As System.Windows.Forms.Button
    Friend WithEvents btnTuesday As System.Windows.Forms.Button
    Friend WithEvents btnWednesday As System.Windows.Forms.Button
    Friend WithEvents btnThursday As System.Windows.Forms.Button
    Friend WithEvents btnFriday As System.Windows.Forms.Button
    Friend WithEvents btnSaturday As System.Windows.Forms.Button
End Class
