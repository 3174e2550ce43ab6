Imports TorriLix

''' <summary>
''' Creates or edits one row of tbl_channel_info, and deletes channel rows for the Channels panel.
''' The type is stored as the name of a DTChannelInfo.Channel_Types member, which the playlist
''' editor compares against.
''' </summary>
Public Class DialogChannelEditor

    Private Const MSG_NOTHING_TO_DELETE As String = "Please select item(s) to delete"
    Private mOkayToDeleteCaption As String = "Are you sure you want to delete the selected item(s)?"

    ''' <summary>
    ''' This manager gives access to the channel table that every lookup, insert and update in this
    ''' dialog goes through.
    ''' </summary>
    Private mDataManager As DataManagerQS
    ''' <summary>
    ''' This is the row being edited; it is Nothing when the dialog creates a new channel.
    ''' </summary>
    Private chrow As DataRow
    ''' <summary>
    ''' This flag decides both what Load fills in and whether ApplyUpdatesToDataTable adds a row or
    ''' updates chrow.
    ''' </summary>
    Private bNewItem As Boolean

    Public Sub New(ByVal dm As DataManagerQS)
        Me.InitializeComponent()
        Me._new(True, dm, Nothing)
    End Sub

    Public Sub New(ByVal dm As DataManagerQS, ByVal dr As DataRow)
        Me.InitializeComponent()
        Me._new(False, dm, dr)
    End Sub

    ''' <summary>
    ''' Both constructors end here. The combo holds the enum names in declaration order, so index 0
    ''' is the first Channel_Types member, which Load falls back to.
    ''' </summary>
    Private Sub _new(ByVal newItem As Boolean, ByVal dm As DataManagerQS, ByVal dr As DataRow)
        Me.mDataManager = dm
        Me.chrow = dr
        Me.bNewItem = newItem
        For Each ct As String In [Enum].GetNames(GetType(DTChannelInfo.Channel_Types))
            Me.cboxChannelType.Items.Add(ct)
        Next
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Me.ApplyUpdatesToDataTable Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' A new channel gets the first free "Channel N" and the Tuner type.
    ''' </summary>
    Private Sub DialogChannelEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DTC As DTChannelInfo = Me.mDataManager.DataTableChannelInfo
        If Me.bNewItem Then
            Dim chname As String = ""
            Dim n As Integer = 0
            ' Rows.Find looks up the table's primary key, and n counts up from 1 until no row has
            ' the name. If only "Channel 2" exists, the result is "Channel 1"; with channels 1 and
            ' 2 present, it is "Channel 3".
            Do
                n += 1
                chname = String.Format("Channel {0}", n)
            Loop Until IsNothing(DTC.Table.Rows.Find(chname))
            Me.tbChannelName.Text = chname
            Me.cboxChannelType.SelectedItem = DTChannelInfo.Channel_Types.Tuner.ToString
            Me.Text = "New Channel"
        Else
            Me.tbChannelName.Text = CType(DTC.GetData(Me.chrow, DTChannelInfo.cIndex.channel_name, ""), String)
            ' A stored type that is not one of the enum names matches no item and leaves
            ' SelectedIndex at -1, which the check below repairs.
            Me.cboxChannelType.SelectedItem = CType(DTC.GetData(Me.chrow, DTChannelInfo.cIndex.channel_type, ""), String)
            Me.tbDescription.Text = CType(DTC.GetData(Me.chrow, DTChannelInfo.cIndex.description, ""), String)
            Me.tbChannelData.Text = CType(DTC.GetData(Me.chrow, DTChannelInfo.cIndex.channel_data, ""), String)
            Me.Text = "Edit Channel"
        End If
        If Me.cboxChannelType.SelectedIndex < 0 Then
            Me.cboxChannelType.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Checks the name (not empty, no path-invalid characters or any of &amp; ' ; , and unique) and
    ''' writes the row. It returns False to keep the dialog open.
    ''' </summary>
    Public Function ApplyUpdatesToDataTable() As Boolean
        Dim DTC As DTChannelInfo = Me.mDataManager.DataTableChannelInfo
        Dim chname As String = Me.tbChannelName.Text.Trim
        ' Writing the trimmed name back shows the user exactly the text that is checked and saved.
        Me.tbChannelName.Text = chname

        If chname.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a channel name", "")
            Return False
        End If

        ' Path-invalid characters and & ' ; , are all refused. For example, "News, Local" fails
        ' because of its comma.
        Dim invalidList As New List(Of Char)
        invalidList.AddRange(System.IO.Path.GetInvalidPathChars)
        invalidList.AddRange(New Char() {"&"c, "'"c, ";"c, ","c})
        If chname.IndexOfAny(invalidList.ToArray) >= 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Channel name has unsupported characters, please rename.", "Unsupported Characters")
            Return False
        End If

        ' When editing, the row's current name is exempt from the duplicate check, so saving
        ' without a rename does not find the row itself.
        Dim oldName As String = ""
        If Not Me.bNewItem Then
            oldName = CType(DTC.GetData(Me.chrow, DTChannelInfo.cIndex.channel_name, ""), String)
        End If
        If chname <> oldName AndAlso Not IsNothing(DTC.Table.Rows.Find(chname)) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Channel name " & chname & " already exists. Please choose a different name", "")
            Return False
        End If

        If Me.bNewItem Then
            ' A new row is filled and added to the table; nothing reaches the database until
            ' ApplyChangesToDB below.
            Dim dr As DataRow = DTC.Table.NewRow()
            dr(DTChannelInfo.cIndex.channel_name) = chname
            dr(DTChannelInfo.cIndex.channel_type) = Me.cboxChannelType.Text
            dr(DTChannelInfo.cIndex.description) = Me.tbDescription.Text
            dr(DTChannelInfo.cIndex.channel_data) = Me.tbChannelData.Text.Trim
            DTC.Table.Rows.Add(dr)
        Else
            ' The key column is only written when the name actually changed.
            If chname <> oldName Then
                DTC.SetData(Me.chrow, DTChannelInfo.cIndex.channel_name, chname)
            End If
            DTC.SetData(Me.chrow, DTChannelInfo.cIndex.channel_type, Me.cboxChannelType.Text)
            DTC.SetData(Me.chrow, DTChannelInfo.cIndex.description, Me.tbDescription.Text)
            DTC.SetData(Me.chrow, DTChannelInfo.cIndex.channel_data, Me.tbChannelData.Text.Trim)
        End If

        Dim errstr As String = ""
        ' On failure, RejectChanges rolls back every pending change in the table, not only this
        ' row. The table then matches the database again, and the False result keeps the dialog
        ' open.
        If Not DTC.ApplyChangesToDB(errstr) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & errstr, "")
            DTC.Table.RejectChanges()
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' This returns False when the user declines or the database write fails, and True otherwise.
    ''' </summary>
    Public Function DeleteChannelRows(ByVal CDGV As DGVChannels, ByVal RowsToDelete As List(Of DataGridViewRow)) As Boolean
        ' The grid selection is replaced by exactly the passed rows, so the count and the delete
        ' below act on those rows only.
        CDGV.SelectNone()
        For Each dgvr As DataGridViewRow In RowsToDelete
            dgvr.Selected = True
        Next

        ' An empty list shows a notice and returns False, the same result as declining the
        ' confirmation.
        If CDGV.GetSelectedRows().Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(CDGV.DGV, MSG_NOTHING_TO_DELETE, "")
            Return False
        ElseIf CodeProject.Dialog.MsgBox.Show(CDGV.DGV, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> System.Windows.Forms.DialogResult.Yes Then
            Return False
        End If

        DGVEditor._DeleteSelectedRows(CDGV)

        Dim sErr As String = ""
        ' A failed write is rolled back with RejectChanges, so the rows reappear in the table.
        If Not CDGV.CCMDT.ApplyChangesToDB(sErr) Then
            CodeProject.Dialog.MsgBox.Show(CDGV.DGV, "Database error!" & sErr, "")
            CDGV.CCMDT.Table.RejectChanges()
            Return False
        End If
        Return True
    End Function

End Class
