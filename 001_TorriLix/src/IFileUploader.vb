' Declares an upload done in steps: open a connection, begin a session for a file, write byte
' blocks at given positions, then end the session.
Option Explicit On
Option Strict On


Public Interface IFileUploader

    Function OpenConnection(ByVal customerID As String, ByVal username As String, ByVal password As String, ByRef connectString As String) As Boolean
    Function BeginUpload(ByVal FileName As String) As FileUploaderSession

    Function SaveAs(ByRef fs As FileUploaderSession, ByVal b() As Byte, ByVal pos As Long, ByRef ErrorString As String) As Boolean
    Function EndUpload(ByVal fus As FileUploaderSession, ByRef ErrorString As String) As Boolean


End Interface
