' A selectable tile showing a file name, formatted size, optional text and a preview image, placed
' in a container whose Tag holds the owning ucExtendedMediaList. A mouse-down on the tile or on
' any child control updates the list's selection, then starts a drag whose DragDropData carries
' either clones of the selected items or this item alone. Once the drag ends, selection is applied
' again. GiveFeedback counts feedback events during the drag so that step can tell a real drag
' from a click.
Imports System.Windows.Forms
Imports System.Drawing

Public Class ucExtendedMediaItem

    Private NotSelectedColor As Color = Color.Bisque
    Private SelectedColor As Color = Color.CadetBlue
    Private EventCount As Integer = 0
    Private DragStartCount As Integer = 0
    Private bSelected As Boolean
    Private mFileSize As Long

    ''' <summary>
    ''' Number of GiveFeedback events after which a drag counts as started; the counter never goes
    ''' above it.
    ''' </summary>
    Private DragStarted As Integer = 5

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.BackColor = NotSelectedColor
        ' The child controls cover the tile, so their MouseDown is routed here too; otherwise
        ' clicks on them would neither select nor drag.
        AddHandler PictureBox1.MouseDown, AddressOf ucExtendedMediaItem_MouseDown
        AddHandler lblFileName.MouseDown, AddressOf ucExtendedMediaItem_MouseDown
        AddHandler lblSize.MouseDown, AddressOf ucExtendedMediaItem_MouseDown
        AddHandler lblOptional.MouseDown, AddressOf ucExtendedMediaItem_MouseDown
    End Sub
    ''' <summary>
    ''' The setter also repaints the background, so the colour always follows the selection state.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return bSelected
        End Get
        Set(ByVal Value As Boolean)
            bSelected = Value
            If bSelected = True Then
                Me.BackColor = SelectedColor
            Else
                Me.BackColor = NotSelectedColor
            End If
        End Set
    End Property
    ''' <summary>
    ''' The raw size is kept in mFileSize next to the formatted label text.
    ''' </summary>
    Public Sub SetMedia(ByVal fname As String, ByVal fsize As Long, ByVal optionalText As String, ByVal pvi As Bitmap, ByVal Tag As Object)
        lblFileName.Text = fname
        lblSize.Text = TorriLix.UtilFormat.FormatBigNumber(fsize)
        lblOptional.Text = optionalText
        Me.mFileSize = fsize
        PictureBox1.Image = pvi
        Me.Tag = Tag

    End Sub
    ''' <summary>
    ''' The copy gets the texts, size, image and Tag but starts unselected; New attaches its
    ''' handlers.
    ''' </summary>
    Public Function Clone() As ucExtendedMediaItem
        Dim x As New ucExtendedMediaItem
        x.lblFileName.Text = Me.lblFileName.Text
        x.lblSize.Text = Me.lblSize.Text
        x.lblOptional.Text = Me.lblOptional.Text
        x.mFileSize = Me.mFileSize
        x.PictureBox1.Image = Me.PictureBox1.Image
        x.Tag = Me.Tag()
        x.BackColor = NotSelectedColor
        Return x
    End Function

    Private Sub ucExtendedMediaItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        Me.DragStartCount = 0
        ' With no list in the parent's Tag there is nothing to select or drag.
        If Me.Parent.Tag Is Nothing Then Exit Sub

        Dim UL As ucExtendedMediaList = CType(Me.Parent.Tag, ucExtendedMediaList)

        Dim DDData As New ucExtendedMediaList.DragDropData
        DDData.sourceFLP = Me.Parent

        ' Only an unselected item changes selection here, so dragging one item of a selected group
        ' keeps the group.
        If Selected = False Then
            If UL.MultiSelect Then
                If My.Computer.Keyboard.ShiftKeyDown Then
                    UL.ShiftDownSelect(Me)
                ElseIf My.Computer.Keyboard.CtrlKeyDown Then
                    UL.ControlKeySelect(Me)
                Else
                    UL.SelectOne(Me)
                End If
                Refresh()
            Else
                UL.SelectOne(Me)
                Refresh()
            End If
        End If
        If UL.CopyOnly Then
            Me.Clone()
            DDData.items = UL.ClonedSelectedItems()
            ' DoDragDrop returns only when the drag is dropped or cancelled, so the code below
            ' runs afterwards.
            Me.DoDragDrop(DDData, DragDropEffects.All)
        Else
            DDData.items = New List(Of ucExtendedMediaItem)
            DDData.items.Add(Me)
            Me.DoDragDrop(DDData, DragDropEffects.All)
        End If


        If My.Computer.Keyboard.ShiftKeyDown Then
            UL.ShiftDownSelect(Me)
        ElseIf My.Computer.Keyboard.CtrlKeyDown Then
            UL.ControlKeySelect(Me)
        Else
            ' Five or more feedback events mean a real drag; a plain click on an already selected
            ' item otherwise collapses the selection to it.
            If Me.DragStartCount = Me.DragStarted Then
                UL.ControlKeySelect(Me)
            Else
                UL.SelectOne(Me)
            End If
        End If
    End Sub
    Private Sub ucExtendedMediaItem_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
    End Sub

    Private Sub ucExtendedMediaItem_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles Me.GiveFeedback
        ' MouseDown resets this to zero; each feedback event adds one until it reaches
        ' DragStarted.
        If Me.DragStartCount < Me.DragStarted Then Me.DragStartCount += 1
    End Sub

    Private Sub ucExtendedMediaItem_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
    End Sub

    Public Function IsSameMedia(ByVal obj As Object) As Boolean
        ' Only the file name text is compared; obj must be a ucExtendedMediaItem or the cast
        ' throws.
        If CType(obj, QSPro7X_LD.ucExtendedMediaItem).lblFileName.Text = Me.lblFileName.Text Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
