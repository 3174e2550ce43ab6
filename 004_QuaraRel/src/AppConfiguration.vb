''' <summary>
''' The program's settings that the SNMP commands share: the database it was started on and the
''' prefix put before every symbolic player object name (Main sets both at start-up).
''' </summary>
Public Class AppConfiguration
    Public Shared OIDPrefix As String = ""
    Public Shared DatabaseFullName As String = ""

    Public Shared Sub Initialize(ByVal dbFullName As String)
        DatabaseFullName = dbFullName
    End Sub
End Class
