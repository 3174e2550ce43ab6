''' <summary>
''' Defines an eight-column schedule table. Both constructors run _new, which names mDT
''' tbl_web_loader_schedules2 and adds the columns in cIndex order, each named by its member's
''' ToString, so each enum value equals its column's position. schedule_id auto-increments,
''' start_date and stop_date hold DateTime, and the other columns hold strings. The DBI constructor
''' first hands DBI to the base.
''' </summary>
Public Class DTWebLoaderSchedule2
    Inherits TorriLix.ZENVAFENDataTable

    Public Sub New(ByVal DBI As TorriLix.IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_web_loader_schedules2"
        mDT.Columns.Add(cIndex.schedule_id.ToString(), GetType(Integer)).AutoIncrement = True
        mDT.Columns.Add(cIndex.schedule_type.ToString(), GetType(String))
        mDT.Columns.Add(cIndex.playlist_name.ToString(), GetType(String))
        mDT.Columns.Add(cIndex.layout_name.ToString(), GetType(String))
        mDT.Columns.Add(cIndex.start_date.ToString(), GetType(DateTime))
        mDT.Columns.Add(cIndex.stop_date.ToString(), GetType(DateTime))
        mDT.Columns.Add(cIndex.brief_description.ToString(), GetType(String))
        mDT.Columns.Add(cIndex.schedule_data.ToString(), GetType(String))
    End Sub

    Public Enum cIndex As Integer
        schedule_id = 0
        schedule_type = 1
        playlist_name = 2
        layout_name = 3
        start_date = 4
        stop_date = 5
        brief_description = 6
        schedule_data = 7
    End Enum

End Class
