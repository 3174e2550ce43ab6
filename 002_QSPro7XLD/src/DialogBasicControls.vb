' Builds a modal dialog of SNMP get/set rows at run time and sends each row's request to the
' player picked in cbPlayer. The constructor lays out one of two control sets into group boxes on
' Panel1 and records every row in mBCList. Each row's button Tag carries its BControl, so the
' shared ControlButtonClick builds the command and DoPlayerMP400ACommand sends it through
' Main.MP400ACommander. Status callbacks pass from CB_run_download to CommandStatus, which
' marshals to the UI thread. DoCommandStatus then re-enables the rows or routes a get result to
' ActivePlayerSNMPGetResultHandler. While a command is pending, SetBusyStateItems disables the
' buttons and clears mAllowClose, so the form cannot be closed.
Imports System.IO
Imports System.Windows.Forms
Imports PlayerMP7XX

Public Class DialogBasicControls

#Region "type declarations"
    Public Enum browseFileTypes
        firmware
        software
        xapp
    End Enum

    ''' <summary>
    ''' Context handed to the commander as user data with each command and returned in the status's
    ''' userDataObj; DoCommandStatus casts args back to the get or set argument type to learn which
    ''' OID a result belongs to.
    ''' </summary>
    Private Class MP400AUserData
        Public IPAddress As String
        Public Port As Integer
        Public PlayerID As String
        Public args As Object
        Public Sub New(ByVal PlayerID As String, ByVal IPAddress As String, ByVal Port As Integer, ByVal cmdArgs As Object)
            Me.PlayerID = PlayerID
            Me.IPAddress = IPAddress
            Me.Port = Port
            args = cmdArgs
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a PlayerObj as a cbPlayer entry so the combo can show readable text while
    ''' GetSelectedPlayerIP still reaches the IP address.
    ''' </summary>
    Private Class PlayerItem
        Private m_po As PlayerObj
        Private mCurrentTime As String

        Public Sub New(ByVal po As PlayerObj)
            m_po = po
        End Sub
        Public Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property

        ''' <summary>
        ''' The combo displays this text and, because Initialize sets Sorted, orders players by it,
        ''' so name comes before address.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return m_po.PlayerName & ", " & m_po.IPAddress
        End Function
    End Class
    ''' <summary>
    ''' Resolution combo entry: Name is displayed and Value (the mode number) is sent as an int32.
    ''' Note the constructor takes the value first, the reverse of OptionItem.
    ''' </summary>
    Private Class ResItem
        Private mName As String
        Private mValue As Integer
        Public Sub New(ByVal Value As Integer, ByVal Name As String)
            mName = Name
            mValue = Value
        End Sub

        Public Overrides Function ToString() As String
            Return Me.Name
        End Function

        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property
        Public Property Value() As Integer
            Get
                Return mValue
            End Get
            Set(ByVal value As Integer)
                mValue = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Row kinds. normal_getter is a read-only box with Get, normal_setter an editable box with Set
    ''' and a status label, and fixed_selection_setter a drop-down list with Set and a label. The
    ''' group kinds come from CreateMultiItemGetter: the main row has a Get All button and the sub
    ''' rows have none.
    ''' </summary>
    Public Enum BControlType
        normal_getter
        normal_setter
        fixed_selection_setter
        group_getter_main
        group_getter_sub
    End Enum

    ''' <summary>
    ''' Descriptor for one row. Which fields are filled depends on type: TB is Nothing for
    ''' fixed_selection_setter, btn is Nothing for group_getter_sub, and only setters get LBL2. Name
    ''' holds the label text, and ControlButtonClick and ActivePlayerSNMPGetResultHandler dispatch
    ''' on it, so renaming a label changes behaviour.
    ''' </summary>
    Private Class BControl
        Public Name As String
        Public type As BControlType
        Public TB As TextBox
        Public btn As Button
        Public labeltext As String
        Public snmpCommand As String
        Public CB As System.Windows.Forms.ComboBox
        Public LBL2 As Windows.Forms.Label
    End Class

    ''' <summary>
    ''' Video option entry for the MP800 combos. Value is sent as an int32 on Set, and the get
    ''' handler compares Value.ToString() with the returned text to show Name.
    ''' </summary>
    Private Class OptionItem
        Private mName As String
        Private mValue As Integer
        Public Sub New(ByVal Name As String, ByVal value As Integer)
            mName = Name
            mValue = value
        End Sub

        Public Overrides Function ToString() As String
            Return Me.Name
        End Function

        Public Property Name() As String
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property
        Public Property Value() As Integer
            Get
                Return mValue
            End Get
            Set(ByVal value As Integer)
                mValue = value
            End Set
        End Property
    End Class

#End Region

#Region "Fields"
    ''' <summary>
    ''' Written by ShowBasicControlDialog before the form loads. Initialize selects the player with
    ''' this address; while it stays empty, the first player stays selected.
    ''' </summary>
    Private m_SelectedPlayerIP As String = ""
    Private m_players As List(Of PlayerObj)
    ''' <summary>
    ''' False until Initialize runs and again while a command is pending; FormClosing cancels every
    ''' close request while it is False.
    ''' </summary>
    Private mAllowClose As Boolean = False
    ''' <summary>
    ''' Read only by the help button to choose the help topic.
    ''' </summary>
    Private myControlSet As Object = ControlSets.Basic

    ''' <summary>
    ''' Every row descriptor of the current control set, in creation order; the busy toggle and the
    ''' result lookup walk this list.
    ''' </summary>
    Private mBCList As List(Of BControl)

    ''' <summary>
    ''' Layout constants in pixels. A group box of n rows is n*30 + 14 + 6 tall, and each row's top
    ''' is 14 + 30*row inside its box.
    ''' </summary>
    Private Const GROUPBOX_X_OFFSET As Integer = 2
    Private Const GROUPBOX_WIDTH As Integer = 530
    Private Const HEIGHT_PER_CONTROL_ROW As Integer = 30
    Private Const PLAYER_CONTROL_X_OFFSET As Integer = 8
    Private Const TEXTBOX_WIDTH As Integer = 300
    Private Const LABEL_WIDTH As Integer = 130
    Private Const GET_SET_BUTTON_WIDTH As Integer = 50
    Private Const GET_ALL_BUTTON_WIDTH As Integer = 80
    Private Const TEXT_BUTTON_PADDING As Integer = 10
    Private Const GROUPBOX_TOP_PADDING As Integer = 14
    Private Const GROUPBOX_BOTTOM_PADDING As Integer = 6
    Private Const GROUPBOX_MARGIN As Integer = 10
    Private Const PLAYER_CONTROL_PADDING As Integer = 8
    Private Const LABEL_PADDING As Integer = 10
    ''' <summary>
    ''' Maps video mode number to name. It is filled only by CreateBasicControls and is used both to
    ''' fill the resolution combo and to translate the Resolution get result.
    ''' </summary>
    Private mResolutionCR As Dictionary(Of Integer, String)
#End Region

#Region "UI Events"
    ''' <summary>
    ''' Closing here still passes through FormClosing, though the button is disabled whenever
    ''' mAllowClose is False.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Chooses which builder the constructor runs and which help topic the help button opens.
    ''' </summary>
    Public Enum ControlSets
        Basic
        MP800_Video_Options
    End Enum

#End Region

#Region "Functions"

    ''' <summary>
    ''' Height follows the row count, e.g. 6 rows give 6*30 + 14 + 6 = 200. The caller adds the box
    ''' to Panel1 and advances ypos by its height plus GROUPBOX_MARGIN.
    ''' </summary>
    Private Function CreateGroupBox(ByVal ypos As Integer, text As String, ByVal controlRowCount As Integer) As System.Windows.Forms.GroupBox
        Return New System.Windows.Forms.GroupBox With {.Dock = DockStyle.None, _
                                                       .Size = New System.Drawing.Size(GROUPBOX_WIDTH, controlRowCount * HEIGHT_PER_CONTROL_ROW + GROUPBOX_TOP_PADDING + GROUPBOX_BOTTOM_PADDING),
                                                       .Text = text, _
                                                       .Location = New System.Drawing.Point(GROUPBOX_X_OFFSET, ypos)}
    End Function

    ''' <summary>
    ''' Lays out label, read-only text box and Get button on row rowCount of gb. Each control is
    ''' centred in its 30-pixel row by (30 - height) / 2. The "/" yields a Double that is rounded on
    ''' storing into the Integer, so a 23-pixel control gets 3.5, stored as 4. Horizontally: label
    ''' at 10 (width 130), box at 150 (width 300), button at 460 (width 50). The descriptor is put
    ''' in the button's Tag so the shared click handler can find the OID.
    ''' </summary>
    Private Function CreateBasicGetter(ByVal label As String, ByVal gb As GroupBox, ByVal rowCount As Integer, ByVal snmpCommand As String) As BControl
        Dim LBL1 As New Label()
        Dim TB1 As New TextBox()
        Dim BTN1 As New Button()
        Dim ux As Integer = 0  'current x offset
        Dim uy As Integer = 0  'current y offset

        ' label;
        LBL1.Text = label
        LBL1.Size = New System.Drawing.Size(LABEL_WIDTH, LBL1.Height)
        uy = GROUPBOX_TOP_PADDING
        uy += HEIGHT_PER_CONTROL_ROW * rowCount
        uy = uy + (HEIGHT_PER_CONTROL_ROW - LBL1.Height) / 2
        LBL1.Location = New System.Drawing.Point(LABEL_PADDING, uy)
        LBL1.TextAlign = Drawing.ContentAlignment.MiddleRight
        ux += LBL1.Width + LABEL_PADDING

        ' textbox
        TB1.ReadOnly = True
        TB1.Size = New System.Drawing.Size(TEXTBOX_WIDTH, TB1.Height)
        uy = GROUPBOX_TOP_PADDING
        uy += HEIGHT_PER_CONTROL_ROW * rowCount
        uy = uy + (HEIGHT_PER_CONTROL_ROW - TB1.Height) / 2
        TB1.Location = New System.Drawing.Point(LABEL_PADDING + ux, uy)

        ' button
        BTN1.Text = "Get"
        BTN1.Size = New System.Drawing.Size(GET_SET_BUTTON_WIDTH, BTN1.Height)
        ux += TB1.Width
        uy = GROUPBOX_TOP_PADDING
        uy += HEIGHT_PER_CONTROL_ROW * rowCount
        uy = uy + (HEIGHT_PER_CONTROL_ROW - BTN1.Height) / 2
        BTN1.Location = New System.Drawing.Point(LABEL_PADDING + ux + LABEL_PADDING, uy)


        gb.Controls.Add(LBL1)
        gb.Controls.Add(TB1)
        gb.Controls.Add(BTN1)

        Dim BC1 As New BControl
        BC1.Name = label
        BC1.type = BControlType.normal_getter
        BC1.TB = TB1
        BC1.btn = BTN1
        BC1.labeltext = label
        BC1.snmpCommand = snmpCommand
        BTN1.Tag = BC1

        AddHandler BTN1.Click, AddressOf ControlButtonClick
        Return BC1

    End Function

    ''' <summary>
    ''' Same layout as the getter, but the text box is editable because its text is the value sent
    ''' on Set. A status label LBL2 sits to the right of the Set button, starting empty.
    ''' </summary>
    Private Function CreateBasicSetter(ByVal label As String, ByVal gb As GroupBox, ByVal rowCount As Integer, ByVal snmpCommand As String) As BControl
        Dim LBL1 As New Label()
        Dim TB1 As New TextBox()
        Dim BTN1 As New Button()
        Dim LBL2 As New Label()
        Dim ux As Integer = 0  'current x offset
        Dim uy As Integer = 0  'current y offset

        ' label;
        LBL1.Text = label
        LBL1.Size = New System.Drawing.Size(LABEL_WIDTH, LBL1.Height)
        ' Row top computed once and reused for every control's vertical centring below.
        Dim uyrow As Integer = GROUPBOX_TOP_PADDING + (HEIGHT_PER_CONTROL_ROW * rowCount)
        uy = uyrow + (HEIGHT_PER_CONTROL_ROW - LBL1.Height) / 2
        LBL1.Location = New System.Drawing.Point(LABEL_PADDING, uy)
        LBL1.TextAlign = Drawing.ContentAlignment.MiddleRight
        ux += LBL1.Width + LABEL_PADDING

        ' textbox
        TB1.Size = New System.Drawing.Size(TEXTBOX_WIDTH, TB1.Height)
        uy = uyrow + (HEIGHT_PER_CONTROL_ROW - TB1.Height) / 2
        TB1.Location = New System.Drawing.Point(LABEL_PADDING + ux, uy)

        ' button
        BTN1.Text = "Set"
        BTN1.Size = New System.Drawing.Size(GET_SET_BUTTON_WIDTH, BTN1.Height)
        ux += TB1.Width + LABEL_PADDING
        uy = uyrow + (HEIGHT_PER_CONTROL_ROW - BTN1.Height) / 2
        BTN1.Location = New System.Drawing.Point(LABEL_PADDING + ux, uy)

        'label
        ux += BTN1.Width + LABEL_PADDING

        LBL2.Text = ""
        LBL2.Size = New System.Drawing.Size(LABEL_WIDTH, LBL2.Height)
        uy = uyrow + (HEIGHT_PER_CONTROL_ROW - LBL1.Height) / 2
        LBL2.Location = New System.Drawing.Point(LABEL_PADDING + ux, uy)

        gb.Controls.Add(LBL1)
        gb.Controls.Add(TB1)
        gb.Controls.Add(BTN1)
        gb.Controls.Add(LBL2)
        Dim BC1 As New BControl
        BC1.Name = label
        BC1.type = BControlType.normal_setter
        BC1.TB = TB1
        BC1.btn = BTN1
        BC1.labeltext = label
        BC1.snmpCommand = snmpCommand
        BC1.LBL2 = LBL2
        BTN1.Tag = BC1

        AddHandler BTN1.Click, AddressOf ControlButtonClick
        Return BC1

    End Function

    ''' <summary>
    ''' Like the setter, but with a DropDownList combo, so only listed items can be chosen. The
    ''' combo is empty here; the caller adds items and a default selection after creating the row.
    ''' TB is left Nothing.
    ''' </summary>
    Private Function CreateFixSelectionSetter(ByVal label As String, ByVal gb As GroupBox, ByVal rowCount As Integer, ByVal snmpCommand As String) As BControl
        Dim LBL1 As New Label()
        Dim CB1 As New ComboBox()
        Dim BTN1 As New Button()
        Dim LBL2 As New Label()
        Dim ux As Integer = 0  'current x offset
        Dim uy As Integer = 0  'current y offset
        Dim uyrow As Integer = GROUPBOX_TOP_PADDING + (HEIGHT_PER_CONTROL_ROW * rowCount)

        ' label;
        LBL1.Text = label
        LBL1.Size = New System.Drawing.Size(LABEL_WIDTH, LBL1.Height)

        uy = uyrow + (HEIGHT_PER_CONTROL_ROW - LBL1.Height) / 2
        LBL1.Location = New System.Drawing.Point(LABEL_PADDING, uy)
        LBL1.TextAlign = Drawing.ContentAlignment.MiddleRight
        ux += LBL1.Width + LABEL_PADDING

        ' combobox
        CB1.Size = New System.Drawing.Size(TEXTBOX_WIDTH, CB1.Height)
        uy = uyrow + (HEIGHT_PER_CONTROL_ROW - CB1.Height) / 2
        CB1.Location = New System.Drawing.Point(LABEL_PADDING + ux, uy)
        CB1.DropDownStyle = ComboBoxStyle.DropDownList

        ' button
        BTN1.Text = "Set"
        BTN1.Size = New System.Drawing.Size(GET_SET_BUTTON_WIDTH, BTN1.Height)
        ux += CB1.Width
        uy = uyrow + (HEIGHT_PER_CONTROL_ROW - BTN1.Height) / 2
        BTN1.Location = New System.Drawing.Point(LABEL_PADDING + ux + LABEL_PADDING, uy)

        'label
        ux += BTN1.Width + LABEL_PADDING

        LBL2.Text = ""
        LBL2.Size = New System.Drawing.Size(LABEL_WIDTH, LBL2.Height)
        uy = uyrow + (HEIGHT_PER_CONTROL_ROW - LBL1.Height) / 2
        LBL2.Location = New System.Drawing.Point(LABEL_PADDING + ux, uy)

        gb.Controls.Add(LBL1)
        gb.Controls.Add(CB1)
        gb.Controls.Add(BTN1)
        gb.Controls.Add(LBL2)

        Dim BC1 As New BControl
        BC1.Name = label
        BC1.type = BControlType.fixed_selection_setter
        BC1.TB = Nothing
        BC1.btn = BTN1
        BC1.labeltext = label
        BC1.CB = CB1
        BC1.snmpCommand = snmpCommand
        BC1.LBL2 = LBL2
        BTN1.Tag = BC1

        AddHandler BTN1.Click, AddressOf ControlButtonClick
        Return BC1

    End Function

    Private Function CreateMultiItemGetter(label() As String, ByVal gb As GroupBox, ByVal startRowCount As Integer) As List(Of BControl)
        Dim LBL1 As Label
        Dim TB1 As TextBox
        Dim BTN1 As Button
        Dim ux As Integer = 0  'current x offset
        Dim uy As Integer = 0  'current y offset
        Dim urows As Integer = 0
        Dim myrow As Integer
        Dim getAllButton As Boolean = True
        Dim BCList As New List(Of BControl)

        For Each l1 As String In label
            'reset the x offset
            ux = 0

            myrow = startRowCount + urows
            urows += 1
            ' label;
            LBL1 = New Label()
            LBL1.Text = l1
            LBL1.Size = New System.Drawing.Size(LABEL_WIDTH, LBL1.Height)
            uy = GROUPBOX_TOP_PADDING
            uy += HEIGHT_PER_CONTROL_ROW * myrow
            uy = uy + (HEIGHT_PER_CONTROL_ROW - LBL1.Height) / 2
            LBL1.Location = New System.Drawing.Point(LABEL_PADDING, uy)

            ux += LBL1.Width
            ' textbox
            TB1 = New TextBox()
            TB1.ReadOnly = True
            TB1.Size = New System.Drawing.Size(TEXTBOX_WIDTH, TB1.Height)
            uy = GROUPBOX_TOP_PADDING
            uy += HEIGHT_PER_CONTROL_ROW * myrow
            uy = uy + (HEIGHT_PER_CONTROL_ROW - TB1.Height) / 2
            TB1.Location = New System.Drawing.Point(LABEL_PADDING + ux, uy)

            gb.Controls.Add(LBL1)
            gb.Controls.Add(TB1)
            If getAllButton = True Then
                ' button
                BTN1 = New Button()
                BTN1.Text = "Get All"
                BTN1.Size = New System.Drawing.Size(GET_ALL_BUTTON_WIDTH, BTN1.Height)
                ux += TB1.Width
                uy = GROUPBOX_TOP_PADDING
                uy += HEIGHT_PER_CONTROL_ROW * myrow
                uy = uy + (HEIGHT_PER_CONTROL_ROW - BTN1.Height) / 2
                BTN1.Location = New System.Drawing.Point(LABEL_PADDING + ux + LABEL_PADDING, uy)
                gb.Controls.Add(BTN1)
                getAllButton = False

                Dim BC As New BControl
                BC.Name = l1
                BC.type = BControlType.group_getter_main
                BC.TB = TB1
                BC.btn = BTN1
                BC.labeltext = l1
                BTN1.Tag = BC
                AddHandler BTN1.Click, AddressOf ControlButtonClick
                BCList.Add(BC)
            Else
                Dim BC As New BControl
                BC.Name = l1
                BC.type = BControlType.group_getter_sub
                BC.TB = TB1
                BC.btn = Nothing
                BC.labeltext = l1
                BCList.Add(BC)
            End If
        Next

        Return BCList
    End Function


    ''' <summary>
    ''' InitializeComponent must run first so Panel1 and lblDisclaimer exist before the builders add
    ''' to or write them.
    ''' </summary>
    Public Sub New(ByVal controlSet As ControlSets)
        InitializeComponent()
        myControlSet = controlSet
        If controlSet = ControlSets.Basic Then
            Me.CreateBasicControls()
        Else
            Me.CreateMP800VideoOptions()
        End If
    End Sub

    ''' <summary>
    ''' Stacks three group boxes from ypos 2: Monitor with 2 rows (height 80) ends so that Time
    ''' starts at 2 + 10 + 80 = 92. Time has 6 rows (height 200), so Misc starts at 302. Each getter
    ''' and setter pair shares one OID, so Get reads back what Set wrote.
    ''' </summary>
    Private Sub CreateBasicControls()
        mBCList = New List(Of BControl)
        Dim ypos As Integer = 2
        Dim gb As GroupBox
        Dim BC1, BC2 As BControl

        'MONITOR
        gb = CreateGroupBox(ypos, "Monitor", 2)
        'Resolutions
        mBCList.Add(CreateBasicGetter("Resolution", gb, 0, AppConfiguration.OIDPrefix & ".monitor.videoDisplayResolution.0"))
        ' The name "Resolution" must match the Case in ControlButtonClick and the branch in the
        ' result handler; BC1 is kept so its combo can be filled below.
        BC1 = CreateFixSelectionSetter("Resolution", gb, 1, AppConfiguration.OIDPrefix & ".monitor.videoDisplayResolution.0")
        mBCList.Add(BC1)

        Panel1.Controls.Add(gb)
        ypos += GROUPBOX_MARGIN + gb.Height

        'TIME
        gb = CreateGroupBox(ypos, "Time", 6)
        mBCList.Add(CreateBasicGetter("Time zone (UTC offset)", gb, 0, AppConfiguration.OIDPrefix & ".system.timeZone.0"))
        ' The setter name uses a capital "O" to match the Case in ControlButtonClick; the getter
        ' above, spelled "offset", matches no special branch, so its result is shown as returned.
        BC2 = CreateFixSelectionSetter("Time zone (UTC Offset)", gb, 1, AppConfiguration.OIDPrefix & ".system.timeZone.0")
        mBCList.Add(BC2)
        mBCList.Add(CreateBasicGetter("Primary time server", gb, 2, AppConfiguration.OIDPrefix & ".system.priTimeServer.0"))
        mBCList.Add(CreateBasicSetter("Primary time server", gb, 2 + 1, AppConfiguration.OIDPrefix & ".system.priTimeServer.0"))
        mBCList.Add(CreateBasicGetter("Secondary time server", gb, 2 + 2, AppConfiguration.OIDPrefix & ".system.secTimeServer.0"))
        mBCList.Add(CreateBasicSetter("Secondary time server", gb, 2 + 3, AppConfiguration.OIDPrefix & ".system.secTimeServer.0"))
        Panel1.Controls.Add(gb)
        ypos += GROUPBOX_MARGIN + gb.Height


        'MISC
        gb = CreateGroupBox(ypos, "Misc", 2)
        mBCList.Add(CreateBasicGetter("Free space", gb, 0, AppConfiguration.OIDPrefix & ".media.freeSpace.0"))
        mBCList.Add(CreateBasicGetter("MAC address", gb, 1, AppConfiguration.OIDPrefix & ".network.macAddress.0"))
        Panel1.Controls.Add(gb)
        ypos += GROUPBOX_MARGIN + gb.Height

        ' Dictionary.Add throws on a duplicate modeNumber, so each mode number in
        ' MP700DEF.VideoModes must be unique.
        mResolutionCR = New Dictionary(Of Integer, String)
        For Each vm As MP700DEF.VideoMode In MP700DEF.VideoModes
            mResolutionCR.Add(vm.modeNumber, vm.modeName)
        Next
        For Each ikey As Integer In mResolutionCR.Keys
            BC1.CB.Items.Add(New ResItem(ikey, mResolutionCR(ikey)))
        Next
        ' Defaults to the third resolution; Items(2) throws ArgumentOutOfRangeException if fewer
        ' than three video modes exist.
        BC1.CB.SelectedItem = BC1.CB.Items(2)

        ' 25 plain strings from "-12" to "12"; index 0 is "-12". The chosen text is sent as an
        ' int32 value on Set.
        For itz As Integer = -12 To 12
            BC2.CB.Items.Add(itz.ToString())
        Next
        BC2.CB.SelectedItem = BC2.CB.Items(0)


        Me.Text = "Player Basic Controls"

        lblDisclaimer.Text = ""
    End Sub


#End Region

#Region "Player status and snmp state handlers"

    Private Sub PlayerUpdate(ByVal Enabled As Boolean, ByVal playerRow As DataRow, ByVal state As MP400AState.StateItem)
        For Each bc As BControl In mBCList
            Select Case bc.type
                Case BControlType.normal_getter, BControlType.group_getter_main, BControlType.group_getter_sub
                    bc.TB.Text = "?"
                Case BControlType.normal_setter, BControlType.fixed_selection_setter
                    bc.LBL2.Text = ""
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Toggles every row button together with OK. group_getter_sub rows are left out because their
    ''' btn is Nothing. Called with True when a command is sent and with False when an
    ''' end-of-command status arrives.
    ''' </summary>
    Private Sub SetBusyStateItems(ByVal isBusy As Boolean)
        For Each bc As BControl In mBCList
            Select Case bc.type
                Case BControlType.normal_getter, BControlType.normal_setter, BControlType.fixed_selection_setter
                    bc.btn.Enabled = Not isBusy
                Case BControlType.group_getter_main
                    bc.btn.Enabled = Not isBusy
            End Select
        Next
        OK_Button.Enabled = Not isBusy
        mAllowClose = Not isBusy
    End Sub

    Private Sub ActivePlayerBusyStateChangeHandler(ByVal isBusy As Boolean)
        SetBusyStateItems(isBusy)
    End Sub
    ''' <summary>
    ''' Shared click handler for every row button; the descriptor comes from the button Tag set by
    ''' the row builders. An empty player address is passed on unchanged when no player is selected,
    ''' and types without a branch here (group_getter_main) send nothing.
    ''' </summary>
    Private Sub ControlButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim b As Button = CType(sender, Button)
        Dim bc As BControl = CType(b.Tag, BControl)

        If bc.type = BControlType.normal_getter Then
            Dim a_snmp As New MP400ACommander.args_run_snmp_get_command
            a_snmp.snmp_command = bc.snmpCommand
            DoPlayerMP400ACommand(GetSelectedPlayerIP(), "run_snmp_get_command", a_snmp)
        ElseIf bc.type = BControlType.normal_setter Then
            Dim a_snmp As New MP400ACommander.args_run_snmp_set_command
            a_snmp.snmp_command = bc.snmpCommand
            a_snmp.value = bc.TB.Text
            ' Free-text setters always send the box text typed as String.
            a_snmp.valueType = ISNMPCommander.Type.String
            DoPlayerMP400ACommand(GetSelectedPlayerIP(), "run_snmp_set_command", a_snmp)
        ElseIf bc.type = BControlType.fixed_selection_setter Then
            Dim a_snmp As New MP400ACommander.args_run_snmp_set_command
            a_snmp.snmp_command = bc.snmpCommand
            Select Case bc.Name
                Case "Resolution"
                    ' Sends the mode number as int32 and asks for a config save without reboot.
                    Dim mi As ResItem = CType(bc.CB.SelectedItem, ResItem)
                    a_snmp.value = mi.Value
                    a_snmp.doConfigSave = True
                    a_snmp.doReboot = False

                    a_snmp.valueType = ISNMPCommander.Type.int32
                Case "Time zone (UTC Offset)"
                    ' Sends the combo text, e.g. "-5", typed as int32.
                    a_snmp.value = bc.CB.Text
                    a_snmp.doConfigSave = True
                    a_snmp.valueType = ISNMPCommander.Type.int32
                Case "Color Space", "Color Depth", "Matrix Coefficients"
                    ' Video options return early with nothing sent if no item is selected; they
                    ' send the OptionItem Value and skip the config save.
                    Dim o As OptionItem = bc.CB.SelectedItem
                    If IsNothing(o) Then Exit Sub
                    a_snmp.value = o.Value
                    a_snmp.doConfigSave = False
                    a_snmp.doReboot = False
                    a_snmp.valueType = ISNMPCommander.Type.int32
                Case Else
                    a_snmp.value = bc.TB.Text
                    a_snmp.doConfigSave = True
                    a_snmp.valueType = ISNMPCommander.Type.String
            End Select
            DoPlayerMP400ACommand(GetSelectedPlayerIP(), "run_snmp_set_command", a_snmp)
        End If
    End Sub

    ''' <summary>
    ''' Finds the first normal_getter whose OID equals snmpcommand; setters share the OID but are
    ''' skipped by type. On success the Name selects the formatting. The Convert calls throw
    ''' FormatException when the text is not numeric. On error the text goes into the box unchanged.
    ''' </summary>
    Public Sub ActivePlayerSNMPGetResultHandler(ByVal err As Boolean, ByVal snmpcommand As String, ByVal result As String)
        Dim GBC As BControl = Nothing
        If err = False Then
            For Each bc As BControl In mBCList
                If bc.type = BControlType.normal_getter AndAlso bc.snmpCommand = snmpcommand Then
                    GBC = bc
                    If GBC.Name = "Free space" Then
                        ' The device reports kilobytes; multiplying by 1000 gives bytes, e.g.
                        ' "2048" becomes 2048000 before formatting.
                        Dim i64 As Int64 = Convert.ToInt64(result)
                        i64 = i64 * 1000 'result bytes returned in KBs, so multiply to get bytes
                        GBC.TB.Text = TorriLix.UtilFormat.FormatBigNumber(i64)
                        Exit Sub
                    ElseIf GBC.Name = "Firmware version" Then
                        ' Shown as hexadecimal, e.g. 258 becomes "102".
                        Dim i As Int32 = Convert.ToInt32(result)
                        Dim s As String = i.ToString("X")
                        GBC.TB.Text = i.ToString("X")
                        Exit Sub
                    ElseIf GBC.Name = "MAC address" Then
                        ' Mac Address
                        Dim smac As String = ""
                        ' Each character's UTF-16 code becomes two hex digits, e.g. codes 0 and 26
                        ' give "001A". Codes above 0x7FFF overflow Int16 and throw.
                        For Each c As Char In result
                            Dim i As Int16 = Convert.ToInt16(c)
                            smac = smac & i.ToString("X2")
                        Next
                        GBC.TB.Text = smac
                        Exit Sub
                    ElseIf GBC.Name = "Resolution" Then
                        Dim ires As Int32 = Convert.ToInt32(result)
                        If mResolutionCR.ContainsKey(ires) Then
                            GBC.TB.Text = mResolutionCR(ires)
                        Else
                            GBC.TB.Text = "unknown resolution"
                        End If
                        Exit Sub
                    ElseIf GBC.Name = "Color Space" OrElse GBC.Name = "Color Depth" OrElse GBC.Name = "Matrix Coefficients" Then
                        ' Translates the number back to its option name via the matching setter's
                        ' combo, e.g. "2" from Color Space shows "YCbCr422". GoTo getout ends the
                        ' item scan once found, and if no value matches, the box keeps its
                        ' previous text.
                        For Each rbc As BControl In mBCList
                            If rbc.type = BControlType.fixed_selection_setter AndAlso rbc.Name = GBC.Name Then
                                For Each o As OptionItem In rbc.CB.Items
                                    If o.Value.ToString() = result Then
                                        GBC.TB.Text = o.Name
                                        GoTo getout
                                    End If
                                Next
                            End If
getout:
                        Next
                        Exit Sub
                    End If
                    GBC.TB.Text = result
                    Exit Sub
                End If
            Next
        Else
            For Each bc As BControl In mBCList
                If bc.type = BControlType.normal_getter AndAlso bc.snmpCommand = snmpcommand Then
                    GBC = bc
                    GBC.TB.Text = result
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Disables the UI before sending so no second command can start. The user data repeats the
    ''' address, port and args so DoCommandStatus can recover the OID. Status reports arrive through
    ''' CB_run_download.
    ''' </summary>
    Public Sub DoPlayerMP400ACommand(ByVal PlayerIP As String, ByVal commandName As String, ByVal Args As Object)
        Dim rconport As Integer = 0  'default remote console port
        SetBusyStateItems(True)
        Main.MP400ACommander.Command(commandName, PlayerIP, rconport, Args, _
                                     New MP400AUserData("", PlayerIP, rconport, Args), _
                                     AddressOf CB_run_download, True)
    End Sub

#End Region

#Region "Managers and settings"

    Private Sub DialogBasicControls_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Initialize()
    End Sub
    ''' <summary>
    ''' Runs on Load, after the constructor built the rows. It reloads the player list, selects the
    ''' first player when nothing is shown (a non-zero Count counts as True), then moves the
    ''' selection to m_SelectedPlayerIP if a player has that address; otherwise the first player
    ''' stays.
    ''' </summary>
    Private Sub Initialize()
        Dim po As PlayerObj

        cbPlayer.Items.Clear()
        cbPlayer.Sorted = True
        mAllowClose = True
        Dim playerList As List(Of PlayerObj) = PlayerDataObj.Instance.GetPlayerObjList()

        For Each po In playerList
            cbPlayer.Items.Add(New PlayerItem(po))
        Next

        If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then
            cbPlayer.SelectedIndex = 0
        End If
        If m_SelectedPlayerIP.Length Then
            For Each p As PlayerItem In cbPlayer.Items
                If p.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                    cbPlayer.SelectedItem = p
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns String.Empty when no player is selected.
    ''' </summary>
    Private Function GetSelectedPlayerIP() As String
        Dim pi As PlayerItem
        pi = CType(Me.cbPlayer.SelectedItem, PlayerItem)
        If IsNothing(pi) = False Then
            Return pi.PlayerObject.IPAddress
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' Status may come from a non-UI thread. BeginInvoke queues this same method on the UI thread
    ''' without blocking the caller, so DoCommandStatus always touches controls from the UI thread.
    ''' </summary>
    Private Sub CommandStatus(ByVal ms As MP400AStatus, ByVal ud As MP400AUserData)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New CommandStatusDelegate(AddressOf CommandStatus), ms, ud)
        Else
            Me.DoCommandStatus(ms, ud)
        End If
    End Sub

    Private Delegate Sub CommandStatusDelegate(ByVal ms As MP400AStatus, ByVal ud As MP400AUserData)

    ''' <summary>
    ''' Forwards the status's user data, which is the MP400AUserData built in DoPlayerMP400ACommand.
    ''' </summary>
    Private Sub CB_run_download(ByVal ms As MP400AStatus)
        If Not IsNothing(ms.userDataObj) Then
            Dim d As MP400AUserData = CType(ms.userDataObj, MP400AUserData)
            Dim ipaddress As String = d.IPAddress
            Dim PlayerID As String = d.PlayerID
        End If
        CommandStatus(ms, ms.userDataObj)
    End Sub


    ''' <summary>
    ''' Called after the processing of a command by the MP400 Commander thread.
    ''' </summary>
    Private Sub DoCommandStatus(ByVal ms As MP400AStatus, ByVal ud As MP400AUserData)
        ' The get and set branches below cast ud.args, so they need the user data to be present.
        ' An end_of_command_result for an SNMP get or set is reported as a failure; both end
        ' statuses re-enable the UI. The es_snmp_get_result branch only delivers the value and
        ' leaves the busy state as it is.
        Dim ipaddress As String = "", PlayerID As String = ""
        Dim rconport As String = ""

        If Not IsNothing(ud) Then
            ipaddress = ud.IPAddress
            PlayerID = ud.PlayerID
            rconport = CStr(ud.Port)
        End If
        Dim statusTime As DateTime = DateTime.Now
        Dim statusString As String = PlayerMP7XX.MP400ACommander.StatusCodeToString(ms.status_code)
        Select Case ms.status_code
            Case PlayerMP7XX.MP400ACommander.StatusCode.end_of_command_result
                SetBusyStateItems(False)
                Select Case ms.command_name
                    Case MP400ACommander.Commands.run_download.ToString()

                    Case MP400ACommander.Commands.GetDeviceInfo.ToString()
                    Case MP400ACommander.Commands.run_snmp_get_command.ToString()
                        Dim snmp As MP400ACommander.args_run_snmp_get_command = CType(ud.args, MP400ACommander.args_run_snmp_get_command)
                        CodeProject.Dialog.MsgBox.Show(Me, "Get command failed!", "")
                    Case MP400ACommander.Commands.run_snmp_set_command.ToString()
                        Dim snmp As MP400ACommander.args_run_snmp_set_command = CType(ud.args, MP400ACommander.args_run_snmp_set_command)
                        CodeProject.Dialog.MsgBox.Show(Me, "Set command failed!", "")
                    Case MP400ACommander.Commands.SystemReboot.ToString()
                    Case MP400ACommander.Commands.ChangeIP.ToString()
                    Case MP400ACommander.Commands.SystemUpdate.ToString()


                End Select
            Case PlayerMP7XX.MP400ACommander.StatusCode.end_of_command_success
                SetBusyStateItems(False)
                Select Case ms.command_name
                    Case MP400ACommander.Commands.run_download.ToString()
                    Case MP400ACommander.Commands.GetDeviceInfo.ToString()
                    Case MP400ACommander.Commands.SystemReboot.ToString()
                    Case MP400ACommander.Commands.ChangeIP.ToString()
                    Case MP400ACommander.Commands.SystemUpdate.ToString()
                End Select
            Case PlayerMP7XX.MP400ACommander.StatusCode.es_snmp_get_result
                Dim es As MP400ACommander.es_snmp_get_result = CType(ms.extStatusObj, MP400ACommander.es_snmp_get_result)
                Dim snmp As MP400ACommander.args_run_snmp_get_command = CType(ud.args, MP400ACommander.args_run_snmp_get_command)
                ActivePlayerSNMPGetResultHandler(False, snmp.snmp_command, CStr(es.snmpResult))
        End Select
        ' Focus returns to the player combo after every status, whatever its code.
        Me.cbPlayer.Focus()
    End Sub


    ''' <summary>
    ''' The constructor builds the rows; the initial address is stored before ShowDialog so that
    ''' Initialize, running on Load, can preselect that player.
    ''' </summary>
    Public Shared Function ShowBasicControlDialog(ByVal initialPlayerIP As String, ByVal controlSet As ControlSets) As DialogResult
        Dim d1 As New DialogBasicControls(controlSet)
        d1.m_SelectedPlayerIP = initialPlayerIP
        Return d1.ShowDialog
    End Function

    ''' <summary>
    ''' Blocks closing by any means, including the window's close box, while a command is pending.
    ''' </summary>
    Private Sub DialogBasicControls_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If mAllowClose = False Then e.Cancel = True
    End Sub

    Private Sub btnBasicControlHelp_Click(sender As Object, e As System.EventArgs) Handles btnBasicControlHelp.Click
        If myControlSet = ControlSets.Basic Then
            HelpManager.ShowHelp(IO.Path.Combine("tools", "index.html#basic-controls"))
        Else
            HelpManager.ShowHelp(IO.Path.Combine("tools", "index.html#mp800-video-options"))
        End If
    End Sub

#End Region

    ''' <summary>
    ''' One box of six rows starting at ypos 18, holding getter and setter pairs for three OIDs. The
    ''' row names must match the "Color Space", "Color Depth" and "Matrix Coefficients" strings in
    ''' ControlButtonClick and the result handler. Defaults: "10 bit" for depth and auto for the
    ''' others.
    ''' </summary>
    Private Sub CreateMP800VideoOptions()
        mBCList = New List(Of BControl)
        Dim ypos As Integer = 18
        Dim gb As GroupBox
        Dim BC1, BC2, BC3 As BControl

        gb = Me.CreateGroupBox(ypos, "Video Options", 6)
        mBCList.Add(CreateBasicGetter("Color Depth", gb, 0, AppConfiguration.OIDPrefix & ".player.playerColorDepth.0"))
        BC1 = CreateFixSelectionSetter("Color Depth", gb, 1, AppConfiguration.OIDPrefix & ".player.playerColorDepth.0")
        mBCList.Add(BC1)
        mBCList.Add(CreateBasicGetter("Color Space", gb, 2, AppConfiguration.OIDPrefix & ".player.playerColorSpace.0"))
        BC2 = CreateFixSelectionSetter("Color Space", gb, 3, AppConfiguration.OIDPrefix & ".player.playerColorSpace.0")
        mBCList.Add(BC2)
        mBCList.Add(CreateBasicGetter("Matrix Coefficients", gb, 4, AppConfiguration.OIDPrefix & ".player.playerMatrixcoefficients.0"))
        BC3 = CreateFixSelectionSetter("Matrix Coefficients", gb, 5, AppConfiguration.OIDPrefix & ".player.playerMatrixcoefficients.0")
        mBCList.Add(BC3)

        Panel1.Controls.Add(gb)
        ypos += GROUPBOX_MARGIN + gb.Height
        BC1.CB.Items.Add(New OptionItem("auto", 0))
        BC1.CB.Items.Add(New OptionItem("8 bit", 1))
        BC1.CB.Items.Add(New OptionItem("10 bit", 2))
        BC1.CB.Items.Add(New OptionItem("12 bit", 3))
        BC1.CB.SelectedItem = BC1.CB.Items(2)

        BC2.CB.Items.Add(New OptionItem("auto (recommended)", 0))
        BC2.CB.Items.Add(New OptionItem("Rgb", 1))
        BC2.CB.Items.Add(New OptionItem("YCbCr422", 2))
        BC2.CB.Items.Add(New OptionItem("YCbCr444", 3))
        BC2.CB.Items.Add(New OptionItem("YCbCr420", 4))
        BC2.CB.SelectedItem = BC2.CB.Items(0)

        BC3.CB.Items.Add(New OptionItem("auto (recommended)", 0))
        BC3.CB.Items.Add(New OptionItem("bt709", 1))
        BC3.CB.Items.Add(New OptionItem("smpte170M", 2))
        BC3.CB.Items.Add(New OptionItem("bt4702bg", 3))
        BC3.CB.Items.Add(New OptionItem("bt2020nd", 4))
        BC3.CB.Items.Add(New OptionItem("bt2020d", 5))
        BC3.CB.SelectedItem = BC3.CB.Items(0)

        Me.Text = "MP800 Video Options"

        lblDisclaimer.Text = "NOTE: These options apply only to MP800 player types!"
    End Sub


End Class
