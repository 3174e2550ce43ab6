''' <summary>
''' Defines a three-column notification table: an email address, a one-character enable flag and a
''' notify_options string. There is no primary key, so the same email can appear on several rows.
''' </summary>
Public Class DTSiteNotifications
    Inherits ZENVAFENDataTable

    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.new()
        _new()
    End Sub
    Private Sub _new()
        mDT.TableName = "tbl_site_notifications"
        mDT.Columns.Add(cIndex.email.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.enable.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.notify_options.ToString, GetType(System.String))
    End Sub
#Region "Indexing"
    Public Enum cIndex
        email
        enable
        notify_options
    End Enum
#End Region
End Class
