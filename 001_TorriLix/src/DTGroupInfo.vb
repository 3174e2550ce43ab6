''' <summary>
''' Defines a two-column group table keyed on group_name. _new adds the columns and then sets a
''' one-column primary key, so a second row with the same group name is rejected.
''' </summary>
Public Class DTGroupInfo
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
        mDT.TableName = "tbl_group_info"
        mDT.Columns.Add(cIndex.group_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(System.String))

        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(cIndex.group_name)
        mDT.PrimaryKey = pk
    End Sub
#Region "indexing"
    Public Enum cIndex
        group_name
        description
    End Enum
#End Region
End Class
