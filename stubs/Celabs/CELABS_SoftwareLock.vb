' Stand-in for Celabs.CELABS_SoftwareLock (the maker's licence key library). Its key algorithm is not available,
' so this stand-in never yields a key that passes: each key is random and written in dash-separated groups, while
' the registration dialog strips all dashes from the key it is compared with.
''' <summary>
''' Makes serial keys for a customer and product. The registration check stays in force: no entered key ever
''' equals a key made here.
''' </summary>
Public Class CELABS_SoftwareLock

    Public Enum HashAlgorithms
        SHA1
    End Enum

    Public CustomerEmail As String = ""
    Public ProductId As String = ""
    Public HashAlgorithm As HashAlgorithms = HashAlgorithms.SHA1

    ''' <summary>
    ''' Returns a key of length characters in groups of four, such as "K3QX-7MZA-...". The seed is not used: the
    ''' real derivation is the maker's secret, so the characters are random.
    ''' </summary>
    Public Function MakeSerialKey(ByVal seed As String, ByVal length As Integer) As String
        Const chars As String = "ABCDEFGHJKLMNPQRSTUVWXYZ23456789"
        Dim bytes(Math.Max(length, 1) - 1) As Byte
        Using rng As New System.Security.Cryptography.RNGCryptoServiceProvider()
            rng.GetBytes(bytes)
        End Using
        Dim key As New System.Text.StringBuilder()
        For i As Integer = 0 To bytes.Length - 1
            If i > 0 AndAlso i Mod 4 = 0 Then key.Append("-")
            key.Append(chars(bytes(i) Mod chars.Length))
        Next
        Return key.ToString()
    End Function

End Class
