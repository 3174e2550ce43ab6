Imports System.Net
Imports System.IO
Imports System.Xml.Serialization
Imports System.Text


''' <summary>
''' Reports the outcome of one update check through UpdateCompleted; gotError covers parse errors,
''' network errors and cancellation alike.
''' </summary>
Public Class UpdateChecker
    Public Class UpdateResult
        Public gotError As Boolean = False
        Public errmsg As String = ""
        Public updateObj As update = Nothing
    End Class
    Private client As WebClient = Nothing
    Public Event UpdateCompleted(ByVal r As UpdateResult)
    Public Sub CancelCheckUpdate()
        If Not IsNothing(client) Then
            client.CancelAsync()
        End If
    End Sub

    Public Sub StartCheckUpdate(ByVal address As String)
        Dim UpdateFilePath As String = String.Empty
        Dim UpdateFileName As String = String.Empty
        Dim xmlString As String = ""
        ' Each call replaces client, so CancelCheckUpdate reaches only the most recent download.
        client = New WebClient()

        ' Specify a completion notification handler.
        Dim uri As Uri = New Uri(address)
        AddHandler client.DownloadStringCompleted, AddressOf client_DownloadStringCompleted
        client.DownloadStringAsync(uri)

    End Sub


    Private Sub client_DownloadStringCompleted(ByVal sender As Object, ByVal e As System.Net.DownloadStringCompletedEventArgs)
        Dim rslt As New UpdateResult

        ' Cancelled is tested before Result, since reading Result of a cancelled or failed
        ' download throws.
        If (Not e.Cancelled) AndAlso (e.Error Is Nothing) Then
            Dim xmlstring As String = e.Result
            'Data returned from autoupdate.xml could have already been html-escaped for the "&" character
            'if so, run another replace to do just "&" character regardless if the string had html encoding
            xmlstring = xmlstring.Replace("&amp;", "&")
            ' then every bare "&" is escaped again, leaving the other entities as they are
            xmlstring = System.Text.RegularExpressions.Regex.Replace(xmlstring, "&(?!(?:amp|lt|gt|quot|apos|#[0-9]+|#x[0-9A-Fa-f]+);)", "&amp;")
            Dim ru As update = update.DeSerialize(xmlstring)
            If ru.ParseError Then
                rslt.gotError = True
                rslt.errmsg = "update file parse error"
            Else
                rslt.gotError = False
                rslt.errmsg = ""
                rslt.updateObj = ru
            End If
        Else
            rslt.gotError = True
            If e.Cancelled Then
                rslt.errmsg = "operation canceled"
            Else
                rslt.errmsg = e.Error.Message
            End If

        End If
        ' Raised once per completed download, whatever the outcome; updateObj stays Nothing unless
        ' gotError is False.
        RaiseEvent UpdateCompleted(rslt)
    End Sub

End Class
