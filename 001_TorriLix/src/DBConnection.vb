''' <summary>
''' Represents a multidatabase type specific connection object.
''' </summary>
Public Class DBConnection
    ''' <summary>
    ''' The values are fixed at 0 and 1, so code that converts these to or from Integer keeps its
    ''' meaning if the members are reordered.
    ''' </summary>
    Public Enum DBTypes
        vista_db = 0
        sql_express = 1
    End Enum
    Private m_dbType As DBTypes
    Private m_ConnectionString As String
    Private m_DBFullName As String
    Public ReadOnly Property DBType()
        Get
            Return m_dbType
        End Get
    End Property

    Public ReadOnly Property ConnectionString() As String
        Get
            Return m_ConnectionString
        End Get
    End Property

    Public ReadOnly Property DBFullName() As String
        Get
            Return m_DBFullName
        End Get
    End Property

    ''' <summary>
    ''' Prepare a connection string for a vista database file.
    ''' </summary>
    Public Shared Function MakeVistaDBConnectionString(ByVal DBFullName As String) As String
        ' "Data Source=SMPSample.vdb3"
        Return "Data Source=" & DBFullName
    End Function

    ''' <summary>
    ''' Prepare a connection string for a Microsoft SQL express database.
    ''' </summary>
    Public Shared Function MakeSQLExpressConnectionString(ByVal server As String, ByVal DBFullName As String) As String
        ' server="localhost\SQLEXPRESS"
        Return "?"
    End Function

    ''' <summary>
    ''' Stores all three values as given, with no checks. The connection string is not built from
    ''' dbFullName, so nothing here keeps the two consistent.
    ''' </summary>
    Public Sub New(ByVal dbtype As DBTypes, ByVal DBConnectionString As String, ByVal dbFullName As String)
        m_dbType = dbtype
        m_ConnectionString = DBConnectionString
        m_DBFullName = dbFullName
    End Sub
End Class
