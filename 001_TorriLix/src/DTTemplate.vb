''' <summary>
''' Defines a three-column template table of name, description and template_data strings. There is
''' no primary key, so the schema allows repeated template names.
''' </summary>
Public Class DTTemplate
    Inherits ZENVAFENDataTable

    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub
    Public Sub New()
        MyBase.new()
        _new()
    End Sub
    Private Sub _new()
        mDT.TableName = "tbl_template"
        mDT.Columns.Add(cIndex.template_name.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.description.ToString, GetType(System.String))
        mDT.Columns.Add(cIndex.template_data.ToString, GetType(System.String))

    End Sub

#Region "indexing"
    Public Enum cIndex

        template_name

        description

        template_data
    End Enum
#End Region

End Class
