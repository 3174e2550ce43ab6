Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Drawing
Imports System.Windows.Forms
''' <summary>
''' Shows one media file as a thumbnail and three text lines. The back colour is the only sign of
''' selection. The owning ucMediaList finds items through the panel's Tag.
''' </summary>
Public Class ucMediaItem
    Private NotSelectedColor As Color = System.Drawing.Color.Bisque
    Private SelectedColor As Color = System.Drawing.Color.CadetBlue
    Private EventCount As Integer = 0
    Private DragStartCount As Integer = 0
    Private bSelected As Boolean
    Private mFileSize As Long
    ''' <summary>
    ''' Ceiling for DragStartCount. The count only reaches this value once GiveFeedback has fired
    ''' this many times during one DoDragDrop.
    ''' </summary>
    Private DragStarted As Integer = 5

    Public Sub New()
        InitializeComponent()
        Me.BackColor = NotSelectedColor
        '' for drag drop to work we have to forward the mouse down event on these
        '' child controls to this control
        AddHandler PictureBox1.MouseDown, AddressOf ucMediaItem_MouseDown
        AddHandler lblFileName.MouseDown, AddressOf ucMediaItem_MouseDown
        AddHandler lblSize.MouseDown, AddressOf ucMediaItem_MouseDown
        AddHandler lblOptional.MouseDown, AddressOf ucMediaItem_MouseDown
    End Sub
    Public Property Selected() As Boolean
        Get
            Return bSelected
        End Get
        Set(ByVal value As Boolean)
            bSelected = value
            If bSelected = True Then
                Me.BackColor = SelectedColor
            Else
                Me.BackColor = NotSelectedColor
            End If
        End Set
    End Property
    Public Sub SetMediaItemData(ByVal topText As String, ByVal middleText As String, ByVal bottomText As String, ByVal pvi As Bitmap, ByVal Tag As Object)
        lblFileName.Text = topText
        lblSize.Text = middleText
        lblOptional.Text = bottomText
        PictureBox1.Image = pvi
        Me.Tag = Tag
    End Sub
    ''' <summary>
    ''' The copy shares the same Bitmap instance as this item, not a copy of it. It always starts
    ''' unselected, whatever the source's state.
    ''' </summary>
    Public Function Clone() As ucMediaItem
        Dim mi As New ucMediaItem
        mi.lblFileName.Text = lblFileName.Text
        mi.lblSize.Text = lblSize.Text
        mi.lblOptional.Text = lblOptional.Text
        mi.mFileSize = mFileSize
        mi.PictureBox1.Image = PictureBox1.Image
        mi.Tag = Me.Tag
        mi.BackColor = NotSelectedColor
        Return mi
    End Function

    ''' <summary>
    ''' Only reacts when the parent panel's Tag holds the owning ucMediaList. Right clicks never
    ''' start a drag or change the selection.
    ''' </summary>
    Private Sub ucMediaItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        '' reset the drag start count
        DragStartCount = 0
        If e.Button <> MouseButtons.Right Then
            '' mouse down we have to get ready for a drag and drop event
            If Not Me.Parent.Tag Is Nothing Then
                Dim mgr As ucMediaList = CType(Me.Parent.Tag, ucMediaList)
                Dim dragData As New ucMediaList.DragDropData
                dragData.sourceFLP = Me.Parent
                ' An item that is already selected keeps the current multi-selection, so several
                ' items can be dragged at once.
                If Not Me.Selected Then
                    If My.Computer.Keyboard.ShiftKeyDown Then
                        mgr.ShiftDownSelect(Me)
                    ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                        mgr.ControlKeySelect(Me)
                    Else
                        mgr.SelectOne(Me)
                    End If
                    ' DoDragDrop blocks until the drop ends, so repaint now or the new selection
                    ' colour shows late.
                    Me.Refresh()
                End If
                'add the item to the drag and drop data object
                If mgr.CopyOnly Then
                    Dim dupMediaItem As ucMediaItem = Me.Clone
                    '' select all selected items
                    dragData.items = mgr.ClonedSelectedItems
                    ' Copy mode drags clones of every selected item, so the source list keeps its
                    ' own controls.
                    Me.DoDragDrop(dragData, DragDropEffects.All)
                Else
                    ' Move mode drags this control itself. Adding it to another panel takes it out
                    ' of this one.
                    dragData.items = New List(Of ucMediaItem)
                    dragData.items.Add(Me)
                    Me.DoDragDrop(dragData, DragDropEffects.All)
                End If
                '' after the drag and drop then fix the selection
                If My.Computer.Keyboard.ShiftKeyDown Then
                    mgr.ShiftDownSelect(Me)
                ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                    ''reset the selection when the ctrl key is held down
                    mgr.ControlKeySelect(Me)
                Else
                    If DragStartCount = DragStarted Then
                        '' if we started the drag and drop process then we lose the selection
                        '' the simple fix is to reselect ourselves
                        mgr.ControlKeySelect(Me)
                    Else
                        '' if we did not start the drag and drop process then restore the
                        '' selection to reflect this single item selection
                        mgr.SelectOne(Me)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ucMediaItem_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver

    End Sub

    ''' <summary>
    ''' Capped at DragStarted so the equality test after DoDragDrop stays valid for long drags.
    ''' </summary>
    Private Sub ucMediaItem_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback
        If DragStartCount < DragStarted Then
            DragStartCount += 1
        End If
    End Sub

    Private Sub ucMediaItem_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter

    End Sub
    ''' <summary>
    ''' Matches on file name label text only; size, optional text and Tag are ignored. Throws if obj
    ''' is Nothing or not a ucMediaItem.
    ''' </summary>
    Public Function IsSameMedia(ByVal obj As Object) As Boolean
        Dim mi As ucMediaItem = obj
        If mi.lblFileName.Text = lblFileName.Text Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
