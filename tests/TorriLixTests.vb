Imports NUnit.Framework
Imports TorriLix

<TestFixture>
Public Class TorriLixTests

    ' The size text shown beside media files: decimal units, three digits kept, truncated.
    <Test>
    Public Sub BigNumbersKeepThreeDigitsInTheirUnit()
        Assert.AreEqual("999 bytes", UtilFormat.FormatBigNumber(999))
        Assert.AreEqual("1.23 MB", UtilFormat.FormatBigNumber(1234567))
        Assert.AreEqual("12.3 MB", UtilFormat.FormatBigNumber(12345678))
        Assert.AreEqual("123 MB", UtilFormat.FormatBigNumber(123456789))
        Assert.AreEqual("1.99 GB", UtilFormat.FormatBigNumber(1999999999))
    End Sub

End Class
