' A stand-in for the maker's update server, which the program's update check asks. Start it with the address it
' answers under and the newest version:  mono UpdateServer.exe http://127.0.0.1:8765/sw/update/ 7.1.0.0
' GET <address>update.php?v=<version without dots>&id=<product> answers an <update> document that offers the newest
' version when v is older; any other path answers 404.
Module Program

    Function Main(ByVal args As String()) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: UpdateServer <address ending in /> <newest version>")
            Return 2
        End If
        Dim newest As String = args(1)
        Dim listener As New HttpListener()
        listener.Prefixes.Add(args(0))
        listener.Start()
        Console.WriteLine("Update stand-in at {0}, newest version {1}", args(0), newest)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim v As String = ctx.Request.QueryString("v")
            If Not ctx.Request.Url.AbsolutePath.EndsWith("/update.php") OrElse v Is Nothing Then
                ctx.Response.StatusCode = 404
                ctx.Response.Close()
                Continue Do
            End If
            Dim current As Long
            Dim available As Boolean = Long.TryParse(v, current) AndAlso current < CLng(newest.Replace(".", ""))
            Dim body As String = String.Format("<?xml version=""1.0"" encoding=""utf-8""?><update><update_available>{0}</update_available>" &
                "<update_version>{1}</update_version><installer>{2}setup.exe</installer><description>Update for {3}</description></update>",
                available.ToString().ToLowerInvariant(), newest, args(0), ctx.Request.QueryString("id"))
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(body)
            ctx.Response.ContentType = "text/xml; charset=utf-8"
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Function

End Module
