''' <summary>
''' Defines the in-memory layout of tbl_daily_schedules. Both constructors, with or without an IDBI
''' passed to the base, then run _new. schedule_id is an auto-incrementing Integer, but no primary
''' key is set. Columns follow cIndex order, with start_time as DateTime.
''' </summary>
Public Class DTDailySchedules
    Inherits TorriLix.ZENVAFENDataTable

    Public Enum cIndex
        schedule_id
        schedule_type
        playlist_name
        layout_name
        start_time
    End Enum

    Public Sub New(ByVal DBI As TorriLix.IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_daily_schedules"
        mDT.Columns.Add(cIndex.schedule_id.ToString, GetType(Integer)).AutoIncrement = True
        mDT.Columns.Add(cIndex.schedule_type.ToString, GetType(String))
        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.layout_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.start_time.ToString, GetType(DateTime))
    End Sub

End Class
