' A layout zone with a background image, border size, border radius and opacity. It reports its
' background image file as an external reference keyed "BackgroundImage" and takes a replacement
' file name back under that same key. Website creation returns a new, unfilled WebsiteComponents.
' Coordinate adjustment scales the border values after the base zone adjusts its own.
Option Strict On
Option Infer On
Imports System.Drawing.Drawing2D


Public Class LZAndroidCamera
    Inherits LayoutZone
    Implements IExternalReferences, IWebsiteCreator

    Public Sub New()
        MyBase.New()
    End Sub

    Public BackgroundImage As New LayoutImage
    Public BorderSize As Integer = 0
    Public BorderRadius As Integer = 0
    Public Opacity As Double = 1.0

    Public Function GetExternalRefs() As List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs

        Dim result As New List(Of ExternalFileRef)

        ' An empty file name means no image, so nothing is listed; a null FileName would throw
        ' here.
        If BackgroundImage.FileName.Length <> 0 Then
            Dim efr As New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            result.Add(efr)
        End If
        Return result
    End Function

    Public Sub SetExternalRef(efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef
        ' References under any other name are ignored.
        If efr.Name = "BackgroundImage" Then BackgroundImage.FileName = efr.FileName
    End Sub

    Public Overloads Function CreateWebsiteComponents(websiteType As WebsiteCreator.WebSiteTypes, boptsMask As Integer,
                                                      cc As CoordConvert, outputFilePrefix As String,
                                                      EditMode As Boolean) As WebsiteComponents Implements IWebsiteCreator.CreateWebsiteComponents

        Dim wc As New WebsiteComponents
        Return wc
    End Function

    Public Overrides Sub AdjustCoordinates(cc As CoordConvert)
        MyBase.AdjustCoordinates(cc)
        Me.BorderRadius = cc.ConvertMaintainRatio(Me.BorderRadius)
        Me.BorderSize = cc.ConvertMaintainRatio(Me.BorderSize)
    End Sub

End Class
