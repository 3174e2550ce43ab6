Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Public Class MD5Sum

    ''' <summary>
    ''' Creates MD5 Hash from a byte array of text or a file
    ''' </summary>
    ''' <param name="FileOrText">Byte Array Object (ByteFile = Encoding.UTF8.GetBytes(TextValue)) or  (ByteFile = System.IO.File.ReadAllBytes(FilePath))</param>
    ''' <returns>String hash ID</returns>
    Public Shared Function FromByteArray(ByVal FileOrText As Byte()) As String
        Dim MD5 As New MD5CryptoServiceProvider
        ' BitConverter turns the 16-byte hash into 47 characters such as "AB-CD-..."; removing the
        ' dashes and lowering leaves 32 lowercase hex characters.
        Return BitConverter.ToString(MD5.ComputeHash(FileOrText)).Replace("-", "").ToLower
    End Function

    ''' <summary>
    ''' Creates MD5 Hash from a fileStream object
    ''' </summary>
    ''' <param name="fs">System.IO.FileStream object</param>
    ''' <returns>String hash ID</returns>
    Public Shared Function FromFileStream(ByVal fs As FileStream) As String
        Dim MD5 As New MD5CryptoServiceProvider
        ' Hashes from the stream's current position to its end and leaves the stream there; rewind
        ' it before reading it again.
        Return BitConverter.ToString(MD5.ComputeHash(fs)).Replace("-", "").ToLower
    End Function
End Class
