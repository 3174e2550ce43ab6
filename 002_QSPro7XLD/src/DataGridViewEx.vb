''' <summary>
''' Grid with double buffering switched on to reduce redraw flicker.
''' </summary>
Public Class DataGridViewEx : Inherits System.Windows.Forms.DataGridView
    Sub New()
        Me.DoubleBuffered = True
    End Sub
End Class
