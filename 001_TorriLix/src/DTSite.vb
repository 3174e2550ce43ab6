''' <summary>
''' Defines a nine-column site table keyed on site_name. It holds the site's address, local path,
''' database details, server type and cassini settings. _new adds the columns in cIndex order and
''' sets the key last.
''' </summary>
Public Class DTSite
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
        mDT.TableName = "tbl_site"

        mDT.Columns.Add(cIndex.site_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.site_address.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.site_local_path.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.db_fullname.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.db_connect_str.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.db_type.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.server_type.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.cassini_guid.ToString, GetType(System.String))
        ' Int32 here, while DTSiteInfo keeps cassini_port as a string, so a value moved between
        ' the two tables needs converting.
        mDT.Columns.Add(cIndex.cassini_port.ToString, GetType(System.Int32))

        ' The key is built after the columns exist; Columns(cIndex.site_name) is ordinal 0.
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(cIndex.site_name)
        mDT.PrimaryKey = pk
    End Sub

#Region "indexing"
    Public Enum cIndex
        site_name
        site_address
        site_local_path
        db_fullname
        db_connect_str
        db_type
        server_type
        cassini_guid
        cassini_port
    End Enum
#End Region
End Class
