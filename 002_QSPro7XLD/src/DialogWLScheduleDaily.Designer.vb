<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogWLScheduleDaily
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
        Me.ucDates = New QSPro7X_LD.UCScheduleDates()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tpSunday = New System.Windows.Forms.TabPage()
        Me.ucSunday = New QSPro7X_LD.UCDailyScheduleList()
        Me.tpMonday = New System.Windows.Forms.TabPage()
        Me.ucMonday = New QSPro7X_LD.UCDailyScheduleList()
        Me.tpTuesday = New System.Windows.Forms.TabPage()
        Me.ucTuesday = New QSPro7X_LD.UCDailyScheduleList()
        Me.tpWednesday = New System.Windows.Forms.TabPage()
        Me.ucWednesday = New QSPro7X_LD.UCDailyScheduleList()
        Me.tpThursday = New System.Windows.Forms.TabPage()
        Me.ucThursday = New QSPro7X_LD.UCDailyScheduleList()
        Me.tpFriday = New System.Windows.Forms.TabPage()
        Me.ucFriday = New QSPro7X_LD.UCDailyScheduleList()
        Me.tpSaturday = New System.Windows.Forms.TabPage()
        Me.ucSaturday = New QSPro7X_LD.UCDailyScheduleList()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tpSunday.SuspendLayout()
        Me.tpMonday.SuspendLayout()
        Me.tpTuesday.SuspendLayout()
        Me.tpWednesday.SuspendLayout()
        Me.tpThursday.SuspendLayout()
        Me.tpFriday.SuspendLayout()
        Me.tpSaturday.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ucDates
        '
        Me.ucDates.Location = New System.Drawing.Point(0, 0)
        Me.ucDates.Name = "ucDates"
        Me.ucDates.Size = New System.Drawing.Size(760, 55)
        Me.ucDates.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tpSunday)
        Me.TabControl1.Controls.Add(Me.tpMonday)
        Me.TabControl1.Controls.Add(Me.tpTuesday)
        Me.TabControl1.Controls.Add(Me.tpWednesday)
        Me.TabControl1.Controls.Add(Me.tpThursday)
        Me.TabControl1.Controls.Add(Me.tpFriday)
        Me.TabControl1.Controls.Add(Me.tpSaturday)
        Me.TabControl1.Location = New System.Drawing.Point(12, 58)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(760, 405)
        Me.TabControl1.TabIndex = 1
        '
        'tpSunday
        '
        Me.tpSunday.Controls.Add(Me.ucSunday)
        Me.tpSunday.Location = New System.Drawing.Point(4, 22)
        Me.tpSunday.Name = "tpSunday"
        Me.tpSunday.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSunday.Size = New System.Drawing.Size(752, 379)
        Me.tpSunday.TabIndex = 0
        Me.tpSunday.Text = "Sunday"
        Me.tpSunday.UseVisualStyleBackColor = True
        '
        'ucSunday
        '
        Me.ucSunday.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucSunday.Location = New System.Drawing.Point(3, 3)
        Me.ucSunday.Name = "ucSunday"
        Me.ucSunday.Size = New System.Drawing.Size(746, 373)
        Me.ucSunday.TabIndex = 0
        '
        'tpMonday
        '
        Me.tpMonday.Controls.Add(Me.ucMonday)
        Me.tpMonday.Location = New System.Drawing.Point(4, 22)
        Me.tpMonday.Name = "tpMonday"
        Me.tpMonday.Padding = New System.Windows.Forms.Padding(3)
        Me.tpMonday.Size = New System.Drawing.Size(752, 379)
        Me.tpMonday.TabIndex = 1
        Me.tpMonday.Text = "Monday"
        Me.tpMonday.UseVisualStyleBackColor = True
        '
        'ucMonday
        '
        Me.ucMonday.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucMonday.Location = New System.Drawing.Point(3, 3)
        Me.ucMonday.Name = "ucMonday"
        Me.ucMonday.Size = New System.Drawing.Size(746, 373)
        Me.ucMonday.TabIndex = 0
        '
        'tpTuesday
        '
        Me.tpTuesday.Controls.Add(Me.ucTuesday)
        Me.tpTuesday.Location = New System.Drawing.Point(4, 22)
        Me.tpTuesday.Name = "tpTuesday"
        Me.tpTuesday.Padding = New System.Windows.Forms.Padding(3)
        Me.tpTuesday.Size = New System.Drawing.Size(752, 379)
        Me.tpTuesday.TabIndex = 2
        Me.tpTuesday.Text = "Tuesday"
        Me.tpTuesday.UseVisualStyleBackColor = True
        '
        'ucTuesday
        '
        Me.ucTuesday.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucTuesday.Location = New System.Drawing.Point(3, 3)
        Me.ucTuesday.Name = "ucTuesday"
        Me.ucTuesday.Size = New System.Drawing.Size(746, 373)
        Me.ucTuesday.TabIndex = 0
        '
        'tpWednesday
        '
        Me.tpWednesday.Controls.Add(Me.ucWednesday)
        Me.tpWednesday.Location = New System.Drawing.Point(4, 22)
        Me.tpWednesday.Name = "tpWednesday"
        Me.tpWednesday.Padding = New System.Windows.Forms.Padding(3)
        Me.tpWednesday.Size = New System.Drawing.Size(752, 379)
        Me.tpWednesday.TabIndex = 3
        Me.tpWednesday.Text = "Wednesday"
        Me.tpWednesday.UseVisualStyleBackColor = True
        '
        'ucWednesday
        '
        Me.ucWednesday.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucWednesday.Location = New System.Drawing.Point(3, 3)
        Me.ucWednesday.Name = "ucWednesday"
        Me.ucWednesday.Size = New System.Drawing.Size(746, 373)
        Me.ucWednesday.TabIndex = 0
        '
        'tpThursday
        '
        Me.tpThursday.Controls.Add(Me.ucThursday)
        Me.tpThursday.Location = New System.Drawing.Point(4, 22)
        Me.tpThursday.Name = "tpThursday"
        Me.tpThursday.Padding = New System.Windows.Forms.Padding(3)
        Me.tpThursday.Size = New System.Drawing.Size(752, 379)
        Me.tpThursday.TabIndex = 4
        Me.tpThursday.Text = "Thursday"
        Me.tpThursday.UseVisualStyleBackColor = True
        '
        'ucThursday
        '
        Me.ucThursday.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucThursday.Location = New System.Drawing.Point(3, 3)
        Me.ucThursday.Name = "ucThursday"
        Me.ucThursday.Size = New System.Drawing.Size(746, 373)
        Me.ucThursday.TabIndex = 0
        '
        'tpFriday
        '
        Me.tpFriday.Controls.Add(Me.ucFriday)
        Me.tpFriday.Location = New System.Drawing.Point(4, 22)
        Me.tpFriday.Name = "tpFriday"
        Me.tpFriday.Padding = New System.Windows.Forms.Padding(3)
        Me.tpFriday.Size = New System.Drawing.Size(752, 379)
        Me.tpFriday.TabIndex = 5
        Me.tpFriday.Text = "Friday"
        Me.tpFriday.UseVisualStyleBackColor = True
        '
        'ucFriday
        '
        Me.ucFriday.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucFriday.Location = New System.Drawing.Point(3, 3)
        Me.ucFriday.Name = "ucFriday"
        Me.ucFriday.Size = New System.Drawing.Size(746, 373)
        Me.ucFriday.TabIndex = 0
        '
        'tpSaturday
        '
        Me.tpSaturday.Controls.Add(Me.ucSaturday)
        Me.tpSaturday.Location = New System.Drawing.Point(4, 22)
        Me.tpSaturday.Name = "tpSaturday"
        Me.tpSaturday.Padding = New System.Windows.Forms.Padding(3)
        Me.tpSaturday.Size = New System.Drawing.Size(752, 379)
        Me.tpSaturday.TabIndex = 6
        Me.tpSaturday.Text = "Saturday"
        Me.tpSaturday.UseVisualStyleBackColor = True
        '
        'ucSaturday
        '
        Me.ucSaturday.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucSaturday.Location = New System.Drawing.Point(3, 3)
        Me.ucSaturday.Name = "ucSaturday"
        Me.ucSaturday.Size = New System.Drawing.Size(746, 373)
        Me.ucSaturday.TabIndex = 0
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(626, 469)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 2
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
        'DialogWLScheduleDaily
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(784, 510)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ucDates)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogWLScheduleDaily"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Daily Schedule"
        Me.TabControl1.ResumeLayout(False)
        Me.tpSunday.ResumeLayout(False)
        Me.tpSunday.PerformLayout()
        Me.tpMonday.ResumeLayout(False)
        Me.tpMonday.PerformLayout()
        Me.tpTuesday.ResumeLayout(False)
        Me.tpTuesday.PerformLayout()
        Me.tpWednesday.ResumeLayout(False)
        Me.tpWednesday.PerformLayout()
        Me.tpThursday.ResumeLayout(False)
        Me.tpThursday.PerformLayout()
        Me.tpFriday.ResumeLayout(False)
        Me.tpFriday.PerformLayout()
        Me.tpSaturday.ResumeLayout(False)
        Me.tpSaturday.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ucDates As QSPro7X_LD.UCScheduleDates
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpSunday As System.Windows.Forms.TabPage
    Friend WithEvents ucSunday As QSPro7X_LD.UCDailyScheduleList
    Friend WithEvents tpMonday As System.Windows.Forms.TabPage
    Friend WithEvents ucMonday As QSPro7X_LD.UCDailyScheduleList
    Friend WithEvents tpTuesday As System.Windows.Forms.TabPage
    Friend WithEvents ucTuesday As QSPro7X_LD.UCDailyScheduleList
    Friend WithEvents tpWednesday As System.Windows.Forms.TabPage
    Friend WithEvents ucWednesday As QSPro7X_LD.UCDailyScheduleList
    Friend WithEvents tpThursday As System.Windows.Forms.TabPage
    Friend WithEvents ucThursday As QSPro7X_LD.UCDailyScheduleList
    Friend WithEvents tpFriday As System.Windows.Forms.TabPage
    Friend WithEvents ucFriday As QSPro7X_LD.UCDailyScheduleList
    Friend WithEvents tpSaturday As System.Windows.Forms.TabPage
    Friend WithEvents ucSaturday As QSPro7X_LD.UCDailyScheduleList
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
