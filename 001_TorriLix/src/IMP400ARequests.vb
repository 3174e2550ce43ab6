' Declares site and player queries that return DataTables of status, file state, control logs and
' validation, plus the server time and a player command request.
Option Explicit On
Option Strict On

Imports System.Data
Public Interface IMP400ARequests

    Function getServerTime() As DateTime
    ''' <summary>
    ''' sortCol, sortType and maxRowCount let the caller order and cap the status rows.
    ''' </summary>
    Function getPlayerStatusTable(ByVal site_name As String, ByVal sortCol As String, ByVal sortType As String, ByVal maxRowCount As Integer) As DataTable
    Function getFileStateTable(ByVal site_name As String, ByVal playerID As String) As DataTable
    Function getControlLogTable(ByVal site_name As String, ByVal playerID As String) As DataTable
    Function playerCommandRequest(ByVal command_name As String, ByVal site_name As String, ByVal playerID As String, ByVal dt_values As DataTable) As Integer
    Function getPlayerValidateTable(ByVal site_name As String, ByVal playerFilter As DataTable) As DataTable

End Interface
