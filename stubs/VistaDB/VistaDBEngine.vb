' Stands in for VistaDB (its direct data access engine): only the database pack the program runs at start.
Namespace DDA

    Public NotInheritable Class VistaDBEngine
        Public Shared ReadOnly Connections As New VistaDBEngineConnections()
    End Class

    Public Class VistaDBEngineConnections
        Public Function OpenDDA() As VistaDBDDA
            Return New VistaDBDDA()
        End Function
    End Class

    Public Class VistaDBDDA

        ''' <summary>
        ''' Compacts a database file. With backup, a copy of the file as it was is kept first
        ''' beside it, as file.bak. A missing file fails. Encryption and progress callbacks are
        ''' not kept.
        ''' </summary>
        Public Sub PackDatabase(ByVal fileName As String, ByVal encryptionPhrase As String, ByVal backup As Boolean, ByVal operationCallback As Object)
            Using conn As New Provider.VistaDBConnection("Data Source=" & fileName)
                conn.Open()
                If backup Then
                    File.Copy(fileName, fileName & ".bak", True)
                End If
                Using cmd As New Provider.VistaDBCommand("VACUUM", conn)
                    cmd.ExecuteNonQuery()
                End Using
            End Using
        End Sub

    End Class

End Namespace
