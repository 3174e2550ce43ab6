' Static helpers that write and read whole text files and compute MD5 hashes of strings and file
' contents as Base64 text. StringToFile and FileToString catch exceptions and report them through
' the optional ByRef ErrInfo argument. AreFilesSame compares file lengths first and hashes both
' files with getFileMd5 only when the lengths are equal.
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography

Public Class FileUtils
    Public Shared Function StringToFile(ByVal strData As String, ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Dim objWriter As StreamWriter = Nothing
        Try
            ' This StreamWriter constructor overwrites any existing file at FullPath.
            objWriter = New StreamWriter(FullPath)
            objWriter.Write(strData)
            objWriter.Close()
            bAns = True
        Catch ex As Exception
            ErrInfo = ex.Message
        Finally
            ' This covers the case where Write throws before the Close inside the Try; a second
            ' Close after success does no harm.
            If objWriter IsNot Nothing Then objWriter.Close()
        End Try
        Return bAns
    End Function
    Public Shared Function FileToString(ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As String
        Dim strData As String = ""
        Dim objReader As StreamReader = Nothing
        Try
            objReader = New StreamReader(FullPath)
            strData = objReader.ReadToEnd
            objReader.Close()
            Return strData
        Catch ex As Exception
            ErrInfo = ex.Message
            Return ""
        Finally
            If objReader IsNot Nothing Then objReader.Close()
        End Try
    End Function
    Public Shared Function GenerateHash(ByVal SourceText As String) As String
        ' UnicodeEncoding hashes the UTF-16 bytes of the string, so the result differs from a hash
        ' of its UTF-8 bytes.
        Dim ue As New UnicodeEncoding
        Dim ByteSourceText() As Byte = ue.GetBytes(SourceText)
        Dim md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
        Dim ByteHash() As Byte = md5.ComputeHash(ByteSourceText)
        ' An MD5 hash is 16 bytes, which Base64 turns into a 24-character string.
        Return Convert.ToBase64String(ByteHash)
    End Function
    Public Shared Function getFileMd5(ByVal filePath As String) As String
        Dim ByteHash() As Byte = System.IO.File.ReadAllBytes(filePath)

        Dim md5 As MD5CryptoServiceProvider = New MD5CryptoServiceProvider()
        Return Convert.ToBase64String(md5.ComputeHash(ByteHash))
    End Function
    Public Shared Function AreFilesSame(ByVal file1 As String, ByVal file2 As String) As Boolean
        Dim f1 As FileInfo
        Dim f2 As FileInfo
        Dim ans As Boolean = True
        Dim fileMd5 As String
        Dim cfileMd5 As String
        Try
            f1 = New FileInfo(file1)
            f2 = New FileInfo(file2)
            ' Unequal lengths return False without reading either file, and any exception, such as
            ' a missing file, also gives False.
            If f1.Length = f2.Length Then
                fileMd5 = getFileMd5(file1)
                cfileMd5 = getFileMd5(file2)
                If fileMd5 = cfileMd5 Then
                    ans = True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return ans
    End Function


End Class
