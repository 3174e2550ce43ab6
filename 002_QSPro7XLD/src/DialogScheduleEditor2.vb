''' <summary>
''' A modal dialog that edits one saved schedule project: its name, description, default playlist,
''' default layout and a grid of individual schedule entries. The two constructors record whether
''' the project is new, and ShowMakeCopy sets a copy flag before the form is shown. On Load, the
''' form builds a private working table and grid, fills both combo boxes and picks a free name. It
''' then either starts an empty project or deserializes the stored project string into grid rows.
''' GetWLP rebuilds the project from the combo selections and the serialized entry kept in column 7
''' of each row. On closing, that text is compared with savedWLPStr to detect unsaved changes, and
''' OK writes the name, description and serialized project into the schedule info table and then to
''' the database.
''' </summary>
Public Class DialogScheduleEditor2
    Implements IDGVEditor

    ''' <summary>
    ''' Combo box entry: Text is what the box displays, because the box shows ToString; Value is the
    ''' bare playlist or layout name that GetWLP stores in the project.
    ''' </summary>
    Private Class cbItem
        Public Text As String = ""
        Public Value As String = ""
        Public Overrides Function ToString() As String
            Return Text
        End Function
        Public Sub New(ByVal cbText As String, ByVal cbValue As String)
            Text = cbText
            Value = cbValue
        End Sub
    End Class
    Private Class cbItemComparer
        Implements IComparer(Of cbItem)
        ''' <summary>
        ''' Orders entries by their displayed text with the culture-aware String.Compare, so "name -
        ''' description" labels sort by name first.
        ''' </summary>
        Public Function Compare(ByVal li1 As cbItem, ByVal li2 As cbItem) As Integer Implements System.Collections.Generic.IComparer(Of cbItem).Compare
            Return String.Compare(li1.Text, li2.Text)
        End Function
    End Class

    Private Const MSG_NOTHING_TO_DELETE As String = "Please select item(s) to delete"
    Private Const MSG_NOTHING_TO_EDIT As String = "Please select item(s) to edit"

    Private mEditRowCaption As String = "Edit Schedule"
    Private mEditMultipleRowsCaption As String = "Edit Multiple Items"
    Private mCreateRowCaption As String = "New Schedule"
    Private mOkayToDeleteCaption As String = "Are you sure you want to delete the selected item(s)?"
    Private mNothingToDeleteCaption As String = MSG_NOTHING_TO_DELETE
    Private mNothingToEditCaption As String = MSG_NOTHING_TO_EDIT

    Dim mDataManager As DataManagerQS
    ''' <summary>
    ''' Row of the schedule info table being edited or copied; column 0 is the name, 1 the
    ''' description, 2 the serialized project. It is Nothing for a new item.
    ''' </summary>
    Dim schedRow As DataRow
    Dim bNewItem As Boolean
    Dim bCopyItem As Boolean '== true if schedRow is prefilled form with values from another schedule 

    ''' <summary>
    ''' Working table and grid for this dialog's entries only; nothing in them reaches the database
    ''' until ApplyUpdatesToDataTable serializes every row into the project string.
    ''' </summary>
    Private mDT As DTWebLoaderSchedule2
    Private mDGV As DGVWebLoaderSchedules2

    ''' <summary>
    ''' Serialized project as last loaded or saved; FormClosing compares it against GetWLP's current
    ''' serialization to decide whether to warn about unsaved changes.
    ''' </summary>
    Private savedWLPStr As String = ""

    Private mbAllowClose As Boolean = True
    Dim mFC As FileCopier = Nothing

    Dim mLayoutTempPaths As List(Of String)

    Public Sub New(ByVal dm As DataManagerQS)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _new(True, dm, Nothing)
    End Sub

    Public Sub New(ByVal dm As DataManagerQS, ByVal dr As DataRow)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _new(False, dm, dr)
    End Sub

    Sub _new(ByVal newItem As Boolean, ByVal dm As DataManagerQS, ByVal dr As DataRow)
        schedRow = dr
        mDataManager = dm
        bNewItem = newItem
        bCopyItem = False
    End Sub


    ''' <summary>
    ''' Closes only when saving succeeds; on failure ApplyUpdatesToDataTable has already shown its
    ''' message and the dialog stays open for correction.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If ApplyUpdatesToDataTable() Then
            DialogResult = DialogResult.OK
            Close()
        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ''' <summary>
    ''' Runs for OK, Cancel and the window's close box alike. After a successful OK, savedWLPStr
    ''' already equals the current serialization, so no prompt appears.
    ''' </summary>
    Private Sub DialogScheduleEditor_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Not mbAllowClose Then
            e.Cancel = True
            Exit Sub
        End If

        Dim res As DialogResult
        ' Example: adding one entry and then pressing Cancel makes the serialized text differ from
        ' the snapshot, so the user must confirm discarding; anything but OK keeps the form open.
        If GetWLP.Serialize <> savedWLPStr Then
            res = CodeProject.Dialog.MsgBox.Show("You have unsaved changes. Click OK to lose changes.", "", MessageBoxButtons.OKCancel)
            If res <> Windows.Forms.DialogResult.OK Then

                e.Cancel = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Order matters here: both combo boxes must be filled before NewProject or LoadFromDB select
    ''' items in them, and data binding starts only after the table holds its rows.
    ''' </summary>
    Private Sub DialogScheduleEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mDT = New DTWebLoaderSchedule2()
        mDGV = New DGVWebLoaderSchedules2(Me.DataGridView1, mDT)

        mDGV.DGV.Dock = DockStyle.None


        ' Grid edit, delete and copy actions arrive through these events rather than through the
        ' IDGVEditor members below.
        AddHandler mDGV.EditEvent, AddressOf Me.ScheduleEditEvent
        AddHandler mDGV.DeleteEvent, AddressOf Me.ScheduleDeleteEvent
        AddHandler mDGV.CopyEvent, AddressOf Me.ScheduleCopyEvent

        Dim bEditRow As Boolean = False
        FillDefaultPLList()
        FillDefaultLayoutList()
        Dim theItemName As String = ""
        ' Finds the first free default name by probing the schedule table's primary key; if
        ' "Schedule 1" and "Schedule 2" exist, nn reaches 3 and the name becomes "Schedule 3".
        If bNewItem = True Then
            Dim bContinue As Boolean = True
            Dim nn As Integer = 0
            Do
                nn += 1
                theItemName = String.Format("Schedule {0}", nn)
                If IsNothing(mDataManager.DataTableScheduleInfo2().Table.Rows.Find(theItemName)) Then
                    bContinue = False
                End If
            Loop While bContinue
        ElseIf bCopyItem Then
            Dim original_name = schedRow.Item(0)
            Dim bContinue As Boolean = True
            Dim nn As Integer = 0
            Do
                nn += 1
                ' For a source named "Morning" this tries "Copy 1 of Morning", then "Copy 2 of
                ' Morning", and so on until the key lookup finds no row.
                theItemName = String.Format("Copy {0} of {1}", nn, original_name)
                If IsNothing(mDataManager.DataTableScheduleInfo2().Table.Rows.Find(theItemName)) Then
                    bContinue = False
                End If
            Loop While bContinue
        Else
            bEditRow = True
            theItemName = schedRow.Item(0)
        End If

        tbScheduleName.Text = theItemName
        ' A copy uses the create caption because OK adds it as a new row instead of updating the
        ' source row.
        If bNewItem Or bCopyItem Then
            Me.Text = Me.CreateRowCaption
        ElseIf bEditRow Then
            Me.Text = Me.EditRowCaption
        Else
            Me.Text = Me.EditMultipleRowsCaption
        End If

        ' bNewItem is False for copies too, so a copy starts with the source row's description
        ' and, via LoadFromDB, its entries.
        If bNewItem = False Then
            Me.tbDescription.Text = schedRow.Item(1)
        End If


        If bNewItem = True Then
            NewProject()
        Else
            LoadFromDB()
        End If
        mDGV.StartDataBinding()
    End Sub

    ''' <summary>
    ''' Lists every playlist as "name - description", or just the name when the description is
    ''' empty, sorted by that label.
    ''' </summary>
    Private Sub FillDefaultPLList()

        Dim dm = Main.DataManager
        Dim lItems As New List(Of cbItem)

        cbDefaultPL.Items.Clear()

        'add all Playlists to combobox
        For Each dr As DataRow In dm.DataTablePlaylistInfo.Table.Rows
            Dim name As String = dm.DataTablePlaylistInfo.GetData(dr, 0, "?")
            Dim desc As String = dm.DataTablePlaylistInfo.GetData(dr, 1, "")
            If desc.Length <> 0 Then
                desc = name & " - " & desc
            Else
                desc = name
            End If
            lItems.Add(New cbItem(desc, name))
        Next
        Dim itmComparer As New cbItemComparer()
        lItems.Sort(itmComparer)
        lItems.Insert(0, New cbItem("<none>", "<none>"))
        cbDefaultPL.Items.AddRange(lItems.ToArray())
        If cbDefaultPL.Items.Count <> 0 Then
            cbDefaultPL.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' Same construction as FillDefaultPLList, applied to the layout templates.
    ''' </summary>
    Private Sub FillDefaultLayoutList()
        Dim dm = Main.DataManager
        Dim lItems As New List(Of cbItem)

        cbDefaultLayout.Items.Clear()

        For Each dr As DataRow In dm.DataTableTemplateInfo.Table.Rows

            Dim name As String = dm.DataTableTemplateInfo.GetData(dr, 0, "?")
            Dim desc As String = dm.DataTableTemplateInfo.GetData(dr, 1, "")
            If desc.Length <> 0 Then
                desc = name & " - " & desc
            Else
                desc = name
            End If

            lItems.Add(New cbItem(desc, name))
        Next
        Dim itmComparer As New cbItemComparer()
        lItems.Sort(itmComparer)

        lItems.Insert(0, New cbItem("<none>", "<none>"))
        cbDefaultLayout.Items.AddRange(lItems.ToArray())
        If cbDefaultLayout.Items.Count <> 0 Then
            cbDefaultLayout.SelectedIndex = 0
        End If

    End Sub

    Private Sub btnAddSingleSchedule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSingle.Click

        Dim sched As New WLPSchedule2
        Dim res As DialogResult
        Dim row As DataRow

        'show dialog to create new calendar event
        res = DialogWLScheduleSingle.NewSchedule(sched)
        If res = Windows.Forms.DialogResult.OK Then

            ' New entries go to the end of the working table; AcceptChanges keeps its rows in a
            ' plain unchanged state, since only their contents are later serialized.
            row = mDT.Table.NewRow()
            SetScheduleRow(row, sched)
            mDT.Table.Rows.Add(row)
            mDT.Table.AcceptChanges()

        End If
    End Sub
    Private Sub btnAddDaily_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddDaily.Click

        Dim sched As New WLPSchedule2
        Dim res As DialogResult
        Dim row As DataRow

        'show dialog to create new daily schedule
        res = DialogWLScheduleDaily.NewSchedule(sched)
        If res = Windows.Forms.DialogResult.OK Then

            row = mDT.Table.NewRow()
            SetScheduleRow(row, sched)
            mDT.Table.Rows.Add(row)
            mDT.Table.AcceptChanges()


        End If

    End Sub
    ''' <summary>
    ''' Restores the form from schedRow: the description from column 1 and the whole project
    ''' deserialized from the text in column 2.
    ''' </summary>
    Private Sub LoadFromDB()
        tbDescription.Text = schedRow.Item(1)
        Dim schedStr As String = schedRow.Item(2)
        Dim wlp As WebLoaderProject2
        wlp = WebLoaderProject2.DeSerialize(schedStr)
        If IsNothing(wlp) Then
            CodeProject.Dialog.MsgBox.Show("Invalid data")
            ' Returning here leaves savedWLPStr empty, so closing the form afterwards will ask
            ' about unsaved changes.
            Return
        End If

        If wlp.default_pl.Length = 0 Then
            cbDefaultPL.SelectedIndex = 0
        Else
            Dim bUndefindedPL As Boolean = True
            For Each o As Object In cbDefaultPL.Items
                Dim itm As cbItem = DirectCast(o, cbItem)
                If itm.Value = wlp.default_pl Then
                    cbDefaultPL.SelectedItem = itm
                    bUndefindedPL = False
                    Exit For
                End If
            Next
            If bUndefindedPL Then
                CodeProject.Dialog.MsgBox.Show("Default playlist not found: " & wlp.default_pl, "")
                cbDefaultLayout.SelectedIndex = 0
            End If
        End If

        If wlp.default_layout.Length = 0 Then
            cbDefaultLayout.SelectedIndex = 0
        Else
            Dim bUndefindedLayout As Boolean = True

            For Each o As Object In cbDefaultLayout.Items
                Dim itm As cbItem = DirectCast(o, cbItem)

                If itm.Value = wlp.default_layout Then
                    cbDefaultLayout.SelectedItem = itm
                    bUndefindedLayout = False
                    Exit For
                End If
            Next
            If bUndefindedLayout Then
                CodeProject.Dialog.MsgBox.Show("Default layout not found: " & wlp.default_layout, "")
                cbDefaultLayout.SelectedIndex = 0
            End If
        End If

        ' Clears any previous rows, then adds one row per stored entry, each re-serialized into
        ' column 7 by SetScheduleRow.
        mDT.Table.Rows.Clear()
        mDT.Table.AcceptChanges()
        For Each sched As WLPSchedule2 In wlp.schedules
            Dim row As DataRow
            row = mDT.Table.NewRow()
            SetScheduleRow(row, sched)
            mDT.Table.Rows.Add(row)
            mDT.Table.AcceptChanges()
        Next


        ' The snapshot is the stored text as read, so the close check stays quiet only while
        ' re-serializing the loaded project yields identical text.
        savedWLPStr = schedStr

    End Sub

    ''' <summary>
    ''' Columns 1–4 hold values shown in the grid; column 7 holds the full serialized entry, which
    ''' is what edit, copy and save read back.
    ''' </summary>
    Private Function SetScheduleRow(ByRef row As DataRow, ByVal wlps As WLPSchedule2) As DataRow
        mDT.SetData(row, 1, wlps.schedule_type)
        mDT.SetData(row, 2, wlps.playlist_name)
        mDT.SetData(row, 3, wlps.layout_name)
        mDT.SetData(row, 4, wlps.start_time)

        mDT.SetData(row, 7, wlps.Serialize)
        Return row
    End Function

    ''' <summary>
    ''' Chooses the editor dialog from the entry's type, compared case-insensitively against
    ''' "calendar", "daily" and "event"; any other type opens nothing.
    ''' </summary>
    Private Sub ScheduleEditEvent(ByVal row As DataRow)
        Dim schedStr As String = mDT.GetData(row, 7, Nothing)
        Dim sched As WLPSchedule2 = WLPSchedule2.DeSerialize(schedStr)
        If IsNothing(sched) Then
            CodeProject.Dialog.MsgBox.Show("Error reading schedule data", "")
            Return
        End If

        Dim res As DialogResult

        ' The editor writes into a fresh sOut, and the row is rewritten only on OK, so a cancelled
        ' edit leaves the row untouched.
        Dim sOut As New WLPSchedule2
        If String.Compare(sched.schedule_type, "calendar", True) = 0 Then
            res = DialogWLScheduleSingle.EditSchedule(sched, sOut)
            If res = Windows.Forms.DialogResult.OK Then
                SetScheduleRow(row, sOut)
                mDT.Table.AcceptChanges()
            End If
        ElseIf String.Compare(sched.schedule_type, "daily", True) = 0 Then
            res = DialogWLScheduleDaily.EditSchedule(sched, sOut)
            If res = Windows.Forms.DialogResult.OK Then
                SetScheduleRow(row, sOut)
                mDT.Table.AcceptChanges()
            End If
        ElseIf String.Compare(sched.schedule_type, "event", True) = 0 Then
            res = DialogWLScheduleEvent.EditSchedule(sched, sOut)
            If res = Windows.Forms.DialogResult.OK Then
                SetScheduleRow(row, sOut)
                mDT.Table.AcceptChanges()
            End If
        End If

    End Sub
    Private Sub ScheduleDeleteEvent(ByVal row As DataRow)

        Dim res As DialogResult
        res = CodeProject.Dialog.MsgBox.Show(mDGV.DGV, "Are you sure you want to delete the selected item(s)?", "", MessageBoxButtons.YesNo)
        If res = Windows.Forms.DialogResult.Yes Then
            ' AcceptChanges after Delete removes the row from Rows entirely; a row left in the
            ' Deleted state would make GetWLP's read of column 7 throw.
            row.Delete()
            mDT.Table.AcceptChanges()
        End If
    End Sub
    ''' <summary>
    ''' Appends an exact duplicate of the entry at the end of the table; an entry that fails to
    ''' deserialize is reported and not copied.
    ''' </summary>
    Private Sub ScheduleCopyEvent(ByVal row As DataRow)
        Dim schedStr As String = mDT.GetData(row, 7, Nothing)
        Dim sched As WLPSchedule2 = WLPSchedule2.DeSerialize(schedStr)
        If IsNothing(sched) Then
            CodeProject.Dialog.MsgBox.Show("Error reading schedule data", "")
            Return
        End If


        Dim newRow As DataRow
        newRow = mDT.Table.NewRow()
        SetScheduleRow(newRow, sched)
        mDT.Table.Rows.Add(newRow)
        mDT.Table.AcceptChanges()

    End Sub


    Private Sub NewProject()
        cbDefaultLayout.SelectedIndex = 0
        cbDefaultPL.SelectedIndex = 0

        mDT.Table.Rows.Clear()
        mDT.Table.AcceptChanges()

        Dim str As WebLoaderProject2 = GetWLP()
        savedWLPStr = str.Serialize

    End Sub

    ''' <summary>
    ''' Builds the project from the combo boxes' Values and each row's column 7 text; both combo
    ''' boxes need a selection. It returns Nothing as soon as any row fails to deserialize.
    ''' </summary>
    Private Function GetWLP() As WebLoaderProject2
        Dim wlp As New WebLoaderProject2
        Dim itm As cbItem

        itm = DirectCast(cbDefaultPL.SelectedItem, cbItem)
        wlp.default_pl = itm.Value

        itm = DirectCast(cbDefaultLayout.SelectedItem, cbItem)
        wlp.default_layout = itm.Value

        For Each row As DataRow In mDT.Table.Rows
            Dim schedStr As String = mDT.GetData(row, 7, Nothing)
            Dim sched As WLPSchedule2 = WLPSchedule2.DeSerialize(schedStr)
            If IsNothing(sched) Then

                Return Nothing
            End If

            wlp.schedules.Add(sched)
        Next
        Return wlp
    End Function
    ''' <summary>
    ''' Not bound to any event; btnHelp_Click_1 handles the help button.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

#Region "IDGVEditor"
    ''' <summary>
    ''' Left empty; this dialog handles grid actions through the mDGV event handlers wired in Load.
    ''' </summary>
    Public Sub CreateRow(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.CreateRow


    End Sub

    Public Property CreateRowCaption() As String Implements IDGVEditor.CreateRowCaption
        Get
            Return mCreateRowCaption
        End Get
        Set(ByVal Value As String)
            mCreateRowCaption = Value
        End Set
    End Property

    Public Sub DeleteAllRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.DeleteAllRows


    End Sub

    ''' <summary>
    ''' Reselects exactly the rows passed in, so DGVEditor._DeleteSelectedRows acts on them, after
    ''' the user confirms with Yes.
    ''' </summary>
    Public Sub DeleteRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.DeleteRows
        Dim DGV As DGVSchedules2 = DirectCast(CDGV, DGVSchedules2)

        CDGV.SelectNone()
        For Each dgvr As DataGridViewRow In RowsToDelete
            dgvr.Selected = True
        Next

        If CDGV.GetSelectedRows().Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, mNothingToDeleteCaption, "")
        ElseIf CodeProject.Dialog.MsgBox.Show(Me, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            Return
        End If

        DGVEditor._DeleteSelectedRows(DGV)

        'make changes permanent in CDGV's ZENVAFENDataTable:
        Dim sErr As String
        sErr = ""
        ' If the database write fails, RejectChanges undoes the table's pending changes, bringing
        ' the deleted rows back.
        If Not CDGV.CCMDT.ApplyChangesToDB(sErr) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & sErr, "")
            CDGV.CCMDT.Table.RejectChanges()
            Exit Sub
        End If
    End Sub

    Public Sub DeleteSelectedRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.DeleteSelectedRows

    End Sub

    Public Sub EditAllRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.EditAllRows

    End Sub

    Public Property EditMultipleRowsCaption() As String Implements IDGVEditor.EditMultipleRowsCaption
        Get
            Return mEditMultipleRowsCaption
        End Get
        Set(ByVal Value As String)
            mEditMultipleRowsCaption = Value
        End Set
    End Property

    Public Property EditRowCaption() As String Implements IDGVEditor.EditRowCaption
        Get
            Return mEditRowCaption
        End Get
        Set(ByVal Value As String)
            mEditRowCaption = Value
        End Set
    End Property

    Public Property NothingToDeleteCaption() As String
        Get
            Return mNothingToDeleteCaption
        End Get
        Set(ByVal Value As String)
            mNothingToDeleteCaption = Value
        End Set
    End Property

    Public Property NothingToEditCaption() As String
        Get
            Return mNothingToEditCaption
        End Get
        Set(ByVal Value As String)
            mNothingToEditCaption = Value
        End Set
    End Property

    Public Sub EditRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView, ByVal RowsToEdit As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) Implements IDGVEditor.EditRows

    End Sub

    Public Sub EditSelectedRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView) Implements IDGVEditor.EditSelectedRows

    End Sub


    ''' <summary>
    ''' Same sequence as DeleteRows, but messages are owned by the grid, and it reports False when
    ''' the user declines or the database write fails and True otherwise.
    ''' </summary>
    Public Function DeleteSchedRows(ByVal CDGV As TorriLix.ZENVAFENDataGridView, ByVal RowsToDelete As System.Collections.Generic.List(Of System.Windows.Forms.DataGridViewRow)) As Boolean
        Dim DGV As DGVSchedules2 = DirectCast(CDGV, DGVSchedules2)

        CDGV.SelectNone()
        For Each dgvr As DataGridViewRow In RowsToDelete
            dgvr.Selected = True
        Next

        If CDGV.GetSelectedRows().Count = 0 Then
            CodeProject.Dialog.MsgBox.Show(CDGV.DGV, mNothingToDeleteCaption, "")
        ElseIf CodeProject.Dialog.MsgBox.Show(CDGV.DGV, mOkayToDeleteCaption, "", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
            Return False
        End If

        DGVEditor._DeleteSelectedRows(DGV)

        'make changes permanent in CDGV's ZENVAFENDataTable:
        Dim sErr As String
        sErr = ""
        If Not CDGV.CCMDT.ApplyChangesToDB(sErr) Then
            CodeProject.Dialog.MsgBox.Show(Me, "Database error!" & sErr, "")
            CDGV.CCMDT.Table.RejectChanges()
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Validates the name, builds the serialized project and writes it into the schedule info
    ''' table, then to the database; it returns True only when all of that succeeds.
    ''' </summary>
    Public Function ApplyUpdatesToDataTable() As Boolean
        Dim newName As String

        ' Trimmed name is written back to the text box, so "  Morning " is saved and shown as
        ' "Morning".
        newName = tbScheduleName.Text.Trim
        If Not String.Compare(tbScheduleName.Text, newName) = 0 Then
            tbScheduleName.Text = newName
        End If

        newName = tbScheduleName.Text

        If newName.Length = 0 Then
            CodeProject.Dialog.MsgBox.Show(Me, "Please enter a schedule name", "")
            Return False
        End If

        ' Names must pass Util.IsFileNameValid; the message lists the characters the user is told
        ' to avoid.
        If Not Util.IsFileNameValid(newName) Then
            Dim msg As String
            msg = String.Format("Invalid characters in schedule name. Please rename.{0} Characters ' & ;, \ / : * ? "" < > | are not allowed.", vbCrLf)
            CodeProject.Dialog.MsgBox.Show(Me, msg, "")
            Return False
        End If

        ' New items and copies must not take a name already present as a key in the schedule
        ' table.
        If bNewItem Or bCopyItem Then    'new item
            If Not IsNothing(mDataManager.DataTableScheduleInfo2.Table.Rows.Find(newName)) Then
                CodeProject.Dialog.MsgBox.Show(Me, "Scehdule name " & newName & " already exists. Please choose a different name", "")
                Return False
            End If
        End If

        'get xml data
        Dim wlpStr As String = GetWLP.Serialize()

        'update table

        Dim r As DataRow
        If bNewItem Or bCopyItem Then   'new item
            r = mDataManager.DataTableScheduleInfo2.Table.NewRow
            r(0) = tbScheduleName.Text
            r(1) = tbDescription.Text
            r(2) = wlpStr

            mDataManager.DataTableScheduleInfo2.Table.Rows.Add(r)

        Else
            ' An existing item is checked for a clash only when its name actually changes, so
            ' keeping its own name never collides with itself.
            If Not String.Compare(mDataManager.DataTableScheduleInfo2.GetData(schedRow, 0, ""), newName) = 0 Then  'name changed

                If Not IsNothing(mDataManager.DataTableScheduleInfo2.Table.Rows.Find(newName)) Then
                    CodeProject.Dialog.MsgBox.Show(Me, "Playlist name " & newName & " already exists. Please choose a different name", "")
                    Return False
                End If
                mDataManager.DataTablePlaylistInfo.SetData(schedRow, 0, newName)
            End If

            mDataManager.DataTableScheduleInfo2.SetData(schedRow, 1, tbDescription.Text)
            mDataManager.DataTableScheduleInfo2.SetData(schedRow, 2, wlpStr)

        End If


        Dim sErr As String
        sErr = ""


        ' On a database error, RejectChanges rolls back every pending change in the schedule table
        ' and the dialog stays open; on success, the snapshot is updated so closing does not
        ' prompt.
        If Not mDataManager.DataTableScheduleInfo2.ApplyChangesToDB(sErr) Then
            CodeProject.Dialog.MsgBox.Show(Me, "database error! " & sErr, "")
            mDataManager.DataTableScheduleInfo2.Table.RejectChanges()
            Return False
        End If
        savedWLPStr = wlpStr
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Opens the editor on the source row and sets bCopyItem before ShowDialog, so Load sees the
    ''' flag, names the copy and loads the source's entries, and OK adds a new row.
    ''' </summary>
    Public Shared Function ShowMakeCopy(ByVal dm As DataManagerQS, ByVal rowToCopy As DataRow) As DialogResult
        Dim d As New DialogScheduleEditor2(dm, rowToCopy)
        d.bCopyItem = True
        Dim res As DialogResult = d.ShowDialog()
        Return res

    End Function

    ''' <summary>
    ''' Opens the layout picker on the current default; if the returned name matches no item's
    ''' Value, the selection stays as it was.
    ''' </summary>
    Private Sub btnPick_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPick.Click
        Dim returnLayoutName As String = ""
        If DialogPickLayout.ShowLayoutPicker(DirectCast(cbDefaultLayout.SelectedItem, cbItem).Value, returnLayoutName) = Windows.Forms.DialogResult.OK Then
            For n As Integer = 0 To cbDefaultLayout.Items.Count - 1
                If DirectCast(cbDefaultLayout.Items(n), cbItem).Value = returnLayoutName Then
                    cbDefaultLayout.SelectedIndex = n
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Opens the schedules help page; Path.Combine joins the folder and file with the platform's
    ''' path separator.
    ''' </summary>
    Private Sub btnHelp_Click_1(sender As System.Object, e As System.EventArgs) Handles btnHelp.Click
        HelpManager.ShowHelp(System.IO.Path.Combine("schedules", "index.html"))
    End Sub
End Class
