' Stand-in for LumiSoft.Net.ValidateIP_EventArgs (an outside networking library): lets a server's handler accept or
' refuse a connecting client.
Public Class ValidateIP_EventArgs
    Inherits EventArgs
    ''' <summary>True (the default) lets the client connect.</summary>
    Public Validated As Boolean = True
    ''' <summary>The connecting client's address and port.</summary>
    Public ReadOnly RemoteEndPoint As IPEndPoint

    Friend Sub New(ByVal remoteEndPoint As IPEndPoint)
        Me.RemoteEndPoint = remoteEndPoint
    End Sub
End Class
