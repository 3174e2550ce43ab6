''' <summary>
''' Defines the in-memory layout of tbl_schedules. Either constructor runs _new, which adds three
''' String columns in cIndex order. It then sets schedule_name, column 0, as the primary key, so
''' duplicate schedule names are rejected.
''' </summary>
Public Class DTScheduleInfo
    Inherits TorriLix.ZENVAFENDataTable

    Public Enum cIndex
        schedule_name
        description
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
        mDT.TableName = "tbl_schedules"
        mDT.Columns.Add(cIndex.schedule_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.schedule_data.ToString, GetType(String))
        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols
    End Sub

End Class
