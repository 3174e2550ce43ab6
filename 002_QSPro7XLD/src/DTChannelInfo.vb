Imports TorriLix

''' <summary>
''' This class defines the table used in the QsPro database to save channel data
''' </summary>
''' <remarks></remarks>
Public Class DTChannelInfo
    Inherits ZENVAFENDataTable
    Sub New(ByVal DBI As TorriLix.IDBI)
        MyBase.New(DBI) : _new()
    End Sub
    Public Sub New()
        MyBase.New() : _new()
    End Sub
    Private Sub _new()
        mDT.TableName = "tbl_channel_info"
        mDT.Columns.Add(cIndex.channel_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.channel_type.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.channel_data.ToString, GetType(String))

        Dim keys(0) As DataColumn
        ' cIndex converts to an Integer here, so this picks column 0. The order of cIndex must
        ' match the order in which the columns are added.
        keys(0) = mDT.Columns(DTChannelInfo.cIndex.channel_name)
        ' A primary key column rejects duplicate and null values, so each channel name identifies
        ' exactly one row.
        mDT.PrimaryKey = keys 'Set the channel_name as the primary key

    End Sub

    Public Enum Channel_Types
        Tuner = 0
        Stream = 1
        Browser = 2
        USBComposite = 3
        USBSVideo = 4

    End Enum

    Public Enum cIndex

        channel_name
        channel_type
        description
        channel_data

    End Enum
End Class
