''' <summary>
''' Defines a twelve-column media table with no primary key, so the schema allows duplicate rows and
''' repeated media_id values. Both constructors end in _new, which adds the columns in cIndex order,
''' each named after its member.
''' </summary>
Public Class DTMedia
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
        mDT.TableName = "tbl_media"
        mDT.Columns.Add(cIndex.media_id.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.file_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.file_path.ToString, GetType(System.String))
        ' Single-character Char column; preview_enable uses the same type.
        mDT.Columns.Add(cIndex.use_system_server.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.media_server.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.media_type.ToString, GetType(System.String))
        ' Int32, so a size above 2,147,483,647 does not fit here, whereas DTFileState stores its
        ' sizes as Int64. The media_hr_size column is a separate string.
        mDT.Columns.Add(cIndex.media_size.ToString, GetType(System.Int32))
        mDT.Columns.Add(cIndex.description.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.preview_path.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.preview_enable.ToString, GetType(System.Char))
        mDT.Columns.Add(cIndex.media_hr_size.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.media_account.ToString, GetType(System.String))
    End Sub


#Region "indexing"
    ''' <summary>
    ''' Blank lines between members have no effect. Only member order sets each ordinal, and it must
    ''' follow the Add order.
    ''' </summary>
    Public Enum cIndex

        media_id

        file_name

        file_path

        use_system_server

        media_server

        media_type

        media_size

        description

        preview_path

        preview_enable

        media_hr_size

        media_account
    End Enum
#End Region
End Class
