<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCDailyScheduleList
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.btnAddItem = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.btnAddStop = New System.Windows.Forms.Button()
        Me.btnSort = New System.Windows.Forms.Button()
        Me.btnCopyTo = New System.Windows.Forms.Button()
        Me.btnCopyFrom = New System.Windows.Forms.Button()
        Me.lblDayOfWeek = New System.Windows.Forms.Label()
        Me.btnClearAll = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnAddItem
        '
        Me.btnAddItem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddItem.Location = New System.Drawing.Point(175, 40)
        Me.btnAddItem.Name = "btnAddItem"
        Me.btnAddItem.Size = New System.Drawing.Size(75, 23)
        Me.btnAddItem.TabIndex = 2
        Me.btnAddItem.Text = "New Item"
        Me.btnAddItem.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(17, 82)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(703, 243)
        Me.DataGridView1.TabIndex = 3
        '
        'btnAddStop
        '
        Me.btnAddStop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddStop.Location = New System.Drawing.Point(266, 40)
        Me.btnAddStop.Name = "btnAddStop"
        Me.btnAddStop.Size = New System.Drawing.Size(140, 23)
        Me.btnAddStop.TabIndex = 4
        Me.btnAddStop.Text = "Add Empty Item (Stop)"
        Me.btnAddStop.UseVisualStyleBackColor = True
        '
        'btnSort
        '
        Me.btnSort.Location = New System.Drawing.Point(20, 40)
        Me.btnSort.Name = "btnSort"
        Me.btnSort.Size = New System.Drawing.Size(109, 23)
        Me.btnSort.TabIndex = 5
        Me.btnSort.Text = "Sort/Optimize"
        Me.btnSort.UseVisualStyleBackColor = True
        '
        'btnCopyTo
        '
        Me.btnCopyTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyTo.Location = New System.Drawing.Point(422, 40)
        Me.btnCopyTo.Name = "btnCopyTo"
        Me.btnCopyTo.Size = New System.Drawing.Size(140, 23)
        Me.btnCopyTo.TabIndex = 6
        Me.btnCopyTo.Text = "Copy To Day"
        Me.btnCopyTo.UseVisualStyleBackColor = True
        '
        'btnCopyFrom
        '
        Me.btnCopyFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopyFrom.Location = New System.Drawing.Point(578, 40)
        Me.btnCopyFrom.Name = "btnCopyFrom"
        Me.btnCopyFrom.Size = New System.Drawing.Size(140, 23)
        Me.btnCopyFrom.TabIndex = 7
        Me.btnCopyFrom.Text = "Copy From Day"
        Me.btnCopyFrom.UseVisualStyleBackColor = True
        '
        'lblDayOfWeek
        '
        Me.lblDayOfWeek.AutoSize = True
        Me.lblDayOfWeek.Location = New System.Drawing.Point(14, 0)
        Me.lblDayOfWeek.Name = "lblDayOfWeek"
        Me.lblDayOfWeek.Size = New System.Drawing.Size(81, 13)
        Me.lblDayOfWeek.TabIndex = 8
        Me.lblDayOfWeek.Text = "DAY OF WEEK"
        '
        'btnClearAll
        '
        Me.btnClearAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClearAll.Location = New System.Drawing.Point(578, 3)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(140, 23)
        Me.btnClearAll.TabIndex = 9
        Me.btnClearAll.Text = "Clear This Day"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'UCDailyScheduleList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.lblDayOfWeek)
        Me.Controls.Add(Me.btnCopyFrom)
        Me.Controls.Add(Me.btnCopyTo)
        Me.Controls.Add(Me.btnSort)
        Me.Controls.Add(Me.btnAddStop)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.btnAddItem)
        Me.Name = "UCDailyScheduleList"
        Me.Size = New System.Drawing.Size(747, 375)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAddItem As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnAddStop As System.Windows.Forms.Button
    Friend WithEvents btnSort As System.Windows.Forms.Button
    Friend WithEvents btnCopyTo As System.Windows.Forms.Button
    Friend WithEvents btnCopyFrom As System.Windows.Forms.Button
    Friend WithEvents lblDayOfWeek As System.Windows.Forms.Label
    Friend WithEvents btnClearAll As System.Windows.Forms.Button

End Class
