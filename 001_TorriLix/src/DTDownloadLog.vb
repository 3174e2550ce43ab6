' Describes a five-column download log table, named by dt_table_name. Its columns are the first
' five of the request log table, without the URL and IP. Each constructor calls the base
' constructor and then _new.
Imports VistaDB.DDA
Public Class DTDownloadLog
    Inherits ZENVAFENDataTable
    Public Const dt_table_name As String = "tbl_download_log"


    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.new()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = dt_table_name
        mDT.Columns.Add(cIndex.log_id.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.file_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.file_size.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.timestamp.ToString, GetType(System.DateTime))


    End Sub

    ''' <summary>
    ''' Column names come from ToString on these members, so renaming a member renames its column.
    ''' </summary>
    Public Enum cIndex
        log_id
        player_id
        file_name
        file_size
        timestamp
    End Enum

End Class
