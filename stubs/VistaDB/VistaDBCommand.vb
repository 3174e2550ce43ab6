' Stands in for VistaDB (its provider's command): the SQL the program sends, run by SQLite.
Namespace Provider

    ''' <summary>
    ''' One SQL statement on a connection. The few places where SQLite is told differently are
    ''' rewritten here: CREATE DATABASE 'file' makes the file, int IDENTITY columns number
    ''' themselves and DATE() is the local date and time.
    ''' </summary>
    Public Class VistaDBCommand
        Implements IDisposable

        Private Shared ReadOnly CreateDatabaseSql As New Regex("^\s*CREATE\s+DATABASE\s+'((?:[^']|'')*)'\s*;?\s*$", RegexOptions.IgnoreCase)
        Private Shared ReadOnly IdentitySql As New Regex("\bint(\s+NOT\s+NULL)?\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", RegexOptions.IgnoreCase)
        Private Shared ReadOnly DateSql As New Regex("\bDATE\(\s*\)", RegexOptions.IgnoreCase)

        Friend ReadOnly Inner As SqliteCommand
        Private mCommandText As String
        Private mConnection As VistaDBConnection
        Private ReadOnly mParameters As VistaDBParameterCollection

        Public Sub New()
            Me.New(New SqliteCommand())
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As VistaDBConnection)
            Me.New(New SqliteCommand())
            Me.CommandText = commandText
            Me.Connection = connection
        End Sub

        Friend Sub New(ByVal inner As SqliteCommand)
            Me.Inner = inner
            mCommandText = inner.CommandText
            mParameters = New VistaDBParameterCollection(inner.Parameters)
        End Sub

        Public Property CommandText() As String
            Get
                Return mCommandText
            End Get
            Set(ByVal value As String)
                mCommandText = value
                ' An IDENTITY column becomes SQLite's INTEGER key, which numbers new rows itself.
                value = IdentitySql.Replace(value, "INTEGER$1")
                Inner.CommandText = DateSql.Replace(value, "datetime('now','localtime')")
            End Set
        End Property

        Public Property Connection() As VistaDBConnection
            Get
                Return mConnection
            End Get
            Set(ByVal value As VistaDBConnection)
                mConnection = value
                Inner.Connection = value.Inner
            End Set
        End Property

        Public ReadOnly Property Parameters() As VistaDBParameterCollection
            Get
                Return mParameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Dim m As Match = CreateDatabaseSql.Match(mCommandText)
            If m.Success Then
                mConnection.CreateDatabase(m.Groups(1).Value.Replace("''", "'"))
                Return 0
            End If
            Return Inner.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

    ''' <summary>
    ''' A command's parameters, added by name and value.
    ''' </summary>
    Public Class VistaDBParameterCollection

        Private ReadOnly mInner As SqliteParameterCollection

        Friend Sub New(ByVal inner As SqliteParameterCollection)
            mInner = inner
        End Sub

        Public Sub Clear()
            mInner.Clear()
        End Sub

        Public Sub Add(ByVal parameterName As String, ByVal value As Object)
            ' A Char goes in as a one-character string, as char(1) columns hold it; SQLite would
            ' store its character code.
            If TypeOf value Is Char Then
                value = CStr(value)
            End If
            mInner.Add(New SqliteParameter(parameterName, value))
        End Sub

    End Class

End Namespace
