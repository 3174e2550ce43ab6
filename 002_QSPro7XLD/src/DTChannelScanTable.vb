''' <summary>
''' Defines the in-memory layout of the tbl_channel_scan table on the inherited mDT. The only
''' constructor adds four Integer columns in cIndex order, so each enum value's integer equals its
''' column ordinal. Column 0, channel_index, becomes the primary key, so adding a second row with
''' the same channel_index fails.
''' </summary>
Public Class DTChannelScanTable
    Inherits TorriLix.ZENVAFENDataTable

    Public Enum cIndex
        channel_index
        channel_number
        sub_channel_count
        sub_channel_number
    End Enum

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_channel_scan"
        mDT.Columns.Add(cIndex.channel_index.ToString, GetType(Integer))
        mDT.Columns.Add(cIndex.channel_number.ToString, GetType(Integer))
        mDT.Columns.Add(cIndex.sub_channel_count.ToString, GetType(Integer))
        mDT.Columns.Add(cIndex.sub_channel_number.ToString, GetType(Integer))        

        'set index 0 as master
        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(0)
        mDT.PrimaryKey = cols

    End Sub

End Class
