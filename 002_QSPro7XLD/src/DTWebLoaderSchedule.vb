''' <summary>
''' Defines the in-memory layout of tbl_web_loader_schedules. Both constructors, with or without an
''' IDBI for the base, then run _new. _new adds seven columns in cIndex order. schedule_id is an
''' auto-incrementing Integer, start_date and stop_date are DateTime, and days and schedule_data are
''' plain Strings. No primary key is set, so duplicate rows are not rejected by the table itself.
''' </summary>
Public Class DTWebLoaderSchedule
    Inherits TorriLix.ZENVAFENDataTable

    Public Enum cIndex
        schedule_id
        playlist_name
        layout_name
        start_date
        stop_date
        days
        schedule_data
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
        mDT.TableName = "tbl_web_loader_schedules"
        mDT.Columns.Add(cIndex.schedule_id.ToString, GetType(Integer)).AutoIncrement = True
        mDT.Columns.Add(cIndex.playlist_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.layout_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.start_date.ToString, GetType(DateTime))
        mDT.Columns.Add(cIndex.stop_date.ToString, GetType(DateTime))
        mDT.Columns.Add(cIndex.days.ToString, GetType(String))
        mDT.Columns.Add(cIndex.schedule_data.ToString, GetType(String))
    End Sub

End Class
