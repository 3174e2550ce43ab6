' Keeps one shared table of status items keyed by MAC address string, reached through Instance.
' Callers register players with AddPlayer or SetCurrent and read them back; lookups for unknown
' addresses yield "?" or a fresh default item instead of failing.
Imports Oli.Controls

Public Class PlayerStatusObj
    Public Class StatusItem
        Public template As String = "?"
        Public [video] As String = "?"
        Public schedule As String = "<none>"
        Public schedule_pl As String = "<none>"
        Public schedule_layout As String = "<none>"
    End Class

    Private Shared m_instance As PlayerStatusObj
    Dim pd As Dictionary(Of String, StatusItem)
    ''' <summary>
    ''' Creates the single instance on the first call; later calls return the same object, so every
    ''' caller shares one table.
    ''' </summary>
    Public Shared Function Instance() As PlayerStatusObj
        If m_instance Is Nothing Then
            m_instance = New PlayerStatusObj()
        End If
        Return m_instance
    End Function

    Protected Sub New()
        pd = New Dictionary(Of String, StatusItem)
    End Sub

    Public Function GetStatusItem(ByVal macAddr As String) As StatusItem
        If pd.ContainsKey(macAddr) Then Return pd(macAddr)
        ' The default item is not stored, so changing it does not affect later lookups.
        Return New StatusItem()
    End Function

    Default Public ReadOnly Property Template(ByVal macAddr As String) As String
        Get
            If pd.ContainsKey(macAddr) Then Return pd(macAddr).template
            Return "?"
        End Get
    End Property
    Public ReadOnly Property Video(ByVal macaddr As String) As String
        Get
            If pd.ContainsKey(macaddr) Then Return pd(macaddr).video
            Return "?"
        End Get
    End Property
    Public Sub SetCurrent(ByVal macAddr As String, ByVal si As StatusItem)
        If pd.ContainsKey(macAddr) Then
            pd(macAddr) = si
        Else
            ' AddPlayer inserts a default item that the next line immediately replaces.
            AddPlayer(macAddr)
            pd(macAddr) = si
        End If
    End Sub

    Public Sub AddPlayer(ByVal macAddr As String)
        ' Adding an address that is already present leaves its current item untouched.
        If Not pd.ContainsKey(macAddr) Then pd.Add(macAddr, New StatusItem())
    End Sub

    Public Sub DeletePlayer(ByVal macAddr As String)
        If pd.ContainsKey(macAddr) Then pd.Remove(macAddr)
    End Sub
End Class
