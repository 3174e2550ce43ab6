''' <summary>
''' Shows the DataTable held by a ZENVAFENDataTable in a WinForms DataGridView, with the grid's
''' columns described by a list of ColDescriptor objects. A subclass calls the Add*Column methods to
''' build mCols in display order, then InitDGV turns each descriptor into a grid column, binds the
''' grid to the table and sets mDView to the table's DefaultView. The filter, sort and row-list
''' methods work through mDView, so they need InitDGV to have run first. When a checkbox column was
''' described, a SelectionChanged handler keeps each row's checkbox equal to its selection state.
''' The selection colours captured at construction let SelectionHighLight switch the selection
''' highlight off and back on.
''' </summary>
Public Class ZENVAFENDataGridView
    ''' <summary>
    ''' Fixed grid column names for the checkbox, edit and delete columns. DGV_SelectionChanged
    ''' finds the checkbox cell of a row by SELECT_BOX_NAME, so that name must match the one InitDGV
    ''' gives the checkbox column.
    ''' </summary>
    Protected Const SELECT_BOX_NAME As String = "dgvselectbox"
    Protected Const EDIT_BUTTON_NAME As String = "dgveditbutton"
    Protected Const DELETE_BUTTON_NAME As String = "dgvdeletebutton"

    ''' <summary>
    ''' InitDGV picks the WinForms column class from this value. db and dbimage bind to the table
    ''' field named by dbName, while image and fixedimage use dbName only as the grid column's name.
    ''' </summary>
    Public Enum CCMDGVColumnType
        db
        checkbox
        editButton
        deleteButton
        dbimage
        image
        fixedimage
        customButton
    End Enum
    ''' <summary>
    ''' The Add methods give db columns cpReadWrite and every other kind cpDisallow.
    ''' </summary>
    Public Enum CCMDGVCreateOpts
        cpReadOnly
        cpReadWrite
        cpDisallow
    End Enum

    ''' <summary>
    ''' As with the create option, db columns get mpReadWrite and every other kind gets mpDisallow.
    ''' </summary>
    Public Enum CCMDGVModifyOpts
        mpReadOnly
        mpReadWrite
        mpDisallow
    End Enum

    ''' <summary>
    ''' The Add methods set Prompt to the header text, except for the image kinds, which keep the
    ''' empty default.
    ''' </summary>
    Public Class EditParameters
        Public Prompt As String = ""
        Public modifyOpt As CCMDGVModifyOpts = CCMDGVModifyOpts.mpReadWrite
        Public createOpt As CCMDGVCreateOpts = CCMDGVCreateOpts.cpReadWrite
        Public DisableMultipleEdit As Boolean = False
        Public EditControl As ICDGVEditControl = Nothing
        Public DefaultValue As Object = Nothing
        Public Validator As ICDGVValidator = Nothing
    End Class
    Public Class FormatParameters
        Public CellFormat As String = ""
    End Class
    ''' <summary>
    ''' One descriptor per column. The order of mCols is the order in which InitDGV adds the grid
    ''' columns.
    ''' </summary>
    Public Class ColDescriptor
        Public dbName As String
        Public dbTable As String
        Public HeaderText As String
        Public visible As Boolean = True
        Public FillWeight As Integer
        Public colType As CCMDGVColumnType
        Public ep As New EditParameters
        Public fp As New FormatParameters
        Public Image As System.Drawing.Image
        Public typeDataTag As Object      ' for things like custom buttons, the custom object 
    End Class
    ''' <summary>
    ''' Stored in ColDescriptor.typeDataTag for customButton columns and cast back by InitDGV.
    ''' </summary>
    Private Class TypeDataCustomButton
        Public ButtonLabel As String = ""
        Public ColumnName As String = ""
    End Class

    ''' <summary>
    ''' Captured once in CommonNew from the grid present at construction.
    ''' </summary>
    Protected mOriginalDefaultCellForeColor As System.Drawing.Color
    Protected mOriginalDefaultCellBackColor As System.Drawing.Color
    Public Event TableUpdated(zenvafenDT As ZENVAFENDataTable)
    Protected mCols As List(Of ColDescriptor)
    Protected mDGV As DataGridView
    ''' <summary>
    ''' Set only by InitDGV. ApplyFilter, ApplySort, ClearFilter, GetAllRowsAsFiltered and
    ''' StartDataBinding all dereference it.
    ''' </summary>
    Protected mDView As DataView
    Protected mCCMDT As ZENVAFENDataTable
    ''' <summary>
    ''' Set by AddCheckBoxColumn. It decides whether InitDGV attaches DGV_SelectionChanged, and that
    ''' handler returns at once while it is False.
    ''' </summary>
    Protected mHasSelectBox As Boolean = False

    ''' <summary>
    ''' Private, so callers must use a constructor that supplies a table.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Replacing the grid here does not rerun CommonNew or InitDGV. The captured selection colours
    ''' and the built columns stay as they were for the earlier grid.
    ''' </summary>
    Public Property DGV() As DataGridView
        Set(value As DataGridView)
            mDGV = value
        End Set
        Get
            Return mDGV
        End Get
    End Property
    Public ReadOnly Property CCMDT() As ZENVAFENDataTable
        Get
            Return mCCMDT
        End Get
    End Property
    Public ReadOnly Property Cols() As List(Of ColDescriptor)
        Get
            Return mCols
        End Get
    End Property
    Public Sub New(dgv As DataGridView, baseTable As ZENVAFENDataTable)
        mDGV = dgv
        mCCMDT = baseTable
        CommonNew()
    End Sub
    ''' <summary>
    ''' Creates its own grid, which the caller reaches through DGV to place on a form. InitDGV docks
    ''' it to fill its parent.
    ''' </summary>
    Public Sub New(baseTable As ZENVAFENDataTable)
        mDGV = New DataGridView
        mCCMDT = baseTable
        CommonNew()
    End Sub
    ''' <summary>
    ''' The default selection colours are captured here, before any change to SelectionHighLight, so they
    ''' can be restored later. DGV must already be set because this reads its style.
    ''' </summary>
    Private Sub CommonNew()
        mCols = New List(Of ColDescriptor)
        mHasSelectBox = False
        mOriginalDefaultCellForeColor = DGV.DefaultCellStyle.SelectionForeColor
        mOriginalDefaultCellBackColor = DGV.DefaultCellStyle.SelectionBackColor
    End Sub
    ''' <summary>
    ''' Appends a visible, bound column. The returned descriptor can still be changed, for example
    ''' fp.CellFormat, because InitDGV only reads the descriptors when it runs; changes made after
    ''' InitDGV do not reach the grid.
    ''' </summary>
    Protected Function AddDBColumn(dbName As String, dbTable As String, HeaderText As String, Optional ByVal FillWeight As Integer = 100) As ColDescriptor
        Dim cd As New ColDescriptor
        cd.dbName = dbName
        cd.dbTable = dbTable
        cd.HeaderText = HeaderText
        cd.visible = True
        cd.FillWeight = FillWeight
        cd.colType = CCMDGVColumnType.db
        cd.ep.Prompt = HeaderText
        cd.ep.createOpt = CCMDGVCreateOpts.cpReadWrite
        cd.ep.modifyOpt = CCMDGVModifyOpts.mpReadWrite
        mCols.Add(cd)
        Return cd
    End Function
    ''' <summary>
    ''' Same as AddDBColumn but not visible. The grid still gets the bound column, so its cells
    ''' carry the field's value.
    ''' </summary>
    Protected Function AddHiddenDBColumn(dbName As String, dbTable As String, HeaderText As String, Optional ByVal FillWeight As Integer = 100) As ColDescriptor
        Dim cd As New ColDescriptor
        cd.dbName = dbName
        cd.dbTable = dbTable
        cd.HeaderText = HeaderText
        cd.visible = False
        cd.FillWeight = FillWeight
        cd.colType = CCMDGVColumnType.db
        cd.ep.Prompt = HeaderText
        cd.ep.createOpt = CCMDGVCreateOpts.cpReadWrite
        cd.ep.modifyOpt = CCMDGVModifyOpts.mpReadWrite
        mCols.Add(cd)
        Return cd
    End Function
    ''' <summary>
    ''' Marks the grid as having a select box. The column is unbound, and DGV_SelectionChanged
    ''' drives its values from row selection.
    ''' </summary>
    Protected Function AddCheckBoxColumn(HeaderText As String, Optional ByVal visible As Boolean = True, Optional ByVal FillWeight As Integer = 100) As ColDescriptor
        mHasSelectBox = True
        Dim cd As New ColDescriptor
        cd.dbName = ""
        cd.dbTable = ""
        cd.HeaderText = HeaderText
        cd.visible = visible
        cd.FillWeight = FillWeight
        cd.colType = CCMDGVColumnType.checkbox
        cd.ep.Prompt = HeaderText
        cd.ep.createOpt = CCMDGVCreateOpts.cpDisallow
        cd.ep.modifyOpt = CCMDGVModifyOpts.mpDisallow
        mCols.Add(cd)
        Return cd
    End Function
    ''' <summary>
    ''' The buttons always read "edit" (set in InitDGV); HeaderText only labels the column header.
    ''' </summary>
    Protected Function AddEditButtonColumn(HeaderText As String, Optional ByVal visible As Boolean = True, Optional ByVal FillWeight As Integer = 100) As ColDescriptor
        Dim cd As New ColDescriptor
        cd.dbName = ""
        cd.dbTable = ""
        cd.HeaderText = HeaderText
        cd.visible = visible
        cd.FillWeight = FillWeight
        cd.colType = CCMDGVColumnType.editButton
        cd.ep.Prompt = HeaderText
        cd.ep.createOpt = CCMDGVCreateOpts.cpDisallow
        cd.ep.modifyOpt = CCMDGVModifyOpts.mpDisallow
        mCols.Add(cd)
        Return cd
    End Function
    Protected Function AddDeleteButtonColumn(HeaderText As String, Optional ByVal visible As Boolean = True, Optional ByVal FillWeight As Integer = 100) As ColDescriptor
        Dim cd As New ColDescriptor
        cd.dbName = ""
        cd.dbTable = ""
        cd.HeaderText = HeaderText
        cd.visible = visible
        cd.FillWeight = FillWeight
        cd.colType = CCMDGVColumnType.deleteButton
        cd.ep.Prompt = HeaderText
        cd.ep.createOpt = CCMDGVCreateOpts.cpDisallow
        cd.ep.modifyOpt = CCMDGVModifyOpts.mpDisallow
        mCols.Add(cd)
        Return cd
    End Function

    ''' <summary>
    ''' colName becomes the grid column's Name, and ButtonText becomes the label shown on every
    ''' button in the column.
    ''' </summary>
    Protected Function AddCustomButtonColumn(HeaderText As String, ButtonText As String, colName As String, Optional ByVal visible As Boolean = True, Optional ByVal FillWeight As Integer = 100) As ColDescriptor
        Dim cd As New ColDescriptor
        cd.dbName = ""
        cd.dbTable = ""
        cd.HeaderText = HeaderText
        cd.visible = visible
        cd.FillWeight = FillWeight
        cd.colType = CCMDGVColumnType.customButton
        cd.ep.Prompt = HeaderText
        cd.ep.createOpt = CCMDGVCreateOpts.cpDisallow
        cd.ep.modifyOpt = CCMDGVModifyOpts.mpDisallow
        Dim ButtonData As New TypeDataCustomButton
        ButtonData.ButtonLabel = ButtonText
        ButtonData.ColumnName = colName
        cd.typeDataTag = ButtonData
        mCols.Add(cd)
        Return cd
    End Function
    ''' <summary>
    ''' Bound image column. No prompt is set, so ep.Prompt keeps its empty default.
    ''' </summary>
    Protected Function AddDBImageColumn(dbName As String, dbTable As String, HeaderText As String, Optional ByVal FillWeight As Integer = 100) As ColDescriptor
        Dim cd As New ColDescriptor
        cd.dbName = dbName
        cd.dbTable = dbTable
        cd.HeaderText = HeaderText
        cd.visible = True
        cd.FillWeight = FillWeight
        cd.colType = CCMDGVColumnType.dbimage
        cd.ep.createOpt = CCMDGVCreateOpts.cpDisallow
        cd.ep.modifyOpt = CCMDGVModifyOpts.mpDisallow
        mCols.Add(cd)
        Return cd
    End Function
    ''' <summary>
    ''' Unbound image column. colName is kept in dbName only to name the grid column, so its cells
    ''' stay empty until code fills them.
    ''' </summary>
    Protected Function AddImageColumn(colName As String, HeaderText As String, Optional ByVal visible As Boolean = True, Optional ByVal FillWeight As Integer = 100) As ColDescriptor
        Dim cd As New ColDescriptor
        cd.dbName = colName
        cd.dbTable = ""
        cd.HeaderText = HeaderText
        cd.visible = visible
        cd.FillWeight = FillWeight
        cd.colType = CCMDGVColumnType.image
        cd.ep.createOpt = CCMDGVCreateOpts.cpDisallow
        cd.ep.modifyOpt = CCMDGVModifyOpts.mpDisallow
        mCols.Add(cd)
        Return cd
    End Function
    ''' <summary>
    ''' Every cell shows img, because DataGridViewImageColumn.Image is displayed in cells that hold
    ''' no value.
    ''' </summary>
    Protected Function AddFixedImageColumn(colName As String, HeaderText As String, img As System.Drawing.Image, Optional ByVal visible As Boolean = True, Optional ByVal FillWeight As Integer = 100) As ColDescriptor
        Dim cd As New ColDescriptor
        cd.dbName = colName
        cd.dbTable = ""
        cd.HeaderText = HeaderText
        cd.visible = visible
        cd.FillWeight = FillWeight
        cd.colType = CCMDGVColumnType.fixedimage
        cd.ep.createOpt = CCMDGVCreateOpts.cpDisallow
        cd.ep.modifyOpt = CCMDGVModifyOpts.mpDisallow
        cd.Image = img
        mCols.Add(cd)
        Return cd
    End Function
    ''' <summary>
    ''' Rebuilds the grid from scratch: it clears existing columns, so it must be called after all
    ''' Add*Column calls. EditProgrammatically plus the disallowed add and delete settings stop the
    ''' user from typing into cells or adding and removing rows.
    ''' </summary>
    Protected Sub InitDGV()
        mDGV.Columns.Clear()
        mDGV.AutoGenerateColumns = False
        mDGV.RowHeadersVisible = False
        mDGV.AllowUserToAddRows = False
        mDGV.AllowUserToDeleteRows = False
        mDGV.AllowUserToResizeRows = False
        mDGV.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
        mDGV.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        mDGV.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        mDGV.EditMode = DataGridViewEditMode.EditProgrammatically
        mDGV.Dock = DockStyle.Fill
        If Not mDGV.AutoGenerateColumns Then
            ' create the columns from our list
            For Each cd As ColDescriptor In mCols
                Select Case cd.colType
                    Case CCMDGVColumnType.db
                        ' A plain column with a text cell template. DataPropertyName ties it to
                        ' the table field of the same name.
                        Dim dgc As New DataGridViewColumn
                        Dim cell As New DataGridViewTextBoxCell
                        dgc.Name = cd.dbName
                        dgc.DataPropertyName = cd.dbName
                        dgc.HeaderText = cd.HeaderText
                        dgc.FillWeight = cd.FillWeight
                        dgc.Visible = cd.visible
                        dgc.CellTemplate = cell
                        dgc.SortMode = DataGridViewColumnSortMode.Automatic
                        ' A .NET format string. For example, "N2" shows 1234.5 as 1,234.50 in an
                        ' English culture, and the empty default leaves values unformatted.
                        dgc.DefaultCellStyle.Format = cd.fp.CellFormat
                        mDGV.Columns.Add(dgc)
                    Case CCMDGVColumnType.checkbox
                        Dim dgc As New DataGridViewCheckBoxColumn
                        ' Given the fixed name so that DGV_SelectionChanged can find the cell in
                        ' each row.
                        dgc.Name = SELECT_BOX_NAME
                        dgc.HeaderText = cd.HeaderText
                        dgc.FillWeight = cd.FillWeight
                        dgc.Visible = cd.visible
                        dgc.SortMode = DataGridViewColumnSortMode.NotSortable
                        mDGV.Columns.Add(dgc)
                    Case CCMDGVColumnType.editButton
                        Dim dgc As New DataGridViewButtonColumn
                        dgc.Name = EDIT_BUTTON_NAME
                        dgc.HeaderText = cd.HeaderText
                        dgc.FillWeight = cd.FillWeight
                        dgc.Visible = cd.visible
                        dgc.SortMode = DataGridViewColumnSortMode.NotSortable
                        ' Makes every button show the column's Text rather than a cell value.
                        dgc.UseColumnTextForButtonValue = True
                        dgc.Text = "edit"
                        mDGV.Columns.Add(dgc)
                    Case CCMDGVColumnType.deleteButton
                        Dim dgc As New DataGridViewButtonColumn
                        dgc.Name = DELETE_BUTTON_NAME
                        dgc.HeaderText = cd.HeaderText
                        dgc.FillWeight = cd.FillWeight
                        dgc.Visible = cd.visible
                        dgc.SortMode = DataGridViewColumnSortMode.NotSortable
                        dgc.UseColumnTextForButtonValue = True
                        dgc.Text = "delete"
                        mDGV.Columns.Add(dgc)
                    Case CCMDGVColumnType.dbimage
                        Dim dgc As New DataGridViewImageColumn
                        Dim cell As New DataGridViewImageCell
                        dgc.Name = cd.dbName
                        dgc.DataPropertyName = cd.dbName
                        dgc.HeaderText = cd.HeaderText
                        dgc.FillWeight = cd.FillWeight
                        dgc.Visible = cd.visible
                        dgc.CellTemplate = cell
                        dgc.SortMode = DataGridViewColumnSortMode.Automatic
                        dgc.DefaultCellStyle.Format = cd.fp.CellFormat
                        mDGV.Columns.Add(dgc)
                    Case CCMDGVColumnType.image
                        Dim dgc As New DataGridViewImageColumn
                        Dim cell As New DataGridViewImageCell
                        dgc.Name = cd.dbName
                        dgc.HeaderText = cd.HeaderText
                        dgc.FillWeight = cd.FillWeight
                        dgc.Visible = cd.visible
                        dgc.CellTemplate = cell
                        dgc.SortMode = DataGridViewColumnSortMode.Automatic
                        dgc.DefaultCellStyle.Format = cd.fp.CellFormat
                        mDGV.Columns.Add(dgc)
                    Case CCMDGVColumnType.fixedimage
                        Dim dgc As New DataGridViewImageColumn
                        Dim cell As New DataGridViewImageCell
                        dgc.Name = cd.dbName
                        dgc.HeaderText = cd.HeaderText
                        dgc.FillWeight = cd.FillWeight
                        dgc.Visible = cd.visible
                        dgc.CellTemplate = cell
                        dgc.SortMode = DataGridViewColumnSortMode.Automatic
                        dgc.DefaultCellStyle.Format = cd.fp.CellFormat
                        dgc.Image = cd.Image
                        dgc.ImageLayout = DataGridViewImageCellLayout.Normal

                        mDGV.Columns.Add(dgc)
                    Case CCMDGVColumnType.customButton
                        Dim dgc As New DataGridViewButtonColumn
                        ' The descriptor must come from AddCustomButtonColumn. A tag of another
                        ' type fails the cast, and a missing tag fails on the next line.
                        Dim ButtonData As TypeDataCustomButton = cd.typeDataTag
                        dgc.Name = ButtonData.ColumnName
                        dgc.HeaderText = cd.HeaderText
                        dgc.FillWeight = cd.FillWeight
                        dgc.Visible = cd.visible
                        dgc.SortMode = DataGridViewColumnSortMode.NotSortable
                        dgc.UseColumnTextForButtonValue = True
                        dgc.Text = ButtonData.ButtonLabel
                        mDGV.Columns.Add(dgc)
                End Select
            Next
        End If
        ' A grid bound to a DataTable shows that table's DefaultView, so RowFilter, Sort and
        ' RowStateFilter set on mDView change what the grid displays.
        mDView = mCCMDT.Table.DefaultView
        mDGV.DataSource = mDView.Table     ' cannot set to DefaultView because we need ITypedList interface for binding lists for things like comboBoX

        If mDGV.AutoGenerateColumns Then
            With mDGV
                For Each dgc As DataGridViewColumn In .Columns
                    For Each cd As ColDescriptor In mCols
                        If cd.dbName = dgc.Name Then
                            dgc.HeaderText = cd.HeaderText
                            dgc.FillWeight = cd.FillWeight
                            dgc.Visible = cd.visible
                        End If
                    Next
                Next
            End With
        End If
        If mHasSelectBox Then
            ' Attached only when a checkbox column was described.
            AddHandler mDGV.SelectionChanged, AddressOf DGV_SelectionChanged
        End If
    End Sub
    ''' <summary>
    ''' Walks every grid row on each selection change and sets its checkbox to its selected state.
    ''' For example, with three rows and only the second selected, the values become False, True,
    ''' False.
    ''' </summary>
    Protected Sub DGV_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not mHasSelectBox Then Exit Sub
        ' update the select cell
        For Each row As DataGridViewRow In mDGV.Rows
            If row.Selected Then
                Dim cell As DataGridViewCheckBoxCell = row.Cells(SELECT_BOX_NAME)
                If Not IsNothing(cell) Then
                    cell.Value = True
                End If
            Else
                Dim cell As DataGridViewCheckBoxCell = row.Cells(SELECT_BOX_NAME)
                If Not IsNothing(cell) Then
                    cell.Value = False
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' The filter uses DataColumn expression syntax, such as "Qty &gt; 5". An empty string shows
    ''' all rows, and a malformed expression makes the DataView throw.
    ''' </summary>
    Public Sub ApplyFilter(filter As String)
        mDView.RowFilter = filter
    End Sub
    Public Sub ApplyRowFilter(filter As String)
        mDView.RowFilter = filter
    End Sub
    ''' <summary>
    ''' Sort takes column names with optional ASC or DESC, such as "Name ASC, Qty DESC". The grid
    ''' rows then follow that order.
    ''' </summary>
    Public Sub ApplySort(sort As String)
        mDView.Sort = sort
    End Sub
    Public Sub ApplyRowStateFilter(filter As DataViewRowState)
        mDView.RowStateFilter = filter
    End Sub
    ''' <summary>
    ''' Resets all three view settings. CurrentRows shows unchanged, added and modified rows but
    ''' leaves out deleted ones.
    ''' </summary>
    Public Sub ClearFilter()
        mDView.RowFilter = ""
        mDView.Sort = ""
        mDView.RowStateFilter = DataViewRowState.CurrentRows
    End Sub

    ''' <summary>
    ''' Returns the underlying DataRows of the selected grid rows in grid order, which follows the
    ''' current sort. DataBoundItem is a DataRowView because the grid is bound to a DataTable.
    ''' </summary>
    Public Function GetSelectedRows() As List(Of DataRow)
        Dim rl As New List(Of DataRow)
        ' get list of selected rows from the grid

        For Each row As DataGridViewRow In mDGV.Rows
            If row.Selected Then
                Dim oRow As DataRowView = row.DataBoundItem
                    rl.Add(oRow.Row)
            End If
        Next
        Return rl
    End Function
    ''' <summary>
    ''' Reads the table directly, so the view's filter, sort and row-state filter have no effect.
    ''' The list follows the table's own row order.
    ''' </summary>
    Public Function GetAllRowsUnFiltered() As List(Of DataRow)
        Dim rl As New List(Of DataRow)
        For Each row As DataRow In mCCMDT.Table.Rows
            rl.Add(row)
        Next
        Return rl
    End Function
    ''' <summary>
    ''' Reads through mDView, so the list keeps only rows passing the filters and follows the view's
    ''' sort order.
    ''' </summary>
    Public Function GetAllRowsAsFiltered() As List(Of DataRow)
        Dim rl As New List(Of DataRow)
        For i As Integer = 0 To mDView.Count - 1 Step 1
            Dim dr As DataRowView = mDView.Item(i)
            rl.Add(dr.Row)
        Next
        Return rl
    End Function
    ''' <summary>
    ''' With FullRowSelect this selects every row and raises SelectionChanged, which updates any
    ''' select-box cells.
    ''' </summary>
    Public Sub SelectAll()
        mDGV.SelectAll()
    End Sub
    Public Sub SelectNone()
        mDGV.ClearSelection()
    End Sub
    ''' <summary>
    ''' Flips each row separately. Every change can raise SelectionChanged, and the select-box cells
    ''' are recomputed each time.
    ''' </summary>
    Public Sub InvertSelection()
        For Each row As DataGridViewRow In mDGV.Rows
            row.Selected = Not row.Selected
        Next
    End Sub

    ''' <summary>
    ''' Returns the first descriptor whose dbName matches and throws ApplicationException if none
    ''' does. Checkbox and button columns have dbName "", so searching for "" returns the first of
    ''' those.
    ''' </summary>
    Public Function GetColByDBName(dbname As String) As ColDescriptor
        For Each ic As ColDescriptor In mCols
            If ic.dbName = dbname Then
                Return ic

            End If
        Next
        Throw New ApplicationException("column not found: " & dbname)
    End Function
    ''' <summary>
    ''' First match wins; throws ApplicationException when no header text matches.
    ''' </summary>
    Public Function GetColByHeaderText(htext As String) As ColDescriptor
        For Each ic As ColDescriptor In mCols
            If ic.HeaderText = htext Then
                Return ic

            End If
        Next
        Throw New ApplicationException("column not found: " & htext)
    End Function
    ''' <summary>
    ''' Get reports True when the current selection back colour equals the one captured at
    ''' construction. Setting False copies the normal cell colours into the selection colours, so
    ''' selected rows look unselected. If the original selection back colour already equalled
    ''' BackColor, Get still returns True after that.
    ''' </summary>
    Public Property SelectionHighLight As Boolean
        Get
            If DGV.DefaultCellStyle.SelectionBackColor = mOriginalDefaultCellBackColor Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)
            If value Then
                DGV.DefaultCellStyle.SelectionForeColor = mOriginalDefaultCellForeColor
                DGV.DefaultCellStyle.SelectionBackColor = mOriginalDefaultCellBackColor
            Else
                DGV.DefaultCellStyle.SelectionBackColor = DGV.DefaultCellStyle.BackColor
                DGV.DefaultCellStyle.SelectionForeColor = DGV.DefaultCellStyle.ForeColor
            End If
        End Set
    End Property

    ''' <summary>
    ''' While detached, the grid shows no rows and does not follow changes to the table.
    ''' </summary>
    Public Sub StopDataBinding()
        mDGV.DataSource = Nothing
    End Sub
    ''' <summary>
    ''' Rebinds the same table that InitDGV bound, so mDView must already be set.
    ''' </summary>
    Public Sub StartDataBinding()
        mDGV.DataSource = mDView.Table
    End Sub
End Class
