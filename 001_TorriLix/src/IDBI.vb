' Declares database operations that take a connection string. They cover opening and closing a
' connection, loading and filling DataTables, adding, updating and deleting rows, counting rows
' and running raw SQL. Each data operation returns success as a Boolean and can pass a message
' back through the ByRef ErrorString.
Option Explicit On
Option Strict On

Imports System.Data

Public Interface IDBI

    Function OpenConnection(ByVal customerID As String, ByVal userid As String, ByVal password As String, ByRef ConnectionString As String) As Boolean
    Sub CloseConnection()


    ''' <summary>
    ''' Deletes the rows whose keycol matches one of the keys; isInt says whether those keys are
    ''' numeric. The other DeleteRows overload takes a where clause instead.
    ''' </summary>
    Function DeleteRows(ByVal dbconn As String, ByVal table As String, ByVal keycol As String, ByVal key As String(), ByVal isInt As Boolean, ByRef ErrorString As String) As Boolean
    Function LoadTable(ByVal dbconn As String, ByRef dt As DataTable, ByVal sql As String, ByRef ErrorString As String) As Boolean
    Function AddRows(ByVal dbconn As String, ByVal dt As DataTable, ByRef ErrorString As String) As Boolean
    ''' <summary>
    ''' One UpdateRows overload takes a single key column and the other takes several key columns as
    ''' an array.
    ''' </summary>
    Function UpdateRows(ByVal dbconn As String, ByVal dt As DataTable, ByVal keyColumn As String, ByRef ErrorString As String) As Boolean
    Function UpdateRows(ByVal dbconn As String, ByVal dt As DataTable, ByVal keyColumn As String(), ByRef ErrorString As String) As Boolean
    Function DeleteRows(ByVal dbconn As String, ByVal table As String, ByVal whereclause As String, ByRef ErrorString As String) As Boolean
    Function Update(ByVal dbconn As String, ByVal dt As DataTable, ByRef ErrorString As String) As Boolean
    Function RowCount(ByVal dbconn As String, ByRef dt As DataTable, ByRef ErrorString As String) As Boolean

    Function Fill(ByVal dbconn As String, ByRef dt As DataTable, ByRef ErrorString As String) As Boolean
    ''' <summary>
    ''' Takes colNames so that only the named columns are filled.
    ''' </summary>
    Function FillSelective(ByVal dbconn As String, ByRef dt As DataTable, ByVal colNames() As String, ByRef ErrorString As String) As Boolean
    Function SQLNonQuery(ByVal dbconn As String, ByVal sql As String, ByRef ErrorString As String) As Boolean

End Interface
