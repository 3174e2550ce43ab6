Imports System.Xml
Imports PlayerMP7XX

Partial Public Class TNETLoader
#Region "Private functions"
    ''' <summary>
    ''' Polls the player's load-file status every 5 seconds and returns True only once it reports
    ''' COMPLETE; err carries the reason otherwise. nCount starts at 6, and each poll takes one off
    ''' it. An IN PROGRESS reply resets it to 3, so polling goes on while the transfer keeps
    ''' reporting progress. INACTIVE sets err but does not end the loop, so a transfer that never
    ''' starts stops after the sixth poll, about 30 seconds.
    ''' </summary>
    Private Function WaitTransferXMLoadFile(ByVal p As PlayerObj, ByRef err As String) As Boolean

        '> return .t. if all OK

        Dim bError As Boolean = False
        Dim nCount As Integer = 6
        Dim bFileTransferred As Boolean = False

        Dim errmsg As String = ""
        Dim stStatus As String = ""
        ' bError is also the loop's exit flag: COMPLETE sets it together with bFileTransferred, so
        ' a True return and a finished loop go together.
        Do
            Try
                ' An interrupted or failed sleep is ignored, and the status poll still runs at
                ' once.
                Threading.Thread.Sleep(5000)        '> wait 5 seconds
            Catch ex As Threading.ThreadInterruptedException
            Catch ex As Exception
            End Try
            ' The LOAD_FILE_STATUS command goes over the manager's XMPORT channel; a False return
            ' means no usable reply, which ends polling as a network error.
            If XAPPManagerComm.SendCommand(p.IPAddress, "xmCommand:LOAD_FILE_STATUS", stStatus, errmsg, MP700DEF.XMPORT) Then
                Select Case stStatus
                    Case "INACTIVE"
                        err = "File download never started"
                    Case "IN PROGRESS"
                        ' The value 3 becomes 2 after the decrement below, so each progress reply
                        ' allows at least two more polls.
                        nCount = 3
                    Case "ERROR"
                        err = "Transfer error"
                        bError = True
                    Case "COMPLETE"
                        bFileTransferred = True
                        bError = True
                    Case Else
                        err = "Unknown error"
                        bError = True
                End Select
            Else
                err = "Network communication error"
                bError = True
            End If
            nCount -= 1

            ' Cancellation is checked only while the loop would otherwise go on, so a COMPLETE or
            ' error reply from the same poll is not overwritten.
            If IsCanceled() AndAlso Not bError Then
                err = "Transfer canceled"
                bError = True
                bFileTransferred = False
            End If
        Loop While Not bError And nCount > 0
        Return bFileTransferred
    End Function
    ''' <summary>
    ''' Checks an online update descriptor against the manager version the player reports and,
    ''' unless only a check was asked for, pushes the new manager URL to the player over SNMP and
    ''' reboots it. Every exit path raises exactly one ETOperationComplete event; a non-zero first
    ''' CompleteStatus argument marks failure.
    ''' </summary>
    Private Sub run_update_xapp_manager(ByVal obj As args_update_xapp_manager)
        Dim args As args_update_xapp_manager = obj
        Dim o As PlayerObj = obj.player
        Dim snmp As ISNMPCommander = Commander.SNMP

        Dim errmsg As String = ""
        Dim new_mgr_version As Integer = 0 ' newest version available
        Dim new_mgr_version_str As String = "Unknown"
        Dim dbMsg As New List(Of String)

        RaiseTLEvent(TLEventType.ETMessage, o, "Detecting player type ...", Nothing)

        Dim bIsMP700 As Boolean = False
        Dim err_msg As String = ""
        ' An empty string from GuessHardwareType means the player could not be reached; for MP800
        ' players err_msg carries an extra variant code that is shown later.
        Dim playerType As String = GuessHardwareType(o, err_msg)

        If playerType.Length = 0 Then
            RaiseTLErrorEvent(o, "ERROR: player communication error!", dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player manager complete", New CompleteStatus(1, False))
            Return
        ElseIf playerType.Contains("MP800") Then
            ' The flag is named bIsMP700 but is set for MP800 players, and it selects the MP800
            ' update file address below.
            bIsMP700 = True
        End If

        'Get the update file for the player type
        Dim sUpdateFileAddress As String = ""
        If bIsMP700 Then
            sUpdateFileAddress = args.UpdateMP800FileAddress
        Else
            sUpdateFileAddress = args.UpdateMP7XXFileAddress
        End If
        If sUpdateFileAddress.Length = 0 Then
            RaiseTLErrorEvent(o, "ERROR: invalid update file address", dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player manager complete", New CompleteStatus(1, False))
            Return
        End If

        If bIsMP700 Then
            RaiseTLEvent(TLEventType.ETMessage, o, String.Format("Player type: {0} '{1}'{2}", playerType, err_msg, vbCrLf), Nothing)
        Else
            RaiseTLEvent(TLEventType.ETMessage, o, String.Format("Player type: {0}{1}", playerType, vbCrLf), Nothing)
        End If

        RaiseTLEvent(TLEventType.ETMessage, o, "Checking if player manager update is available ...", Nothing)

        Dim update_cmd_type As String = ""
        Dim update_file_version As Integer = 0
        Dim mgr_url As String = ""

        ' GetHTMLSource returns Nothing only when the address cannot be opened; a descriptor that
        ' downloads but does not parse leaves new_mgr_version_str as "Unknown" and is reported as
        ' no update.
        Dim xmUpdateSource As String = GetHTMLSource(sUpdateFileAddress, errmsg)
        If Not IsNothing(xmUpdateSource) Then
            Dim version As String = ""
            If ParseUpdateFile(xmUpdateSource, update_cmd_type, version, mgr_url) Then
                If update_cmd_type.StartsWith("X-App Manager") Then
                    ' The version is compared as a plain integer with its dots removed, e.g.
                    ' "1.0.5" becomes "105" and then 105. The type attribute must start with
                    ' "X-App Manager", or the version is ignored.
                    Dim uvs As String = version.Replace(".", "")
                    If Integer.TryParse(uvs, update_file_version) Then
                        new_mgr_version = update_file_version
                        new_mgr_version_str = update_file_version.ToString
                    End If
                End If
            End If
        Else
            RaiseTLErrorEvent(o, "ERROR: " & errmsg, dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player manager complete", New CompleteStatus(1, False))
            Return
        End If

        'get current manager version
        Dim stCommand As String = "xmCommand:GET_MANAGER_VERSION"
        Dim nVersion As Integer = 0
        Dim sVersion As String = "Unknown"
        Dim ret_msg As String = ""
        If XAPPManagerComm.SendCommand(o.IPAddress, stCommand, ret_msg, errmsg, MP700DEF.XMPORT) Then
            sVersion = ret_msg
            ' Takes the reply's last three characters as the number, e.g. a reply ending "105"
            ' gives 105. If those do not parse, the last four are tried as three digits plus a
            ' suffix, so "105a" gives nVersion 105 and sVersion "105a".
            If Integer.TryParse(Right(sVersion, 3), nVersion) Then
                sVersion = nVersion.ToString
            Else
                Dim s As String = Right(sVersion, 4)
                If Integer.TryParse(s.Substring(0, 3), nVersion) Then
                    sVersion = String.Format("{0}{1}", nVersion, Right(s, 1))
                Else
                    sVersion = "Unknown"
                End If
            End If
        End If

        Dim b_try_install As Boolean = False

        Dim sb As New System.Text.StringBuilder
        sb.AppendLine()
        sb.AppendLine(String.Format("Current version: {0} ", sVersion))
        sb.AppendLine(String.Format("New version: {0} ", new_mgr_version_str))
        sb.AppendLine()
        ' Decision table: an unknown new version means no update; an unknown current version or a
        ' lower current version allows an install; a current version at or above the new one is
        ' reported as not needed but still flagged installable for the check result.
        Dim bNoUpdateAvailable As Boolean = False
        If new_mgr_version_str = "Unknown" Then
            sb.AppendLine("No update is available")
            bNoUpdateAvailable = True
        ElseIf sVersion = "Unknown" Then
            sb.AppendLine("You may need to load the new version")
            b_try_install = True
        ElseIf nVersion >= new_mgr_version Then
            sb.AppendLine("You do not need an update")
            bNoUpdateAvailable = True
            b_try_install = True
        Else
            sb.AppendLine("A new update is available")
            b_try_install = True
        End If


        ' In check-only mode, or when nothing newer exists, the report text is sent as a message
        ' and the completion carries ct_update_xapp_manager with both version numbers for the
        ' caller.
        If args.bCheckForUpdateOnly OrElse bNoUpdateAvailable Then
            RaiseTLEvent(TLEventType.ETMessage, o, sb.ToString, Nothing)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player manager complete", New CompleteStatus(0, False, Commands.update_xapp_manager, New ct_update_xapp_manager(b_try_install, nVersion, new_mgr_version)))
            Return
        ElseIf Not b_try_install Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player manager complete", New CompleteStatus(0, False))
            Return
        End If


        'if we got here, b_try_install = True
        Dim manager_url As String = ""
        If mgr_url.Length = 0 Then
            RaiseTLErrorEvent(o, "ERROR: invalid update url", dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player manager complete", New CompleteStatus(1, False))
            Return
        ElseIf mgr_url.StartsWith("http://") OrElse mgr_url.StartsWith("https://") Then
            manager_url = mgr_url
        Else
            Dim ndx As Integer = sUpdateFileAddress.LastIndexOf("/")
            If ndx = -1 Then
                RaiseTLErrorEvent(o, "ERROR: invalid update url", dbMsg)
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player manager complete", New CompleteStatus(1, False))
                Return
            End If
            Dim this_base_url As String = sUpdateFileAddress.Substring(0, ndx + 1)
            manager_url = String.Format("{0}{1}", this_base_url, mgr_url)
        End If
        RaiseTLEvent(TLEventType.ETMessage, o, "Loading new player manager ...", Nothing)


        '>Set a command in the pushConfig system location 
        Dim snmpResult As SNMPResult = snmp.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.pushConfig.0"), o.IPAddress, 161, "public", manager_url, ISNMPCommander.Type.OCTETSTRING)
        If snmpResult.snmpError Then
            RaiseTLErrorEvent(o, "ERROR: Failed to set update manager command", dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player manager complete", New CompleteStatus(1, False))
            Return
        End If
        ' Waits 15 seconds between storing the push command and asking the player to reboot.
        Threading.Thread.Sleep(15000)
        '>Restart the system.
        snmpResult = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.rebootSystem.0"), o.IPAddress, 161, "public", "1", ISNMPCommander.Type.INTEGER)
        If snmpResult.snmpError Then
            ' A failed reboot request is raised as an error message, but the operation still
            ' completes with status 0 below, because the push command was already accepted.
            RaiseTLEvent(TLEventType.ETError, o, "ERROR: Failed to reboot player", Nothing)
        Else
            RaiseTLEvent(TLEventType.ETMessage, o, "Rebooting player ..." & vbCrLf, Nothing)
            RaiseTLEvent(TLEventType.ETMessage, o, "New manager will be installed when player completes reboot", Nothing)
        End If
        RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player manager complete", New CompleteStatus(0, False))
    End Sub

    ''' <summary>
    ''' Downloads the text at url with WebClient. It returns Nothing and sets errmsg when the
    ''' address cannot be opened. An exception while reading is not caught here; it reaches the
    ''' caller after the reader and client are disposed.
    ''' </summary>
    Private Function GetHTMLSource(ByVal url As String, ByRef errmsg As String) As String
        Dim htmlSource As String
        Dim wc As New Net.WebClient

        Dim stream As IO.Stream
        Dim reader As IO.StreamReader

        Try
            stream = wc.OpenRead(url)
            reader = New IO.StreamReader(stream)
        Catch ex As Exception
            errmsg = ex.Message
            wc.Dispose()
            Return Nothing
        End Try

        Try
            htmlSource = reader.ReadToEnd
        Finally
            reader.Dispose()
            wc.Dispose()
        End Try
        reader.Close()

        Return htmlSource
    End Function
    ''' <summary>
    ''' Reads the Package child of the root element and returns its Type, Version and Url attributes
    ''' through the ByRef parameters, e.g. a root holding &lt;Package Type="System" Version="2.5.10"
    ''' Url="fw.bin"/&gt;. It returns False if the XML does not parse, Package is missing, or any
    ''' attribute is absent. Values read before a failure stay in the ByRef parameters.
    ''' </summary>
    Private Function ParseUpdateFile(ByVal source As String, ByRef type As String, ByRef version As String, ByRef url As String) As Boolean
        Dim bOK As Boolean = True

        Try
            Dim doc As New Xml.XmlDocument
            ' With no resolver, LoadXml does not fetch external DTDs or entities named in the
            ' downloaded text.
            doc.XmlResolver = Nothing
            doc.LoadXml(source)
            Dim root As XmlElement = doc.DocumentElement

            'get the package item
            Dim xpath As String = "Package"
            Dim package_node As XmlNode = root.SelectSingleNode(xpath)
            If package_node Is Nothing Then Return False

            ' A missing attribute makes Attributes("Type") return Nothing, so reading .Value
            ' throws; the Catch below then turns that into a False result.
            Dim result As String = package_node.Attributes("Type").Value
            If Not IsNothing(result) Then
                type = result
            Else
                bOK = False : Exit Try
            End If

            result = package_node.Attributes("Version").Value
            If Not IsNothing(result) Then
                version = result
            Else
                bOK = False
                Exit Try
            End If

            result = package_node.Attributes("Url").Value
            If Not IsNothing(result) Then
                url = result
            Else
                bOK = False
            End If

        Catch ex As Exception
            bOK = False
        End Try
        Return bOK
    End Function
    ''' <summary>
    ''' Compares the firmware version in an online update descriptor with the player's tnetVersion.
    ''' If an install is wanted, it gives the player an upgrade address over SNMP and polls
    ''' transferControl until the download finishes, fails or stalls. Like the manager update, it
    ''' raises one ETOperationComplete per run, with a non-zero status on failure.
    ''' </summary>
    Private Sub run_update_firmware(ByVal obj As args_update_firmware)
        Dim args As args_update_firmware = obj
        Dim o As PlayerObj = obj.player
        Dim snmp As ISNMPCommander = Commander.SNMP
        Dim s As SNMPResult

        Dim errmsg As String = ""
        Dim new_firmware_version As Integer = 0 ' newest version available
        Dim new_firmware_version_str As String = "Unknown"
        Dim nVersion As Integer = 0
        Dim sVersion As String = "Unknown"
        Dim dbMsg As New List(Of String)

        RaiseTLEvent(TLEventType.ETMessage, o, "Detecting player type ...", Nothing)

        Dim bIsMP800 As Boolean = False
        Dim err_msg As String = ""
        ' For MP800 players, err_msg holds the variant letter: "D" players are refused, "S"
        ' players use the MP800 descriptor, and any other value is refused because the variant is
        ' unknown.
        Dim playerType As String = GuessHardwareType(o, err_msg)

        If playerType.Length = 0 Then
            RaiseTLErrorEvent(o, "ERROR: player communication error!", dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(1, False))
            Return
        ElseIf playerType.Contains("MP800") Then
            'MP800 7252 D should not get CIT file
            If err_msg = "D" Then
                RaiseTLErrorEvent(o, "MP800 7252 'D' version detected, no upgrade is available.", dbMsg)
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(1, False))
                Return
            ElseIf err_msg <> "S" Then
                RaiseTLErrorEvent(o, "Could not determine if MP800 player is 'S' or 'D' version, upgrade cannot be performed.", dbMsg)
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(1, False))
                Return
            Else
                bIsMP800 = True 'player at this point is MP800 7252 S
            End If
        End If

        'Get the update file for the player type
        Dim sUpdateFileAddress As String = ""
        If bIsMP800 Then
            sUpdateFileAddress = args.UpdateMP800FileAddress
        Else
            sUpdateFileAddress = args.UpdateMP7XXFileAddress
        End If
        If sUpdateFileAddress.Length = 0 Then
            RaiseTLErrorEvent(o, "ERROR: invalid update file address", dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(1, False))
            Return
        End If

        If bIsMP800 Then
            RaiseTLEvent(TLEventType.ETMessage, o, String.Format("Player type: {0} '{1}'{2}", playerType, err_msg, vbCrLf), Nothing)
        Else
            RaiseTLEvent(TLEventType.ETMessage, o, String.Format("Player type: {0}{1}", playerType, vbCrLf), Nothing)
        End If


        RaiseTLEvent(TLEventType.ETMessage, o, "Checking if player firmware update is available ...", Nothing)

        'Get the firmware version number from online update file
        Dim update_cmd_type As String = ""
        Dim firmware_url As String = ""
        Dim xmUpdateSource As String = GetHTMLSource(sUpdateFileAddress, errmsg)
        If Not IsNothing(xmUpdateSource) Then
            Dim version As String = ""
            If ParseUpdateFile(xmUpdateSource, update_cmd_type, version, firmware_url) Then
                ' Only a descriptor of type "System" with exactly three numeric dot-separated
                ' parts yields a version; anything else leaves it "Unknown", which is reported as
                ' no update.
                If update_cmd_type = "System" Then
                    Dim vArray() As String = version.Split("."c)
                    Dim major As Integer
                    Dim minor As Integer
                    Dim Build As Integer
                    If vArray.Count = 3 AndAlso Integer.TryParse(vArray(0), major) AndAlso Integer.TryParse(vArray(1), minor) AndAlso Integer.TryParse(vArray(2), Build) Then
                        ' Packs the version into the same layout tnetVersion uses: major in the
                        ' top byte, then minor, then build, with the low byte zero. For example,
                        ' "2.5.10" gives 2*16777216 + 5*65536 + 10*256 = 33884672.
                        new_firmware_version = 256 * (256 * ((major * 256) + minor) + Build)
                        new_firmware_version_str = version
                    End If
                End If
            End If
        Else
            RaiseTLErrorEvent(o, "ERROR: " & errmsg, dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(1, False))
            Return
        End If

        'get current firmware version
        s = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.tnetVersion.0"), o.IPAddress, 161, "public")
        ' Only a communications error aborts. Any other SNMP error, or a non-numeric reply, leaves
        ' sVersion "Unknown", and the flow goes on to offer the install.
        If s.snmpError Then
            If s.ErrorType = SNMPErrorType.communications Then
                RaiseTLErrorEvent(o, "ERROR: player communication error", dbMsg)
                RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(1, False))
                Return
            End If
        ElseIf Integer.TryParse(s.resultMessage, nVersion) Then
            ' Unpacks the top three bytes for display, e.g. 33884672 shows as "2.5.10". The
            ' comparison below uses the full integer, so a non-zero low byte in the current
            ' version counts as newer.
            sVersion = String.Format("{0}.{1}.{2}", nVersion >> 24, (nVersion And &HFF0000) >> 16, (nVersion And &HFF00) >> 8)
        End If

        Dim b_try_install As Boolean = False

        Dim sb As New System.Text.StringBuilder
        sb.AppendLine()
        sb.AppendLine(String.Format("Current version: {0} ", sVersion))
        sb.AppendLine(String.Format("New version: {0} ", new_firmware_version_str))
        sb.AppendLine()
        Dim bNoUpdateAvailable As Boolean = False
        If new_firmware_version_str = "Unknown" Then
            sb.AppendLine("No update is available")
            bNoUpdateAvailable = True
        ElseIf sVersion = "Unknown" Then
            sb.AppendLine("You may need to load the new version")
            b_try_install = True
        ElseIf nVersion >= new_firmware_version Then
            sb.AppendLine("You do not need an update")
            bNoUpdateAvailable = True
            b_try_install = True
        Else
            sb.AppendLine("A new update is available")
            b_try_install = True
        End If


        ' Same decision handling as the manager update: check-only or no-newer-version runs report
        ' the text and return a ct_update_firmware with both packed version numbers.
        If args.bCheckForUpdateOnly OrElse bNoUpdateAvailable Then
            RaiseTLEvent(TLEventType.ETMessage, o, sb.ToString, Nothing)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(0, False, Commands.update_firmware, New ct_update_firmware(b_try_install, nVersion, new_firmware_version)))
            Return
        ElseIf Not b_try_install Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(0, False))
            Return
        End If
        'if we got here, version is bad...try to update

        If firmware_url.Length = 0 Then
            RaiseTLErrorEvent(o, "ERROR: invalid update url", dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(1, False))
            Return
        End If

        'Set a command in the system Firmware location 
        s = snmp.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".system.systemUpgradeAddress.0"), o.IPAddress, 161, "public", sUpdateFileAddress, ISNMPCommander.Type.OCTETSTRING)
        If s.snmpError Then
            RaiseTLErrorEvent(o, "ERROR: failed to load firmware", dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(1, False))
            Return
        End If

        'Wait while the firmware update is occuring, and we get status updates
        Dim bOperationComplete As Boolean = False 'loop control
        ' nMaxLoop allows three polls without a progress state; every progress reply (1 to 100,
        ' 241, 242) resets it to 3, so a long download keeps the loop going.
        Dim nMaxLoop As Integer = 3 'this is to make sure we don't infinite loop against bad code.
        Dim bFirmwareDownloadOK As Boolean = True
        ' Reset to 3 after every good SNMP reply, so only three failed polls in a row end the wait
        ' with a communication error.
        Dim nSNMPErrorCount As Integer = 3 'some firmware loads take a *long* time. During the rom load, the player not happy with delays in responding to SNMP. Allow for dropped packets too.

        Dim firmware_download_status As String = ""
        Dim sStatus As String = "firmware loading ..."
        Dim sLastStatus As String = ""
        Do
            ' Status text is raised only when it changes, so repeated progress polls do not flood
            ' the message log.
            If sStatus <> sLastStatus Then
                RaiseTLEvent(TLEventType.ETMessage, o, sStatus, Nothing)
                sLastStatus = sStatus
            End If
            Try
                Threading.Thread.Sleep(5000)        '> wait 5 seconds
            Catch ex As Threading.ThreadInterruptedException
            Catch ex As Exception
            End Try

            'check status 
            '0 - Default, transfer documented never started
            '1 - 99 - Transfer in progress, value represents optional percentage done
            '100 - Transfer in progress, unkown percentage done
            '101-239 - Reserved
            '240 - Transfer complete, awaiting reboot. This value is found durring unzip/update
            '241 - Transfer in progress, loading new version
            '242 - Transfer in progress, uncompressing update files
            '243 - Set by Stage Three update, used to signify that the Stage Three update failed during update.
            '244 - set by Stage three update, reserved for future errors.
            '245 - Firmware failure, Stage Three performs extra error checking on the update and failed.
            '246 - Firmware failure, invalid file download address
            '247 - Firmware failure, invalid address or TFTP/FTP error occured
            '248 - Firmware failure, File invalid or bad file
            '249 - Firmware failure, File too large for filesystem, likely corrupt
            '250 - Firmware failure, could not write to flash, internal error
            '251 - Firmware failure, Unknown error.
            s = snmp.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".media.transferControl.0"), o.IPAddress, 161, "public")
            If Not s.snmpError Then
                nSNMPErrorCount = 3
                ' The reply string is converted to a Char here, so only its first character is
                ' tested. A reply that does not start with a digit changes no state and only uses
                ' up one of nMaxLoop's polls.
                If Char.IsDigit(s.resultMessage) Then
                    Dim nStatus As Integer
                    nStatus = Convert.ToInt32(s.resultMessage)
                    Select Case nStatus
                        Case 0
                            firmware_download_status = "download never started"
                            bFirmwareDownloadOK = False
                            bOperationComplete = True
                        Case 241
                            sStatus = "firmware loading ..."
                            nMaxLoop = 3
                        Case 242
                            sStatus = "firmware uncompressing ..."
                            nMaxLoop = 3
                        Case 240 ' firmare has been uncompressed
                            sStatus = "firmware uncompress complete, reboot pending ..."
                            ' 240 is the only terminal state that keeps bFirmwareDownloadOK True:
                            ' the files are in place and the player reboots to install them.
                            bOperationComplete = True

                        ' Case 2 comes before the 1 To 100 range, so a status of 2 is treated as
                        ' terminal rather than as 2 percent downloaded.
                        Case 2 ' if load status is 2, we don't need a load
                            firmware_download_status = "Unknown error: FW upgrade likely not required"
                            bFirmwareDownloadOK = False
                            bOperationComplete = True

                        Case 1 To 100
                            sStatus = "firmware downloading ..."
                            nMaxLoop = 3

                        Case 245
                            firmware_download_status = "Firmware failed error: " & nStatus
                            bFirmwareDownloadOK = False
                            bOperationComplete = True
                        Case 246
                            firmware_download_status = "Bad address error: " & nStatus
                            bFirmwareDownloadOK = False
                            bOperationComplete = True
                        Case 247
                            firmware_download_status = "Connection error: " & nStatus
                            bFirmwareDownloadOK = False
                            bOperationComplete = True
                        Case 248
                            firmware_download_status = "Bad file error: " & nStatus
                            bFirmwareDownloadOK = False
                            bOperationComplete = True
                        Case 249
                            firmware_download_status = "File too large error: " & nStatus
                            bFirmwareDownloadOK = False
                            bOperationComplete = True
                        Case 250
                            firmware_download_status = "Power error: " & nStatus
                            bFirmwareDownloadOK = False
                            bOperationComplete = True
                        Case 251
                            firmware_download_status = "Firmware unknown error: " & nStatus
                            bFirmwareDownloadOK = False
                            bOperationComplete = True
                        ' Reserved values 101 to 239 and any value above 251 end the wait as
                        ' failures.
                        Case Else
                            firmware_download_status = "Unknown error: " & nStatus
                            bFirmwareDownloadOK = False
                            bOperationComplete = True
                    End Select
                End If
            Else 'count errors, some versions of firmware take a *long* time to load, and during this time delay SNMP responses
                nSNMPErrorCount -= 1
                If nSNMPErrorCount = 0 Then
                    firmware_download_status = "SNMP communication error"
                    bOperationComplete = True
                    bFirmwareDownloadOK = False
                End If
            End If

            ' The condition below keeps looping while the operation is not complete and nMaxLoop
            ' is non-zero. If nMaxLoop runs out without a terminal state, bFirmwareDownloadOK
            ' keeps its starting True, and the run is reported as a success.
            nMaxLoop -= 1
        Loop While Not bOperationComplete = True And nMaxLoop

        If bFirmwareDownloadOK Then
            RaiseTLEvent(TLEventType.ETMessage, o, "player is rebooting and installing firmware (may be 5 or more minutes before complete) ...", Nothing)
        End If

        If bFirmwareDownloadOK Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(0, False))
        Else
            RaiseTLErrorEvent(o, "ERROR: " & firmware_download_status, dbMsg)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Update player firmware complete", New CompleteStatus(1, False))
        End If
    End Sub
    ''' <summary>
    ''' Reads the tuner settings of one player; internal_tuner_status raises the data event, and
    ''' this sub adds the error text and the completion status.
    ''' </summary>
    Private Sub run_get_tuner(ByVal obj As args_get_tuner)
        Dim p As PlayerObj = obj.player
        Dim errmsg As String = ""
        If Not internal_tuner_status(p, errmsg) Then
            RaiseTLEvent(TLEventType.ETError, p, errmsg, Nothing)
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get tuner settings failed!", New CompleteStatus(1, False, Commands.get_tuner.ToString, Nothing))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get tuner settings completed successfully", New CompleteStatus(0, False, Commands.get_tuner.ToString, Nothing))
        End If
    End Sub
    ''' <summary>
    ''' Reads tunerMode, playTuner and tunerChannelMode over SNMP into an ed_get_tuner. It raises
    ''' ET_get_tuner with that detail only if all three reads succeed, and otherwise returns False
    ''' with errmsg set. The -1 values mark settings the player did not report as numbers.
    ''' </summary>
    Private Function internal_tuner_status(ByVal p As PlayerObj, ByRef errmsg As String) As Boolean
        Dim detail As New ed_get_tuner
        detail.tunerMode = -1
        detail.tunerChannelTable = -1

        RaiseTLEvent(TLEventType.ETMessage, p, "Getting tuner information for " & p.PlayerName & "(" & p.IPAddress & ") ...", Nothing)
        Dim snmp As SNMPResult = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".tuner.tunerMode.0"), p.IPAddress, 161, "public")
        If snmp.snmpError Then
            ' A "Result not found" error is taken as a player without that object, so tunerMode
            ' stays -1 and the remaining reads still run.
            If snmp.resultMessage.Contains("Result not found") Then
            Else
                errmsg = "Failed to detect tuner presence, " & snmp.resultMessage
                Return False
            End If
        Else
            Dim n As Integer = 0
            If Integer.TryParse(snmp.resultMessage, n) Then
                detail.tunerMode = n
            End If
        End If

        'Get which channel we are on
        snmp = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".tuner.playTuner.0"), p.IPAddress, 161, "public")
        If snmp.snmpError Then
            errmsg = "Failed to get current channel, " & snmp.resultMessage
            Return False
        Else
            Dim s As String = snmp.resultMessage
            If s.StartsWith("tuner://") Then
                detail.channel = s.Substring(8)
            Else
                detail.channel = ""
            End If
        End If

        snmp = Commander.SNMP.SNMPGet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".tuner.tunerChannelMode.0"), p.IPAddress, 161, "public")
        If snmp.snmpError Then
            errmsg = "Failed to get channel table setting, " & snmp.resultMessage
            Return False
        Else
            Dim n As Integer = -1
            If Integer.TryParse(snmp.resultMessage, n) Then
                detail.tunerChannelTable = n
            End If
        End If
        RaiseTLEvent(TLEventType.ET_get_tuner, p, "successful", detail)
        Return True
    End Function
    ''' <summary>
    ''' Writes the same tuner mode and channel table type to each listed player and then re-reads
    ''' its settings, which raises ET_get_tuner for that player. A failed write skips the remaining
    ''' steps for that player only. errCount counts the players with a failure, and a non-zero count
    ''' is the completion status.
    ''' </summary>
    Private Sub run_set_tuner(ByVal obj As args_set_tuner)
        Dim arg As args_set_tuner = obj
        Dim _list As List(Of PlayerObj) = arg.players
        Dim errCount As Integer = 0
        For Each player As PlayerObj In _list
            RaiseTLEvent(TLEventType.ETMessage, player, "Setting tuner for " & player.PlayerName & "(" & player.IPAddress & ") ...", Nothing)
            Dim snmp As SNMPResult = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".tuner.tunerMode.0"), player.IPAddress, 161, _
                                                            "public", arg.tunerMode, ISNMPCommander.Type.INTEGER)
            If snmp.snmpError Then
                RaiseTLEvent(TLEventType.ETError, player, "Failed to set tuner mode, " & snmp.resultMessage, Nothing)
                errCount += 1
            Else
                snmp = Commander.SNMP.SNMPSet(String.Format("{0}{1}", AppConfiguration.OIDPrefix, ".tuner.tunerChannelMode.0"), player.IPAddress, 161, _
                                                            "public", arg.tunerChannelTable, ISNMPCommander.Type.INTEGER)
                If snmp.snmpError Then
                    RaiseTLEvent(TLEventType.ETError, player, "Failed to set channel table type, " & snmp.resultMessage, Nothing)
                    errCount += 1
                Else
                    Dim errstr As String = ""
                    ' A failed re-read counts as an error, but its message in errstr is not raised
                    ' as an event.
                    If Not internal_tuner_status(player, errstr) Then
                        errCount += 1
                    End If
                End If
            End If
        Next
        ' Any non-zero errCount is True in this test, and it is also passed as the completion
        ' status.
        If errCount Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set tuner complete with errors", New CompleteStatus(errCount, False, Commands.set_tuner.ToString, Nothing))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Set tuner completed successfully", New CompleteStatus(0, False, Commands.set_tuner.ToString, Nothing))
        End If
    End Sub
    ''' <summary>
    ''' _run_get_channel_scan_table fills det and returns 1 for success and -1 for cancellation; any
    ''' other value is reported as a failure. Only the cancel result sets the canceled flag in
    ''' CompleteStatus.
    ''' </summary>
    Private Sub run_get_channel_scan_table(ByVal obj As args_get_channel_scan_table)
        Dim det As New ed_get_channel_scan_table
        det.channelTable = New DTChannelScanTable
        Dim stat As Integer = _run_get_channel_scan_table(obj, det)
        If stat = 1 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get channel scan table operation complete", New CompleteStatus(0, False, Commands.get_channel_scan_table.ToString, Nothing))
        ElseIf stat = -1 Then
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get channel scan table operation canceled", New CompleteStatus(1, True, Commands.get_channel_scan_table.ToString, Nothing))
        Else
            RaiseTLEvent(TLEventType.ETOperationComplete, Nothing, "Get channel scan table operation complete", New CompleteStatus(1, False, Commands.get_channel_scan_table.ToString, Nothing))
        End If
    End Sub

#End Region
End Class
