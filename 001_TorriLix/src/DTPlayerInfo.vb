''' <summary>
''' Defines the player table: nineteen columns covering a player's identity, address, network
''' endpoint and content settings, keyed on player_id. Each constructor calls the base constructor
''' and then _new. _new adds the columns in cIndex order and sets the key last, so once the key
''' exists, a row with a repeated player_id is rejected.
''' </summary>
Public Class DTPlayerInfo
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
        mDT.TableName = "tbl_player_info"
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.player_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.street.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.city.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.state.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.postal_code.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.country.ToString, GetType(System.String))
        ' The timezone is stored as plain text, not as a time-zone object.
        mDT.Columns.Add(cIndex.timezone.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.player_ip.ToString, GetType(System.String))
        ' Port is the only non-string column in this table.
        mDT.Columns.Add(cIndex.port.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.custom_field_1.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.custom_field_2.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.download_schedule.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.content_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.am_options.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.player_type.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.player_config.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.priority_content_name.ToString, GetType(System.String))

        ' Dim pk(0) creates a one-element array, because a VB array bound gives the highest index.
        Dim pk(0) As DataColumn
        pk(0) = mDT.Columns(cIndex.player_id)
        mDT.PrimaryKey = pk
    End Sub
#Region "indexing"
    ''' <summary>
    ''' Member order must match the Add order, because columns are looked up by ordinal, as in the
    ''' primary key line.
    ''' </summary>
    Public Enum cIndex
        player_id
        player_name
        description
        street
        city
        state
        postal_code
        country
        timezone
        player_ip
        port
        custom_field_1
        custom_field_2
        download_schedule
        content_name
        am_options
        player_type
        player_config
        priority_content_name
    End Enum
#End Region
End Class
