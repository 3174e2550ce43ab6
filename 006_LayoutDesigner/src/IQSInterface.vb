''' <summary>
''' What the designer asks of its host program: the media names it may offer, and storing a layout
''' it has saved. The host implements it and hands itself to MainWindow.StartDesigner*.
''' </summary>
Public Interface IQSInterface
    Function CheckIfExists(ByVal layoutName As String) As Boolean
    ''' <summary>
    ''' QSL.LayoutFile names the layout file the designer has just written; preview is the layout
    ''' drawn small. Returns False with errstring set when the host cannot store it.
    ''' </summary>
    Function SaveLayoutDesign(ByVal QSL As QSLayoutDescriptor, ByVal lc As LayoutLib.LayoutCanvas, ByVal preview As System.Drawing.Bitmap, ByRef errstring As String) As Boolean
    Function GetAudioFileNames() As List(Of String)
    Function GetImageNames() As List(Of String)
    Function GetPlaylistNames() As List(Of String)
    Function GetVideoNames() As List(Of String)
    Function CheckIfProjectExists(ByVal projectName As String) As Boolean
    Function SaveProjectFile(ByVal projectName As String, ByVal projectDescription As String, ByVal projectFile As String, ByVal preview As System.Drawing.Bitmap, ByRef errstring As String) As Boolean
End Interface
