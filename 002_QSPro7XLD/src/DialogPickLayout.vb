''' <summary>
''' Shows every layout with its preview so one can be picked by picture. The callers fill their own
''' layout boxes and select the returned template name in them.
''' </summary>
Public Class DialogPickLayout

    ''' <summary>
    ''' Set by ShowLayoutPicker before ShowDialog, because Load reads it to preselect an item.
    ''' </summary>
    Private mCurrentName As String = ""

    ''' <summary>
    ''' currentName is selected when the list opens. On OK, selectedName holds the template_name of
    ''' the picked layout.
    ''' </summary>
    Public Shared Function ShowLayoutPicker(ByVal currentName As String, ByRef selectedName As String) As DialogResult
        Dim dlg As New DialogPickLayout()
        dlg.mCurrentName = currentName
        Dim res As DialogResult = dlg.ShowDialog()
        If res = System.Windows.Forms.DialogResult.OK Then
            ' Tag holds the template name, and OK is only enabled with exactly one item selected,
            ' so index 0 exists; the selection must be read before Dispose below.
            selectedName = CType(dlg.ListView1.SelectedItems(0).Tag, String)
        End If
        dlg.Dispose()
        Return res
    End Function

    Private Sub DialogPickLayout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DTI As DTTemplateInfo = Main.DataManager.DataTableTemplateInfo
        ' Thumbnails are 160x90 pixels, a 16:9 ratio, at 32-bit colour.
        Dim il As New ImageList()
        il.ColorDepth = ColorDepth.Depth32Bit
        il.ImageSize = New Size(160, 90)
        Me.ListView1.LargeImageList = il

        Dim names As New List(Of String)
        For Each dr As DataRow In DTI.Table.Rows
            names.Add(CType(DTI.GetData(dr, DTTemplateInfo.cIndex.template_name, ""), String))
        Next
        ' Names are sorted first, so the list is alphabetical whatever order the rows are stored
        ' in.
        names.Sort()

        For Each nm As String In names
            ' Rows.Find looks the name up by primary key, which requires template_name to be the
            ' table's key.
            Dim dr As DataRow = DTI.Table.Rows.Find(nm)
            Dim img As Bitmap = PreviewManager.Instance.GetPreview(CType(DTI.GetData(dr, DTTemplateInfo.cIndex.preview_id, ""), String))
            ' A layout with no preview still gets a blank 160x90 image, which keeps each item's
            ' image index in step with the image list.
            If IsNothing(img) Then
                il.Images.Add(New Bitmap(160, 90))
            Else
                il.Images.Add(PreviewManager.ScaleImage(90, 160, img, True, Color.Black))
            End If
            ' Count - 1 is the index of the image added just above.
            Dim lvi As New ListViewItem(nm, il.Images.Count - 1)
            lvi.Tag = nm
            lvi.ToolTipText = CType(DTI.GetData(dr, DTTemplateInfo.cIndex.description, ""), String)
            Me.ListView1.Items.Add(lvi)
            ' If currentName matches no layout, nothing is selected and OK starts disabled.
            If nm = mCurrentName Then
                lvi.Selected = True
                lvi.EnsureVisible()
            End If
        Next
        Me.OK_Button.Enabled = (Me.ListView1.SelectedItems.Count = 1)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Me.OK_Button.Enabled = (Me.ListView1.SelectedItems.Count = 1)
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If Me.ListView1.SelectedItems.Count = 1 Then
            ' The OK handler is called directly, with the same single-selection rule that enables
            ' the OK button.
            OK_Button_Click(sender, e)
        End If
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
