' Defines the in-memory tbl_template schema: five string columns named after the cIndex members,
' keyed on template_name.
#Region "Imports"

Imports System.Data
Imports TorriLix

#End Region

Public Class DTTemplateInfo
    Inherits ZENVAFENDataTable

#Region "Variables"

    ''' <summary>
    ''' Members are turned into column names with ToString, and the template grid uses the same
    ''' calls. Renaming a member renames the column both sides refer to.
    ''' </summary>
    Public Enum cIndex
        template_name
        description
        template_data
        template_base
        preview_id
    End Enum

#End Region

#Region "Init"

    Public Sub New(ByVal DBI As TorriLix.IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_template"
        mDT.Columns.Add(cIndex.template_name.ToString, GetType(String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))
        mDT.Columns.Add(cIndex.template_data.ToString, GetType(String))
        mDT.Columns.Add(cIndex.template_base.ToString, GetType(String))
        mDT.Columns.Add(cIndex.preview_id.ToString, GetType(String))
        ' Column 0 is template_name, so it becomes the primary key. The DataTable then rejects
        ' null or duplicate template names.
        Dim mpk(0) As DataColumn : mpk(0) = mDT.Columns(0)
        mDT.PrimaryKey = mpk
    End Sub

#End Region

End Class
