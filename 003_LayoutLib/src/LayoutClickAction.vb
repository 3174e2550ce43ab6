Imports System.Xml.Serialization

''' <summary>
''' Base of the actions a button or the canvas runs: each kind writes its own click script. The
''' kinds are listed for XML so that they save and load with their zone or canvas.
''' </summary>
<XmlInclude(GetType(LCAAlertBox))>
<XmlInclude(GetType(LCAGenericCommands))>
<XmlInclude(GetType(LCAGoTo))>
<XmlInclude(GetType(LCAHideAllZoneSets))>
<XmlInclude(GetType(LCAZoneSetChange))>
Public Class LayoutClickAction
    ''' <summary>
    ''' When set, a click running this action puts the page's default end-of-file handler back.
    ''' </summary>
    Public ClearEOFHandler As Boolean = False

    Public Overridable Function CreateOnClickCode() As String
        Return ""
    End Function

    ''' <summary>
    ''' Script components the click code needs on the page; none by default.
    ''' </summary>
    Public Overridable Function GetJSComponents() As List(Of JSComponent)
        Return New List(Of JSComponent)
    End Function

    ''' <summary>
    ''' Media files the action refers to; none by default.
    ''' </summary>
    Public Overridable Function GetMediaReferences() As List(Of ActionMediaReference)
        Return New List(Of ActionMediaReference)
    End Function
End Class
