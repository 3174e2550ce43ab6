' Builds RSS 2.0 XML text from a channel and a list of items, and parses RSS XML from a file or a
' string back into the same plain data classes. Generation runs from GenerateSimpleRSSFile into
' PubRss, which writes into an in-memory stream and returns the result as an ASCII string. Parsing
' loads the XML into a DataSet, whose inferred tables are named after elements. It then copies
' titles and descriptions from the item and channel tables into the caller's RSSDataObj. No state
' is kept between calls.
Imports System.Xml
Imports System.IO

Public Class RSSFeedGenerator
    Public Class RssChannel
        Public Title As String = String.Empty
        Public Url As String = String.Empty
        Public Desc As String = String.Empty
    End Class

    Public Class RSSItem
        Public TitleText As String = String.Empty
        Public DescriptionText As String = String.Empty
    End Class

    ''' <summary>
    ''' Result holder filled by the two Convert methods, which only append to Items and overwrite
    ''' Channel.Title, so reusing one object across calls accumulates items.
    ''' </summary>
    Public Class RSSDataObj
        Public Channel As New RssChannel
        Public Items As New List(Of RSSItem)
    End Class


    ''' <summary>
    ''' Only the title is set, so link and description stay empty and PubRss writes them as single
    ''' spaces.
    ''' </summary>
    Public Shared Function GenerateSimpleRSSFile(ByVal mainTitle As String, ByVal items As List(Of RSSItem)) As String
        Dim oRss As New RssChannel
        oRss.Title = mainTitle
        Return PubRss(oRss, items)
    End Function

    Public Shared Function PubRss(ByVal oRss As RssChannel, ByVal items As List(Of RSSItem)) As String
        Dim outPutStream As New MemoryStream
        ' One timestamp is taken per call, so every item gets the same pubDate. Day and month
        ' names follow the current culture, since no culture is passed.
        Dim currentDate As DateTime = DateTime.UtcNow
        Dim zTime As String = currentDate.ToString("ddd, d MMM yyyy HH:mm:ss +0000")

        ' WriteStartDocument is never called, so no XML declaration is written. ASCII has no
        ' preamble, so the stream gets no byte order mark.
        Dim writer As New XmlTextWriter(outPutStream, System.Text.Encoding.ASCII)

        writer.Formatting = Formatting.Indented

        writer.WriteStartElement("rss")
        writer.WriteAttributeString("version", "2.0")

        writer.WriteStartElement("channel")
        ' Empty strings become a single space, so every element has text content.
        writer.WriteElementString("title", IIf(oRss.Title = String.Empty, " ", oRss.Title))
        writer.WriteElementString("link", IIf(oRss.Url = String.Empty, " ", oRss.Url))
        writer.WriteElementString("description", IIf(oRss.Desc = String.Empty, " ", oRss.Desc))

        ' items must not be Nothing. An empty list yields a channel with no item elements.
        For Each item As RSSItem In items
            writer.WriteStartElement("item")
            writer.WriteElementString("title", IIf(item.TitleText = String.Empty, " ", item.TitleText))
            writer.WriteElementString("link", " ")
            writer.WriteElementString("description", IIf(item.DescriptionText = String.Empty, " ", item.DescriptionText))
            writer.WriteElementString("pubDate", zTime)
            writer.WriteEndElement()
        Next

        ' The first call closes channel and the second closes rss.
        writer.WriteEndElement()
        writer.WriteEndElement()
        ' Flush moves buffered output into the MemoryStream. Without it, ToArray could miss the
        ' end of the document.
        writer.Flush()

        Dim enc As New System.Text.ASCIIEncoding()

        ' Decoded with the same encoding the writer used.
        Return enc.GetString(outPutStream.ToArray())
    End Function

    ''' <summary>
    ''' Returns False and sets errmsg when opening or parsing fails, and leaves errmsg untouched on
    ''' success. rdObj must already reference an object whenever an item or channel row is found.
    ''' </summary>
    Public Shared Function ConvertRSSFromFile(ByVal filename As String, ByRef rdObj As RSSDataObj, ByRef errmsg As String) As Boolean
        Dim suc As Boolean = True
        Dim sr As StreamReader
        Dim ds As New DataSet

        Try
            sr = New StreamReader(filename)
            Dim xtr As New XmlTextReader(sr)
            xtr.XmlResolver = Nothing
            ' ReadXml infers a schema in which nested elements such as channel and item become
            ' tables named after them. Their simple child elements, such as title and description,
            ' become columns.
            ds.ReadXml(xtr)
            xtr.Close()
            sr.Close()

        Catch ex As Exception
            errmsg = ex.Message
            suc = False
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try

        ' Runs even after a failure, over whatever tables the DataSet holds, so partial data can
        ' come back together with False.
        For Each dt As DataTable In ds.Tables
            Select Case dt.TableName
                Case "item"
                    ' IndexOf gives -1 when the items carry no such element, and the field then
                    ' stays empty.
                    Dim titleIndex As Integer = dt.Columns.IndexOf("title")
                    Dim descIndex As Integer = dt.Columns.IndexOf("description")
                    For Each dw As DataRow In dt.Rows
                        Dim rs As New RSSItem
                        If titleIndex <> -1 AndAlso Not dw.IsNull(titleIndex) Then
                            rs.TitleText = dw(titleIndex)
                        End If
                        If descIndex <> -1 AndAlso Not dw.IsNull(descIndex) Then
                            rs.DescriptionText = dw(descIndex)
                        End If
                        rdObj.Items.Add(rs)
                    Next
                Case "channel"
                    ' Only the first channel row is read. For a channel whose title element holds
                    ' "A", this sets Channel.Title to "A".
                    If dt.Rows.Count <> 0 Then
                        Dim titleIndex As Integer = dt.Columns.IndexOf("title")
                        If titleIndex <> -1 AndAlso Not dt.Rows(0).IsNull(titleIndex) Then
                            rdObj.Channel.Title = dt.Rows(0)(titleIndex)
                        End If
                    End If
            End Select
        Next

        Return suc
    End Function

    ''' <summary>
    ''' Works like ConvertRSSFromFile, except the XML comes from a string that is encoded to UTF-8
    ''' bytes and read back through a StreamReader, which decodes UTF-8 by default.
    ''' </summary>
    Public Shared Function ConvertRSSFromXMLString(ByVal xml As String, ByRef rdObj As RSSDataObj, ByRef errmsg As String) As Boolean
        Dim ue As System.Text.Encoding = New System.Text.UTF8Encoding()
        Dim byteArray As Byte() = ue.GetBytes(xml)
        Dim ms As New MemoryStream(byteArray)
        Dim suc As Boolean = True
        Dim sr As StreamReader
        Dim ds As New DataSet

        Try
            sr = New StreamReader(ms)
            Dim xtr As New XmlTextReader(sr)
            xtr.XmlResolver = Nothing
            ds.ReadXml(xtr)
            xtr.Close()
            sr.Close()
        Catch ex As Exception
            errmsg = ex.Message
            suc = False
        End Try

        ' Same table walk as in ConvertRSSFromFile, so a change to the field mapping has to be
        ' made in both.
        For Each dt As DataTable In ds.Tables
            Select Case dt.TableName
                Case "item"
                    Dim titleIndex As Integer = dt.Columns.IndexOf("title")
                    Dim descIndex As Integer = dt.Columns.IndexOf("description")
                    For Each dw As DataRow In dt.Rows
                        Dim rs As New RSSItem
                        If titleIndex <> -1 AndAlso Not dw.IsNull(titleIndex) Then
                            rs.TitleText = dw(titleIndex)
                        End If
                        If descIndex <> -1 AndAlso Not dw.IsNull(descIndex) Then
                            rs.DescriptionText = dw(descIndex)
                        End If
                        rdObj.Items.Add(rs)
                    Next
                Case "channel"
                    If dt.Rows.Count <> 0 Then
                        Dim titleIndex As Integer = dt.Columns.IndexOf("title")
                        If titleIndex <> -1 AndAlso Not dt.Rows(0).IsNull(titleIndex) Then
                            rdObj.Channel.Title = dt.Rows(0)(titleIndex)
                        End If
                    End If
            End Select
        Next

        Return suc
    End Function
End Class
