''' <summary>
''' Lets the user replace the preview image of the first selected row in a DGVVideos grid.
''' ShowDialog picks that row, Load shows its current preview from column 11, and each click on the
''' generate button asks PreviewManager for a set of temporary previews built from column 1. Each
''' temporary preview is shown as a clickable thumbnail. Clicking a thumbnail or the current preview
''' copies its image and tag into pbNewPreview. OK saves only when pbNewPreview holds a different
''' image object: the temporary file is assigned through the manager, its name is written to column
''' 11, and the grid's changes are applied to the database. mPreviewSet tells the manager which set
''' to build and is shared by Load, the generate button and the thumbnail clearing.
''' </summary>
Public Class DialogPreviewGenerate
    ''' <summary>
    ''' After set index 8 the counter reaches this value, wraps to 0 and disables the button, so
    ''' sets 0 to 8 give nine sets per round.
    ''' </summary>
    Const MAX_PREVIEW_SET_INDEX As Integer = 9
    Private mFileName As String
    Public Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal value As String)
            mFileName = value
        End Set
    End Property

    Private mPreviewSource As String
    Public Property PreviewSource() As String
        Get
            Return mPreviewSource
        End Get
        Set(ByVal value As String)
            mPreviewSource = value
        End Set
    End Property


    Private mDR As DataRow
    Private mDGV As DGVVideos
    ''' <summary>
    ''' Starts at 0 on Load and goes up by one only after a set that produced at least one preview.
    ''' </summary>
    Private mPreviewSet As Integer 'generate 9 sets of previews

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim prvMgr As PreviewManager = PreviewManager.Instance 'in case image has changed. pbNewPreview holds temp name
        ' Load gives both boxes the same Image object, and clicking the current preview restores
        ' it, so equal references mean nothing new was picked and nothing is saved.
        If (Not ReferenceEquals(pbCurrentPreview.Image, pbNewPreview.Image)) Then
            Dim tag As PictureBoxTag
            tag = pbNewPreview.Tag
            Dim newName As String = prvMgr.AssignTempPreview(tag.tempFileName)
            If newName.Length <> 0 Then
                ' An empty name from the manager counts as failure and leaves the row unchanged.
                mDR(11) = newName
                Dim errMsg As String = ""
                If Not mDGV.CCMDT.ApplyChangesToDB(errMsg) Then
                    MessageBox.Show(errMsg)
                End If
            Else
                MessageBox.Show("Unable to save preview")
            End If
        End If
        ' The dialog closes with OK whichever branch ran; save errors surface only through the
        ' message boxes.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DialogPreviewGenerate_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Dim prvMgr As PreviewManager = PreviewManager.Instance
        pbCurrentPreview.Image = prvMgr.GetPreview(mDR(11)) 'nb may be more than 1 with this DR
        pbNewPreview.Image = pbCurrentPreview.Image

        ' Each load starts a fresh round at set 0 with no thumbnails.
        ClearThumbnails()
        mPreviewSet = 0
        btnGeneratePreviews.Text = "Generate Previews"
        btnGeneratePreviews.Enabled = True 'so they can regenerate

    End Sub

    ''' <summary>
    ''' Shadows the form's ShowDialog so the grid is passed in; with no selected rows the dialog is
    ''' never shown and Abort is returned.
    ''' </summary>
    Shadows Function ShowDialog(ByVal dgv As DGVVideos) As DialogResult
        Dim drs As List(Of DataRow) = dgv.GetSelectedRows
        If drs.Count <> 0 Then
            mDR = drs(0) 'use first row for now
        Else
            Return DialogResult.Abort
        End If

        mDGV = dgv
        Return MyBase.ShowDialog
    End Function

    Private Sub btnGeneratePreviews_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGeneratePreviews.Click
        GeneratePreviews()
    End Sub

    'disp preview in select area when click on preview
    Private Sub PictureBoxClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Attached to each thumbnail by AddHandler in GeneratePreviews, so the sender is always
        ' one of those picture boxes.
        Dim pb As PictureBox = sender
        Dim tag As PictureBoxTag = pb.Tag
        pbNewPreview.Image = pb.Image
        pbNewPreview.Tag = tag
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ClearThumbnails()
        btnGeneratePreviews.Enabled = True
    End Sub

    Private Sub ClearThumbnails()
        ' Controls are copied out first, because a disposed control leaves its parent's collection
        ' and would break a loop over it.
        Dim thumbs As New List(Of Control)
        For Each c As Control In FlowLayoutPanel1.Controls
            thumbs.Add(c)
        Next
        FlowLayoutPanel1.Controls.Clear()
        ' The images belong to the preview manager (a picked one becomes the video's preview), so
        ' only the picture boxes are disposed.
        For Each c As Control In thumbs
            c.Dispose()
        Next
    End Sub

    Private Sub pbCurrentPreview_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pbCurrentPreview.Click
        pbNewPreview.Image = pbCurrentPreview.Image
        pbNewPreview.Tag = pbCurrentPreview.Tag

    End Sub

    Private Sub GeneratePreviews()
        Dim prvMgr As PreviewManager = PreviewManager.Instance
        ' An empty list is the only failure signal checked.
        Dim lstTemp As List(Of String) = prvMgr.GeneratePreviews(mDR(1), mPreviewSet)

        If lstTemp.Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Failed to generate previews. Check previewer paths in Main->Setup", "")
            ' Stays disabled until btnClear re-enables it.
            btnGeneratePreviews.Enabled = False
            Exit Sub
        End If

        For Each tempFileName As String In lstTemp
            Dim tag As New PictureBoxTag 'for easy access
            tag.tempFileName = tempFileName
            Dim pb As New PictureBox
            pb.SizeMode = PictureBoxSizeMode.AutoSize
            pb.BackgroundImageLayout = ImageLayout.Center
            pb.Tag = tag
            AddHandler pb.Click, AddressOf PictureBoxClick
            pb.Image = prvMgr.GetTempPreview(tempFileName)
            FlowLayoutPanel1.Controls.Add(pb)
        Next

        ' Example: the first successful set moves 0 to 1 and renames the button; the ninth moves 8
        ' to 9, which wraps to 0.
        mPreviewSet += 1
        If mPreviewSet = 1 Then 're-use not generate
            btnGeneratePreviews.Text = "Generate More Previews"
        End If
        If mPreviewSet = MAX_PREVIEW_SET_INDEX Then
            mPreviewSet = 0
            btnGeneratePreviews.Enabled = False ''this is a lie, when they clear previews then can start again
        End If


    End Sub

    ''' <summary>
    ''' Carries the temporary file name from a thumbnail, through pbNewPreview, to AssignTempPreview
    ''' on OK.
    ''' </summary>
    Private Class PictureBoxTag
        Public tempIndex As Integer
        Public tempFileName As String
    End Class
End Class
