''' <summary>Request context of an HD300ZX player call (ICCMRequests.HD300ZX_*).</summary>
Public Class HD300ZXRequestParms
End Class

''' <summary>Request context of an MP400A player call (ICCMRequests.MP400A_*).</summary>
Public Class RequestParms
End Class

''' <summary>One download request reported by a player (ICCMRequests.NotifyFileRequest).</summary>
Public Class NotifyFileRequestParms
End Class

''' <summary>One log entry reported by a player (ICCMRequests.NotifyLog).</summary>
Public Class NotifyLogParms
End Class

''' <summary>The handle of one upload, from BeginUpload to EndUpload (IFileUploader).</summary>
Public Class FileUploaderSession
End Class

''' <summary>The service's state as IAdmin.getStatus reports it.</summary>
Public Class ZENVAFENServiceStatus
End Class

''' <summary>The service's settings as IAdmin.getConfig and setNewConfig pass them.</summary>
Public Class ZENVAFENServiceConfig
End Class
