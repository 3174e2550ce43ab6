Imports System.Net
Imports System.Threading
Imports NUnit.Framework
Imports CLAppUpdate

''' <summary>
''' Each test runs one full update check against a throwaway local HTTP listener and checks what the
''' UpdateCompleted result holds.
''' </summary>
<TestFixture>
Public Class CLAppUpdateTests

    ' Serves one request on 127.0.0.1 with the given status and body, and returns the check's result.
    Private Function CheckAgainst(status As Integer, body As String) As UpdateChecker.UpdateResult
        ' Random.Next excludes its upper bound, so the port is 20000 to 39999; if that port is
        ' taken, Start throws and the test fails instead of trying another port.
        Dim port As Integer = New Random().Next(20000, 40000)
        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Try
            ' BeginGetContext answers exactly one request on a pool thread while the test thread
            ' runs the check, so a check that sent a second request would get no answer.
            listener.BeginGetContext(Sub(ar)
                                         Dim ctx = listener.EndGetContext(ar)
                                         Dim bytes = Text.Encoding.UTF8.GetBytes(body)
                                         ctx.Response.StatusCode = status
                                         ctx.Response.ContentType = "text/xml; charset=utf-8"
                                         ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                                         ctx.Response.Close()
                                     End Sub, Nothing)
            ' UpdateCompleted may fire on another thread; the lambda writes the captured result
            ' and then sets the event, so WaitOne returning True means result is already filled.
            Dim result As UpdateChecker.UpdateResult = Nothing
            Dim done As New ManualResetEvent(False)
            Dim uc As New UpdateChecker()
            AddHandler uc.UpdateCompleted, Sub(r)
                                               result = r
                                               done.Set()
                                           End Sub
            uc.StartCheckUpdate(String.Format("http://127.0.0.1:{0}/update.php?v=0000&id=qspro7X", port))
            ' The 20 s wait fails the test with a message instead of returning Nothing when the
            ' event never comes.
            Assert.IsTrue(done.WaitOne(20000), "UpdateCompleted was not raised")
            Return result
        Finally
            ' Closing in Finally frees the port even after a failed assert or a timeout.
            listener.Close()
        End Try
    End Function

    <Test>
    Public Sub AvailableUpdateIsReported()
        Dim r = CheckAgainst(200, "<?xml version=""1.0"" encoding=""utf-8""?><update><update_available>true</update_available><update_version>7.2.0.5</update_version><installer>http://127.0.0.1/setup.exe</installer><description>new</description></update>")
        Assert.IsFalse(r.gotError, r.errmsg)
        Assert.IsTrue(r.updateObj.update_available)
        Assert.AreEqual("7.2.0.5", r.updateObj.update_version)
    End Sub

    ' An installer URL whose "&" the server escaped reads back with a bare "&"; other entities keep their meaning.
    <Test>
    Public Sub EscapedAmpersandsAndEntitiesReadBack()
        ' Traced: the installer text "a=1&amp;b=2" must come back as "a=1&b=2", and "a &lt; b" as
        ' "a < b".
        Dim r = CheckAgainst(200, "<?xml version=""1.0"" encoding=""utf-8""?><update><update_available>true</update_available><update_version>7.2.0.5</update_version><installer>http://h/s.exe?a=1&amp;b=2</installer><description>a &lt; b</description></update>")
        Assert.IsFalse(r.gotError, r.errmsg)
        Assert.AreEqual("http://h/s.exe?a=1&b=2", r.updateObj.installer)
        Assert.AreEqual("a < b", r.updateObj.description)
    End Sub

    <Test>
    Public Sub MissingUpdateFileGivesAnError()
        ' The 404 status with an empty body must set gotError and leave updateObj as Nothing, not
        ' an empty update.
        Dim r = CheckAgainst(404, "")
        Assert.IsTrue(r.gotError)
        Assert.IsNull(r.updateObj)
    End Sub

End Class
