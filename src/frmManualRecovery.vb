' Sends two stored files, SETTINGS.BHB and E_CONFIG.TXT, from the folder named after the entered
' serial number under the application directory. For each file, cmdRecover_Click reads the bytes
' and writes a packet to the scratch file Download.txt: a 4-byte length, a 12-byte name, then the
' data. It then reads that packet back into DownloadData and passes it to USBPutFile. The progress
' bar marks each step, and Errorhandler reports outcomes by message number.
Option Strict Off
Option Explicit On

Friend Class frmManualRecovery
	Inherits System.Windows.Forms.Form
	
	Private Download_TempFile As String
	Private DownloadFilehandle As Short
	Private DownloadFileSize As Integer
	Private DownloadData() As Byte
	Private FileData() As Byte
	Private FirmwareLoadFlag As Short
	Private Filename(12) As Byte
	
	Private lngVal As Integer
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub cmdRecover_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRecover.Click
		On Error GoTo ErrHandler
		
		Dim InstrumentSerialNo As String
		Dim i As Integer
		Dim ErrorNumber As Short
		
		' IsNumeric accepts surrounding spaces, so the value is trimmed before use as a folder
		' name; non-numeric input shows message 9 and sends nothing.
		If IsNumeric(Me.txtSerialNo.Text) Then
			InstrumentSerialNo = Trim(txtSerialNo.Text)
			
			ErrorNumber = 7
			ErrorNumber = ModGeneral.Error_OkCancel(ErrorNumber, InstrumentSerialNo)
			
			ChDir(My.Application.Info.DirectoryPath)
			
			' Only a return of 1 continues. The working directory has already been reset, so the
			' relative ChDir resolves the serial folder under the application directory, and a
			' missing folder jumps to ErrHandler.
			If ErrorNumber <> 1 Then
				Exit Sub
			End If
			ChDir(InstrumentSerialNo)
			
			Me.prgBar_Download.Value = 10
			
			Download_TempFile = "SETTINGS.BHB"
			DownloadFilehandle = FreeFile
			' FileLen raises an error for a missing file, where FileOpen would make it empty.
			lngVal = FileLen(Download_TempFile)
			FileOpen(DownloadFilehandle, Download_TempFile, OpenMode.Binary, OpenAccess.ReadWrite)
			
			lngVal = LOF(DownloadFilehandle)
			ReDim FileData(lngVal)
			FileGet(DownloadFilehandle, FileData, 1)
			FileClose(DownloadFilehandle)
			
			' Both names are exactly 12 characters; a shorter name would make Mid return an empty
			' string and Asc raise an error.
			For i = 1 To 12
				Filename(i - 1) = Asc(Mid(Download_TempFile, i, 1))
			Next i
			
			Me.prgBar_Download.Value = 20
			
			' The packet puts the Integer length at file position 1, the name at 5 and the data at
			' 17. A 100-byte SETTINGS.BHB gives a length field of 112 and, after lngVal grows by
			' 16, a send of 116 bytes.
			ReDim DownloadData(lngVal + 4 + 12)
			
			Download_TempFile = "Download.txt"
			DownloadFilehandle = FreeFile
			FileOpen(DownloadFilehandle, Download_TempFile, OpenMode.Binary, OpenAccess.ReadWrite)
			
			'Make initial bytes of file size
			'File Length
			FilePut(DownloadFilehandle, lngVal + 4 + 8, 1)
			
			'File Name
			FilePut(DownloadFilehandle, Filename, 5)
			
			'File Data
			FilePut(DownloadFilehandle, FileData, 17)
			
			FileClose(DownloadFilehandle)
			
			lngVal = lngVal + 4 + 12
			
			Me.prgBar_Download.Value = 30
			
			DownloadFilehandle = FreeFile
			FileOpen(DownloadFilehandle, Download_TempFile, OpenMode.Binary, OpenAccess.ReadWrite)
			' Download.txt is never truncated, so only the array's length is read back, which
			' keeps leftovers from a longer earlier packet out of the send.
			FileGet(DownloadFilehandle, DownloadData, 1)
			FileClose(DownloadFilehandle)
			
			USBPutFile(DownloadData(0), lngVal)
			
			Me.prgBar_Download.Value = 50
			
			Download_TempFile = "E_CONFIG.TXT"
			
			DownloadFilehandle = FreeFile
			' FileLen raises an error for a missing file, where FileOpen would make it empty.
			lngVal = FileLen(Download_TempFile)
			FileOpen(DownloadFilehandle, Download_TempFile, OpenMode.Binary, OpenAccess.ReadWrite)
			
			lngVal = LOF(DownloadFilehandle)
			ReDim FileData(lngVal)
			FileGet(DownloadFilehandle, FileData, 1)
			FileClose(DownloadFilehandle)
			
			For i = 1 To 12
				Filename(i - 1) = Asc(Mid(Download_TempFile, i, 1))
			Next i
			
			Me.prgBar_Download.Value = 65
			ReDim DownloadData(lngVal + 4 + 12)
			Download_TempFile = "Download.txt"
			
			DownloadFilehandle = FreeFile
			FileOpen(DownloadFilehandle, Download_TempFile, OpenMode.Binary, OpenAccess.ReadWrite)
			
			'File Length
			FilePut(DownloadFilehandle, lngVal + 4 + 8, 1)
			
			'File Name
			FilePut(DownloadFilehandle, Filename, 5)
			
			'File Data
			FilePut(DownloadFilehandle, FileData, 17)
			
			FileClose(DownloadFilehandle)
			
			lngVal = lngVal + 4 + 12
			
			Me.prgBar_Download.Value = 80
			
			DownloadFilehandle = FreeFile
			FileOpen(DownloadFilehandle, Download_TempFile, OpenMode.Binary, OpenAccess.ReadWrite)
			FileGet(DownloadFilehandle, DownloadData, 1)
			FileClose(DownloadFilehandle)
			
			USBPutFile(DownloadData(0), lngVal)
			
			Me.prgBar_Download.Value = 100
			
			ChDir(My.Application.Info.DirectoryPath)
			ErrorNumber = 30
			Call Errorhandler(ErrorNumber, InstrumentSerialNo)

		Else
			ErrorNumber = 9
			Call Errorhandler(ErrorNumber, "")
		End If
		
		Exit Sub
		
' Any runtime error, such as a missing folder or file, reports message 28 and leaves the working
' directory where it was.
ErrHandler: 
		ErrorNumber = 28
		Call Errorhandler(ErrorNumber, InstrumentSerialNo)
	End Sub
	
	Private Sub frmManualRecovery_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim ErrorNumber As Short
		ErrorNumber = 29
		Call Errorhandler(ErrorNumber, "")
	End Sub
End Class
