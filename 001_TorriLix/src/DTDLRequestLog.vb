' Describes a seven-column table of download requests, named by dt_table_name. Both constructors
' run the base constructor first, with or without an IDBI, and then call _new to set the table
' name and add the columns. Each column takes its name from a cIndex member and is added in cIndex
' order.
Imports VistaDB.DDA
Public Class DTDLRequestLog
    Inherits ZENVAFENDataTable
    Public Const dt_table_name As String = "tbl_dl_request_log"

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
        mDT.Columns.Add(cIndex.request_url.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.request_ip.ToString, GetType(System.String))

    End Sub

    ''' <summary>
    ''' Member order matches the Add order in _new, so each ordinal is also the column index.
    ''' </summary>
    Public Enum cIndex
        log_id
        player_id
        file_name
        file_size
        timestamp
        request_url
        request_ip
    End Enum

End Class
