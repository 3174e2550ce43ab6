''' <summary>
''' Holds the current branding choice in one shared field and maps it to an embedded icon, an
''' embedded logo image and a help file path. SetRebrandCompany writes the field and the shared
''' getters read it at call time, so the choice applies to the whole process. Objects already
''' returned keep the branding that was in force when they were made. Each getter loads a new object
''' from a manifest resource of the executing assembly on every call.
''' </summary>
Public Class Rebrand
    Public Enum RebrandCompany
        DORSATIA
        EXAMPLE
        LANTETEC
    End Enum

    ''' <summary>
    ''' Shared across all instances. The initial value applies until SetRebrandCompany is called.
    ''' </summary>
    Private Shared NowRebrand As RebrandCompany = RebrandCompany.DORSATIA

    Sub New()

    End Sub

    ''' <summary>
    ''' Although this is an instance method, it changes the shared field, so calling it on any
    ''' instance affects every later getter call.
    ''' </summary>
    Public Sub SetRebrandCompany(ByVal Company As RebrandCompany)
        NowRebrand = Company
    End Sub

    Public Shared Function GetIcon() As Icon
        Select Case NowRebrand
            Case RebrandCompany.DORSATIA
                ' If no resource has this name, GetManifestResourceStream returns Nothing and the
                ' constructor throws. Names must match the embedded resource names exactly,
                ' including the namespace prefix.
                Return New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("QSPro7X_LD.DorsatiaRebrandIcon.ico"))
            Case RebrandCompany.LANTETEC
                Return New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("QSPro7X_LD.ExampleRebrandIcon.ico"))
            Case RebrandCompany.EXAMPLE
                Return New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("QSPro7X_LD.ExampleRebrandIcon.ico"))
            ' An unlisted value falls back to the same assets as the first enum member.
            Case Else
                Return New Icon(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("QSPro7X_LD.DorsatiaRebrandIcon.ico"))
        End Select
    End Function

    Public Shared Function GetLogoPicture() As Image
        Select Case NowRebrand
            Case RebrandCompany.DORSATIA
                Return New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("QSPro7X_LD.DorsatiaRebrandLogo.png"))
            Case RebrandCompany.LANTETEC
                Return New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("QSPro7X_LD.ExampleRebrandLogo.png"))
            Case RebrandCompany.EXAMPLE
                Return New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("QSPro7X_LD.ExampleRebrandLogo.png"))
            Case Else
                Return New Bitmap(System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream("QSPro7X_LD.DorsatiaRebrandLogo.png"))
        End Select
    End Function

    ''' <summary>
    ''' No return type is declared, so the function returns Object that holds a relative path
    ''' string. The caller decides what base directory it is resolved against.
    ''' </summary>
    Public Shared Function GetHelpProviderNamespace()
        Select Case NowRebrand
            Case RebrandCompany.DORSATIA
                Return "HelpFiles\QsProDesigner7X.chm"
            Case RebrandCompany.LANTETEC
                Return "HelpFiles\LanteTec.chm"
            Case RebrandCompany.EXAMPLE
                Return "HelpFiles\LanteTec.chm"
            Case Else
                Return "HelpFiles\QsProDesigner7X.chm"
        End Select
    End Function
End Class
