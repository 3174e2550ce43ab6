Public Class DialogStatus

    'dialog box used to display status the loading of files
    Public Event CancelRequest As CancelRequestHandler
    ''' <summary>
    ''' Keeps at most one handler subscribed: the previous one is removed before the new one is
    ''' added, so repeated calls replace rather than stack.
    ''' </summary>
    Public Sub SetCancelRequestHandler(ByVal cancelHandler As CancelRequestHandler)
        If lastCancelRequestHandler IsNot Nothing Then RemoveHandler CancelRequest, lastCancelRequestHandler
        lastCancelRequestHandler = cancelHandler
        AddHandler CancelRequest, cancelHandler
    End Sub

#Region "Declarations"
    Private lastCancelRequestHandler As CancelRequestHandler
    Private mLoader As TNETLoader
    Private mLoaderAction As TNETLoader.Commands
    Private mLoaderArgs As Object
    Private mAllowClose As Boolean = False 'flag used to disable closing of the dialog prior to completion
    Private InitialMessage As String
    Private UserTitle As String
#End Region

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'exit the window
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Public Sub SetTitle(ByVal title As String)
        UserTitle = title
    End Sub

    Public Sub SetInitialMessage(ByVal msg As String)
        InitialMessage = msg
    End Sub

    Public Sub SetLoaderRequest(ByVal loader As TNETLoader, ByVal action As TNETLoader.Commands, ByVal args As Object)
        mLoader = loader                            'object performing the action to be requested
        mLoaderAction = action                      'action to be requested
        mLoaderArgs = args                          'arguments for the action
    End Sub

    Private Delegate Sub AddMessageDelegate(ByVal msg As String, ByVal NoCR As Boolean)
    ''' <summary>
    ''' Invoke is synchronous, so a worker thread calling this waits until the text has been
    ''' appended.
    ''' </summary>
    Public Sub AddMessage(ByVal msg As String, Optional ByVal NoCR As Boolean = False)
        If Me.InvokeRequired Then
            Invoke(New AddMessageDelegate(AddressOf AddMessage), New Object() {msg, NoCR})
        Else
            If NoCR Then
                'append to the current line
                TextBox1.AppendText(msg)
            Else
                'add a new line
                TextBox1.AppendText(msg & vbCrLf)
            End If
        End If
    End Sub

    Private Delegate Sub OverwriteLastLineDelegate(ByVal msg As String, ByVal NoCR As Boolean)
    Public Sub OverwriteLastLine(ByVal msg As String, Optional ByVal NoCR As Boolean = False)
        If Me.InvokeRequired Then
            Invoke(New OverwriteLastLineDelegate(AddressOf OverwriteLastLine), New Object() {msg, NoCR})
        Else
            'select the last line (with its line break, if any) so it can be replaced
            Dim txt As String = TextBox1.Text
            Dim lineEnd As Integer = txt.Length
            If txt.EndsWith(vbCrLf, StringComparison.Ordinal) Then lineEnd -= 2
            Dim crlf As Integer = If(lineEnd > 0, txt.LastIndexOf(vbCrLf, lineEnd - 1, StringComparison.Ordinal), -1)
            Dim lineStart As Integer = If(crlf < 0, 0, crlf + 2)
            TextBox1.Select(lineStart, txt.Length - lineStart)
            If NoCR Then
                'replace the last line, leaving it open
                TextBox1.SelectedText = msg
            Else
                'replace the last line and end it
                TextBox1.SelectedText = msg & vbCrLf
            End If
            TextBox1.ScrollToCaret()
        End If
    End Sub

    Private Delegate Sub EnableOkButtonDelagate(ByVal enabled As Boolean)
    Public Sub EnableOKButton(ByVal enabled As Boolean)
        If Me.InvokeRequired Then
            Invoke(New EnableOkButtonDelagate(AddressOf EnableOKButton), New Object() {enabled})
        Else
            ' OK and Cancel are always in opposite states.
            OK_Button.Enabled = enabled
            btnCancel.Enabled = Not enabled
            mAllowClose = enabled 'update flag used to allow/disallow closing of the dialog
        End If
    End Sub

    ''' <summary>
    ''' The loader request starts as soon as the form loads, so SetLoaderRequest must be called
    ''' before the dialog is shown.
    ''' </summary>
    Private Sub DialogStatus_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TextBox1.Text = ""
        If InitialMessage <> "" Then TextBox1.AppendText(InitialMessage & vbCrLf)
        ' Title and initial message are cleared after use so a reused dialog shows them again only
        ' if they are set again.
        InitialMessage = ""

        Me.Text = "       "
        If UserTitle <> "" Then Me.Text = UserTitle
        UserTitle = ""

        SetProgressBar(0)

        'perform the requested action
        mLoader.PerformAction(mLoaderAction, mLoaderArgs)
    End Sub

    Private Sub RaiseCancelRequest()
        RaiseEvent CancelRequest()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'raise a cancel request
        'DO NOT directly cancel the request
        'TNETLoader will be needed to do that
        RaiseCancelRequest()
    End Sub

    Private Delegate Sub SetProgressBarDelegate(ByVal percent As Integer)
    ''' <summary>
    ''' Percent must lie within the bar's Minimum and Maximum, 0 to 100 unless changed, or setting
    ''' Value throws.
    ''' </summary>
    Public Sub SetProgressBar(ByVal percent As Integer)
        If InvokeRequired Then
            Invoke(New SetProgressBarDelegate(AddressOf SetProgressBar), New Object() {percent})
        Else
            ProgressBar1.Value = percent
        End If
    End Sub

    ''' <summary>
    ''' Any close, including the title bar button and Alt+F4, is cancelled until
    ''' EnableOKButton(True) sets mAllowClose, so the loader must call it when the job ends or the
    ''' dialog cannot be shut.
    ''' </summary>
    Private Sub DialogStatus_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'disable closing of the status
        If Not mAllowClose Then
            e.Cancel = True
        End If
    End Sub

    Public Delegate Sub CancelRequestHandler()

End Class
