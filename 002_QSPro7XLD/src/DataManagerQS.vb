' Groups one wrapper object per database table, all built on the same IDBI, and exposes each
' through a read-only property so callers share a single instance. The IDBI constructor builds
' every wrapper at once, and FillDataTables then loads twelve of them in turn and folds any
' failures into one message. The control-log wrapper is built without the IDBI, and it, the
' last-update wrapper and the player-state wrapper are not loaded by FillDataTables.
Imports TorriLix
Imports VistaDB
Imports VistaDB.Provider

Public Class DataManagerQS
    Private objLock As New Object

    Private m_DTPlayerInfo As DTPlayerInfo
    Private m_DTPlaylistInfo As DTPlaylistInfo
    Private m_DTLastUpdate As DTLastUpdate
    Private m_DTPlayerState As DTPlayerState
    Private m_DTMedia As DTMedia
    Private m_DTImages As DTImages
    Private m_DTControlLog As DTControlLog
    Private m_DTTemplateInfo As DTTemplateInfo
    Private m_DTChannelInfo As DTChannelInfo
    Private m_DTButtonConfig As DTButtonConfig
    Private m_DTScheduleInfo As DTScheduleInfo
    Private m_DTMusic As DTMusic
    Private m_DTScheduleInfo2 As DTScheduleInfo2
    Private m_DTGroupInfo As DTGroupInfo
    Private m_DTGroups As DTGroups

    ''' <summary>
    ''' Kept so the DBI property can hand callers the same interface the wrappers were built on.
    ''' </summary>
    Private mSiteDBI As IDBI

    ''' <summary>
    ''' gotError flags a failure and resultMessage carries the text to show for it.
    ''' </summary>
    Public Class DataManagerInitResult
        Public gotError As Boolean
        Public resultMessage As String
        Public Sub New(ByVal gotErr As Boolean, ByVal result As String)
            gotError = gotErr
            resultMessage = result
        End Sub
    End Class


    ''' <summary>
    ''' Leaves every wrapper and mSiteDBI as Nothing, and the fields are private, so every property
    ''' of an instance made this way returns Nothing.
    ''' </summary>
    Protected Sub New()
    End Sub

    Sub New(ByVal siteDBI As IDBI)
        mSiteDBI = siteDBI
        ' Builds all wrappers immediately; loading their rows is a separate step done by
        ' FillDataTables.
        Initialize(siteDBI)
    End Sub


    Private Sub Initialize(ByVal siteDBI As IDBI)
        m_DTPlayerInfo = New DTPlayerInfo(siteDBI)
        m_DTPlaylistInfo = New DTPlaylistInfo(siteDBI)
        m_DTTemplateInfo = New DTTemplateInfo(siteDBI)
        m_DTLastUpdate = New DTLastUpdate(siteDBI)
        m_DTPlayerState = New DTPlayerState(siteDBI)
        m_DTMedia = New DTMedia(siteDBI)
        m_DTControlLog = New DTControlLog()
        m_DTImages = New DTImages(siteDBI)
        m_DTChannelInfo = New DTChannelInfo(siteDBI)
        m_DTButtonConfig = New DTButtonConfig(siteDBI)
        m_DTScheduleInfo = New DTScheduleInfo(siteDBI)
        m_DTMusic = New DTMusic(siteDBI)
        m_DTScheduleInfo2 = New DTScheduleInfo2(siteDBI)
        m_DTGroupInfo = New DTGroupInfo(siteDBI)
        m_DTGroups = New DTGroups(siteDBI)
    End Sub

    Public ReadOnly Property DataTablePlayerInfo() As DTPlayerInfo
        Get
            Return m_DTPlayerInfo
        End Get
    End Property

    Public ReadOnly Property DataTablePlaylistInfo() As DTPlaylistInfo
        Get
            Return m_DTPlaylistInfo
        End Get
    End Property

    Public ReadOnly Property DataTableLastUpdate() As DTLastUpdate
        Get
            Return m_DTLastUpdate
        End Get
    End Property

    Public ReadOnly Property DataTablePlayerState() As DTPlayerState
        Get
            Return m_DTPlayerState
        End Get
    End Property

    Public ReadOnly Property DataTableControlLog() As DTControlLog
        Get
            Return m_DTControlLog
        End Get
    End Property

    Public ReadOnly Property DataTableMedia() As DTMedia
        Get
            Return m_DTMedia
        End Get
    End Property

    Public ReadOnly Property DataTableTemplateInfo() As DTTemplateInfo
        Get
            Return m_DTTemplateInfo
        End Get
    End Property

    Public ReadOnly Property DataTableImages() As DTImages
        Get
            Return m_DTImages
        End Get
    End Property

    Public ReadOnly Property DataTableChannelInfo() As DTChannelInfo
        Get
            Return m_DTChannelInfo
        End Get
    End Property

    Public ReadOnly Property DataTableButtonConfig() As DTButtonConfig
        Get
            Return m_DTButtonConfig
        End Get
    End Property

    Public ReadOnly Property DataTableScheduleInfo() As DTScheduleInfo
        Get
            Return m_DTScheduleInfo
        End Get
    End Property

    Public ReadOnly Property DataTableMusic() As DTMusic
        Get
            Return m_DTMusic
        End Get
    End Property

    Public ReadOnly Property DataTableScheduleInfo2() As DTScheduleInfo2
        Get
            Return m_DTScheduleInfo2
        End Get
    End Property

    Public ReadOnly Property DataTableGroups() As DTGroups
        Get
            Return m_DTGroups
        End Get
    End Property

    Public ReadOnly Property DataTableGroupInfo() As DTGroupInfo
        Get
            Return m_DTGroupInfo
        End Get
    End Property

    ''' <summary>
    ''' Calls Fill on each of twelve wrappers in turn and keeps going after a failure, so one bad
    ''' table does not stop the rest from loading. Each failure appends "Database error: " plus the
    ''' message and a CRLF, so two failures give errMessage two such lines and the result is False.
    ''' errMessage is written only on failure, so on success it keeps whatever value the caller
    ''' passed in.
    ''' </summary>
    Public Function FillDataTables(ByRef errMessage As String) As Boolean
        Dim res As Boolean

        ' One buffer is shared by every Fill call; each message is appended right after its call
        ' returns, before the next call reuses the buffer.
        Dim err As String = ""
        Dim totalErr As String = ""

        If Not DataTablePlayerInfo.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTablePlaylistInfo.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTableMedia.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTableTemplateInfo.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTableImages.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTableChannelInfo.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTableButtonConfig.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTableScheduleInfo.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTableMusic.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTableScheduleInfo2.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If
        If Not DataTableGroups.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        If Not DataTableGroupInfo.Fill(err) Then
            totalErr += ("Database error: " + err + vbCrLf)
        End If

        ' Any appended text means at least one Fill returned False.
        If (totalErr.Length <> 0) Then
            errMessage = totalErr
            res = False
        Else
            res = True
        End If

        Return res
    End Function


    ''' <summary>
    ''' Returns the IDBI passed to the constructor, or Nothing for an instance made with the
    ''' protected constructor.
    ''' </summary>
    Public ReadOnly Property DBI As TorriLix.IDBI
        Get
            Return mSiteDBI
        End Get
    End Property
End Class
