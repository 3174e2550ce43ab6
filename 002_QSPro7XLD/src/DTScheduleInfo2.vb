''' <summary>
''' Builds the same three-column layout as DTScheduleInfo, but names the table tbl_schedules2. All
''' columns are String, added in cIndex order. schedule_name, column 0, is the primary key, so each
''' row needs a unique, non-null schedule_name.
''' </summary>
Public Class DTScheduleInfo2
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
        mDT.TableName = "tbl_schedules2"
        mDT.Columns.Add(cIndex.schedule_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.schedule_data.ToString, GetType(String))
        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols
    End Sub

End Class
