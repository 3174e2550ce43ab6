''' <summary>
''' Defines a table that pairs a table name with a timestamp. It is keyed on table_name, so each
''' name has at most one row.
''' </summary>
Public Class DTLastUpdate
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
        mDT.TableName = "tbl_last_update"
        mDT.Columns.Add(cIndex.table_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.timestamp.ToString, GetType(System.DateTime))

        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(cIndex.table_name)
        mDT.PrimaryKey = pk
    End Sub
#Region "indexing"
    Public Enum cIndex
        table_name
        timestamp
    End Enum
#End Region
End Class
