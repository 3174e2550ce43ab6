''' <summary>
''' Contract for administering a service: connecting, reading status and configuration, replacing
''' the configuration, toggling admin mode, restarting, stopping and reporting the version.
''' </summary>
Public Interface IAdmin

    ''' <summary>
    ''' ConnectionString is ByRef so the implementation can hand a string back; the members below
    ''' take a string as conn.
    ''' </summary>
    Function OpenConnection(ByVal userid As String, ByVal password As String, ByRef ConnectionString As String) As Boolean

    Function getStatus(ByVal conn As String) As ZENVAFENServiceStatus
    Function getConfig(ByVal conn As String) As ZENVAFENServiceConfig
    Sub setNewConfig(ByVal conn As String, ByVal config As ZENVAFENServiceConfig)
    Sub setAdminMode(ByVal conn As String, ByVal enable As Boolean)
    Sub Restart(ByVal conn As String)


    Function TryStop(ByRef download_count As Integer) As Boolean  'no locks. assume done if returns true
    Sub ForceStop()

    Function GetServiceVersion() As String

End Interface
