''' <summary>
''' Defines a six-column schedule table linking a schedule_id to a content name and a playlist name.
''' It also holds schedule_data as a string, an isDefault Char flag and a start_date. No primary key
''' is set, so the table does not enforce unique schedule_id values.
''' </summary>
Public Class DTScheduleInfo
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
        mDT.TableName = "tbl_schedule_info"
        mDT.Columns.Add(cIndex.schedule_id.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.content_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.schedule_data.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.isDefault.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.start_date.ToString, GetType(System.DateTime))
    End Sub
#Region "indexing"
    Public Enum cIndex
        schedule_id
        content_name
        playlist_name
        schedule_data
        isDefault
        start_date
    End Enum
#End Region
End Class
