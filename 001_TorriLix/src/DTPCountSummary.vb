''' <summary>
''' Defines a seven-column summary table. Each row holds a player, a file, start and end timestamps
''' and a play count, and there is no primary key. _new runs after the base constructor and adds the
''' columns in cIndex order.
''' </summary>
Public Class DTPCountSummary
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
        mDT.TableName = "tbl_pcountsummary"
        mDT.Columns.Add(cIndex.log_id.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.player_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.file_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.start_timestamp.ToString, GetType(System.DateTime))
        mDT.Columns.Add(cIndex.end_timestamp.ToString, GetType(System.DateTime))
        mDT.Columns.Add(cIndex.play_count.ToString, GetType(System.Int32))


    End Sub

    ''' <summary>
    ''' Ordinals 0 to 6 follow the Add order in _new.
    ''' </summary>
    Public Enum cIndex
        log_id
        player_id
        player_name
        file_name
        start_timestamp
        end_timestamp
        play_count
    End Enum

End Class
