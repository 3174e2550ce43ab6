''' <summary>
''' Shows an item's width and height below it while it is resized.
''' </summary>
Public Class SizeAdorner
    Inherits Documents.Adorner

    ''' <summary>
    ''' The adorned item: its Width and Height give the label text, and its ActualWidth and
    ''' ActualHeight place the label.
    ''' </summary>
    Private mItem As DesignerItem

    Public Sub New(ByVal item As DesignerItem)
        MyBase.New(item)
        mItem = item
        ' Clicks pass through the label to the item and its resize thumbs beneath.
        IsHitTestVisible = False
    End Sub

    Protected Overrides Sub OnRender(ByVal drawingContext As DrawingContext)
        ' "{0:0}" rounds to whole units, so a size of 120.6 by 80.2 reads "121 x 80".
        Dim text As New FormattedText(String.Format("{0:0} x {1:0}", mItem.Width, mItem.Height), Globalization.CultureInfo.CurrentCulture,
                                      FlowDirection.LeftToRight, New Typeface("Segoe UI"), 12, Brushes.Black, VisualTreeHelper.GetDpi(Me).PixelsPerDip)
        ' Centres the label 4 units below the item's bottom edge; with ActualWidth 200 and a text
        ' width of 50, it starts at x 75.
        Dim position As New Point((mItem.ActualWidth - text.Width) / 2, mItem.ActualHeight + 4)
        drawingContext.DrawRectangle(Brushes.LightYellow, New Pen(Brushes.Gray, 1), New Rect(position.X - 3, position.Y - 1, text.Width + 6, text.Height + 2))
        drawingContext.DrawText(text, position)
    End Sub
End Class
