''' <summary>
''' One row of the player list in UCPlayerTable: a group header or a player listed under a group.
''' The grid binds its columns to these properties by name, so they must stay public read/write
''' properties.
''' </summary>
Public Class PlayerDGVObj

    ''' <summary>
    ''' P_NORMAL is the status image a grouped player starts with, the same NoComm image the
    ''' player table gives a new player.
    ''' </summary>
    Public Enum ItemTypes
        P_NORMAL = UCPlayerTable.StatusImgIndex.NoComm
    End Enum

    ''' <summary>
    ''' On a header row True means the group is expanded; on a player row True means it is shown.
    ''' </summary>
    Public Property Collapser As Boolean = False
    Public Property Selected As Boolean = False
    Public Property StatusImageIndex As Integer = ItemTypes.P_NORMAL
    Public Property Label As String = ""
    ''' <summary>The player's MAC address; empty on a header row.</summary>
    Public Property ID As String = ""
    Public Property IP As String = ""
    Public Property GroupName As String = ""
    Public Property IsGroup As Boolean = False
    Public Property SearchMatch As Boolean = False
    Public Property Description As String = ""

    ''' <summary>
    ''' The header row of a group. It starts collapsed.
    ''' </summary>
    Public Shared Function CreateGroup(ByVal groupName As String, ByVal description As String) As PlayerDGVObj
        Dim obj As New PlayerDGVObj
        obj.IsGroup = True
        obj.GroupName = groupName
        obj.Description = description
        Return obj
    End Function

    ''' <summary>
    ''' A player row under groupName; it is hidden until its group is expanded.
    ''' </summary>
    Public Shared Function CreateGroupedPlayer(ByVal groupName As String, ByVal imgIndex As Integer, ByVal label As String, ByVal id As String, ByVal ip As String) As PlayerDGVObj
        Dim obj As New PlayerDGVObj
        obj.GroupName = groupName
        obj.StatusImageIndex = imgIndex
        obj.Label = label
        obj.ID = id
        obj.IP = ip
        Return obj
    End Function

End Class

''' <summary>
''' Orders the player list of UCPlayerTable. With GroupNameIsFirstKey the rows are kept by group,
''' the All Players group first and the others by name, each header before its players; within a
''' group the players are ordered by the property named SortPropertyName, in SortOrder. Sorting by
''' the group name itself orders the players of a group by label.
''' </summary>
Public Class PlayerDGVComparer
    Implements IComparer(Of PlayerDGVObj)

    Public Property SortOrder As SortOrder = SortOrder.Ascending
    Public Property SortPropertyName As String = "Label"
    Public Property GroupNameIsFirstKey As Boolean = False
    Public Property AllPlayersGroupName As String = ""

    Public Function Compare(ByVal x As PlayerDGVObj, ByVal y As PlayerDGVObj) As Integer Implements IComparer(Of PlayerDGVObj).Compare
        Dim res As Integer
        Dim propName As String = SortPropertyName

        If GroupNameIsFirstKey Then
            res = CompareGroups(x.GroupName, y.GroupName)
            If res <> 0 Then Return res
            ' The header row leads its group.
            If x.IsGroup <> y.IsGroup Then
                Return If(x.IsGroup, -1, 1)
            End If
            If String.Compare(propName, "GroupName", True) = 0 Then
                propName = "Label"
            End If
        End If

        res = CompareProperty(x, y, propName)
        If SortOrder = SortOrder.Descending Then
            res = -res
        End If
        Return res
    End Function

    Private Function CompareGroups(ByVal gx As String, ByVal gy As String) As Integer
        If String.Compare(gx, gy) = 0 Then Return 0
        If String.Compare(gx, AllPlayersGroupName) = 0 Then Return -1
        If String.Compare(gy, AllPlayersGroupName) = 0 Then Return 1
        Return String.Compare(gx, gy)
    End Function

    Private Shared Function CompareProperty(ByVal x As PlayerDGVObj, ByVal y As PlayerDGVObj, ByVal propName As String) As Integer
        Dim prop As Reflection.PropertyInfo = GetType(PlayerDGVObj).GetProperty(propName)
        If IsNothing(prop) Then Return 0
        Return Comparer.Default.Compare(prop.GetValue(x, Nothing), prop.GetValue(y, Nothing))
    End Function

End Class
