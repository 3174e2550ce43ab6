' Stands in for VistaDB (its provider's data adapter and command builder), over SQLite's.
Namespace Provider

    ''' <summary>
    ''' Fills a DataTable from its select command and writes a table's changes back through its
    ''' insert, update and delete commands.
    ''' </summary>
    Public Class VistaDBDataAdapter
        Implements IDisposable

        Friend ReadOnly Inner As New SqliteDataAdapter()
        Private mSelectCommand As VistaDBCommand
        Private mInsertCommand As VistaDBCommand
        Private mUpdateCommand As VistaDBCommand
        Private mDeleteCommand As VistaDBCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal connection As VistaDBConnection)
            Me.New()
            SelectCommand = New VistaDBCommand(selectCommandText, connection)
        End Sub

        Public Property SelectCommand() As VistaDBCommand
            Get
                Return mSelectCommand
            End Get
            Set(ByVal value As VistaDBCommand)
                mSelectCommand = value
                ' Setting Nothing throws a NullReferenceException in this stub, because
                ' value.Inner is read, whereas an ADO.NET data adapter accepts Nothing for its
                ' select, insert, update and delete commands; the same holds for the other three
                ' setters.
                Inner.SelectCommand = value.Inner
            End Set
        End Property

        Public Property InsertCommand() As VistaDBCommand
            Get
                Return mInsertCommand
            End Get
            Set(ByVal value As VistaDBCommand)
                mInsertCommand = value
                Inner.InsertCommand = value.Inner
            End Set
        End Property

        Public Property UpdateCommand() As VistaDBCommand
            Get
                Return mUpdateCommand
            End Get
            Set(ByVal value As VistaDBCommand)
                mUpdateCommand = value
                Inner.UpdateCommand = value.Inner
            End Set
        End Property

        Public Property DeleteCommand() As VistaDBCommand
            Get
                Return mDeleteCommand
            End Get
            Set(ByVal value As VistaDBCommand)
                mDeleteCommand = value
                Inner.DeleteCommand = value.Inner
            End Set
        End Property

        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Return Inner.Fill(dataTable)
        End Function

        Public Function Update(ByVal dataTable As DataTable) As Integer
            Return Inner.Update(dataTable)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Inner.Dispose()
        End Sub

    End Class

    ''' <summary>
    ''' Derives an adapter's insert, update and delete commands from its select command, which
    ''' must include the table's key.
    ''' </summary>
    Public Class VistaDBCommandBuilder

        Private ReadOnly mInner As SqliteCommandBuilder

        Public Sub New(ByVal adapter As VistaDBDataAdapter)
            mInner = New SqliteCommandBuilder(adapter.Inner)
        End Sub

        Public Function GetInsertCommand() As VistaDBCommand
            Return New VistaDBCommand(mInner.GetInsertCommand())
        End Function

        Public Function GetUpdateCommand() As VistaDBCommand
            Return New VistaDBCommand(mInner.GetUpdateCommand())
        End Function

        Public Function GetDeleteCommand() As VistaDBCommand
            Return New VistaDBCommand(mInner.GetDeleteCommand())
        End Function

    End Class

End Namespace
