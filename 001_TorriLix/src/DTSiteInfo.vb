''' <summary>
''' Defines an eight-column site table like DTSite. It has dbconnection and dbtype where DTSite has
''' db_fullname, db_connect_str and db_type. Every column is a string, and there is no primary key.
''' </summary>
Public Class DTSiteInfo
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
        mDT.TableName = "tbl_site_info"
        mDT.Columns.Add(cIndex.site_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.site_address.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.site_local_path.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.dbconnection.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.dbtype.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.server_type.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.cassini_guid.ToString, GetType(System.String))
        ' cassini_port is a string here, so a port number must be parsed before numeric use.
        mDT.Columns.Add(cIndex.cassini_port.ToString, GetType(System.String))


    End Sub
#Region "Indexing"
    ''' <summary>
    ''' Ordinals follow the Add order in _new.
    ''' </summary>
    Public Enum cIndex
        site_name
        site_address
        site_local_path
        dbconnection
        dbtype
        server_type
        cassini_guid
        cassini_port
    End Enum
#End Region

End Class
