' Sends SNMP requests to players to read the tuner channel table, start a channel scan, or tune to
' a channel. Every request goes to the player's IP address on port 161 with the "public"
' community, and its OID is built from AppConfiguration.OIDPrefix. Progress, errors and results
' are reported through RaiseTLEvent. The table read also returns 1 for success or 0 for failure.
' The scan and play routines loop over a list of players and end with one ETOperationComplete
' event.
Option Strict Off
Option Explicit On

Imports System.Web
Imports PlayerMP7XX
Imports QuaraRel

Partial Public Class TNETLoader

#Region "Get Channel Scan table"
    ''' <summary>
    ''' The walk returns the table column by column: every entry of the first column, then the
    ''' second, and so on. Row i therefore reads items i, i+groups, i+2*groups and i+3*groups. For
    ''' example, 12 results give groups = 3, so row 1 reads items 1, 4, 7 and 10.
    ''' </summary>
    Private Function _run_get_channel_scan_table(ByVal obj As args_get_channel_scan_table, ByRef ed As ed_get_channel_scan_table) As Integer
        Dim ret As Integer
        Dim player As PlayerObj = obj.player
        Dim success As Boolean = True
        Dim channels As New List(Of Int64)
        Dim cnames As New List(Of String)
        Dim errorMesg As String = ""

        Me.RaiseTLEvent(TLEventType.ETMessage, player, "Getting scanned channel table on player " & player.PlayerName & " (" & player.IPAddress & ") ...", Nothing)

        'Get Channel Scan Table
        Dim walkResult As SNMPWalkResult = Commander.SNMP.SNMPWalk(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".tuner.channelTable.tunerChannelEntry"), _
                                                 player.IPAddress, 161, "public")

        ' A failed walk skips parsing entirely and reports the commander's resultMessage.
        If walkResult.snmpError = False Then
            'Ok
            Dim groups As Integer = CInt(walkResult.walkResults.Count / 4)
            'Parse Results
            For i As Integer = 0 To groups - 1
                'Parse Result
                If i + (3 * groups) > walkResult.walkResults.Count - 1 Then
                    ' CInt rounds halves to even, so the row count can round up. For example, 14
                    ' results give 3.5, which becomes 4, and row 2 would then need index 14 when
                    ' the last index is 13. Rows added before this point stay in ed.channelTable.
                    errorMesg = "Failed to read channel table"
                    success = False
                    Exit For
                End If

                ' Any exception while filling a row stops the loop. Rows already added are kept,
                ' and the call reports failure.
                Dim nRow As DataRow = ed.channelTable.Table.NewRow
                Try
                    ed.channelTable.SetData(nRow, 0, GetWalkResultValue(walkResult.walkResults.Item(i)))
                    ed.channelTable.SetData(nRow, 1, GetWalkResultValue(walkResult.walkResults.Item(i + groups)))
                    ed.channelTable.SetData(nRow, 2, GetWalkResultValue(walkResult.walkResults.Item(i + (2 * groups))))
                    ed.channelTable.SetData(nRow, 3, GetWalkResultValue(walkResult.walkResults.Item(i + (3 * groups))))
                    ed.channelTable.Table.Rows.Add(nRow)
                Catch ex As Exception
                    errorMesg = "Error reading channel scan table, " & ex.Message
                    success = False
                    Exit For
                End Try

            Next

        Else
            errorMesg = "Failed to get channel scan table, " & walkResult.resultMessage
            success = False
        End If

        If success = False Then
            Me.RaiseTLEvent(TLEventType.ETError, player, errorMesg, Nothing)
        End If

        If success = True Then
            ' The filled ed is attached to the event only on success; on failure, only the error
            ' event is raised.
            Me.RaiseTLEvent(TLEventType.ET_get_channel_scan_table, player, "Channel scan table", ed)
            ret = 1
        Else
            ret = 0
        End If

        Return ret
    End Function
#End Region

#Region "SNMP Commands"

    ''' <summary>
    ''' Returns the text between the first and second colon, with quotes and spaces trimmed from
    ''' both ends. For example, "INTEGER: 5" gives "5", and a value that itself contains a colon is
    ''' cut at that colon. Input with no colon gives "".
    ''' </summary>
    Private Function GetWalkResultValue(ByVal wresult As String) As String
        Dim value As String = ""
        Dim values As String() = wresult.Split(":"c)
        If values.Length > 1 Then
            value = values(1).Trim(New Char() {""""c, " "c})
        End If

        Return value
    End Function

    ''' <summary>
    ''' Writes args.mode as a string to tunerScan on each player. An error on one player is reported
    ''' and the loop moves on to the next.
    ''' </summary>
    Private Sub run_channel_scan(ByVal obj As args_channel_scan)
        Dim args As args_channel_scan = obj
        Dim players As List(Of PlayerObj) = args.players
        Dim result As SNMPResult = Nothing

        'Process Player List
        Dim failed As Integer = 0
        For Each player As PlayerObj In players

            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Channel scan started for player " & player.PlayerName & " (" & player.IPAddress & ") ...", Nothing)

            'Set Channel Scan
            result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".tuner.tunerScan.0"), _
                                            player.IPAddress, 161, "public", CStr(args.mode), ISNMPCommander.Type.STRING)


            If result.snmpError = False Then
                'Ok
            Else
                Me.RaiseTLEvent(TLEventType.ETError, player, "Channel scan operation failed, " & result.resultMessage, Nothing)
                failed += 1
            End If

        Next

        'Complete
        Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Channel scan operation complete", New CompleteStatus(0, False, Commands.channel_scan.ToString, Nothing))

    End Sub

    ''' <summary>
    ''' Writes args.channel as a string to playTuner on each player. Per-player errors are reported
    ''' individually, and the completion event is raised once after the loop, whether or not any set
    ''' failed.
    ''' </summary>
    Private Sub run_play_tuner(ByVal obj As args_play_tuner)
        Dim args As args_play_tuner = obj
        Dim players As List(Of PlayerObj) = args.players
        Dim result As SNMPResult = Nothing

        'Process Player List
        Dim failed As Integer = 0
        For Each player As PlayerObj In players

            Me.RaiseTLEvent(TLEventType.ETMessage, player, "Play tuner on " & player.PlayerName & " (" & player.IPAddress & ") ...", Nothing)

            'Set tuner channel
            result = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".tuner.playTuner.0"), _
                                            player.IPAddress, 161, "public", args.channel, ISNMPCommander.Type.STRING)

            If result.snmpError = False Then
                'Ok
            Else
                Me.RaiseTLEvent(TLEventType.ETError, player, "Play tuner failed, " & result.resultMessage, Nothing)
                failed += 1
            End If

        Next

        'Complete
        Me.RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Play tuner operation complete", New CompleteStatus(0, False, Commands.play_tuner.ToString, Nothing))

    End Sub

#End Region


End Class
