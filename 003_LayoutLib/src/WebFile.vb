' Describes one file to be written for a generated website, tagged with where its bytes come from:
' an existing file on disk, a string, a bitmap or a byte array. Each shared Create factory sets
' FileDataType through the constructor and fills only the fields that kind uses. The remaining
' fields stay at their defaults.
Imports System.Drawing

''' <summary>
''' used by CreateWebsite, CreateWebsiteFiles and CreateEditableWebsite Classes to filter/determine 
''' </summary>
''' <remarks></remarks>
Public Class WebFile

    ''' <summary>
    ''' Selects which of ExistingFileName, StringData, BitmapObj or StreamData holds the content.
    ''' </summary>
    Enum fileDataTypes
        existing_file
        string_data
        bitmap_object
        stream_data
    End Enum
    Public FileDataType As fileDataTypes = fileDataTypes.existing_file
    Public ExistingFileName As String = ""
    Public StringData As String = ""
    Public BitmapObj As Bitmap = Nothing
    Public OutputFileName As String = ""
    ''' <summary>
    ''' Resize sizes start at 0 with NoResize; only the two resizable factories set them.
    ''' </summary>
    Public ResizeHeight As Integer = 0
    Public ResizeWidth As Integer = 0
    Public ResizeOption As ResizingOptions = ResizingOptions.NoResize
    ''' <summary>
    ''' Holds the array reference given to CreateStreamWebFile; the bytes are not copied here.
    ''' </summary>
    Public StreamData As Byte() = Nothing


    Public Shared Function CreateStringDataWebFile(ByVal outputName As String, ByVal fileContents As String) As WebFile
        Dim wf As New WebFile(fileDataTypes.string_data)
        wf.OutputFileName = outputName
        wf.StringData = fileContents
        Return wf
    End Function

    Public Shared Function CreateBitmapWebFile(ByVal outputName As String, ByVal bmap As Bitmap) As WebFile
        Dim wf As New WebFile(fileDataTypes.bitmap_object)
        wf.OutputFileName = outputName
        wf.BitmapObj = bmap
        Return wf
    End Function

    ''' <summary>
    ''' Takes height before width, so swapped arguments give a transposed size with no error.
    ''' </summary>
    Public Shared Function CreateResizableBitmapWebFile(ByVal outputName As String, ByVal bmap As Bitmap, ByVal outputHeight As Integer, ByVal OutputWidth As Integer, ByVal ResizeOpt As ResizingOptions) As WebFile
        Dim wf As New WebFile(fileDataTypes.bitmap_object)
        wf.OutputFileName = outputName
        wf.BitmapObj = bmap
        wf.ResizeHeight = outputHeight
        wf.ResizeWidth = OutputWidth
        wf.ResizeOption = ResizeOpt
        Return wf
    End Function

    Public Shared Function CreateWebFile(ByVal existingFileName As String, ByVal outputName As String) As WebFile
        Dim wf As New WebFile(fileDataTypes.existing_file)
        wf.ExistingFileName = existingFileName
        wf.OutputFileName = outputName
        Return wf
    End Function

    Public Shared Function CreateResizableImageWebFile(ByVal existingFileName As String, ByVal outputName As String, ByVal outputHeight As Integer, ByVal OutputWidth As Integer, ByVal ResizeOpt As ResizingOptions) As WebFile
        Dim wf As New WebFile(fileDataTypes.existing_file)
        wf.ExistingFileName = existingFileName
        wf.OutputFileName = outputName
        wf.ResizeHeight = outputHeight
        wf.ResizeWidth = OutputWidth
        wf.ResizeOption = ResizeOpt
        Return wf
    End Function

    Public Shared Function CreateStreamWebFile(ByVal outputName As String, ByVal sdata As Byte()) As WebFile
        Dim wf As New WebFile(fileDataTypes.stream_data)
        wf.OutputFileName = outputName
        wf.StreamData = sdata
        Return wf
    End Function

    ''' <summary>
    ''' The parameterless constructor leaves FileDataType at existing_file.
    ''' </summary>
    Public Sub New()
    End Sub
    Public Sub New(ByVal dataType As fileDataTypes)
        MyBase.New()
        Me.FileDataType = dataType
    End Sub
End Class
