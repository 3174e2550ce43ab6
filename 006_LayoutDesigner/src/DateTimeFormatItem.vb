''' <summary>
''' Pairs a date/time format string with a display name; ToString returns the display name, so a
''' list showing these items without a template shows FriendlyName, not the format string.
''' </summary>
Public Class DateTimeFormatItem
    Private m_FormatString As String
    Private m_Name As String
    Public Property FormatString As String
        Get
            Return m_FormatString
        End Get
        Set(value As String)
            m_FormatString = value
        End Set
    End Property

    Public Property FriendlyName As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Overrides Function ToString() As String
        Return m_Name
    End Function

End Class
