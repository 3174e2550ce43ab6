' Reads and writes a VistaDB database file through DataTables. DBILocal implements IDBI; each data
' method builds its own VistaDB connection from the string passed in, not the stored one, and most
' report failure by returning False with the message in ErrorString. The DT classes derive from
' ZENVAFENDataTable. In a private _new, each one names the inherited mDT and adds columns in the
' order of its cIndex enum. DBILocal's Fill, AddRows, UpdateRows and Update turn that table name
' and those column names straight into SQL, so the names must match the database schema.
Imports System.Data

Public Class DBILocal
    Implements IDBI
    ''' <summary>
    ''' Connection string that OpenConnection hands back to callers, who then pass it as the dbconn
    ''' argument of the data methods.
    ''' </summary>
    Dim mDbConnectionString As String
    Dim mDbConn As DBConnection


    ''' <summary>
    ''' Builds the form the string constructor expects. For example, "zenvafen.vdb" becomes "Data
    ''' Source=zenvafen.vdb", and passing that to New(String) cuts the path back out.
    ''' </summary>
    Public Shared Function DBConnectionString(ByVal DBFullName As String) As String
        Return "Data Source=" & DBFullName
    End Function

    ''' <summary>
    ''' Reuses the connection string already held by an existing DBConnection rather than building
    ''' one.
    ''' </summary>
    Public Sub New(ByVal DBConn As DBConnection)
        mDbConn = DBConn
        mDbConnectionString = mDbConn.ConnectionString
    End Sub

    Public Sub New(ByVal DbConnectionString As String)
        mDbConnectionString = DbConnectionString
        Dim prefix As String = "Data Source="
        ' The file path is taken by cutting the 12-character "Data Source=" prefix off the
        ' front, so this constructor expects a string in the form built by DBConnectionString.
        ' For example, "Data Source=zenvafen.vdb" gives "zenvafen.vdb", and a string shorter than 12
        ' characters throws.
        mDbConn = New DBConnection(DBConnection.DBTypes.vista_db, DbConnectionString, DbConnectionString.Remove(0, prefix.Length))
    End Sub

    ''' <summary>
    ''' The customer, user and password arguments are ignored. The call always succeeds and only
    ''' copies the stored connection string into the ByRef argument.
    ''' </summary>
    Public Function OpenConnection(ByVal customerID As String, ByVal userid As String, ByVal password As String, ByRef ConnectionString As String) As Boolean Implements IDBI.OpenConnection
        ConnectionString = mDbConnectionString
        Return True
    End Function

    ''' <summary>
    ''' Left empty because every data method wraps its connection in Using or disposes it in
    ''' Finally, so no connection stays open between calls.
    ''' </summary>
    Public Sub CloseConnection() Implements IDBI.CloseConnection

    End Sub

    Public Function DeleteRows(ByVal dbconn As String, ByVal table As String, ByVal keycol As String, ByVal key() As String, ByVal isInt As Boolean, ByRef ErrorString As String) As Boolean Implements IDBI.DeleteRows
        Dim ret As Boolean = True
        Try
            Using CONN As New VistaDB.Provider.VistaDBConnection(dbconn)
                Using CMD As New VistaDB.Provider.VistaDBCommand
                    CONN.Open()
                    CMD.Connection = CONN
                    For Each k As String In key
                        CMD.Parameters.Clear()
                        ' Both branches send the same text; they differ only in the bound type.
                        ' With isInt set, "42" is bound as the Long 42, and a non-numeric key
                        ' makes CLng throw, which the Catch turns into False.
                        If (isInt) Then
                            CMD.CommandText = "delete from " & table & " where " & keycol & " = @key"
                            CMD.Parameters.Add("@key", CLng(k))
                        Else
                            CMD.CommandText = "delete from " & table & " where " & keycol & " = @key"
                            CMD.Parameters.Add("@key", k)
                        End If
                        CMD.ExecuteNonQuery()
                    Next
                    CONN.Close()
                End Using
            End Using
        Catch ex As System.Exception
            ' ErrorString is written only on failure; on success it keeps whatever the caller
            ' passed in.
            ErrorString = ex.Message
            ret = False
        End Try
        Return ret
    End Function


    ''' <summary>
    ''' Runs caller-supplied SQL as is and fills dt with the result. Fill appends to rows already in
    ''' dt rather than clearing them, so dt must already exist, and callers wanting a fresh result
    ''' must clear it first.
    ''' </summary>
    Public Function LoadTable(ByVal dbconn As String, ByRef dt As System.Data.DataTable, ByVal sql As String, ByRef ErrorString As String) As Boolean Implements IDBI.LoadTable
        Dim ret As Boolean = True
        Try
            Using CONN As New VistaDB.Provider.VistaDBConnection(dbconn)
                Using dataComm As New VistaDB.Provider.VistaDBDataAdapter(sql, CONN)

                    CONN.Open()
                    dataComm.Fill(dt)
                    CONN.Close()
                End Using
            End Using
        Catch ex As System.Exception
            ErrorString = ex.Message
            ret = False
        End Try
        Return ret
    End Function

    Public Function AddRows(ByVal dbconn As String, ByVal dt As System.Data.DataTable, ByRef ErrorString As String) As Boolean Implements IDBI.AddRows
        Dim ret As Boolean = True
        Try
            Using CONN As New VistaDB.Provider.VistaDBConnection(dbconn)
                'Create the sql insert statement
                Dim first As Boolean
                ' Column list and parameter list are built by two loops over the same dt.Columns,
                ' so the nth name and the nth @name always line up.
                Dim Insert_sql As String = "insert into " & dt.TableName & " ("
                first = True
                Dim col As DataColumn
                For Each col In dt.Columns
                    If (first = False) Then
                        Insert_sql &= ","
                    Else
                        first = False
                    End If
                    Insert_sql &= col.ColumnName
                Next
                Insert_sql &= " ) values ("
                first = True
                For Each col In dt.Columns
                    If (first = False) Then
                        Insert_sql &= ","
                    Else
                        first = False
                    End If
                    Insert_sql &= "@" & col.ColumnName
                Next
                Insert_sql &= " ) "

                Using dataComm As New VistaDB.Provider.VistaDBCommand(Insert_sql, CONN)
                    CONN.Open()
                    Dim r As DataRow
                    Dim i As Integer
                    For Each r In dt.Rows
                        dataComm.Parameters.Clear()
                        i = 0
                        For Each col In dt.Columns
                            ' Each value is taken by position i. This is valid because this loop
                            ' walks dt.Columns in the same order the parameter names were
                            ' generated.
                            dataComm.Parameters.Add("@" & col.ColumnName, r(i))
                            i += 1
                        Next
                        dataComm.ExecuteNonQuery()
                    Next
                    CONN.Close()
                End Using

            End Using
        Catch ex As System.Exception
            ErrorString = " Failed to add row to database table " & dt.TableName & ": " & ex.Message
            ret = False
        End Try
        Return ret
    End Function

    Public Function UpdateRows(ByVal dbconn As String, ByVal dt As System.Data.DataTable, ByVal keyColumn As String, ByRef ErrorString As String) As Boolean Implements IDBI.UpdateRows
        Dim ret As Boolean = True
        Try
            Using CONN As New VistaDB.Provider.VistaDBConnection(dbconn)
                'Create the sql update statement
                Dim first As Boolean
                Dim strSQL As String = "update " & dt.TableName & " set "
                first = True
                Dim col As DataColumn
                For Each col In dt.Columns
                    ' Skipping the key before touching first keeps the comma logic right even when
                    ' the key is the first column.
                    If (col.ColumnName = keyColumn) Then Continue For
                    If (first = False) Then
                        strSQL &= ","
                    Else
                        first = False
                    End If
                    strSQL &= col.ColumnName & "=@" & col.ColumnName
                Next
                strSQL &= " WHERE " & keyColumn & " = @" & keyColumn

                'Inset the updated row into the database
                Using dataComm As New VistaDB.Provider.VistaDBCommand(strSQL, CONN)
                    CONN.Open()
                    Dim r As DataRow
                    Dim i As Integer
                    For Each r In dt.Rows
                        dataComm.Parameters.Clear()
                        i = 0
                        For Each col In dt.Columns
                            ' Parameters are added for all columns, key included, so @keyColumn in
                            ' the WHERE clause gets the row's key value even though the key is
                            ' absent from the SET list.
                            dataComm.Parameters.Add("@" & col.ColumnName, r(i))
                            i += 1
                        Next
                        dataComm.ExecuteNonQuery()
                    Next
                    CONN.Close()
                End Using
            End Using
        Catch ex As System.Exception
            ErrorString = " Failed to update database table " & dt.TableName & ": " & ex.Message
            ret = False
        End Try
        Return ret
    End Function


    Public Function UpdateRows(ByVal dbconn As String, ByVal dt As System.Data.DataTable, ByVal keyColumn() As String, ByRef ErrorString As String) As Boolean Implements IDBI.UpdateRows
        Dim ret As Boolean = True
        Try
            Using CONN As New VistaDB.Provider.VistaDBConnection(dbconn)
                'Create the sql update statement
                Dim first As Boolean
                Dim strSQL As String = "update " & dt.TableName & " set "
                first = True
                Dim col As DataColumn
                Dim k As String
                For Each col In dt.Columns
                    Dim isKey As Boolean = False
                    For Each k In keyColumn
                        If (col.ColumnName = k) Then isKey = True
                    Next
                    If isKey Then Continue For
                    If (first = False) Then
                        strSQL &= ","
                    Else
                        first = False
                    End If
                    strSQL &= col.ColumnName & "=@" & col.ColumnName
                Next
                strSQL &= " WHERE "
                first = True
                ' Here first is cleared after the check instead of in an Else branch, which gives
                ' the same separator placement as the earlier loops.
                For Each k In keyColumn
                    If (first = False) Then
                        strSQL &= " AND "
                    End If
                    first = False
                    strSQL &= k & "=@" & k
                Next

                'Inset the updated row into the database
                Using dataComm As New VistaDB.Provider.VistaDBCommand(strSQL, CONN)
                    CONN.Open()
                    Dim r As DataRow
                    Dim i As Integer
                    For Each r In dt.Rows
                        dataComm.Parameters.Clear()
                        i = 0
                        For Each col In dt.Columns
                            dataComm.Parameters.Add("@" & col.ColumnName, r(i))
                            i += 1
                        Next
                        dataComm.ExecuteNonQuery()
                    Next
                    CONN.Close()
                End Using
            End Using
        Catch ex As System.Exception
            ErrorString = " Failed to update database table " & dt.TableName & ": " & ex.Message
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Deletes with a raw caller-written condition appended after "where". The clause must be
    ''' non-empty, since "delete from t where " alone fails and yields False.
    ''' </summary>
    Public Function DeleteRows(ByVal dbconn As String, ByVal table As String, ByVal whereclause As String, ByRef ErrorString As String) As Boolean Implements IDBI.DeleteRows
        Dim ret As Boolean = True
        Try
            Using CONN As New VistaDB.Provider.VistaDBConnection(dbconn)
                Using CMD As New VistaDB.Provider.VistaDBCommand
                    CONN.Open()
                    CMD.Connection = CONN
                    CMD.CommandText = "delete from " & table & " where " & whereclause
                    CMD.ExecuteNonQuery()
                    CONN.Close()
                End Using
            End Using
        Catch ex As System.Exception
            ErrorString = " Failed to delete item from database table " & table & ": " & ex.Message
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Saves pending changes of dt through the ADO.NET command builder. A select listing dt's
    ''' columns from dt.TableName lets the builder derive update, insert and delete commands.
    ''' DataAdapter.Update then applies each row by its RowState: Added rows are inserted, Modified
    ''' rows updated and Deleted rows deleted. Unchanged rows send nothing.
    ''' </summary>
    Public Function Update(ByVal dbconn As String, ByVal dt As System.Data.DataTable, ByRef ErrorString As String) As Boolean Implements IDBI.Update
        Dim ret As Boolean = True
        Dim dbconnection As New VistaDB.Provider.VistaDBConnection(dbconn)
        Dim dataComm As New VistaDB.Provider.VistaDBDataAdapter

        'determine select statement
        Dim select_sql As String = "select "
        Dim first As Boolean = True
        Dim col As DataColumn
        For Each col In dt.Columns
            If (first = False) Then
                select_sql &= ","
            End If
            select_sql &= col.ColumnName
            first = False
        Next
        select_sql &= " from " & dt.TableName

        Try
            dataComm.SelectCommand = New VistaDB.Provider.VistaDBCommand(select_sql, dbconnection)
            ' The builder derives its commands from the select's schema, so the selected columns
            ' must include a key the database knows for the update and delete commands to be
            ' generated.
            Dim dbUpdateCmd As New VistaDB.Provider.VistaDBCommandBuilder(dataComm)
            dataComm.UpdateCommand = dbUpdateCmd.GetUpdateCommand
            dataComm.InsertCommand = dbUpdateCmd.GetInsertCommand
            dataComm.DeleteCommand = dbUpdateCmd.GetDeleteCommand

            dbconnection.Open()
            ' After a successful Update the adapter accepts the changes on dt, so the same rows
            ' are not sent again on a later call.
            dataComm.Update(dt)
            dbconnection.Close()
        Catch ex As System.Exception
            ErrorString = ex.Message
            ret = False
        Finally
            ' Disposing in Finally releases the adapter and connection on both success and
            ' failure, since neither is held in a Using block.
            dataComm.Dispose()
            dbconnection.Dispose()
        End Try
        Return ret
    End Function

    'this function currently only works on 'pcountsummary' table
    Public Function RowCount(ByVal dbconn As String, ByRef dt As System.Data.DataTable, ByRef ErrorString As String) As Boolean Implements IDBI.RowCount
        ' The count arrives as a single-row, single-column result appended to dt. dt's own name
        ' and columns play no part in the query; they appear only in the error text.
        Dim ret As Boolean = True
        'determine select statement
        Dim select_sql As String = "select count(log_id) from tbl_pcountsummary"
        Dim dbconnection As New VistaDB.Provider.VistaDBConnection(dbconn)
        Dim dataComm As New VistaDB.Provider.VistaDBDataAdapter

        Try
            dataComm.SelectCommand = New VistaDB.Provider.VistaDBCommand(select_sql, dbconnection)
            ' The connection is never opened here; the adapter opens it for the Fill and closes it
            ' again because it found it closed.
            dataComm.Fill(dt)
        Catch ex As System.Exception
            ErrorString = " Failed to calculate rowCount " & dt.TableName & ": " & ex.Message
            ret = False
        Finally
            dataComm.Dispose()
            dbconnection.Dispose()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Not part of IDBI; counts the rows of any named table. count is reset to 0 first, so on
    ''' failure or an empty result the caller sees 0. A table with 12 rows gives one result row
    ''' holding 12, and CInt turns it into count = 12.
    ''' </summary>
    Public Function TableRowCount(ByVal dbconn As String, ByVal tablename As String, ByRef count As Integer, ByRef ErrorString As String) As Boolean
        Dim ret As Boolean = True
        Dim select_sql As String = "select count(*) as count from " & tablename
        Dim dbconnection As New VistaDB.Provider.VistaDBConnection(dbconn)
        Dim dataComm As New VistaDB.Provider.VistaDBDataAdapter
        Dim count_dt As New DataTable

        count = 0

        Try
            dataComm.SelectCommand = New VistaDB.Provider.VistaDBCommand(select_sql, dbconnection)
            dataComm.Fill(count_dt)
            If (count_dt.Rows.Count > 0) Then
                count = CInt(count_dt.Rows(0).Item(0))
            End If
        Catch ex As System.Exception
            ErrorString = " Failed to calculate count for " & tablename & ": " & ex.Message
            ret = False
        Finally
            dataComm.Dispose()
            dbconnection.Dispose()
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Loads dt from the table named by dt.TableName, selecting exactly dt's existing columns. For
    ''' DTAccounts this is "select account_name,description,street,city,state,postal_code,country
    ''' from tbl_accounts". dt must already have its columns, because an empty column list yields
    ''' "select  from ..." and fails.
    ''' </summary>
    Public Function Fill(ByVal dbconn As String, ByRef dt As System.Data.DataTable, ByRef ErrorString As String) As Boolean Implements IDBI.Fill
        Dim ret As Boolean = True
        Try
            Using CONN As New VistaDB.Provider.VistaDBConnection(dbconn)
                Dim dataComm As New VistaDB.Provider.VistaDBDataAdapter
                'determine select statement
                Dim select_sql As String = "select "
                Dim first As Boolean = True
                Dim col As DataColumn
                For Each col In dt.Columns
                    If (first = False) Then
                        select_sql &= ","
                    End If
                    select_sql &= col.ColumnName
                    first = False
                Next

                select_sql &= " from " & dt.TableName

                dataComm.SelectCommand = New VistaDB.Provider.VistaDBCommand(select_sql, CONN)

                CONN.Open()
                ' Rows are appended to dt. Where dt has a primary key, as DTChCurrent and
                ' DTContentInfo do, incoming rows with a key already present overwrite that row
                ' instead of adding a duplicate.
                dataComm.Fill(dt)
                CONN.Close()
            End Using
        Catch ex As System.Exception
            ErrorString = " Failed to fill database table " & dt.TableName & ": " & ex.Message
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Like Fill but selects only the named columns. Columns of dt not in colNames are left null in
    ''' the new rows, and returned columns that dt lacks are added to it by the adapter's default
    ''' schema handling. An empty colNames array produces an invalid select and returns False.
    ''' </summary>
    Public Function FillSelective(ByVal dbconn As String, ByRef dt As System.Data.DataTable, ByVal colNames As String(), ByRef ErrorString As String) As Boolean Implements IDBI.FillSelective
        Dim ret As Boolean = True
        Try
            Using CONN As New VistaDB.Provider.VistaDBConnection(dbconn)
                Dim dataComm As New VistaDB.Provider.VistaDBDataAdapter
                'determine select statement
                Dim select_sql As String = "select "
                Dim first As Boolean = True
                Dim col As String
                For Each col In colNames
                    If (first = False) Then
                        select_sql &= ","
                    End If
                    select_sql &= col
                    first = False
                Next

                select_sql &= " from " & dt.TableName

                dataComm.SelectCommand = New VistaDB.Provider.VistaDBCommand(select_sql, CONN)

                CONN.Open()
                dataComm.Fill(dt)
                CONN.Close()
            End Using
        Catch ex As System.Exception
            ErrorString = " Failed to fill database table " & dt.TableName & ": " & ex.Message
            ret = False
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Runs any statement without results. The affected-row count from ExecuteNonQuery is
    ''' discarded, so success means only that no exception was raised.
    ''' </summary>
    Public Function SQLNonQuery(ByVal dbconn As String, ByVal sql As String, ByRef ErrorString As String) As Boolean Implements IDBI.SQLNonQuery
        Dim ret As Boolean = True

        Try
            Using conn As New VistaDB.Provider.VistaDBConnection(dbconn)
                Using cmd As New VistaDB.Provider.VistaDBCommand(sql, conn)
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
            End Using
        Catch ex As System.Exception
            ErrorString = "SQL Non-Query failed :" & ex.Message
            ret = False
        End Try

        Return ret
    End Function


End Class

''' <summary>
''' class containing data for the presentation layer in memory, and CRUD methods for retrieving from the database.
''' </summary>
Public Class DTAccounts
    Inherits ZENVAFENDataTable

    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.new()
        _new()
    End Sub

    ''' <summary>
    ''' Called by both constructors after the base constructor, which supplies mDT. It sets the
    ''' table name used in generated SQL and adds the columns in cIndex order.
    ''' </summary>
    Private Sub _new()

        mDT.TableName = "tbl_accounts"

        mDT.Columns.Add(cIndex.account_name.ToString, GetType(String))      '0
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))       '1

        mDT.Columns.Add(cIndex.street.ToString, GetType(String)) '2
        mDT.Columns.Add(cIndex.city.ToString, GetType(String)) '3
        mDT.Columns.Add(cIndex.state.ToString, GetType(String)) '4
        mDT.Columns.Add(cIndex.postal_code.ToString, GetType(String)) '5
        mDT.Columns.Add(cIndex.country.ToString, GetType(String)) '6

    End Sub

    ''' <summary>
    ''' Each value equals its column's position and each member name is the column name via
    ''' ToString. Renaming or reordering a member therefore changes the SQL that DBILocal generates
    ''' and the index used to read the column.
    ''' </summary>
    Public Enum cIndex
        account_name = 0
        description = 1
        street = 2
        city = 3
        state = 4
        postal_code = 5
        country = 6
    End Enum


End Class

''' <summary>
''' class containing data for the presentation layer in memory, and CRUD methods for retrieving from the database.
''' </summary>
Public Class DTAdminLog
    Inherits ZENVAFENDataTable
    ''' <summary>
    ''' Public constant so callers can name the table without an instance, for example when passing
    ''' a table name to TableRowCount or DeleteRows.
    ''' </summary>
    Public Const dt_table_name As String = "tbl_admin_log"

    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.new()
        _new()
    End Sub

    ''' <summary>
    ''' Same setup pattern as the other DT classes, but the name comes from dt_table_name so the
    ''' constant and the in-memory table cannot drift apart.
    ''' </summary>
    Private Sub _new()

        mDT.TableName = dt_table_name

        mDT.Columns.Add(cIndex.log_id.ToString, GetType(Integer))           '0
        mDT.Columns.Add(cIndex.timestamp.ToString, GetType(DateTime))       '1
        mDT.Columns.Add(cIndex.logtype.ToString, GetType(String))           '2
        mDT.Columns.Add(cIndex.message.ToString, GetType(String))           '3

    End Sub

    Public Enum cIndex
        log_id = 0
        timestamp = 1
        logtype = 2
        message = 3
    End Enum


End Class


''' <summary>
''' class containing data for the presentation layer in memory, and CRUD methods for retrieving from the database.
''' </summary>
Public Class DTAdminNotifications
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

        mDT.TableName = "tbl_admin_notifications"

        mDT.Columns.Add(cIndex.email.ToString, GetType(String))          '0
        ' Stored as a single Char rather than a Boolean, so DBILocal binds it as a one-character
        ' value.
        mDT.Columns.Add(cIndex.enable.ToString, GetType(Char))         '1
        mDT.Columns.Add(cIndex.notify_options.ToString, GetType(String))         '2

    End Sub

    Public Enum cIndex
        email = 0
        enable = 1
        notify_options = 2
    End Enum

End Class

''' <summary>
''' class containing data for the presentation layer in memory, and CRUD methods for retrieving from the database.
''' </summary>
Public Class DTAdminUser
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

        mDT.TableName = "tbl_admin_user"

        mDT.Columns.Add(cIndex.name.ToString, GetType(String))      '0
        mDT.Columns.Add(cIndex.password.ToString, GetType(String)) '1
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))       '2
        mDT.Columns.Add(cIndex.privilege.ToString, GetType(String))       '3
        ' Single-character flag column, handled like enable in DTAdminNotifications.
        mDT.Columns.Add(cIndex.logged_in.ToString, GetType(Char)) '4

    End Sub

    Public Enum cIndex
        name = 0
        password = 1
        description = 2
        privilege = 3
        logged_in = 4
    End Enum

End Class

''' <summary>
''' class containing data for the presentation layer in memory, and CRUD methods for retrieving from the database.
''' </summary>
Public Class DTControlLog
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

        ' log_id comes first; DBILocal.RowCount counts log_id values, but against a different
        ' table.
        mDT.TableName = "tbl_control_log"

        mDT.Columns.Add(cIndex.log_id.ToString, GetType(Integer))           '0
        mDT.Columns.Add(cIndex.site_name.ToString, GetType(String))         '1
        mDT.Columns.Add(cIndex.player_id.ToString, GetType(String))         '2
        mDT.Columns.Add(cIndex.timestamp.ToString, GetType(DateTime))       '3
        mDT.Columns.Add(cIndex.logtype.ToString, GetType(String))        '4
        mDT.Columns.Add(cIndex.command_code.ToString, GetType(String)) '5
        mDT.Columns.Add(cIndex.command_name.ToString, GetType(String)) '6
        mDT.Columns.Add(cIndex.message.ToString, GetType(String))           '7

    End Sub
    Public Enum cIndex
        log_id = 0
        site_name = 1
        player_id = 2
        timestamp = 3
        logtype = 4
        command_code = 5
        command_name = 6
        message = 7
    End Enum
End Class

''' <summary>
''' class containing data for the presentation layer in memory, and CRUD methods for retrieving from the database.
''' </summary>
Public Class DTCustomer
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

        mDT.TableName = "tbl_customer"

        ' customer_id is the only Integer column here; Fill and AddRows still treat every column
        ' alike, without any key handling.
        mDT.Columns.Add(cIndex.customer_id.ToString, GetType(Integer))      '0
        mDT.Columns.Add(cIndex.customer_name.ToString, GetType(String))       '1

        mDT.Columns.Add(cIndex.street.ToString, GetType(String))       '2
        mDT.Columns.Add(cIndex.city.ToString, GetType(String))      '3
        mDT.Columns.Add(cIndex.state.ToString, GetType(String))       '4
        mDT.Columns.Add(cIndex.zip.ToString, GetType(String))       '5

        mDT.Columns.Add(cIndex.contact_name.ToString, GetType(String))       '6
        mDT.Columns.Add(cIndex.phone.ToString, GetType(String))       '7
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))       '8

    End Sub

    Public Enum cIndex
        customer_id = 0
        customer_name = 1
        street = 2
        city = 3
        state = 4
        zip = 5
        contact_name = 6
        phone = 7
        description = 8
    End Enum


End Class


''' <summary>
''' class containing data for the presentation layer in memory, and CRUD methods for retrieving from the database.
''' </summary>
Public Class DTChCurrent
    Inherits ZENVAFENDataTable
    Public Const dt_table_name As String = "tbl_ch_current"
    Public Sub New(ByVal DBI As IDBI)
        MyBase.new(DBI)
        _new()
    End Sub

    Public Sub New()
        MyBase.new()
        _new()
    End Sub

    Private Sub _new()

        ' dt_table_name is shared with callers so that the table name is defined in one place.
        mDT.TableName = dt_table_name

        mDT.Columns.Add(cIndex.player_id.ToString, GetType(String))       '0
        mDT.Columns.Add(cIndex.existing_files.ToString, GetType(String)) '1
        mDT.Columns.Add(cIndex.media_playlist.ToString, GetType(String))       '2
        mDT.Columns.Add(cIndex.browser_playlist.ToString, GetType(String)) '3
        mDT.Columns.Add(cIndex.resolution.ToString, GetType(String))       '4
        mDT.Columns.Add(cIndex.sync.ToString, GetType(Char)) '5
        ' The only DateTime column in this table; the Char columns sync and downloading are
        ' one-character flags, like those in DTAdminUser.
        mDT.Columns.Add(cIndex.last_call_in.ToString, GetType(DateTime)) '6
        mDT.Columns.Add(cIndex.downloading.ToString, GetType(Char)) '7
        mDT.Columns.Add(cIndex.download_list.ToString, GetType(String)) '8
        mDT.Columns.Add(cIndex.player_config.ToString, GetType(String)) '9

        ' Makes player_id the primary key. Fill then merges reloaded rows by player ID, Rows.Find
        ' can look a player up, and adding a second row with the same player_id raises a
        ' constraint error.
        Dim col() As DataColumn = New DataColumn(0) {}
        ' The enum converts to its integer value, so this picks column 0 by position rather than
        ' by name.
        col(0) = mDT.Columns(cIndex.player_id)
        mDT.PrimaryKey = col

    End Sub

    Public Enum cIndex
        player_id = 0
        existing_files = 1
        media_playlist = 2
        browser_playlist = 3
        resolution = 4
        sync = 5
        last_call_in = 6
        downloading = 7
        download_list = 8
        player_config = 9
    End Enum

End Class


''' <summary>
''' class containing data for the presentation layer in memory, and CRUD methods for retrieving from the database.
''' </summary>
Public Class DTContentInfo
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

        mDT.TableName = "tbl_content_info"

        mDT.Columns.Add(cIndex.content_name.ToString, GetType(String))          '0
        mDT.Columns.Add(cIndex.description.ToString, GetType(String))         '1
        mDT.Columns.Add(cIndex.timestamp.ToString, GetType(DateTime)) '2
        ' Raw size as a Long next to a separate display-string column. Neither is derived from the
        ' other here, so callers must keep the two in step.
        mDT.Columns.Add(cIndex.content_size.ToString, GetType(Long)) '3
        mDT.Columns.Add(cIndex.content_hr_size.ToString, GetType(String)) '4
        mDT.Columns.Add(cIndex.file_count.ToString, GetType(Integer)) '5
        mDT.Columns.Add(cIndex.default_pl.ToString, GetType(String)) '6

        ' content_name becomes the primary key, so reloading through Fill updates existing content
        ' rows instead of duplicating them.
        Dim col() As DataColumn = New DataColumn(0) {}
        col(0) = mDT.Columns(cIndex.content_name)
        mDT.PrimaryKey = col

    End Sub

    Public Enum cIndex
        content_name = 0
        description = 1
        timestamp = 2
        content_size = 3
        content_hr_size = 4
        file_count = 5
        default_pl = 6
    End Enum


End Class
