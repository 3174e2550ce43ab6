''' <summary>
''' Defines a five-column user table: name, password, description and privilege as strings, and
''' logged_in as a Char flag. No primary key is set, so the table does not stop two rows from
''' sharing a name.
''' </summary>
Public Class DTSiteUser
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
        mDT.TableName = "tbl_site_user"
        mDT.Columns.Add(cIndex.name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.password.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.privilege.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.logged_in.ToString, GetType(System.Char))
    End Sub
#Region "Indexing"
    Public Enum cIndex
        name
        password
        description
        privilege
        logged_in
    End Enum
#End Region

End Class
