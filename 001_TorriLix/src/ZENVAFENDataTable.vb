''' <summary>
''' Wraps a DataTable that is loaded from and written back through an IDBI interface. Fill and
''' FillSelective get a connection string from OpenConnection, clear the table and hand the loading
''' to the interface. ApplyChangesToDB sends only the changed rows and accepts them locally after a
''' successful update. The interface comes from the constructor or the DBI property and must be set
''' before any database call. Each failure is reported as False with a message in the ByRef
''' errorMsg.
''' </summary>
Public MustInherit Class ZENVAFENDataTable
    Protected mDT As System.Data.DataTable
    Protected mDBI As IDBI
    Protected mbReadOnly As Boolean

    Public Sub New()
        mDBI = Nothing
        mDT = New System.Data.DataTable()
        mbReadOnly = False
    End Sub

    Public Sub New(ByVal DBI As TorriLix.IDBI)
        mDBI = DBI
        mDT = New System.Data.DataTable()
        mbReadOnly = False
    End Sub

    Public Overridable Function Fill(ByRef errorMsg As String) As Boolean
        Dim connStr As String = ""

        If IsNothing(mDBI) = True Then
            errorMsg = "Database interface not specified"
            Return False
        End If

        ' OpenConnection fills connStr, which the Fill call then uses. The table is cleared only
        ' once the connection opens, so on failure the earlier rows stay in place.
        If mDBI.OpenConnection("", "", "", connStr) = True Then
            mDT.Clear()
            Return mDBI.Fill(connStr, mDT, errorMsg)
        Else
            errorMsg = "Failed to connect to database."
            Return False
        End If
    End Function

    Public Overridable Function FillSelective(ByVal colNames() As String, ByRef errorMsg As String) As Boolean
        Dim connStr As String = ""

        If IsNothing(mDBI) = True Then
            errorMsg = "Database interface not specified"
            Return False
        End If

        If mDBI.OpenConnection("", "", "", connStr) = True Then
            mDT.Clear()
            Return mDBI.FillSelective(connStr, mDT, colNames, errorMsg)
        Else
            errorMsg = "Failed to connect to database."
            Return False
        End If
    End Function

    ''' <summary>
    ''' The read-only flag is checked before the interface. When no rows have changed, the method
    ''' returns True without opening a connection.
    ''' </summary>
    Public Overridable Function ApplyChangesToDB(ByRef errorMsg As String) As Boolean
        Dim chgTable As System.Data.DataTable
        Dim stat As Boolean = True
        Dim connStr As String

        If Me.ReadOnlyTable = True Then
            errorMsg = "Table is read only."
            Return False
        End If

        If IsNothing(mDBI) = True Then
            errorMsg = "Database interface not specified"
            Return False
        End If

        chgTable = mDT.GetChanges()
        If IsNothing(chgTable) Then
            Return True ' No changes to update - successfully updated
        End If

        connStr = ""
        If mDBI.OpenConnection("", "", "", connStr) = True Then
            If mDBI.Update(connStr, chgTable, errorMsg) = True Then
                ' Rows are accepted only after Update succeeds. On failure the Added, Modified and
                ' Deleted states stay pending, so a later call sends them again.
                mDT.AcceptChanges()
                stat = True
            Else
                stat = False
            End If
        Else
            errorMsg = "Failed to connect to database."
            stat = False
        End If

        Return (stat)
    End Function

    Public ReadOnly Property Table() As System.Data.DataTable
        Get
            Return mDT
        End Get
    End Property

    Private Function ColumnEqual(ByVal A As Object, ByVal B As Object) As Boolean
        ' Compares two values to determine if they are equal
        ' Also compares DBNULL.Value

        ' If both are DBNull.Value then they must be equal
        If A Is System.DBNull.Value And B Is System.DBNull.Value Then Return True
        ' If only one is DBNull.Value, they cannot be equal
        If A Is System.DBNull.Value Or B Is System.DBNull.Value Then Return False
        ' It's safe to let the default comparer operator handle the comparison
        Return CBool(A = B)
    End Function

    ''' <summary>
    ''' Select("", FieldName) sorts the rows by the field, which places equal values next to each
    ''' other. A value is added only when it differs from the previous one, so 3,1,3 sorts to 1,3,3
    ''' and yields 1,3. FieldName must name an existing column of Table.
    ''' </summary>
    Public Function GetDistinctTable(ByVal NewTableName As String, ByVal FieldName As String) As System.Data.DataTable
        Dim NewTable As New System.Data.DataTable(NewTableName)
        NewTable.Columns.Add(FieldName, Table.Columns(FieldName).DataType)

        Dim LastValue As Object
        Dim dr As System.Data.DataRow

        For Each dr In Table.Select("", FieldName)
            ' LastValue starts as Nothing, so the first sorted row is always added. ColumnEqual
            ' treats two DBNulls as one value.
            If LastValue Is Nothing OrElse Not (ColumnEqual(LastValue, dr(FieldName))) Then
                LastValue = dr(FieldName)
                NewTable.Rows.Add(New Object() {LastValue})
            End If
        Next

        Return NewTable
    End Function

    Public Property ReadOnlyTable() As Boolean
        Get
            Return mbReadOnly
        End Get
        Set(ByVal Value As Boolean)
            mbReadOnly = Value
        End Set
    End Property

    Public Property DBI() As TorriLix.IDBI
        Get
            Return mDBI
        End Get
        Set(ByVal Value As TorriLix.IDBI)
            mDBI = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns defaultVal instead of DBNull. For example, a null "Age" with defaultVal 0 returns 0.
    ''' </summary>
    Public Function GetData(ByVal dr As DataRow, ByVal name As String, ByVal defaultVal As Object) As Object
        If IsDBNull(dr(name)) = False Then
            Return dr(name)
        End If
        Return defaultVal
    End Function

    Public Function GetData(ByVal dr As DataRow, ByVal colIndex As Integer, ByVal defaultVal As Object) As Object
        If IsDBNull(dr(colIndex)) = False Then
            Return dr(colIndex)
        End If
        Return defaultVal
    End Function

    ''' <summary>
    ''' When the stored value is not null and equals the new value, the assignment is skipped. A
    ''' DBNull value, or a stored DBNull, is always written.
    ''' </summary>
    Public Sub SetData(ByVal dr As DataRow, ByVal name As String, ByVal value As Object)
        If IsDBNull(dr(name)) = False Then
            If IsDBNull(value) OrElse dr(name) <> value Then
                dr(name) = value
            End If
        Else
            dr(name) = value
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the name overload, with the column picked by position.
    ''' </summary>
    Public Sub SetData(ByVal dr As DataRow, ByVal colIndex As Integer, ByVal value As Object)
        If IsDBNull(dr(colIndex)) = False Then
            If IsDBNull(value) OrElse dr(colIndex) <> value Then
                dr(colIndex) = value
            End If
        Else
            dr(colIndex) = value
        End If
    End Sub

End Class
