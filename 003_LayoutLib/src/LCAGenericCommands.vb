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
End Class
