' Describes one output file for a web page as plain get/set properties with no logic: whether its
' content is a string or a bitmap, the data itself, an output name, a file kind and resize
' settings. Nothing in the class keeps the flags and the data consistent. Callers must set
' IsString together with StringData and IsBitmap together with BitmapObject.
Imports System.Drawing

Public Class OLDWebComponentFile
    Private mIsString As Boolean = False
    Public Property IsString() As Boolean
        Get
            Return Me.mIsString
        End Get
        Set(ByVal value As Boolean)
            Me.mIsString = value
        End Set
    End Property

    Private mFullname As String = ""
    Public Property FullName() As String
        Get
            Return Me.mFullname
        End Get
        Set(ByVal value As String)
            Me.mFullname = value
        End Set
    End Property

    ''' <summary>
    ''' Explicit values fix each member's number, so stored or compared integers stay the same if
    ''' members are reordered.
    ''' </summary>
    Public Enum MP500FileTypes
        browser = 0
        video = 1
        playlist = 2
        image = 3

    End Enum

    ''' <summary>
    ''' Defaults to browser, value 0.
    ''' </summary>
    Private mFileType As MP500FileTypes = MP500FileTypes.browser
    Public Property MP500FileType() As MP500FileTypes
        Get
            Return Me.mFileType
        End Get
        Set(ByVal value As MP500FileTypes)
            Me.mFileType = value
        End Set
    End Property

    Private mStringData As String = ""
    Public Property StringData() As String
        Get
            Return Me.mStringData
        End Get
        Set(ByVal value As String)
            Me.mStringData = value
        End Set
    End Property

    Private mResizeToFit As Boolean = False
    Public Property ResizeToFit() As Boolean
        Get
            Return Me.mResizeToFit
        End Get
        Set(ByVal value As Boolean)
            Me.mResizeToFit = value
        End Set
    End Property

    ''' <summary>
    ''' ResizeToFit and IsResizeableImage are independent flags; setting one changes neither the
    ''' other nor the resize sizes.
    ''' </summary>
    Private mResizeableImage As Boolean = False
    Public Property IsResizeableImage() As Boolean
        Get
            Return Me.mResizeableImage
        End Get
        Set(ByVal value As Boolean)
            Me.mResizeableImage = value
        End Set
    End Property

    Private mIsBitmap As Boolean = False
    Public Property IsBitmap() As Boolean
        Get
            Return Me.mIsBitmap
        End Get
        Set(ByVal value As Boolean)
            Me.mIsBitmap = value
        End Set
    End Property
    ''' <summary>
    ''' Holds the bitmap by reference; this class never creates or disposes it.
    ''' </summary>
    Private mBitmap As System.Drawing.Bitmap = Nothing
    Public Property BitmapObject() As Bitmap
        Get
            Return Me.mBitmap
        End Get
        Set(ByVal value As Bitmap)
            Me.mBitmap = value
        End Set
    End Property

    ''' <summary>
    ''' Width and height start at 0 and are stored as given, with no range check.
    ''' </summary>
    Private mResizeWidth As Integer = 0
    Public Property ResizeWidth() As Integer
        Get
            Return Me.mResizeWidth
        End Get
        Set(ByVal value As Integer)
            Me.mResizeWidth = value
        End Set
    End Property

    Private mResizeHeight As Integer = 0
    Public Property ResizeHeight() As Integer
        Get
            Return Me.mResizeHeight
        End Get
        Set(ByVal value As Integer)
            Me.mResizeHeight = value
        End Set
    End Property


    Private mOutputName As String = ""
    Public Property OutputFileName() As String
        Get
            Return Me.mOutputName
        End Get
        Set(ByVal value As String)
            Me.mOutputName = value
        End Set
    End Property


End Class
