' Holds one node's two type strings, its rectangle (left, top, width and height as Single) and a
' list of name/data property records, with no logic beyond SerializableProperty.Equals. A
' SerializableNode owns a list of SerializableProperty objects, and each of those carries a name,
' a data string and a further list of strings. Property records compare equal on name and data
' alone, so searches such as List.Contains or IndexOf treat two records as the same even when
' their string lists differ.
Imports System.Collections.Generic
Imports LayoutDesigner.QSPlayerProModule

Public Class SerializableNode

    Private mNCTypeString As String
    Private mPropNCTypeString As String
    ''' <summary>
    ''' The rectangle values start at 0, so a node whose setters are never called reports an empty
    ''' rectangle at the origin.
    ''' </summary>
    Private mLeftX As Single = 0
    Private mTopY As Single = 0
    Private mWidth As Single = 0
    Private mHeight As Single = 0

    ''' <summary>
    ''' This list starts as Nothing and stays so until NCProperties is assigned, unlike PropertyList
    ''' below, which starts empty.
    ''' </summary>
    Private mNCProperties As List(Of SerializableProperty)

    Property NCTypeString() As [String]
        Get
            Return mNCTypeString
        End Get
        Set(ByVal value As [String])
            mNCTypeString = value
        End Set
    End Property
    Property PropNCTypeString() As [String]
        Get
            Return mPropNCTypeString
        End Get
        Set(ByVal value As [String])
            mPropNCTypeString = value
        End Set
    End Property
    Property LeftX() As Single
        Get
            Return mLeftX
        End Get
        Set(ByVal value As Single)
            mLeftX = value
        End Set
    End Property
    Property TopY() As Single
        Get
            Return mTopY
        End Get
        Set(ByVal value As Single)
            mTopY = value
        End Set
    End Property
    Property Width() As Single
        Get
            Return mWidth
        End Get
        Set(ByVal value As Single)
            mWidth = value
        End Set
    End Property
    Property Height() As Single
        Get
            Return mHeight
        End Get
        Set(ByVal value As Single)
            mHeight = value
        End Set
    End Property

    Property NCProperties() As List(Of SerializableProperty)
        Get
            Return mNCProperties
        End Get
        Set(ByVal value As List(Of SerializableProperty))
            mNCProperties = value
        End Set
    End Property


End Class

Public Class SerializableProperty
    Public PropertyName As String = ""
    Public PropertyData As String = ""
    ''' <summary>
    ''' Starts as an empty list, so callers can add to PropertyList without assigning it first.
    ''' </summary>
    Private mPropertyList As List(Of String) = New List(Of String)
    Property PropertyList() As List(Of String)
        Get
            Return mPropertyList
        End Get
        Set(ByVal value As List(Of String))
            mPropertyList = value
        End Set
    End Property
    ''' <summary>
    ''' Compares only PropertyName and PropertyData with case-sensitive String.Equals, and
    ''' PropertyList is ignored. A Nothing argument makes tgtProperty Nothing, and reading its name
    ''' then throws, while an object of another type fails in CType.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim tgtProperty As SerializableProperty = CType(obj, SerializableProperty)

        If Not (Me.PropertyName.Equals(tgtProperty.PropertyName)) Then
            Return False
        End If
        If Not (Me.PropertyData.Equals(tgtProperty.PropertyData)) Then
            Return False
        End If

        Return True

    End Function
End Class
