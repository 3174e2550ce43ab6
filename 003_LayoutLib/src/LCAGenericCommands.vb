Option Strict On
Option Infer On
Imports System.Xml.Serialization

''' <summary>
''' This layout Click Action allows users to write any script they
''' want.
''' </summary>
Public Class LCAGenericCommands
    Inherits LayoutClickAction
    Public Commands As String = ""
    ''' <summary>
    ''' Commands is returned unchanged as the click script; the empty default gives a click that
    ''' runs nothing.
    ''' </summary>
    Public Overrides Function CreateOnClickCode() As String
        Return Commands
    End Function

    ''' <summary>
    ''' The media the commands play, listed by LayoutCanvas.GetActionMediaReferences.
    ''' </summary>
    Public MediaReferences As New List(Of ActionMediaReference)

    Public Overrides Function GetMediaReferences() As List(Of ActionMediaReference)
        Return MediaReferences
    End Function
End Class
