''' <summary>
''' Defines a membership table of group_name and player_id pairs. The primary key spans both
''' columns: a player can be in many groups, but the same pair cannot be added twice.
''' </summary>
Public Class DTGroups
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
        mDT.TableName = "tbl_groups"
        mDT.Columns.Add(cIndex.group_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(System.String))

        ' pk(1) declares two elements, at indices 0 and 1.
        Dim pk(1) As DataColumn
        pk(0) = mDT.Columns(cIndex.group_name)
        pk(1) = mDT.Columns(cIndex.player_id)

        mDT.PrimaryKey = pk
    End Sub
#Region "Indexing"
    Public Enum cIndex
        group_name
        player_id
    End Enum
#End Region

End Class
