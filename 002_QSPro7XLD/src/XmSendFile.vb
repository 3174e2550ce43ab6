' Uploads a list of local files or in-memory strings to a player at a given IP address, using a
' background worker. For each item it first sends a SEND_FILE text command on the command port.
' Only after the reply is OK does it stream the bytes in 8192-byte packets over a new TCP
' connection on the data port, and then it reads the player's reply. The sizes of all items are
' added up before any transfer, so each packet's progress can be reported against the whole batch.
' Progress, the start of each file and final completion go to caller-supplied delegates, and a
' False from the progress delegate cancels the upload.
Imports System.IO
Imports System.Net.Sockets
Imports System.Text
Imports System.ComponentModel
Imports PlayerMP7XX

Public Class XmSendFile
	
	''' <summary>
	''' Port used for the raw byte transfer, once the command on XMCOMMAND_PORT has been accepted.
	''' </summary>
	Private Const XMSENDFILE_PORT As Integer = 12881
	Private Const XMCOMMAND_PORT As Integer = 12889
	
	''' <summary>
	''' The member names are sent as text in the SEND_FILE command through ToString, so renaming a
	''' member changes what the player receives.
	''' </summary>
	Public Enum SendFileStorageDevice
		flash
		sd
		hdd
		usb
	End Enum
	
	''' <summary>
	''' As with the storage device, the name of the member, not its number, becomes the first
	''' argument of SEND_FILE.
	''' </summary>
	Public Enum SendFileTypes
		config=0
		html=1
		music=2
		picture=3
		playlist=4
		video=5
		ce7xxApp=6
	End Enum
	
	Public Enum ProgressCode As Integer
		InProgress = 0
		FileCompleteNoError = 1
		FileCompleteWithError = 2
	End Enum
	
	''' <summary>
	''' One upload item. For a string item, File is only the destination name and StringData holds
	''' the content. FileOrStringSize is filled in by OnDoWork before sending, not by the caller.
	''' </summary>
	Public Class SendFileItem
		Public File As String = ""
		Public fileType As SendFileTypes = SendFileTypes.ce7xxApp
		Public IsString As Boolean = False
		Public StringData As String = ""
		Public FileOrStringSize As Long = 0
		Public Sub New(ByVal FileName As String, ByVal fileType As SendFileTypes)
			Me.File = FileName
			Me.fileType=fileType
			Me.IsString = False
		End Sub
		
		Public Sub New(ByVal FileName As String, ByVal fileType As SendFileTypes, ByVal IsString As Boolean, ByVal StringData As String)
			Me.File = FileName
			Me.fileType=fileType
			Me.IsString = IsString
			Me.StringData= StringData
		End Sub
	End Class
	
	''' <summary>
	''' Bundles the SendFiles parameters into the single argument that RunWorkerAsync accepts.
	''' </summary>
	Private Class DoXMSendFilesArgs
		Public DestIP As String = ""
		Public FileList As List(Of SendFileItem)
		Public UpdateProgessCallback As UpdateProgressDelegate
		Public SendFileCompleteCallback As SendFileCompleteDelegate
		Public SendFileStartUpload As SendFileStartUploadDelegate
		Public StorageDevice As SendFileStorageDevice = SendFileStorageDevice.sd
	End Class

	''' <summary>
	''' Carries the completion callback along with the outcome, so taskCompleted needs no instance
	''' state and separate SendFiles calls do not share data.
	''' </summary>
	Private Class DoXMSendFilesResult
		Public resultMessage As String = ""
		Public GotError As Boolean = False
		Public errorMessage As String = ""
		Public SendFileCompleteCallback As SendFileCompleteDelegate
	End Class
	
	Private Delegate Sub DoXMSendFilesCallback(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String)
	
	''' <summary>
	''' A return of False is treated as a cancel request, both by OnDoWork before the first file and
	''' by SendTCP after each packet.
	''' </summary>
	Public Delegate Function UpdateProgressDelegate(ByVal CurrentFile As String, ByVal CurrentFileProgress As Double, ByVal OverallProgress As Double, ByVal PC As ProgressCode) As Boolean
	Public Delegate Sub SendFileCompleteDelegate(ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String)
	Public Delegate Sub SendFileStartUploadDelegate(ByVal CurrentFile As String)
	
	''' <summary>
	''' Returns at once. Results arrive only through the callbacks. The files list is read and its
	''' items' sizes are written on the worker thread, so the caller should not change it while the
	''' upload runs.
	''' </summary>
	Public Sub SendFiles(ByVal playerIP As String, ByVal files As List(Of SendFileItem), ByVal UpdateProgressCallback As UpdateProgressDelegate, ByVal SendFileCompleteCallback As SendFileCompleteDelegate, ByVal SendFileStartUploadCallback As SendFileStartUploadDelegate, ByVal desinationStorageDevice As SendFileStorageDevice)
		Dim bw As BackgroundWorker = New BackgroundWorker
		AddHandler bw.DoWork, AddressOf OnDoWork
		AddHandler bw.RunWorkerCompleted, AddressOf taskCompleted
		Dim args As DoXMSendFilesArgs = New DoXMSendFilesArgs
		args.DestIP = playerIP
		args.FileList = files
		args.UpdateProgessCallback = UpdateProgressCallback
		args.SendFileCompleteCallback = SendFileCompleteCallback
		args.SendFileStartUpload = SendFileStartUploadCallback
		args.StorageDevice=desinationStorageDevice
		bw.RunWorkerAsync(args)
	End Sub

	''' <summary>
	''' When no callback is given, this returns True, so the upload continues as if not cancelled.
	''' </summary>
	Private Function UpdateProgress(ByVal UpdateProgressCallback As UpdateProgressDelegate, ByVal CurrentFile As String, ByVal CurrentFileProgress As Double, ByVal OverallProgress As Double, ByVal PC As ProgressCode)
		If(Not IsNothing(UpdateProgressCallback)) Then
			Return UpdateProgressCallback.Invoke(CurrentFile, CurrentFileProgress, OverallProgress, PC)
		Else
			Return True
		End If
	End Function
	
	Private Sub SendFileComplete(ByVal SendFileCompleteCallback As SendFileCompleteDelegate, ByVal resultMessage As String, ByVal gotError As Boolean, ByVal errorMessage As String)
		If(Not IsNothing(SendFileCompleteCallback)) Then
			SendFileCompleteCallback.Invoke(resultMessage, gotError, errorMessage)
		End If
	End Sub
	
	Private Sub OnDoWork( _
				ByVal sender As Object, _
				ByVal e As DoWorkEventArgs)
		' e.Result is assigned before any check, so every early Exit Sub below still hands the
		' populated result to taskCompleted.
		Dim myargs As DoXMSendFilesArgs = TryCast(e.Argument, DoXMSendFilesArgs)
		Dim DoXMSendFilesResult As DoXMSendFilesResult = New DoXMSendFilesResult
		Dim IPA As String = ""

		DoXMSendFilesResult.SendFileCompleteCallback = myargs.SendFileCompleteCallback
		e.Result = DoXMSendFilesResult
		
		Dim StorageDevice As String = myargs.StorageDevice.ToString()
		
		IPA = myargs.DestIP
		If(IPA.Length = 0) Then
			DoXMSendFilesResult.GotError = True
			DoXMSendFilesResult.errorMessage = "destination ip address not specified"
			DoXMSendFilesResult.resultMessage = ""
			UpdateProgress(myargs.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)
			Exit Sub
		End If
		' Items are used only from index 0 onward, so an empty list has to be rejected before the
		' name of the first item is read.
		if(myargs.FileList.Count = 0) Then
			DoXMSendFilesResult.GotError = True
			DoXMSendFilesResult.errorMessage = "empty file list"
			DoXMSendFilesResult.resultMessage = ""
			UpdateProgress(myargs.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)
			Exit Sub
		End If
		Dim strippedFileName As String = Path.GetFileName(myargs.FileList(0).File)
		
		' confirm request is active (in case of upload canceled)
		If(Not UpdateProgress(myargs.UpdateProgessCallback, strippedFileName, 0, 0, ProgressCode.InProgress)) Then
			DoXMSendFilesResult.GotError = True
			DoXMSendFilesResult.errorMessage = "upload canceled"
			DoXMSendFilesResult.resultMessage = ""
			UpdateProgress(myargs.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)
			Exit Sub
		End If
		
		'get the complete size of upload
		Dim OverallTotSize As Long = 0
		' First pass: it records each item's size and the batch total. A missing or unreadable
		' file aborts the whole batch before anything is sent.
		For Each sfi As SendFileItem In myargs.FileList
			If sfi.IsString=false Then
				Dim fn As String = sfi.File
				Dim strippedFileName2 As String = Path.GetFileName(fn)
				Dim fi As System.IO.FileInfo = Nothing
				Try
					fi = New System.IO.FileInfo(fn)
					sfi.FileOrStringSize = fi.Length
					OverallTotSize += fi.Length
				Catch ioex As Exception
					DoXMSendFilesResult.GotError = True
					DoXMSendFilesResult.errorMessage = string.Format("file not found {0}", fn)
					DoXMSendFilesResult.resultMessage = ""
					UpdateProgress(myargs.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)
					Exit Sub
				End Try
			Else
				' The character count is used as the size. For ASCII text it equals the byte
				' count, because SendStringDataTCP encodes with ASCII at one byte per character.
				sfi.FileOrStringSize=sfi.StringData.Length
				OverallTotSize += sfi.FileOrStringSize
			End if
		Next
		Dim OverallCurrentSize As Long = 0
		' Second pass, one item at a time: the command is sent, then the data, and the loop stops
		' at the first failure, so earlier items stay uploaded.
		For Each sfi As SendFileItem In myargs.FileList
			Dim fn As String = sfi.File
			Dim strippedFileName2 As String = Path.GetFileName(sfi.File)
			Dim fileSize As Long = sfi.FileOrStringSize
			StartUpload(myargs.SendFileStartUpload, strippedFileName2)
			Dim typeOfFile As String = sfi.fileType.ToString
			' For example, a 5000-byte music file C:\m\a.mp3 sent to the SD card produces
			' xmCommand:SEND_FILE(music,a.mp3,5000,sd).
			Dim cmd As String = string.Format("xmCommand:SEND_FILE({0},{1},{2},{3})", typeOfFile, strippedFileName2, fileSize, StorageDevice)
			Dim resp As String = ""
			Dim err As String = ""
			If PlayerMP7XX.XAPPManagerComm.SendCommand(IPA, cmd, resp, err, XMCOMMAND_PORT) Then
				' The reply is compared case-insensitively, so ok and OK are both accepted.
				If (string.Compare(resp, "OK", true) = 0) Then
					Dim SendFileErrorStr As String = ""
					Dim sendFileResult As Boolean = false
					If(sfi.IsString) Then
						sendFileResult = SendStringDataTCP(fn, sfi.StringData, IPA, XMSENDFILE_PORT, OverallTotSize, OverallCurrentSize, myargs.UpdateProgessCallback, SendFileErrorStr)
					Else
						sendFileResult = SendTCP(fn, IPA, XMSENDFILE_PORT, OverallTotSize, OverallCurrentSize, myargs.UpdateProgessCallback, SendFileErrorStr)
					End if
					If Not sendFileResult Then
						DoXMSendFilesResult.GotError = True
						DoXMSendFilesResult.errorMessage = SendFileErrorStr
						DoXMSendFilesResult.resultMessage = ""
						UpdateProgress(myargs.UpdateProgessCallback, "", 100, 100, ProgressCode.FileCompleteWithError)
						Exit Sub
					Else
						' Overall progress counts only completed items here. For example, with
						' items of 3000 and 1000 bytes, finishing the first gives 3000/4000*100 =
						' 75.
						OverallCurrentSize += fileSize
						Dim OverallProgressVal As Double = Convert.ToDouble(OverallCurrentSize)/ Convert.ToDouble(OverallTotSize)*100
						UpdateProgress(myargs.UpdateProgessCallback, strippedFileName2, 100, OverallProgressVal, ProgressCode.FileCompleteNoError)
					end If
				Else
					' For any other non-OK reply, errorMessage keeps its earlier value, which is
					' empty here, and the reply text itself is placed in resultMessage.
					If (resp = "UNKNOWN COMMAND") Then
						DoXMSendFilesResult.GotError = True
						DoXMSendFilesResult.errorMessage = "Selected player does not support Fast Uploading. Player Application Manager v115 or higher is required. Go to Main->Setup for loading options or go to Tools->Update Player Application Manager"
					Else If (resp = "ERROR") Then
						DoXMSendFilesResult.GotError = True
						DoXMSendFilesResult.errorMessage = "command returned: " + resp
					End If
					DoXMSendFilesResult.resultMessage = resp
					DoXMSendFilesResult.GotError = True
					UpdateProgress(myargs.UpdateProgessCallback, strippedFileName2, 100, 100, ProgressCode.FileCompleteWithError)
					Exit Sub
				End If
			Else
				' Reached when SendCommand returns False; its err output is not copied into the
				' result.
				DoXMSendFilesResult.GotError = True
				DoXMSendFilesResult.errorMessage = string.Format("communication error")
				DoXMSendFilesResult.resultMessage = ""
				UpdateProgress(myargs.UpdateProgessCallback, strippedFileName2, 100, 100, ProgressCode.FileCompleteWithError)
				Exit Sub
			End If
		Next
		
	End Sub

	''' <summary>
	''' BackgroundWorker raises this on the context that started the worker, for example the UI
	''' thread. The progress and start callbacks, by contrast, run on the worker thread.
	''' </summary>
	Private Sub taskCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
		Dim DoXMSendFilesResult As DoXMSendFilesResult = TryCast(e.Result, DoXMSendFilesResult)
		If(Not IsNothing(DoXMSendFilesResult.SendFileCompleteCallback)) Then
			DoXMSendFilesResult.SendFileCompleteCallback.Invoke(DoXMSendFilesResult.resultMessage, DoXMSendFilesResult.GotError, DoXMSendFilesResult.errorMessage)
		End if
	End Sub
	
	''' <summary>
	''' OverallCurrentSize is the byte total of the items already sent; it offsets this file's bytes
	''' when overall progress is computed. The Boolean result and errorMessage are the only report
	''' back to OnDoWork.
	''' </summary>
	Public Function SendTCP(fname As String, IPA As String, PortN As Integer, ByVal OverallTotSize As Long, ByVal OverallCurrentSize As Long, ByVal UpdateProgessCallback As UpdateProgressDelegate, ByRef errorMessage As String) As Boolean
		Dim DefaultBufferSize As Integer = 8192	'	the packet size in bytes
		Dim PacketVoid() As Byte = Nothing
		Dim client As TcpClient = Nothing
		Dim ns As NetworkStream=Nothing
		Dim SendTCPResult As Boolean = True
		' A relative name is resolved against the current directory, as when its size was
		' read. An empty result is rejected before connecting.
		Dim localFname As String = ConvertToLocalPath(fname)
		Dim strippedFileName As String = Path.GetFileName(localFname)
		Dim upload_canceled As Boolean = false
		Dim inStream As FileStream = Nothing
		if (localFname = String.Empty) Then
			errorMessage=string.Format("file not accessible {0}",fname)
			return false
		end if
		Try
			client = New TcpClient(IPA, PortN)
			ns = client.GetStream()
			inStream = New FileStream(localFname, FileMode.Open, FileAccess.Read)
			' Number of packets, rounded up. For example, a 20000-byte file gives ceiling(2.44) =
			' 3 packets of 8192, 8192 and 3616 bytes. A zero-length file sends no packets and goes
			' straight to reading the reply.
			Dim TotNumOfPackets As Integer = Convert.ToInt32(Math.Ceiling(Convert.ToDouble(inStream.Length) / Convert.ToDouble(DefaultBufferSize)))
			Dim RemainingBytes As Long = inStream.Length
			For el As Integer = 0 To TotNumOfPackets - 1
				Dim CurSize As Integer = 0
				If RemainingBytes > DefaultBufferSize Then
					CurSize = DefaultBufferSize
					RemainingBytes -= CurSize
				Else
					CurSize = CInt(RemainingBytes)
				End If
				ReDim PacketVoid(CurSize - 1)
				inStream.Read(PacketVoid, 0, CurSize)
				ns.Write(PacketVoid, 0, PacketVoid.Length)
				' After the first packet of that 20000-byte file, RemainingBytes is 11808, so this
				' gives (20000-11808)/20000*100 = 40.96.
				Dim currentFileProgress As Double = Convert.ToDouble(inStream.Length - RemainingBytes)/Convert.ToDouble(inStream.Length) * 100
				Dim OverallProgress As Double = Convert.ToDouble(inStream.Length - RemainingBytes + OverallCurrentSize)/Convert.ToDouble(OverallTotSize) * 100
				' Cancelling stops mid-file, and the reply below is then not awaited before
				' returning False.
				If Not UpdateProgress(UpdateProgessCallback, strippedFileName, currentFileProgress, OverallProgress, ProgressCode.InProgress) Then
					upload_canceled = true
					Exit For
				End If
			Next
			inStream.Close()
			'Receive Result from Server
			Dim resultByte(1024) As Byte
			Dim lenght As Integer
			If Not upload_canceled Then
			' The reply is read until no more data is waiting, and it is only written to the
			' console; its content does not affect the result.
			Do
				lenght = ns.Read(resultByte, 0, resultByte.Length)
				Console.WriteLine(string.Format("Transfer result: {0}", Encoding.ASCII.GetString(resultByte, 0, lenght)))
			Loop While ns.DataAvailable
			End If
			if(upload_canceled) Then
				SendTCPResult=false
				errorMessage= string.Format("upload canceled while sending file {0}", strippedFileName)
				Console.WriteLine(errorMessage)
			End if
		Catch ex As Exception
			SendTCPResult = False
			errorMessage=string.Format("error sending file {0} : {1}", fname, ex.Message)
			Console.WriteLine(ex.Message)
		Finally
			If Not IsNothing(inStream) Then inStream.Close
			If Not IsNothing(ns) Then ns.Close
			If Not IsNothing(client) Then client.Close
		End Try
		return SendTCPResult
	End Function
	
	''' <summary>
	''' The string's ASCII bytes are streamed from memory, using the same packet scheme as SendTCP.
	''' DestFileName is used as given in the progress reports and error text.
	''' </summary>
	Public Function SendStringDataTCP(DestFileName As String, StringData As String, IPA As String, PortN As Integer, ByVal OverallTotSize As Long, ByVal OverallCurrentSize As Long, ByVal UpdateProgessCallback As UpdateProgressDelegate, ByRef errorMessage As String) As Boolean
		Dim DefaultBufferSize As Integer = 8192	'	the packet size in bytes
		Dim PacketVoid() As Byte = Nothing
		Dim client As TcpClient = Nothing
		Dim ns As NetworkStream=Nothing
		Dim SendTCPResult As Boolean = True
		Dim StringDataBytes() as Byte = Encoding.ASCII.GetBytes(StringData)
		Dim inStream As MemoryStream = New MemoryStream(StringDataBytes)
		Dim strippedFileName As String = DestFileName
		Try
			client = New TcpClient(IPA, PortN)
			ns = client.GetStream()
			Dim TotNumOfPackets As Integer = Convert.ToInt32(Math.Ceiling(Convert.ToDouble(inStream.Length) / Convert.ToDouble(DefaultBufferSize)))
			' The length is passed through CInt first, so the content must be shorter than
			' Integer.MaxValue bytes.
			Dim RemainingBytes As Long = CInt(inStream.Length)
			For el As Integer = 0 To TotNumOfPackets - 1
				Dim CurSize As Integer = 0
				If RemainingBytes > DefaultBufferSize Then
					CurSize = DefaultBufferSize
					RemainingBytes -= CurSize
				Else
					CurSize = CInt(RemainingBytes)
				End If
				ReDim PacketVoid(CurSize - 1)
				inStream.Read(PacketVoid, 0, CurSize)
				ns.Write(PacketVoid, 0, PacketVoid.Length)
				Dim currentFileProgress As Double = Convert.ToDouble(inStream.Length - RemainingBytes)/Convert.ToDouble(inStream.Length) * 100
				Dim OverallProgress As Double = Convert.ToDouble(inStream.Length - RemainingBytes + OverallCurrentSize)/Convert.ToDouble(OverallTotSize) * 100
				' The callback's return value is not checked, so a cancel request does not stop a
				' string upload once it has begun.
				UpdateProgress(UpdateProgessCallback, strippedFileName, currentFileProgress, OverallProgress, ProgressCode.InProgress)
			Next
			inStream.Close()
			'Receive Result from Server
			Dim resultByte(1024) As Byte
			Dim lenght As Integer
			Do
				lenght = ns.Read(resultByte, 0, resultByte.Length)
				Console.WriteLine(string.Format("Transfer result: {0}", Encoding.ASCII.GetString(resultByte, 0, lenght)))
			Loop While ns.DataAvailable
		Catch ex As Exception
			SendTCPResult = False
			errorMessage=string.Format("error sending file {0} : {1}", DestFileName, ex.Message)
			Console.WriteLine(ex.Message)
		Finally
			If Not IsNothing(ns) Then ns.Close
			If Not IsNothing(client) Then client.Close
		End Try
		return SendTCPResult
	End Function
	
	''' <summary>
	''' Called once per item just before its SEND_FILE command, so it runs even for items whose
	''' command is later refused.
	''' </summary>
	Private Sub StartUpload(ByVal StartUploadCallback As SendFileStartUploadDelegate, ByVal CurrentFile As String)
		if(Not IsNothing(StartUploadCallback)) Then
			StartUploadCallback.Invoke(CurrentFile)
		End If
	End Sub
	
	''' <summary>
	''' Example: "C:\media\a.mp4" returns "C:\media\a.mp4", while "a.mp4" is resolved against
	''' the current directory.
	''' </summary>
	Private Shared Function ConvertToLocalPath(ByVal filePath As String) As String
		If filePath.StartsWith(Uri.UriSchemeFile & ":", StringComparison.OrdinalIgnoreCase) Then Return New Uri(filePath).LocalPath
		Return Path.GetFullPath(filePath)
	End Function
End Class
