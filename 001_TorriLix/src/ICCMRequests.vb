' Declares the requests a server answers: its clock, notifications of file requests and logs, and
' per-device queries that each return a string.
Option Explicit On
Option Strict On

Public Interface ICCMRequests

    Function getServerTime() As DateTime
	Sub NotifyFileRequest(ByVal nfrp As NotifyFileRequestParms)
	Sub NotifyLog(ByVal nlp As NotifyLogParms)



	''' <summary>
	''' These queries take HD300ZXRequestParms, while the MP400A queries below take RequestParms.
	''' </summary>
	Function HD300ZX_GetUpdateFlags(ByVal parms As HD300ZXRequestParms) As String
    Function HD300ZX_GetDownList(ByVal parms As HD300ZXRequestParms) As String
	Function HD300ZX_GetPlayList(ByVal parms As HD300ZXRequestParms) As String
	Function HD300ZX_GetDeleteList(ByVal parms As HD300ZXRequestParms) As String
	Function HD300ZX_GetConfigFile(ByVal parms As HD300ZXRequestParms) As String

    Function MP400A_GetDownList(ByVal parms As RequestParms) As String
    Function MP400A_GetMediaPlayList(ByVal parms As RequestParms) As String
    Function MP400A_GetBrowserPlayList(ByVal parms As RequestParms) As String

End Interface
