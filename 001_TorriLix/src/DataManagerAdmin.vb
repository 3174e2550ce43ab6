''' <summary>
''' Holds five table objects that share one IDBI handle. The public constructor stores the handle,
''' and Initialize builds each table object from it; after that the read-only properties hand the
''' objects out and DBI returns the same handle. FillDataTables calls Fill on every table,
''' last-update first, and keeps going after a failure. For each failure it appends "Database error:
''' " plus that call's error text and a line break, so the caller gets False and every failure at
''' once; on success errMessage is left untouched. UpdateDataTables refills only the last-update
''' table in the same way. The protected parameterless constructor leaves every field Nothing.
''' </summary>
Public Class DataManagerAdmin
    Private m_DTSite As DTSite
    Private m_DTSysConfig As DTSysConfig
    Private m_DTAdminNotifications As DTAdminNotifications
    Private m_DTLastUpdate As DTLastUpdate
    Private m_DTAdminLog As DTAdminLog

    Private mAdminDBI As IDBI

    Protected Sub New()

    End Sub

    Public Class DataManagerInitResult
        Public Sub New(ByVal gotErr As Boolean, ByVal result As String)
            Me.gotError = gotErr
            Me.resultMessage = result
        End Sub

        Public gotError As Boolean
        Public resultMessage As String
    End Class

    Public Sub New(ByVal adminDBI As IDBI)
        mAdminDBI = adminDBI
        Me.Initialize(adminDBI)
    End Sub

    Private Sub Initialize(ByVal adminDBI As IDBI)
        m_DTSite = New DTSite(adminDBI)
        m_DTSysConfig = New DTSysConfig(adminDBI)
        m_DTAdminNotifications = New DTAdminNotifications(adminDBI)
        m_DTLastUpdate = New DTLastUpdate(adminDBI)
        m_DTAdminLog = New DTAdminLog(adminDBI)
    End Sub

    Public ReadOnly Property DataTableSite() As DTSite
        Get
            Return Me.m_DTSite
        End Get
    End Property

    Public ReadOnly Property DataTableSysConfig() As DTSysConfig
        Get
            Return Me.m_DTSysConfig
        End Get
    End Property

    Public ReadOnly Property DataTableAdminNotifications() As DTAdminNotifications
        Get
            Return Me.m_DTAdminNotifications
        End Get
    End Property

    Public ReadOnly Property DataTableLastUpdate() As DTLastUpdate
        Get
            Return Me.m_DTLastUpdate
        End Get
    End Property

    Public ReadOnly Property DataTableAdminLog() As DTAdminLog
        Get
            Return Me.m_DTAdminLog
        End Get
    End Property

    Public Function FillDataTables(ByRef errMessage As String) As Boolean
        Dim errText As String = ""
        Dim errMsg As String = ""

        If (Not Me.DataTableLastUpdate.Fill(errText)) Then
            errMsg += "Database error: " + errText + vbCrLf
        End If
        If (Not Me.DataTableSite.Fill(errText)) Then
            errMsg += "Database error: " + errText + vbCrLf
        End If
        If (Not Me.DataTableSysConfig.Fill(errText)) Then
            errMsg += "Database error: " + errText + vbCrLf
        End If
        If (Not Me.DataTableAdminNotifications.Fill(errText)) Then
            errMsg += "Database error: " + errText + vbCrLf
        End If
        If (Not Me.DataTableAdminLog.Fill(errText)) Then
            errMsg += "Database error: " + errText + vbCrLf
        End If

        If (errMsg.Length) Then
            errMessage = errMsg
            Return False
        Else
            Return True
        End If

    End Function

    Public Function UpdateDataTables(ByRef errMessage As String) As Boolean
        Dim errText As String = ""
        Dim errMsg As String = ""

        If (Not Me.DataTableLastUpdate.Fill(errText)) Then
            errMsg += "Database error: " + errText + vbCrLf
        End If

        If (errMsg.Length) Then
            errMessage = errMsg
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Intended for use in init procedure, so site code can access table versions.
    ''' </summary>
    Public ReadOnly Property DBI() As IDBI
        Get
            Return mAdminDBI
        End Get
    End Property

End Class
