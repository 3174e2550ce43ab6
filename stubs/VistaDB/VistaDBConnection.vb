' Stands in for VistaDB (its provider's connection): one database file, kept by SQLite through Mono.Data.Sqlite.
Namespace Provider

    ''' <summary>
    ''' A connection to one database file, given as "Data Source=file". The file must exist: a
    ''' missing one fails on Open instead of being made empty. A connection made with no string
    ''' gets its file from a CREATE DATABASE command.
    ''' </summary>
    Public Class VistaDBConnection
        Implements IDisposable

        Friend ReadOnly Inner As SqliteConnection

        Public Sub New()
            Inner = New SqliteConnection()
        End Sub

        Public Sub New(ByVal connectionString As String)
            Inner = New SqliteConnection(ConnectionStringFor(New SqliteConnectionStringBuilder(connectionString).DataSource))
        End Sub

        Public Sub Open()
            Inner.Open()
        End Sub

        Public Sub Close()
            Inner.Close()
        End Sub

        ''' <summary>
        ''' "TABLES" lists the tables, one row each, with the name in TABLE_NAME.
        ''' </summary>
        Public Function GetSchema(ByVal collectionName As String) As DataTable
            Return Inner.GetSchema(collectionName)
        End Function

        ''' <summary>
        ''' Makes a new, empty database file and leaves this connection open on it. An existing
        ''' file is an error.
        ''' </summary>
        Friend Sub CreateDatabase(ByVal fileName As String)
            fileName = LocalPath(fileName)
            If File.Exists(fileName) Then
                Throw New IOException("Database " & fileName & " already exists.")
            End If
            SqliteConnection.CreateFile(fileName)
            Inner.ConnectionString = ConnectionStringFor(fileName)
            Inner.Open()
        End Sub

        Private Shared Function ConnectionStringFor(ByVal fileName As String) As String
            Dim builder As New SqliteConnectionStringBuilder()
            builder.DataSource = LocalPath(fileName)
            builder.FailIfMissing = True
            Return builder.ToString()
        End Function

        ''' <summary>
        ''' A backslash in the file name is taken as the folder separator, so SQLite opens the
        ''' file that the program's own file calls see under Mono's MONO_IOMAP.
        ''' </summary>
        Private Shared Function LocalPath(ByVal fileName As String) As String
            Return fileName.Replace("\"c, Path.DirectorySeparatorChar)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

End Namespace
