Imports System.IO
''' <summary>
''' Root of a layout: canvas size, background, zones, click actions and font files. The whole object
''' is written to XML, so its public fields make up the saved format.
''' </summary>
Public Class LayoutCanvas

    Implements IExternalReferences
    Public Enum LayoutOrientations
        normal
        flip_horz
        flip_vert
        flip_horz_and_vert
        unknown
    End Enum


    ' ********************************************************************************************
    ' ********************************************************************************************
    '               Canvas Public Properties (deliberately capitalized) 
    '
    ' ********************************************************************************************
    ' ********************************************************************************************
    Public CanvasName As String = ""
    ''' <summary>
    ''' Zone coordinates are in canvas units. ResetZoneDimensions rescales the zones when these
    ''' values change.
    ''' </summary>
    Public CanvasWidth As Integer = 1280
    Public CanvasHeight As Integer = 720
    Public BackgroundColor As New LayoutColor
    Public BackgroundImage As LayoutImage = New LayoutImage
    Public BackgroundImagePadding As New LayoutPadding(0)
    Public ValidOrientations As LayoutOrientations = LayoutOrientations.unknown
    Public LayoutZones As New List(Of LayoutZone)
    Public ResizeBGImageToFit As Boolean = True   ' whether we resize bg image to fit the canvas (as opposed to transparent)
    Public BackgroundTileMode As Boolean = False  ' Use Background Image as Tile 
    Public BackgroundTileScale As Boolean = False ' Whether the tile image is scaled or not (relative to layout base size)
    Public BackgroundTileSize As New LayoutArea(0, 0, 100, 100)  ' Tile image 'window' size, controlling mechanism for what of the image shows within the tile's base size
    Public FontFaceDefs As New List(Of FontFaceDef)    ' Which custom font faces we are referencing
    ''' <summary>
    ''' Set from the library assembly version when the canvas is constructed.
    ''' </summary>
    Public Version As String = GetType(LayoutCanvas).Assembly.GetName().Version.ToString()
    Public TargetType As String = ""
    Public PortraitMode As Boolean = False
    Public RotationClockwise As Boolean = False

    ' Generic text to put into HTML HEADER
    Public AdditionalHeaderText As String = ""

    ' Generic CSS added to the end of the CSS file
    Public AdditionalCSS As String = ""

    ' Generix Javascript 
    Public AdditionalJavascript As String = ""

    ' how often we do whatever dyn data update is supposed to happen
    ' decide whether to do this or not thru enableDynamicData
    Public enableDynamicData As Boolean = False
    Public dynamicDataInterval As Integer = 10
    ' Show us a mock-up of how dynamic data might reside
    Public dynamicData As DynamicDataTable = New DynamicDataTable

    ''' <summary>
    ''' Canvas-level actions. GetActionMediaReferences merges these with each interactive zone's
    ''' lists.
    ''' </summary>
    Public ActionList As List(Of LayoutClickAction) = New List(Of LayoutClickAction)
    Public EOFActionList As List(Of LayoutClickAction) = New List(Of LayoutClickAction)

    ''' <summary>
    ''' Working copy of a zone for AdjustZoneDimensions. A locked edge has already been snapped and
    ''' is not moved again.
    ''' </summary>
    Private Class Zrect
        Public id As Integer
        Public X As Integer
        Public Y As Integer
        Public Width As Integer
        Public Height As Integer
        Public RightLocked As Boolean = False
        Public LeftLocked As Boolean = False
        Public TopLocked As Boolean = False
        Public BottomLocked As Boolean = False

        Public zone As LayoutZone
    End Class

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Serialize converts the contents of this canvas to XML string
    ''' </summary>
    ''' <returns>This canvas represented as an XML string</returns>
    Public Function Serialize() As String
        ' The root element is named LayoutCanvas.
        Return ObjectSerializer.Serialize(Me, "LayoutCanvas")

    End Function

    ''' <summary>
    ''' extraTypes must not be Nothing, since ToArray is called on it.
    ''' </summary>
    Public Function Serialize(ByVal extraTypes As List(Of Type)) As String
        Return ObjectSerializer.Serialize(Me, "LayoutCanvas", extraTypes.ToArray)
    End Function

    Public Shared Function DeSerialize(ByVal xmlString As String) As LayoutCanvas
        Dim myLayoutCanvas As LayoutCanvas

        myLayoutCanvas = ObjectSerializer.DeSerialize(GetType(LayoutCanvas), xmlString)

        Return myLayoutCanvas
    End Function


    ''' <summary>
    ''' extraTypes must not be Nothing, since ToArray is called on it.
    ''' </summary>
    Public Shared Function DeSerialize(ByVal xmlString As String, ByVal extraTypes As List(Of Type)) As LayoutCanvas
        Dim myLayoutCanvas As LayoutCanvas

        myLayoutCanvas = ObjectSerializer.DeSerialize(GetType(LayoutCanvas), xmlString, "LayoutCanvas", extraTypes.ToArray)

        Return myLayoutCanvas
    End Function

    ' ConvertOrientation - assumes dims of Canvas are already switched
    Public Sub ConvertOrientation(ByVal lo As LayoutOrientations)

        ' on the flip we change all existing zones to be "mirroring" of their current position (relative to layout)
        For Each lz As LayoutZone In LayoutZones
            ' if we go from normal to flip_horz - means top-right becomes top left and what is currently left becomes right
            If lo = LayoutOrientations.flip_horz Then
                ' Mirrors around the vertical centre line; size is unchanged. Example: canvas
                ' 1280, zone at 100 wide 200 moves to 980. normal and unknown leave zones in
                ' place.
                lz.LeftX = CanvasWidth - (lz.Width + lz.LeftX)
            ElseIf lo = LayoutOrientations.flip_vert Then
                ' Example: canvas 720, zone at 50 tall 100 moves to 570.
                lz.TopY = CanvasHeight - (lz.Height + lz.TopY)
            ElseIf lo = LayoutOrientations.flip_horz_and_vert Then
                lz.LeftX = CanvasWidth - (lz.Width + lz.LeftX)
                lz.TopY = CanvasHeight - (lz.Height + lz.TopY)
            End If

        Next

    End Sub

    'AdjustZoneDimensions
    '   Detects zone overlap and readjusts adding/multiplying zones 
    '   to include non-adding/non-multiplying zones. 
    '   Likewise, edges etc adjusted so there are no obvious gaps
    Public Sub AdjustZoneDimensions(ByVal tolerance As Integer)
        ' tolerance is a distance in canvas pixels. An edge within that distance of a target edge
        ' is snapped onto it.
        Dim BottomY As Integer = CanvasHeight     ' set height of canvas
        Dim RightX As Integer = CanvasWidth        ' set width of canvas
        Dim tol As Integer = tolerance
        Dim right As Integer
        Dim bottom As Integer
        Dim id As Integer = 0

        ' expand edges which are off by just a few pixels

        Dim zRectList As New List(Of Zrect)
        ' Pass 1 snaps edges to the canvas. Snapping X or Y to 0 keeps width or height, so the
        ' zone shifts. Snapping the far edge changes width or height instead. The far-edge checks
        ' use the already snapped X and Y. Example with canvas width 1280 and tol 5: X 2, width
        ' 1275 becomes X 0, width 1280.
        For Each myZone As LayoutZone In LayoutZones
            Dim zr As New Zrect
            ' The id lets the inner loops skip comparing a zone with itself.
            zr.id = id
            id += 1
            zr.Width = myZone.Width
            zr.Height = myZone.Height
            zr.X = myZone.LeftX
            zr.Y = myZone.TopY

            zr.zone = myZone
            ' adjust x,y based on tolerance limit
            If Math.Abs(zr.X - 0) <= tol Then
                zr.X = 0
                zr.LeftLocked = True
            End If
            If Math.Abs(zr.Y - 0) <= tol Then
                zr.Y = 0
                zr.TopLocked = True
            End If
            If Math.Abs(zr.Y + zr.Height - BottomY) <= tol Then
                zr.Height = BottomY - zr.Y
                zr.BottomLocked = True
            End If
            If Math.Abs(zr.X + zr.Width - RightX) <= tol Then
                zr.Width = RightX - zr.X
                zr.RightLocked = True
            End If
            zRectList.Add(zr)
        Next

        ' at this point all extraneous off-by-little zones have been brought to canvas edges

        ' now expand or tighten zones so that lower zones expand to upper zones
        For Each zr1 As Zrect In zRectList

            ' set "right" to the right side
            right = zr1.X + zr1.Width
            ' Pass 2 compares every zone with every other. Each edge moves at most once, so the
            ' first zone in list order that matches wins. An unlocked left edge within tol of
            ' zr1's right edge moves onto it, and its right edge stays put. Example: right 300, X
            ' 304, width 100 becomes X 300, width 104.
            For Each zr2 As Zrect In zRectList
                If zr2.id <> zr1.id Then
                    If zr2.LeftLocked = False Then
                        If Math.Abs(zr2.X - right) <= tol Then
                            zr2.LeftLocked = True
                            zr2.Width += (zr2.X - right)
                            zr2.X = right
                        End If
                    End If
                End If
            Next
            bottom = zr1.Y + zr1.Height
            ' Same rule for top edges against zr1's bottom edge; the bottom edge stays put.
            For Each zr2 As Zrect In zRectList
                If zr2.id <> zr1.id Then
                    If zr2.TopLocked = False Then
                        If Math.Abs(zr2.Y - bottom) <= tol Then
                            zr2.TopLocked = True
                            zr2.Height += (zr2.Y - bottom)
                            zr2.Y = bottom
                        End If
                    End If
                End If
            Next


            ' set "bottom" to the bottom side
            bottom = zr1.Y
            ' An unlocked bottom edge within tol of zr1's top is extended or cut to meet it; the
            ' top stays.
            For Each zr2 As Zrect In zRectList
                If zr2.id <> zr1.id Then
                    If zr2.BottomLocked = False Then
                        If Math.Abs(zr2.Y + zr2.Height - bottom) <= tol Then
                            zr2.Height = bottom - zr2.Y
                            zr2.BottomLocked = True
                        End If
                    End If
                End If
            Next

            ' set "right" to the left side
            right = zr1.X
            ' An unlocked right edge within tol of zr1's left is extended or cut to meet it; the
            ' left stays.
            For Each zr2 As Zrect In zRectList
                If zr2.id <> zr1.id Then
                    If zr2.RightLocked = False Then
                        If Math.Abs(zr2.X + zr2.Width - right) <= tol Then
                            zr2.Width = right - zr2.X
                            zr2.RightLocked = True
                        End If
                    End If
                End If
            Next


        Next

        ' transfer our new height and width back to the layoutzones
        For Each zr As Zrect In zRectList

            ' The real zones change only here; all earlier work is on copies.
            zr.zone.Width = zr.Width
            zr.zone.Height = zr.Height
            zr.zone.LeftX = zr.X
            zr.zone.TopY = zr.Y

        Next

    End Sub


    Public Function Export(ByVal tempDir As String, ByRef errmsg As String) As Boolean

        Return False
    End Function


    ''' <summary>
    ''' Edges are inclusive, so a point on a shared border returns both zones. Results keep
    ''' LayoutZones order, and an empty list means no hit.
    ''' </summary>
    Public Function FindZonesAtPoint(ByVal x As Integer, ByVal y As Integer) As List(Of LayoutZone)
        Dim zones As New List(Of LayoutZone)

        For Each z As LayoutZone In LayoutZones
            ' if clicked inside zone area
            If x >= z.LeftX AndAlso x <= z.LeftX + z.Width AndAlso _
                    y >= z.TopY AndAlso y <= z.TopY + z.Height Then
                zones.Add(z)
            End If
        Next
        Return zones

    End Function

#Region "IExternalReferences"

    ''' <summary>
    ''' GetExternalRefs retrieves all references to files or URLs external to the Canvas object
    ''' </summary>
    ''' <returns></returns>
    Public Function GetExternalRefs() As System.Collections.Generic.List(Of ExternalFileRef) Implements IExternalReferences.GetExternalRefs
        Dim efrList As New List(Of ExternalFileRef)
        Dim efr As ExternalFileRef

        ' A zero-length file name means no background image, and none is listed.
        If BackgroundImage.FileName.Length > 0 Then

            efr = New ExternalFileRef("BackgroundImage", BackgroundImage.FileName)
            efrList.Add(efr)
        End If
        For Each myFontFacDef As FontFaceDef In FontFaceDefs
            ' Fonts are keyed by bare file name, which SetExternalRef matches on. Fonts sharing a
            ' file name share a key, and only the first is updated.
            efr = New ExternalFileRef(String.Format("{0}", Path.GetFileName(myFontFacDef.FontFile)), myFontFacDef.FontFile)
            efrList.Add(efr)
        Next

        Return efrList
    End Function

    ''' <summary>
    ''' SetExternalRef updates this class object's reference to an external class to the provided value
    ''' </summary>
    ''' <param name="efr"></param>
    Public Sub SetExternalRef(ByVal efr As ExternalFileRef) Implements IExternalReferences.SetExternalRef

        ' Names are matched against those GetExternalRefs produces; an unmatched name changes
        ' nothing.
        If efr.Name = "BackgroundImage" Then
            BackgroundImage.FileName = efr.FileName
            Exit Sub
        End If
        For Each myFontFacDef As FontFaceDef In FontFaceDefs
            If Path.GetFileName(myFontFacDef.FontFile) = efr.Name Then
                myFontFacDef.FontFile = efr.FileName
                Exit Sub
            End If
        Next
    End Sub

#End Region 'IExternalReferences

    ''' <summary>
    '''  ResetZonedDimensions scales zones from newly sized canvas dimensions LayoutBaseDimensions
    ''' </summary>
    ''' <param name="baseWidth"></param>
    ''' <param name="baseHeight"></param>
    ''' <remarks>Scales the "zones," transposing them to adapt to new dimensions</remarks>
    Public Sub ResetZoneDimensions(ByVal baseWidth As Integer, ByVal baseHeight As Integer)

        ' The converter maps from the current canvas size, so it must be built before CanvasWidth
        ' and CanvasHeight are overwritten below.
        Dim fromSize As New LayoutSize(CanvasWidth, CanvasHeight)
        Dim toSize As New LayoutSize(baseWidth, baseHeight)

        ' set up new coordinates conversion 
        Dim Converter As New CoordConvert(fromSize, toSize)

        ' set baseline scaling to new dims
        CanvasWidth = baseWidth
        CanvasHeight = baseHeight

        ' iterate through all layout zones and perform setlayout
        For Each myLayoutZone As LayoutZone In LayoutZones
            myLayoutZone.AdjustCoordinates(Converter)
        Next

    End Sub

    ' this is our list of media files referenced directly by a change canvas action
    Public Function GetActionMediaReferences() As List(Of ActionMediaReference)
        Dim ImageList As New List(Of ActionMediaReference)

        ' Canvas actions come first, then each interactive zone's click and EOF actions.
        ' References keep that order, and duplicates are not merged.
        Dim allActions As New List(Of LayoutClickAction)
        allActions.AddRange(Me.ActionList)
        allActions.AddRange(Me.EOFActionList)

        ' something has a zoneList
        For Each zone As LayoutZone In Me.LayoutZones
            If TypeOf zone Is IInteractive Then
                allActions.AddRange(CType(zone, IInteractive).GetActionList)
                allActions.AddRange(CType(zone, IInteractive).GetEOFActionList)
            End If
        Next

        ' action list = all action lists
        For Each myaction As LayoutClickAction In allActions
            ImageList.AddRange(myaction.GetMediaReferences)
        Next

        Return ImageList


    End Function


End Class
