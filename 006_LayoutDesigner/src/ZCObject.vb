''' <summary>
''' Represents custom zones and named zone collections as plain string records, and converts each
''' one to and from an XElement whose child elements share the field names. SerializeMe builds the
''' element through ZCXml.CreateXElement. The shared Deserialize reads it back into a fresh instance
''' through ZCXml.ParseXElement. DeserializeMe is an instance wrapper that ignores the caller's own
''' fields and returns that new object typed as Object. Every field starts as an empty string.
''' </summary>
Public Class CustomZone
    Public DesignerItemFileName As String = ""
    Public PreviewFileName As String = ""
    Public ZoneName As String = ""
    Public Description As String = ""

    Public Function SerializeMe() As XElement
        Dim Node As XElement = New XElement("CustomZone",
                ZCXml.CreateXElement("DesignerItemFileName", DesignerItemFileName),
                ZCXml.CreateXElement("PreviewFileName", PreviewFileName),
                ZCXml.CreateXElement("ZoneName", ZoneName),
                ZCXml.CreateXElement("Description", Description))
        Return Node
    End Function

    Public Function DeserializeMe(ByVal itemXML As XElement) As Object
        Return CustomZone.Deserialize(itemXML)
    End Function

    Public Shared Function Deserialize(ByVal itemXML As XElement) As CustomZone
        Dim returnItem As New CustomZone
        ' Element returns Nothing for a missing child name, so what the field holds in that case
        ' depends on ParseXElement.
        ZCXml.ParseXElement(itemXML.Element("DesignerItemFileName"), returnItem.DesignerItemFileName)
        ZCXml.ParseXElement(itemXML.Element("PreviewFileName"), returnItem.PreviewFileName)
        ZCXml.ParseXElement(itemXML.Element("ZoneName"), returnItem.ZoneName)
        ZCXml.ParseXElement(itemXML.Element("Description"), returnItem.Description)
        Return returnItem
    End Function
End Class

Public Class CustomZoneCollection
    Public FolderName As String = ""
    Public CollectionName As String = ""
    Public Description As String = ""

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The parameters shadow the fields, so Me. is required to assign the fields instead of the
    ''' arguments.
    ''' </summary>
    Public Sub New(ByVal FolderName As String, ByVal CollectionName As String, ByVal Description As String)
        Me.FolderName = FolderName
        Me.CollectionName = CollectionName
        Me.Description = Description
    End Sub

    Public Function SerializeMe() As XElement
        Dim Node As XElement = New XElement("CustomZoneCollection",
                ZCXml.CreateXElement("FolderName", FolderName),
                ZCXml.CreateXElement("CollectionName", CollectionName),
                ZCXml.CreateXElement("Description", Description))
        Return Node
    End Function

    Public Function DeserializeMe(ByVal itemXML As XElement) As Object
        ' Builds and returns a separate instance from itemXML, leaving the current object
        ' unchanged.
        Return CustomZoneCollection.Deserialize(itemXML)
    End Function

    Public Shared Function Deserialize(ByVal itemXML As XElement) As CustomZoneCollection
        Dim returnItem As New CustomZoneCollection
        ZCXml.ParseXElement(itemXML.Element("FolderName"), returnItem.FolderName)
        ZCXml.ParseXElement(itemXML.Element("CollectionName"), returnItem.CollectionName)
        ZCXml.ParseXElement(itemXML.Element("Description"), returnItem.Description)
        Return returnItem
    End Function
End Class
