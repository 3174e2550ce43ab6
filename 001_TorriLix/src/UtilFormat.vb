''' <summary>
''' Formats a byte count as a short string with a unit suffix, from bytes up through KB, MB, GB and
''' TB, using decimal thresholds of 1000.
''' </summary>
Public Class UtilFormat
    ''' <summary>
    ''' Each band divides by a power of ten that keeps hundredths of the unit, then places the point
    ''' by digit count: 1234 gives 123 and then "1.23 KB", 12345 gives 1234 and then "12.3 KB", and
    ''' 123456 gives 12345 and then "123 KB".
    ''' </summary>
    Public Shared Function FormatBigNumber(ByVal number As Long) As String


        Dim j As String
        j = ""
        Dim value As Long = number
        '' Check to see if less than a
        '' ' thousand, otherwise add "bytes"
        If value >= 1000000000000 Then
            ' Integer division truncates, so 1999999999999 shows as "1.99 TB" and is not rounded
            ' up.
            j = CType(value \ 10000000000, String)
            ' Five digits mean at least 100 units, so the hundredths are dropped entirely.
            If j.Length = 5 Then
                j = j.Substring(0, 3)
            ElseIf j.Length = 4 Then
                j = j.Substring(0, 3)
                j = j.Insert(2, ".")
            Else
                j = j.Insert(1, ".")
            End If
            j = j & " TB"

        ElseIf value >= 1000000000 Then
            '' Put a decimal between the
            '' '100GB and 1000GB
            j = CType(value \ 10000000, String)
            If j.Length = 5 Then
                j = j.Substring(0, 3)
            ElseIf j.Length = 4 Then
                j = j.Substring(0, 3)
                j = j.Insert(2, ".")
            Else
                j = j.Insert(1, ".")
            End If
            j = j & " GB"

        ElseIf value >= 1000000 Then
            j = CType(value \ 10000, String)
            If j.Length = 5 Then
                j = j.Substring(0, 3)
            ElseIf j.Length = 4 Then
                j = j.Substring(0, 3)
                j = j.Insert(2, ".")
            Else
                j = j.Insert(1, ".")
            End If
            j = j & " MB"

        ElseIf value >= 1000 Then
            '' Put a decimal between the
            '' '100KB and 1000KB
            j = CType(value \ 10, String)
            If j.Length = 5 Then
                j = j.Substring(0, 3)
            ElseIf j.Length = 4 Then
                j = j.Substring(0, 3)
                j = j.Insert(2, ".")
            Else
                j = j.Insert(1, ".")
            End If

            j = j & " KB"
        Else
            ' Values below 1000 are shown in full with no decimal point.
            j = CType(value, String) & " bytes"
        End If

        Return j

    End Function
End Class
