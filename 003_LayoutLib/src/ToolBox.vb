Imports System.Text.RegularExpressions

Public Class ToolBox

    ''' <summary>
    ''' Same escaping as EncodeForXml. Single quotes are left unchanged.
    ''' </summary>
    Public Shared Function MakeHTMLSafeText(text As String) As String

        Return EncodeForXml(text)
    End Function

    ''' <summary>
    ''' An ampersand is left alone when followed by 2–6 letters and ";" or by "#" and 2–4 digits and
    ''' ";". So "a &amp; b" becomes "a &amp;amp; b", while "&amp;amp;" stays as it is. Hex
    ''' references and one-digit numeric references are still escaped.
    ''' </summary>
    Public Shared Function EncodeForXml(ByVal data As String) As String
        ' hack to fix LZActionBtn unknown entity error...
        ' regex to escape ampersands:
        Static amps As New Regex("&(?![a-zA-Z]{2,6};|#[0-9]{2,4};)")

        ' replace each occurrence of "&" by "&amp;" if it's neither 
        ' part of an entity reference nor is it already escaped:
        data = amps.Replace(data, "&amp;")

        ' the other escapes
        Return data.Replace("<", "&lt;").Replace(ControlChars.Quote, "&quot;").Replace(">", "&gt;")
    End Function

End Class
