<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogMonitor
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
        Me.components = New System.ComponentModel.Container()
        Me.chPlayer = New System.Windows.Forms.ColumnHeader()
        Me.chIP = New System.Windows.Forms.ColumnHeader()
        Me.chLayout = New System.Windows.Forms.ColumnHeader()
        Me.chVideo = New System.Windows.Forms.ColumnHeader()
        Me.chSchedule = New System.Windows.Forms.ColumnHeader()
        Me.lvPlayers = New System.Windows.Forms.ListView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'chPlayer
        '
        Me.chPlayer.Text = "Player"
        Me.chPlayer.Width = 150
        '
        'chIP
        '
        Me.chIP.Text = "IP Address"
        Me.chIP.Width = 100
        '
        'chLayout
        '
        Me.chLayout.Text = "Layout"
        Me.chLayout.Width = 150
        '
        'chVideo
        '
        Me.chVideo.Text = "Video"
        Me.chVideo.Width = 150
        '
        'chSchedule
        '
        Me.chSchedule.Text = "Schedule"
        Me.chSchedule.Width = 120
        '
        'lvPlayers
        '
        Me.lvPlayers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvPlayers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chPlayer, Me.chIP, Me.chLayout, Me.chVideo, Me.chSchedule})
        Me.lvPlayers.FullRowSelect = True
        Me.lvPlayers.Location = New System.Drawing.Point(12, 12)
        Me.lvPlayers.Name = "lvPlayers"
        Me.lvPlayers.Size = New System.Drawing.Size(680, 300)
        Me.lvPlayers.TabIndex = 0
        Me.lvPlayers.UseCompatibleStateImageBehavior = False
        Me.lvPlayers.View = System.Windows.Forms.View.Details
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(617, 320)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 2000
        '
        'DialogMonitor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(704, 355)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lvPlayers)
        Me.MinimumSize = New System.Drawing.Size(400, 200)
        Me.Name = "DialogMonitor"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Monitor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chPlayer As System.Windows.Forms.ColumnHeader
    Friend WithEvents chIP As System.Windows.Forms.ColumnHeader
    Friend WithEvents chLayout As System.Windows.Forms.ColumnHeader
    Friend WithEvents chVideo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chSchedule As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvPlayers As System.Windows.Forms.ListView
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
