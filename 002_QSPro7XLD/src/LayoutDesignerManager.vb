' Connects the main program's data tables to the layout designer in both directions. Once
' Initialize has supplied the layout folder, data manager and default settings, a lazily created
' shared instance opens the designer for a new, copied or existing layout, and it serves the
' designer's IQSInterface calls for name checks, media name lists and saving. Saving updates or
' adds a template row by layout name and flags the players showing that layout. It then commits
' the template table before the player table and tells the main form. Every name lookup goes
' through Rows.Find, so it matches against the template table's primary key.
Imports LayoutLib
Imports System.Windows.Forms
Imports LayoutDesigner

Public Class LayoutDesignerManager
    Implements LayoutDesigner.IQSInterface

    ''' <summary>
    ''' Set on the first Instance call and returned by every later one.
    ''' </summary>
    Private Shared m_instance As LayoutDesignerManager
    ''' <summary>
    ''' Nothing until Initialize runs, and every other method reads through it, so Initialize must
    ''' be called first.
    ''' </summary>
    Private mDataManager As DataManagerQS
    Private mLayoutDir As String = ""
    Private mDefaultLDS As New LayoutDesigner.LayoutDesignerSettings()
    ''' <summary>
    ''' Reused for every designer start; each start below resets enableInteractivity to False before
    ''' passing it on.
    ''' </summary>
    Private mLDO As New LayoutDesigner.LayoutDesignerOptions()

#Region "implement the IQSInterface contracts used to communicate between the QSPro and the LayoutDesigner"

    ''' <summary>
    ''' Points the default settings' LayoutFolder at the same layoutDir kept in mLayoutDir, and sets
    ''' the shared options to no interactivity and the MP7XX target player.
    ''' </summary>
    Public Sub Initialize(ByVal layoutDir As String, ByVal dm As DataManagerQS, ByVal DefaultLDS As LayoutDesigner.LayoutDesignerSettings)
        Me.mDataManager = dm
        mLayoutDir = layoutDir

        Me.mDefaultLDS = DefaultLDS
        Me.mDefaultLDS.LayoutFolder = layoutDir

        mLDO.enableInteractivity = False
        mLDO.targetPlayer = "MP7XX"

    End Sub

    ''' <summary>
    ''' Creates the object on the first call without initializing it; callers run Initialize on the
    ''' returned object.
    ''' </summary>
    Public Shared Function Instance() As LayoutDesignerManager
        If m_instance Is Nothing Then
            m_instance = New LayoutDesignerManager()

        End If
        Return m_instance
    End Function

#Region "external API for QuickStart to communicate with the LayoutDesigner"

    ''' <summary>
    ''' Tries "Layout 1", "Layout 2" and so on until Find returns nothing: with Layout 1 and Layout
    ''' 2 taken, the new layout is Layout 3. The designer opens it with an empty description and
    ''' file.
    ''' </summary>
    Public Sub NewLayout()

        With Me.mDataManager
            Dim NewName As String = ""
            Dim nameClash As Boolean = True
            Dim i As Integer = 0
            Do
                i += 1
                NewName = String.Format("Layout {0}", i)
                If IsNothing(.DataTableTemplateInfo.Table.Rows.Find(NewName)) Then
                    nameClash = False
                End If
            Loop Until nameClash = False

            Dim QSLD As New QSLayoutDescriptor(NewName, "", "")
            Me.mLDO.enableInteractivity = False
            MainWindow.StartDesignerNewLayout(QSLD, Me, Me.mDefaultLDS, Me.mLDO)
        End With

    End Sub

    ''' <summary>
    ''' A source name already in the table, as it is for a row taken from that table, gets the copy
    ''' name "Copy n of name" with the lowest free n. For example, Lobby becomes Copy 1 of Lobby, or
    ''' Copy 2 of Lobby when that exists. A name not found is used as it is, so saving then adds a
    ''' row under it. The copy keeps the source's description and template_base.
    ''' </summary>
    Public Sub CopyLayout(ByVal templateRow As DataRow)
        With Me.mDataManager
            Dim layoutname As Object = templateRow(DTTemplateInfo.cIndex.template_name)
            Dim displayname As Object = templateRow(DTTemplateInfo.cIndex.description)
            Dim NewName As String = ""
            Dim nameClash As Boolean = True
            Dim i As Integer = 0


            If Not IsNothing(.DataTableTemplateInfo.Table.Rows.Find(layoutname)) Then
                Do
                    i += 1
                    NewName = String.Format("Copy {0} of {1}", i, layoutname)
                    If IsNothing(Me.mDataManager.DataTableTemplateInfo.Table.Rows.Find(NewName)) Then
                        nameClash = False
                    End If
                Loop Until nameClash = False
            Else
                NewName = CType(layoutname, String)
            End If

            Dim tn As String = CType(templateRow(DTTemplateInfo.cIndex.template_base), String)

            Me.mLDO.enableInteractivity = False
            MainWindow.StartDesignerOpenLayout(New QSLayoutDescriptor(NewName, CType(displayname, String), tn), Me, Me.mDefaultLDS, Me.mLDO)
        End With
    End Sub

    ''' <summary>
    ''' Keeps the row's own name, so the later SaveLayoutDesign finds that row and updates it
    ''' instead of adding one.
    ''' </summary>
    Public Sub EditLayout(ByVal templateRow As DataRow)
        Dim layoutname As Object = templateRow(DTTemplateInfo.cIndex.template_name)
        Dim tn As String = CType(templateRow(DTTemplateInfo.cIndex.template_base), String)
        Dim displayname As Object = templateRow(DTTemplateInfo.cIndex.description)
        Me.mLDO.enableInteractivity = False
        MainWindow.StartDesignerOpenLayout(New QSLayoutDescriptor(CType(layoutname, String), CType(displayname, String), tn), Me, Me.mDefaultLDS, Me.mLDO)
    End Sub

#End Region


#End Region

#Region "IQSInterface contracts  implementation"

    Public Function CheckIfExists(ByVal layoutName As String) As Boolean Implements LayoutDesigner.IQSInterface.CheckIfExists
        ' True only when a template row's key equals layoutName.
        If Not IsNothing(Me.mDataManager.DataTableTemplateInfo.Table.Rows.Find(layoutName)) Then

            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Returns True only when both tables commit; otherwise errstring gets the database message.
    ''' Because the template table commits first, a failed player commit leaves the layout saved but
    ''' rolls the player flags back.
    ''' </summary>
    Public Function SaveLayoutDesign(ByVal QSL As QSLayoutDescriptor, ByVal lc As LayoutCanvas, ByVal preview As System.Drawing.Bitmap, ByRef errstring As String) As Boolean Implements LayoutDesigner.IQSInterface.SaveLayoutDesign
        'this is called when the layout is being saved
        'if the layoutname exists in the TemplateDatatable then it's an update of an existing layout
        'otherwise it's an addition

        Dim dr As DataRow = Me.mDataManager.DataTableTemplateInfo.Table.Rows.Find(QSL.LayoutName)

        ' Update path: description, serialized canvas, file and preview are overwritten on the
        ' found row, while template_name stays as it was.
        If Not IsNothing(dr) Then

            Dim oldLayoutName As String = CType(mDataManager.DataTableTemplateInfo.GetData(dr, DTTemplateInfo.cIndex.template_name, ""), String)
            mDataManager.DataTableTemplateInfo.SetData(dr, DTTemplateInfo.cIndex.description, QSL.LayoutDescription)

            mDataManager.DataTableTemplateInfo.SetData(dr, DTTemplateInfo.cIndex.template_data, lc.Serialize())
            Dim oldFilename As String = CType(mDataManager.DataTableTemplateInfo.GetData(dr, DTTemplateInfo.cIndex.template_base, ""), String)
            ' template_base may hold inline XML instead of a path, and only a path is deleted. A
            ' failed delete is shown to the user but the save goes on.
            If Not oldFilename.StartsWith("<?xml") Then
                Try
                    If System.IO.File.Exists(oldFilename) Then
                        System.IO.File.Delete(oldFilename)
                    End If

                Catch ex As Exception
                    MessageBox.Show(String.Format("Unable to delete {0}: {1}", oldFilename, ex.Message), "", MessageBoxButtons.OK)
                End Try
            End If

            mDataManager.DataTableTemplateInfo.SetData(dr, DTTemplateInfo.cIndex.template_base, QSL.LayoutFile)

            'next we need to create the preview image
            Dim previewImageString As String = PreviewManager.Instance.GeneratePreviewFromBitMap(preview)

            ' The preview is stored as whatever string PreviewManager returns for the bitmap, the
            ' same way in both paths.
            mDataManager.DataTableTemplateInfo.SetData(dr, DTTemplateInfo.cIndex.preview_id, previewImageString)
        Else
            ' Add path: the row enters the table in the Added state; columns not set here keep
            ' their default values.
            Dim newRow As DataRow = mDataManager.DataTableTemplateInfo.Table.NewRow()

            newRow(DTTemplateInfo.cIndex.template_name) = QSL.LayoutName
            newRow(DTTemplateInfo.cIndex.description) = QSL.LayoutDescription


            newRow(DTTemplateInfo.cIndex.template_data) = lc.Serialize()
            newRow(DTTemplateInfo.cIndex.template_base) = QSL.LayoutFile
            'next we need to create the preview image
            Dim previewImageString As String = PreviewManager.Instance.GeneratePreviewFromBitMap(preview)

            newRow(DTTemplateInfo.cIndex.preview_id) = previewImageString
            Me.mDataManager.DataTableTemplateInfo.Table.Rows.Add(newRow)
        End If


        'update the player info to "changed"

        For Each playerRow As DataRow In Me.mDataManager.DataTablePlayerInfo.Table.Rows
            ' Every player showing this layout is flagged layout_changed = 'Y'. An empty
            ' loaded_layout never matches.
            Dim tmpstr As String = CType(mDataManager.DataTablePlayerInfo.GetData(playerRow, DTPlayerInfo.cIndex.loaded_layout, ""), String)
            If tmpstr.Length <> 0 AndAlso tmpstr = QSL.LayoutName Then
                Me.mDataManager.DataTablePlayerInfo.SetData(playerRow, DTPlayerInfo.cIndex.layout_changed, "Y"c)
            End If
        Next

        Dim errMsg As String = ""
        ' On failure, RejectChanges undoes every pending change in the template table, both this
        ' save's row and any other edit not yet committed, while the player flags stay pending.
        If Me.mDataManager.DataTableTemplateInfo.ApplyChangesToDB(errMsg) = False Then
            errstring = "database error! " + errMsg
            Me.mDataManager.DataTableTemplateInfo.Table.RejectChanges()
            Return False
        End If

        ' The template commit has already gone through here, so only the player table is rolled
        ' back.
        If Me.mDataManager.DataTablePlayerInfo.ApplyChangesToDB(errMsg) = False Then
            errstring = "database error! " + errMsg
            Me.mDataManager.DataTablePlayerInfo.Table.RejectChanges()
            Return False
        End If

        ' Reached only after both commits succeed, so the main form refreshes from saved data.
        My.Forms.Main.LayoutUpdated()
        Return True
    End Function

    ''' <summary>
    ''' Music rows whose file_name comes back empty are skipped; the rest are returned in table row
    ''' order.
    ''' </summary>
    Public Function GetAudioFileNames() As List(Of String) Implements LayoutDesigner.IQSInterface.GetAudioFileNames
        Dim lstAudioFileNames As New List(Of String)
        For Each dr As DataRow In Me.mDataManager.DataTableMusic.Table.Rows
            Dim tmps As String = CType(Me.mDataManager.DataTableMusic.GetData(dr, DTMusic.cIndex.file_name, ""), String)
            If tmps.Length <> 0 Then
                lstAudioFileNames.Add(tmps)
            End If
        Next
        Return lstAudioFileNames
    End Function

    ''' <summary>
    ''' Same filter as GetAudioFileNames, applied to file_name in the images table.
    ''' </summary>
    Public Function GetImageNames() As List(Of String) Implements LayoutDesigner.IQSInterface.GetImageNames
        Dim lstImageNames As New List(Of String)

        For Each dr As DataRow In Me.mDataManager.DataTableImages.Table.Rows
            Dim tmps As String = CType(Me.mDataManager.DataTableImages.GetData(dr, DTImages.cIndex.file_name, ""), String)
            If tmps.Length <> 0 Then
                lstImageNames.Add(tmps)
            End If
        Next

        Return lstImageNames

    End Function

    ''' <summary>
    ''' Same filter, applied to playlist_name in the playlist table.
    ''' </summary>
    Public Function GetPlaylistNames() As List(Of String) Implements LayoutDesigner.IQSInterface.GetPlaylistNames
        Dim lstPlaylistNames As New List(Of String)

        For Each dr As DataRow In Me.mDataManager.DataTablePlaylistInfo.Table.Rows
            Dim tmps As String = CType(Me.mDataManager.DataTablePlaylistInfo.GetData(dr, DTPlaylistInfo.cIndex.playlist_name, ""), String)
            If tmps.Length <> 0 Then
                lstPlaylistNames.Add(tmps)
            End If
        Next

        Return lstPlaylistNames
    End Function

    ''' <summary>
    ''' Same filter over file_name in the media table, whose names are what the designer receives as
    ''' video names.
    ''' </summary>
    Public Function GetVideoNames() As System.Collections.Generic.List(Of String) Implements LayoutDesigner.IQSInterface.GetVideoNames
        Dim lstVideoNames As New List(Of String)
        For Each dr As DataRow In Me.mDataManager.DataTableMedia.Table.Rows
            Dim tmps As String = CType(Me.mDataManager.DataTableMedia.GetData(dr, DTMedia.cIndex.file_name, ""), String)
            If tmps.Length <> 0 Then
                lstVideoNames.Add(tmps)
            End If
        Next

        Return lstVideoNames

    End Function

    ''' <summary>
    ''' Returns False for any name.
    ''' </summary>
    Public Function CheckIfProjectExists(ByVal projectName As String) As Boolean Implements LayoutDesigner.IQSInterface.CheckIfProjectExists
        'projects not supported
        Return False

    End Function


    ''' <summary>
    ''' Always fails: errstring is set and nothing is saved.
    ''' </summary>
    Public Function SaveProjectFile(ByVal projectName As String, ByVal projectDescription As String, ByVal projectFile As String, ByVal preview As System.Drawing.Bitmap, ByRef errstring As String) As Boolean Implements LayoutDesigner.IQSInterface.SaveProjectFile
        'projects not supported

        errstring = "projects not supported"
        Return False
    End Function

#End Region


End Class
