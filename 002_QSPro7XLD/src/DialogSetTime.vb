' Provides a modal dialog that reads or sets the clock of one chosen player through the shared
' TNETLoader. RunDialog reuses a single shared form, storing the IP to preselect before
' ShowDialog, and Load then rebuilds the player list and selects that player. The Get and Apply
' buttons each disable the controls, register ExtStatusTLEvent as the loader's event handler and
' send a command for one player. Loader events are marshalled to the UI thread and logged, and
' only ETOperationComplete re-enables the controls. While a command is pending, mAllowClose is
' False and FormClosing refuses to close the form.
Imports System.Collections.Generic
Public Class DialogSetTime

    ''' <summary>
    ''' An empty string means no preselection; RunDialog overwrites it before each show.
    ''' </summary>
    Private m_SelectedPlayerIP As String = ""
    ''' <summary>
    ''' Wraps a player for the combo box; ToString gives the displayed "name, IP" text, which also
    ''' sets the sort order because Sorted is True.
    ''' </summary>
    Private Class PlayerItem

        Public Sub New(ByVal po As PlayerObj)
            m_po = po
            ' Now() is implicitly converted to text, so CurrentTime holds the creation moment as a
            ' string.
            mCurrentTime = Now()
        End Sub
        Private m_po As PlayerObj
        Property PlayerObject() As PlayerObj
            Get
                Return m_po
            End Get
            Set(ByVal value As PlayerObj)
                m_po = value
            End Set
        End Property
        Private mCurrentTime As String
        Property CurrentTime() As String
            Get
                Return mCurrentTime
            End Get
            Set(ByVal value As String)
                mCurrentTime = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_po.PlayerName & ", " & m_po.IPAddress
        End Function
    End Class

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private m_players As List(Of PlayerObj)
    ''' <summary>
    ''' Runs on every Load, so reopening the shared form rebuilds the list and clears the log, while
    ''' the radio buttons and pickers keep their earlier values.
    ''' </summary>
    Private Sub Initialize()
        cbPlayer.Items.Clear()
        cbPlayer.Sorted = True
        mAllowClose = True

        Dim players As List(Of PlayerObj) = QSPro7X_LD.PlayerDataObj.Instance().GetPlayerObjList()

        Dim playerObj As PlayerObj
        For Each playerObj In players
            cbPlayer.Items.Add(New DialogSetTime.PlayerItem(playerObj))
        Next
        ' Comparing to Nothing is also true for an empty Text, and a nonzero Count converts to
        ' True, so the first item is picked whenever the list is not empty.
        If cbPlayer.Text = Nothing And cbPlayer.Items.Count Then
            cbPlayer.SelectedIndex = 0
        End If
        ' A stored IP overrides that default; if no item matches it, the first item stays
        ' selected.
        If m_SelectedPlayerIP.Length Then
            For Each po As DialogSetTime.PlayerItem In cbPlayer.Items
                If po.PlayerObject.IPAddress = m_SelectedPlayerIP Then
                    cbPlayer.SelectedItem = po
                    Exit For
                End If
            Next
        End If
        If rbUseUserTime.Checked Then
            dtpDate.Enabled = True
            dtpTime.Enabled = True
        Else
            dtpDate.Enabled = False
            dtpTime.Enabled = False
        End If

        btnApply.Enabled = True

        Me.tbMessages.Clear()
    End Sub

    ''' <summary>
    ''' Created once, so every RunDialog call shows the same form and keeps its control state
    ''' between calls.
    ''' </summary>
    Private Shared DLG As DialogSetTime = New DialogSetTime()
    Public Shared Function RunDialog(ByVal initialPlayerIP As String) As DialogResult
        DLG.m_SelectedPlayerIP = initialPlayerIP
        Return DLG.ShowDialog()
    End Function

    Private Sub DialogSetTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Initialize()
    End Sub

    Private Sub btnGetCurrent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGetCurrent.Click
        If cbPlayer.SelectedIndex < 0 Then
            Exit Sub
        End If
        ' Controls stay disabled until the loader reports ETOperationComplete.
        EnableActions(False)
        Dim ldr As TNETLoader = Main.TNETLoader()
        ' The handler is set before each command so that the loader's events for it come to this
        ' dialog.
        ldr.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf Me.ExtStatusTLEvent))
        Dim args As New TNETLoader.args_get_time
        Dim pi As DialogSetTime.PlayerItem = CType(cbPlayer.SelectedItem, DialogSetTime.PlayerItem)
        ' The command takes a list, but only the selected player goes into it.
        Dim ltmp As New List(Of PlayerObj)
        ltmp.Add(pi.PlayerObject)
        args.players = ltmp
        ldr.PerformAction(TNETLoader.Commands.get_time, args)
    End Sub
    ''' <summary>
    ''' The pickers are re-enabled only when user time is chosen; mAllowClose follows enable, so the
    ''' form cannot close while busy.
    ''' </summary>
    Private Sub EnableActions(ByVal enable As Boolean)
        If rbUseUserTime.Checked Then
            dtpDate.Enabled = enable
            dtpTime.Enabled = enable
        Else
            dtpDate.Enabled = False
            dtpTime.Enabled = False
        End If

        btnApply.Enabled = enable
        btnCancel.Enabled = enable
        cbPlayer.Enabled = enable
        btnGetCurrent.Enabled = enable
        mAllowClose = enable

        If Not enable Then
            Cursor = Cursors.WaitCursor
        Else
            Cursor = Cursors.Default
        End If
    End Sub
    Public Sub AddMessage(ByVal msg As String)
        If (Me.tbMessages.Lines.Length > 100) Then
            Dim lst As New List(Of String)
            For i As Integer = 0 To Me.tbMessages.Lines.Length - 1 - 10
                lst.Add(Me.tbMessages.Lines(i + 10))
            Next
            Me.tbMessages.ResetText()
            Me.tbMessages.Lines = lst.ToArray()
            Me.tbMessages.AppendText(msg + vbNewLine)
        Else
            Me.tbMessages.AppendText(msg + vbNewLine)
        End If
    End Sub
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        If cbPlayer.SelectedIndex < 0 Then
            Exit Sub
        End If

        EnableActions(False)

        Dim ldr As TNETLoader = Main.TNETLoader()
        ldr.SetTLEventHandler(New TNETLoader.TLEventHandler(AddressOf Me.ExtStatusTLEvent))
        Dim args As New TNETLoader.args_set_time

        If Me.rbUseTimeNow.Checked Then
            args.useCurrent = True
        Else
            args.useCurrent = False
            ' Joins the date part of dtpDate with the time part of dtpTime, to whole seconds; DLG
            ' is the form that RunDialog shows.
            Dim tm As New DateTime(DLG.dtpDate.Value.Year, DLG.dtpDate.Value.Month, DLG.dtpDate.Value.Day, DLG.dtpTime.Value.Hour, DLG.dtpTime.Value.Minute, DLG.dtpTime.Value.Second)
            args.time = tm
        End If

        Dim pi As DialogSetTime.PlayerItem = CType(cbPlayer.SelectedItem, DialogSetTime.PlayerItem)
        Dim ltmp As New List(Of PlayerObj)
        ltmp.Add(pi.PlayerObject)
        args.players = ltmp
        args.bReboot = False
        ldr.PerformAction(TNETLoader.Commands.set_time, args)

    End Sub

    ''' <summary>
    ''' Stays False until Initialize runs; EnableActions keeps it equal to the controls' enabled
    ''' state.
    ''' </summary>
    Dim mAllowClose As Boolean = False
    Private Delegate Sub ExtStatusTLEventDelegate(ByVal eo As TNETLoader.TLEventObj)
    Private Sub ExtStatusTLEvent(ByVal eo As TNETLoader.TLEventObj)
        ' Events may arrive on another thread; Invoke re-runs this method on the UI thread and
        ' waits for it.
        If Me.InvokeRequired Then
            Me.Invoke(New ExtStatusTLEventDelegate(AddressOf Me.ExtStatusTLEvent), New Object() {eo})
            Exit Sub
        End If

        If eo.EventType = TNETLoader.TLEventType.ETOperationComplete Then
            AddMessage(eo.Message)
            EnableActions(True)
        ElseIf eo.EventType = TNETLoader.TLEventType.ET_get_time Then
            ' Relies on implicit conversion of EventTypeData to the get-time payload type.
            Dim ed As TNETLoader.ed_get_time = eo.EventTypeData
            tbPlayerTime.Text = ed.playerTime.ToString()
            AddMessage(eo.Message)
        ElseIf eo.EventType <> TNETLoader.TLEventType.ETResolutionSet Then
            AddMessage(eo.Message)
        End If
    End Sub


    Private Sub DialogSetTime_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Blocks every close path, including the close box and btnCancel, while a command is
        ' pending.
        If Not mAllowClose Then
            e.Cancel = True
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Keeps the pickers usable only while user time is selected.
    ''' </summary>
    Private Sub rbUseUserTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbUseUserTime.CheckedChanged
        If rbUseUserTime.Checked Then
            dtpDate.Enabled = True
            dtpTime.Enabled = True
        Else
            dtpDate.Enabled = False
            dtpTime.Enabled = False
        End If
    End Sub
End Class
