''' <summary>
''' Schema for tbl_button_configs: the saved six-button setups, each a serialized
''' MP500ButtonConfiguration stored under its name. The Columns values are the column positions.
''' </summary>
Public Class DTButtonConfig
    Inherits TorriLix.ZENVAFENDataTable

    Public Enum Columns
        ButtonConfigurationName = 0
        ButtonConfigurationDescription
        ButtonConfigurationData
    End Enum

    Public Sub New(ByVal DBI As TorriLix.IDBI)
        MyBase.New(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.New()
        _new()
    End Sub

    Private Sub _new()
        mDT.TableName = "tbl_button_configs"
        mDT.Columns.Add("config_name", GetType(String))
        mDT.Columns.Add("description", GetType(String))
        mDT.Columns.Add("config_data", GetType(String))

        ' The name is the key that Dialog6ButtonCfg2 finds a configuration by.
        Dim cols(0) As DataColumn
        cols(0) = mDT.Columns(Columns.ButtonConfigurationName)
        mDT.PrimaryKey = cols
    End Sub

End Class
