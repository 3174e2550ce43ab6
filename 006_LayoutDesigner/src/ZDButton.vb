''' <summary>
''' A button zone's commands (on click and at the end of a file) and its down (pressed) state, as
''' the button dialog ZPButton edits them.
''' </summary>
Public Class ZDButton
    Public CommandStencilList As New List(Of CommandStencil)
    Public EOFCommandStencilList As New List(Of CommandStencil)

    Public DownStateForegroundColor As Color = Colors.Black
    Public DownStateBackgroundColor As Color = Colors.Black
    Public DownStateBorderColor As Color = Colors.Black
    Public DownStateOverlayColor As Color = Colors.Black
    Public DownStateOpacity As Double = 1
    Public DownStateOverlayOpacity As Double = 1
    Public DownStateRightShift As Integer = 0
    Public DownStateDownShift As Integer = 0

    Public EnableDownStateForegroundColor As Boolean = False
    Public EnableDownStateBackgroundColor As Boolean = False
    Public EnableDownStateBorderColor As Boolean = False
    Public EnableDownStateOpacity As Boolean = False
    Public EnableDownStateBackgroundImage As Boolean = False
    Public EnableDownStateOverlay As Boolean = False
    Public EnableDownStateShift As Boolean = False
End Class
