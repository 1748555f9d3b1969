' Handles the data-transfer button. It downloads the instrument's E_RECORD.TXT over the USB link,
' saves it in the application directory and lists its tab-separated records in a new Excel
' workbook. The file's first line supplies the column titles in English mode. Every later line
' longer than ten characters becomes one sheet row, grouped under section rows that are written
' whenever the program label Elev or the sub-mode label CompType changes. Measurement codes in
' column 7 drive running values (elevJunn, elevB, elevF, delta_F, delta_I, culVal, s) that carry
' from one record to the next, so records must be handled in file order. The thread culture is
' switched to en-US for the export and restored on each exit after the switch, and On Error Resume
' Next makes most failures skip a statement rather than stop the export.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports VB = Microsoft.VisualBasic

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Everything runs on the UI thread: the USB transfer, the parse of the saved file and every
	''' Excel cell write happen inside this handler. Application.DoEvents calls between stages let
	''' the progress box repaint. Several locals keep state across records, so the initial values
	''' assigned below matter.
	''' </summary>
	Private Sub cmdDataTransfer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDataTransfer.Click

        '--- Data Export Function ---
        '
        ' What does the function: E_RECORD.TXT output:
        '
        ' Line contents:
        ' ArrayNo,PointNo,Height,Distance,StaffType,ReferNo,Meas-Type,IsReferNo,Twin Height,Twin Disdance,D.Elv
        ' 000001  000001  1.23456 12.3456  0         0       0        0         0.000000   0.000000   1234.5678

        Dim Excel As Object
        Dim workbook As Object
        ' worksheet is typed against the Excel interop assembly, while Excel and workbook are
        ' Object, so calls made through those two are resolved at run time.
        Dim worksheet As Microsoft.Office.Interop.Excel.Worksheet
        ' Holds a copy of the validated file size. It sizes the receive buffer and is passed to
        ' USBGetFile as the byte count.
        Dim FileSize As Object
        Dim fileName, ShtName As String
        ' The date and time parts are read once and reused for both the Excel caption and the
        ' sheet name, so the two always show the same moment.
        Dim Mon, Jahr, Tag, Stunde, Minute As Short
        ' Next free sheet row. It only ever grows: section headers, sub-mode rows and data rows
        ' each advance it.
        Dim HauptZeile As Integer
        Dim FileNummer As Short
        Dim i As Integer
        ' Stays 0 until a transfer succeeds. It then becomes 1, which ends the surrounding While
        ' after its single pass.
        Dim Trans_Status As Short
        Dim DataSize As Integer
        Dim posStart As Integer
        Dim posEnd As Integer
        ' Field counter for the tab split. Values 1 to 10 select the slot being filled, and 11 (or
        ' reaching 11) ends the split.
        Dim CountItems As Short
        Dim ByteData() As Byte
        ' Thirteen bytes: the twelve characters of the file name fill slots 0 to 11, and slot 12
        ' is never written, so it keeps its initial 0.
        Dim byteFilename(12) As Byte
        ' StrExcel slots 1 to 13 map to sheet columns A to M and slot 0 is never used. Slots 1 to
        ' 10 receive the split fields, and 11 to 13 hold the computed Cut, Fill and Delta Height
        ' values.
        Dim strLine, AltStrLine, Heading, StrExcel(13) As String
        Dim temp As String
        Dim Elev As String
        ' Running values shared between records: elevJunn is the reference reading for Target and
        ' CF rows, elevB/elevF are first backsight/foresight readings, delta_I/delta_F are second
        ' readings, and elevBmean is the BF-FB mean.
        Dim elevJunn, elevF, elevB, delta_F, delta_I, elevBmean, temp3 As Double
        Dim tempVal As Double
        ' Highlight flag. When it is 1, column 7 of the row is written in bold blue. It is set,
        ' kept or toggled only by the line-levelling codes handled below.
        Dim s As Short
        Dim CompType As String
        Dim l As Short
        ' Receives cboRounding.SelectedIndex while the columns are formatted. Index 1 selects one
        ' extra decimal place for metre output.
        Dim FNummer As Short
        Dim culVal As String
        Dim elevVal As Double
        ' previousType and refNO remember the last CompType and Elev that were printed. A new
        ' sub-mode row or section header is written only when the current value differs from them.
        Dim previousType As String
        Dim refNO As String
        Dim temp1 As String
        '
        Dim savCulture As System.Globalization.CultureInfo
        ' en-US is used both as the explicit culture for every Double.Parse and as the thread
        ' culture. That makes CStr of computed doubles produce '.' decimals that parse back with
        ' the same culture.
        Dim myCult As System.Globalization.CultureInfo = New  _
            System.Globalization.CultureInfo("en-US")   'English(United States)
        Dim currThread As Threading.Thread
        'このスレッドに関してカレントカルチャを得る

        If USBConnect = 0 Then
            ' Without a USB connection the handler reports and leaves before the culture is
            ' changed, so there is nothing to restore on this path.
            Errorhandler((21), "")
            Exit Sub
        End If

        ' Saved so that each later exit path can put the caller's culture back.
        savCulture = System.Globalization.CultureInfo.CurrentCulture

        currThread = System.Threading.Thread.CurrentThread
        '現在のスレッドのカレントカルチャを変更する
        currThread.CurrentCulture = myCult
        ' From here on, a runtime error skips only the failing statement. A Double.Parse that
        ' throws leaves its target variable with its previous value, and a CInt on non-numeric
        ' text does not stop the export.
        On Error Resume Next

        delta_F = 0     '個別後視点間の視準の高低差
        delta_I = 0     '個別器械点間の視準の高低差
        elevF = 0       '前視点の標高
        elevB = 0       '後視点の標高
        elevJunn = 0    '観測の開始点の標高
        elevBmean = 0   '個別観測の中間点の標高
        temp3 = 0
        ' Elev and refNO both start empty. A first record that matches no code branch keeps Elev
        ' empty and equal to refNO, so no section header is written for it.
        Elev = ""
        refNO = ""      'ReferNoの印
        previousType = ""    '前の状態は平送りかサイカン
        CompType = ""
        culVal = ""     '√またはX状態の印
        ' Date parts are Short values turned into text with CStr, so they are not zero-padded in
        ' the caption or sheet name.
        Mon = Month(Today)
        Jahr = Year(Today)
        Tag = VB.Day(Today)
        Stunde = VB.Hour(Now)
        Minute = VB.Minute(Now)
        ' fileName is relative, so making the application directory current puts the local copy of
        ' E_RECORD.TXT there. Both the delete and the later reads use that copy.
        ChDir(My.Application.Info.DirectoryPath)
        ChDrive(My.Application.Info.DirectoryPath)
        Dim DirPath As String = My.Application.Info.DirectoryPath
        fileName = "E_RECORD.TXT"
        '上記ファイルがあれば削除し、USBよりファイルをダウンロード
        Trans_Status = 0
        ' Runs once in practice. Success sets Trans_Status to 1, and every failure path inside the
        ' loop leaves the Sub.
        While Trans_Status = 0

            ' UnitVal, passed here, is read for the rest of the export: 0 gives metre labels, 1
            ' international feet, 2 US feet, 3 US feet in sixteenths, and any other value falls
            ' back to metres.
            USBGetUnit(UnitVal)
            ' Throughout the handler, a non-negative language index means texts come from
            ' strLanguageText. Otherwise fixed English literals are used, which also decides which
            ' header layout is written.
            If intSelectedLanguageIndex >= 0 Then
                Heading = strLanguageText(2) & vbCrLf
            Else
                Heading = "Requesting Datafile from instrument" & vbCrLf
            End If

            ' Heading collects the progress messages. Assigning it to the box each time shows the
            ' whole log so far, not just the latest step.
            rtbDataExport.Text = Heading

            '
            Dim filestring As String = "E_RECORD.TXT"
            ' Mid is 1-based, so character i goes to byte slot i - 1. Each character's Asc code is
            ' stored.
            For i = 1 To 12 Step 1
                byteFilename(i - 1) = Asc(Mid(filestring, i, 1))
            Next
            ' The buffer is passed by its first element. The returned value is treated as the file
            ' size, and zero or negative means no usable file.
            DataSize = USBGetFileSize(byteFilename(0))
            ' A first answer from 1 to 400000 is accepted directly. Anything else starts the retry
            ' loop below.
            If DataSize <= 0 Or DataSize > 400000 Then
                l = 0
                ' Gives up to eleven more queries. A size from 1 to 99999 sets l to 99, and Next
                ' raises it to 100, which ends the loop. If no query succeeds, l leaves the loop
                ' as 11, so the test below separates 100 from 11.
                For l = 0 To 10 Step 1
                    DataSize = USBGetFileSize(byteFilename(0))
                    If DataSize > 0 And DataSize < 100000 Then
                        l = 99
                    End If
                Next
                ' No valid size after the retries: the messages are appended, the culture is
                ' restored and the export ends before any file is touched.
                If l < 99 Then
                    Errorhandler(53, "")
                    If intSelectedLanguageIndex >= 0 Then
                        Heading = Heading & strLanguageText(3) & vbCrLf
                        Heading = Heading & strLanguageText(4) & vbCrLf
                    Else
                        Heading = Heading & "No measurement Data / Filesize invalid" & vbCrLf
                        Heading = Heading & "Data export cancelled" & vbCrLf
                    End If
                    rtbDataExport.Text = Heading
                    '日本語/英語環境設定を戻す
                    currThread.CurrentCulture = savCulture
                    Exit Sub
                End If
            End If
            ' FileSize now holds the size that was accepted, either from the first query or from
            ' the successful retry.
            FileSize = DataSize
            ' ReDim takes the upper bound, so FileSize - 1 gives exactly FileSize bytes.
            ReDim ByteData(FileSize - 1)

            If intSelectedLanguageIndex >= 0 Then
                Heading = Heading & strLanguageText(5) & vbCrLf
            Else
                Heading = Heading & "Transferring Data to PC" & vbCrLf
            End If
            rtbDataExport.Text = Heading

            ' Deleting first matters because the binary write below starts at byte 1 and would not
            ' shorten an older, longer file. Without it, stale trailing bytes could be parsed as
            ' records.
            If My.Computer.FileSystem.FileExists(fileName) = True Then
                My.Computer.FileSystem.DeleteFile(fileName)
            End If
            '
            Application.DoEvents()

            ' DataSize now holds the transfer's status, 0 when it worked. The buffer uses
            ' FileSize, the size queried above, and a failed transfer ends the export.
            DataSize = USBGetFile(byteFilename(0), ByteData(0), FileSize)
            '   USB で Datafile を受け出し !!!
            '
            '   バイナリで Datafile 再保存
            FileNummer = FreeFile()
            ' The local copy is written before the transfer status is checked, so after a failed
            ' transfer the file holds whatever the buffer contained.
            FileOpen(FileNummer, fileName, OpenMode.Binary, OpenAccess.Write)
            'File1 名のオープン
            Dim index As Integer = 1
            ' Record position 1 is the first byte of the file, so the buffer is written from the
            ' start.
            FilePut(FileNummer, ByteData, index)
            FileClose(FileNummer)
            'File1 名のクローズ
            If FileSize > 0 And DataSize = 0 Then
                '
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                ' Marks the transfer as done so the outer While stops after this pass. The same
                ' file number is reused below to reopen the file for reading.
                Trans_Status = 1
                '
                FileOpen(FileNummer, fileName, OpenMode.Binary, OpenAccess.Read)
                'File1 名のオープン
                '   再保存の Datafile の Byte 読み
                '
                strLine = LineInput(FileNummer)

                ' posStart and CountItems are reset for the header split. The record loop resets
                ' them again for each line.
                posStart = 1
                CountItems = 1

                If intSelectedLanguageIndex >= 0 Then
                    Heading = Heading & strLanguageText(6) & vbCrLf
                Else
                    Heading = Heading & "Exporting Header to Excel" & vbCrLf
                End If

                rtbDataExport.Text = Heading

                Application.DoEvents()

                ' Splits on tabs into StrExcel(1..10). Anything after the tenth tab is ignored. An
                ' empty field (a tab right at posStart) gives an empty slot; the last field puts
                ' the rest of the line into the current slot and stops the split.
                Do While CountItems <= 10
                    '
                    '  DatenFeldzaehler := 10 = 1 File
                    ' セル位置が見つかれば
                    posEnd = InStr(posStart, strLine, Chr(9)) '
                    'Chr(9) = Tab の ASC-Message
                    If posEnd >= posStart Then
                        ' 文字列を取得し、StrExcel(n) に入れる
                        StrExcel(CountItems) = Mid(strLine, posStart, posEnd - posStart)
                        '
                        CountItems = CountItems + 1
                        '
                        posStart = posEnd + 1
                    Else
                        StrExcel(CountItems) = Mid(strLine, posStart, Len(strLine))

                        '利用可能な AusgabefelderをCountItems:= 11個 に設定している
                        CountItems = 11 '
                    End If
                Loop

                ' A new Excel instance and an empty workbook are created for every export. The
                ' instance stays open and is handed to the user at the end.
                Excel = New Microsoft.Office.Interop.Excel.Application
                '
                workbook = Excel.Workbooks.Add '
                '
                If intSelectedLanguageIndex >= 0 Then
                    ' Caption and sheet name share the same day-month-year hour'h'minute stamp,
                    ' built from the values captured at the start.
                    Excel.Caption = "Sprinter: " + strLanguageText(11) + CStr(Tag) & "-" & CStr(Mon) & "-" & CStr(Jahr) & " " & CStr(Stunde) & "h" & CStr(Minute)
                    ShtName = Trim(strLanguageText(13) & " " & CStr(Tag) & "-" & CStr(Mon) & "-" & CStr(Jahr) & " " & CStr(Stunde) & "h" & CStr(Minute))
                Else
                    Excel.Caption = "Sprinter: " & "Excel Data Report, " & CStr(Tag) & "-" & CStr(Mon) & "-" & CStr(Jahr) & " " & CStr(Stunde) & "h" & CStr(Minute)
                    ShtName = Trim("Data-Report " + CStr(Tag) & "-" & CStr(Mon) & "-" & CStr(Jahr) & " " & CStr(Stunde) & "h" & CStr(Minute))
                End If

                ' The report is written to the first sheet of the new workbook. Activating it
                ' makes it the sheet the user sees when Excel is shown.
                worksheet = Excel.ActiveWorkbook.Worksheets.item(1)
                worksheet.Activate()

                ' The sheet name uses the same time stamp, so repeated exports in separate
                ' workbooks can be told apart down to the minute.
                worksheet.Name = ShtName

                'Cell(R 1 .. C x) Mergen   Template erstellen

                If intSelectedLanguageIndex >= 0 Then
                    ' In language mode, the title is a single localized string in A1 with A1:D1
                    ' merged. English mode instead spreads four words over A1 to D1.
                    worksheet.Range(worksheet.Cells(1, 1), worksheet.Cells(1, 4)).Merge()
                    temp = "Sprinter " & strLanguageText(16) & " " & strLanguageText(17) & " " & strLanguageText(18)
                    worksheet.Cells(1, 1) = temp
                Else
                    worksheet.Cells(1, 1) = "Sprinter"
                    worksheet.Cells(1, 2) = "Data"
                    worksheet.Cells(1, 3) = "Listing"
                    worksheet.Cells(1, 4) = "Report"
                End If

                ' The title cells A1 to D1 get the same colour index and bold font in both
                ' language modes.
                worksheet.Cells(1, 1).Font.ColorIndex = 3
                worksheet.Cells(1, 2).Font.ColorIndex = 3
                worksheet.Cells(1, 3).Font.ColorIndex = 3
                worksheet.Cells(1, 4).Font.ColorIndex = 3
                worksheet.Cells(1, 1).Font.Bold = True
                worksheet.Cells(1, 2).Font.Bold = True
                worksheet.Cells(1, 3).Font.Bold = True
                worksheet.Cells(1, 4).Font.Bold = True

                ' Language mode takes the row 3 titles for columns 1 to 8 from strLanguageText and
                ' ignores the file's header line. English mode, below, copies the header line's
                ' ten fields instead.
                If intSelectedLanguageIndex >= 0 Then
                    '
                    worksheet.Cells(3, 1) = strLanguageText(48)     'strArrayno(1)
                    worksheet.Cells(3, 2) = strLanguageText(49)     'strPtNo(2)
                    worksheet.Cells(3, 3) = strLanguageText(36)     'strHeight(3)
                    worksheet.Cells(3, 4) = strLanguageText(37)     'strDistance(4)

                    worksheet.Cells(3, 5) = strLanguageText(50)     'strStaffType(5)
                    worksheet.Cells(3, 6) = strLanguageText(51)     'strReferNo(6)
                    worksheet.Cells(3, 7) = strLanguageText(38)     'strMeasType(7)
                    worksheet.Cells(3, 8) = strLanguageText(52)     'strIsRefer(8)

                    ''''・・・・ Dataplotテンプレートを与える・・・・
                    For Zeilen As Integer = 1 To 10 Step 1  '10
                        ' Only the four length columns (height, distance, and columns 9 and 10)
                        ' get a unit label in row 4. The other columns leave row 4 empty.
                        If Zeilen = 3 Or Zeilen = 4 Or Zeilen = 9 Or Zeilen = 10 Then
                            'Cells(計測の単位の出力)
                            If UnitVal = 0 Then
                                worksheet.Cells(4, Zeilen) = " [m]"
                            ElseIf UnitVal = 1 Then
                                worksheet.Cells(4, Zeilen) = " [int. ft]"
                            ElseIf UnitVal = 2 Then
                                worksheet.Cells(4, Zeilen) = " [us. ft]"
                            ElseIf UnitVal = 3 Then
                                worksheet.Cells(4, Zeilen) = " [us. ft 1/16]"
                            Else
                                worksheet.Cells(4, Zeilen) = " [m]"
                            End If
                            worksheet.Cells(4, Zeilen).Font.ColorIndex = 3
                            worksheet.Cells(4, Zeilen).Font.Bold = True
                        End If
                    Next Zeilen

                Else
                    For Zeilen As Integer = 1 To 10 Step 1  '10
                        ' English mode writes the file's own header fields as the row 3 titles.
                        ' Column 9 is overwritten with "Elevation" right after, and column 10
                        ' keeps the file's title.
                        worksheet.Cells(3, Zeilen) = StrExcel(Zeilen)                '
                        '
                        If Zeilen = 3 Or Zeilen = 4 Or Zeilen = 9 Or Zeilen = 10 Then
                            'Cells(計測の単位の出力)
                            If UnitVal = 0 Then
                                worksheet.Cells(4, Zeilen) = " [m]"
                            ElseIf UnitVal = 1 Then
                                worksheet.Cells(4, Zeilen) = " [int. ft]"
                            ElseIf UnitVal = 2 Then
                                worksheet.Cells(4, Zeilen) = " [us. ft]"
                            ElseIf UnitVal = 3 Then
                                worksheet.Cells(4, Zeilen) = " [us. ft 1/16]"
                            Else
                                worksheet.Cells(4, Zeilen) = " [m]"
                            End If
                            worksheet.Cells(4, Zeilen).Font.ColorIndex = 3
                            worksheet.Cells(4, Zeilen).Font.Bold = True
                        End If
                    Next Zeilen
                End If

                'Cell(R x .. Cy) eingeben   Template einsetzen    Cells(3, ) Item Description
                If intSelectedLanguageIndex >= 0 Then
                    ' Language mode writes titles for columns 9 to 13. English mode, below, writes
                    ' 9 and 11 to 13 and leaves column 10 with the file's header text.
                    worksheet.Cells(3, 9) = strLanguageText(19)
                    worksheet.Cells(3, 10) = strLanguageText(53)
                    worksheet.Cells(3, 11) = strLanguageText(20)
                    worksheet.Cells(3, 12) = strLanguageText(21)
                    worksheet.Cells(3, 13) = strLanguageText(22)
                Else
                    worksheet.Cells(3, 9) = "Elevation"
                    worksheet.Cells(3, 11) = "Cut"
                    worksheet.Cells(3, 12) = "Fill"
                    worksheet.Cells(3, 13) = "Delta Height dH"
                End If

                ' Cut, Fill and Delta Height (columns 11 to 13) always get a unit label in row 4,
                ' using the same UnitVal mapping as the length columns.
                If UnitVal = 0 Then
                    worksheet.Cells(4, 11) = " [m]"
                    worksheet.Cells(4, 12) = " [m]"
                    worksheet.Cells(4, 13) = " [m]"
                ElseIf UnitVal = 1 Then
                    worksheet.Cells(4, 11) = " [int. ft]"
                    worksheet.Cells(4, 12) = " [int. ft]"
                    worksheet.Cells(4, 13) = " [int. ft]"
                ElseIf UnitVal = 2 Then
                    worksheet.Cells(4, 11) = " [us. ft]"
                    worksheet.Cells(4, 12) = " [us. ft]"
                    worksheet.Cells(4, 13) = " [us. ft]"
                ElseIf UnitVal = 3 Then
                    worksheet.Cells(4, 11) = " [us. ft 1/16]"
                    worksheet.Cells(4, 12) = " [us. ft 1/16]"
                    worksheet.Cells(4, 13) = " [us. ft 1/16]"
                Else
                    worksheet.Cells(4, 11) = " [m]"
                    worksheet.Cells(4, 12) = " [m]"
                    worksheet.Cells(4, 13) = " [m]"
                End If
                worksheet.Cells(4, 11).Font.ColorIndex = 3
                worksheet.Cells(4, 11).Font.Bold = True
                worksheet.Cells(4, 12).Font.ColorIndex = 3
                worksheet.Cells(4, 12).Font.Bold = True
                worksheet.Cells(4, 13).Font.ColorIndex = 3
                worksheet.Cells(4, 13).Font.Bold = True

                ' Appended before the record loop so the progress box shows that data rows are
                ' being written.
                If intSelectedLanguageIndex >= 0 Then
                    Heading = Heading & strLanguageText(7) & vbCrLf
                Else
                    Heading = Heading & "Exporting Data to Excel" & vbCrLf
                End If
                rtbDataExport.Text = Heading

                Application.DoEvents()

                ' Row 5 is the row before the first data area. The first section header increments
                ' this first, so its label lands on row 6.
                HauptZeile = 5  '行数
                '
                On Error Resume Next
                '
                'DataImportの実行
                While Not EOF(FileNummer)
                    ' EOF raises an error only when the local copy could not be opened. The error is
                    ' then shown and the export ends here, where skipping it would loop for ever.
                    If Err.Number <> 0 Then Trap_err_Handler(fileName) : Exit While
                    ' The three computed columns are cleared for every record, so a Cut, Fill or
                    ' dH value never carries into a record that does not compute one.
                    StrExcel(11) = ""
                    StrExcel(12) = ""
                    StrExcel(13) = ""

                    ' Each data line is read whole. The split below works on this copy, not on the
                    ' header line in strLine.
                    AltStrLine = LineInput(FileNummer)

                    ' Lines of ten characters or fewer (blank or trailing lines) are skipped
                    ' entirely: they produce no row and change no running value.
                    If Len(AltStrLine) > 10 Then

                        posStart = 1
                        CountItems = 1
                        ' Uses the same tab split as the header. A line with fewer than ten fields
                        ' leaves the higher StrExcel slots holding the previous record's text.
                        Do While CountItems <= 10   ' Class name の ストリング数を读む

                            posEnd = InStr(posStart, AltStrLine, Chr(9))
                            'Chr(9) = Tab の ASC-Message
                            If posEnd >= posStart Then
                                ' 文字列を取得し、StrExcel(n) に入れる

                                StrExcel(CountItems) = Mid(AltStrLine, posStart, posEnd - posStart)
                                CountItems = CountItems + 1
                                '
                                posStart = posEnd + 1

                            Else
                                '
                                StrExcel(CountItems) = Mid(AltStrLine, posStart, Len(AltStrLine))
                                CountItems = 11

                            End If
                        Loop

                        ' Codes 121 to 128 and 137 to 140 keep the highlight flag from the
                        ' previous record. Every other code clears it here, before its branch may
                        ' set it again, so 113 to 120 start from 0 and then set 1.
                        If CInt(StrExcel(7)) = 121 Or CInt(StrExcel(7)) = 122 Or CInt(StrExcel(7)) = 123 Or CInt(StrExcel(7)) = 124 Or CInt(StrExcel(7)) = 125 Or CInt(StrExcel(7)) = 126 Or CInt(StrExcel(7)) = 127 Or CInt(StrExcel(7)) = 128 Or CInt(StrExcel(7)) = 137 Or CInt(StrExcel(7)) = 138 Or CInt(StrExcel(7)) = 139 Or CInt(StrExcel(7)) = 140 Then
                            s = s
                        Else
                            s = 0
                        End If

                        ' Code 3 with column 8 equal to 0 is a target reading. The Ht-Delta
                        ' section is used and column 7 is replaced by the Target label.
                        If CInt(StrExcel(7)) = 3 And CInt(StrExcel(8)) = 0 Then 'Target Ht
                            If intSelectedLanguageIndex >= 0 Then
                                Elev = strLanguageText(24)  'Ht-Dis Code
                                StrExcel(7) = strLanguageText(25)
                            Else
                                Elev = "Ht-Delta"       'Ht-Dis Code
                                StrExcel(7) = "Target"       'Target Code
                            End If
                            CompType = "Target"

                            ' dH is the reference reading minus this reading. For example, a
                            ' reference of 1.500 and a target height of 1.250 give 0.25. With no
                            ' earlier reference record, elevJunn is still 0, so dH is the negated
                            ' height.
                            tempVal = elevJunn - CDbl(StrExcel(3))
                            StrExcel(13) = CStr(tempVal)
                        ElseIf CInt(StrExcel(7)) = 2 And CInt(StrExcel(8)) = 1 Then 'Backsight
                            If intSelectedLanguageIndex >= 0 Then
                                Elev = strLanguageText(24)  'Ht-Dis Code
                                StrExcel(7) = strLanguageText(26)
                            Else
                                Elev = "Ht-Delta"       'Ht-Dis Code
                                StrExcel(7) = "Ref"
                            End If
                            CompType = "Ref"

                            temp1 = StrExcel(3)
                            elevJunn = Double.Parse(temp1, NumberStyles.Any, myCult)
                        ElseIf CInt(StrExcel(7)) = 2 And CInt(StrExcel(8)) = 0 Then
                            If intSelectedLanguageIndex >= 0 Then
                                Elev = strLanguageText(27)  'Ht/Dist Code
                            Else
                                Elev = "Ht/Dist"       'Ht/Dist Code
                            End If
                            previousType = ""
                            CompType = ""
                            StrExcel(7) = ""
                        ElseIf CInt(StrExcel(7)) = 41 Or CInt(StrExcel(7)) = 42 And CInt(StrExcel(8)) = 1 Then
                            Elev = "BF"
                            previousType = ""
                            CompType = ""

                            If CInt(StrExcel(7)) = 41 Then    'Backsight Obs-1
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                            Else                        'Foresight Obs-1
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)

                                ' BF difference: the stored backsight minus this foresight. For
                                ' example, 1.500 - 1.200 gives 0.3 in Delta Height. A foresight
                                ' without an earlier backsight uses elevB = 0.
                                tempVal = elevB - elevF
                                StrExcel(13) = CStr(tempVal)
                            End If
                        ElseIf CInt(StrExcel(7)) = 51 Or CInt(StrExcel(7)) = 52 Or CInt(StrExcel(7)) = 53 Or CInt(StrExcel(7)) = 54 Or CInt(StrExcel(7)) = 55 Then
                            Elev = "BFFB"       'BFFB-Mean Code
                            previousType = ""
                            CompType = ""

                            If CInt(StrExcel(7)) = 51 Then    'Backsight Obs-1
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 52 Then    'Foresight Obs-1
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 53 Then    'Foresight Obs-2
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 54 Then    'Backsight Obs-2
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 55 Then    'Elevation Mean BF-FB
                                If intSelectedLanguageIndex >= 0 Then
                                    StrExcel(7) = strLanguageText(28)   'BFFB-Mean Code
                                Else
                                    StrExcel(7) = "BFFB-Mean"           'BFFB-Mean Code
                                End If

                                ' Mean height difference of the two set-ups. For B 1.500, F 1.200,
                                ' second F 1.220 and second B 1.520: (1.200 + 1.220 - (1.500 +
                                ' 1.520)) / -2 = (-0.600) / -2 = 0.3. Height and distance are
                                ' blanked, so the mean row shows only dH.
                                elevBmean = (elevF + delta_F - (elevB + delta_I)) / (-2)
                                StrExcel(3) = ""
                                StrExcel(4) = ""
                                StrExcel(13) = CStr(elevBmean)
                            End If
                        ElseIf CInt(StrExcel(7)) = 142 Then
                            If intSelectedLanguageIndex >= 0 Then
                                Elev = strLanguageText(65)  '2nd-Order-Linelevelling Code
                            Else
                                Elev = "2nd Order Linelevelling"   '2nd-Order-Linelevelling Code
                            End If
                            ' Codes 142 to 144 open a line-levelling section. Every slot except
                            ' the point number (slot 2) is cleared, so the row shows only that
                            ' number, and the highlight flag ends at 0.
                            For i = 1 To 13 Step 1
                                If i <> 2 Then
                                    StrExcel(i) = ""
                                End If
                            Next
                            previousType = ""
                            CompType = ""
                        ElseIf CInt(StrExcel(7)) = 143 Then
                            If intSelectedLanguageIndex >= 0 Then
                                Elev = strLanguageText(66)  '3rd-Order-Linelevelling Code
                            Else
                                Elev = "3rd Order Linelevelling"   '3rd-Order-Linelevelling Code
                            End If
                            For i = 1 To 13 Step 1
                                If i <> 2 Then
                                    StrExcel(i) = ""
                                End If
                            Next
                            ' Already 0 from the reset above, because 143 is not among the codes
                            ' that keep the flag.
                            s = 0
                            previousType = ""
                            CompType = ""
                        ElseIf CInt(StrExcel(7)) = 144 Then
                            If intSelectedLanguageIndex >= 0 Then
                                Elev = strLanguageText(67)  '4th-Order-Linelevelling Code
                            Else
                                Elev = "4th Order Linelevelling"   '4th-Order-Linelevelling Code
                            End If
                            For i = 1 To 13 Step 1
                                If i <> 2 Then
                                    StrExcel(i) = ""
                                End If
                            Next
                            s = 0
                            previousType = ""
                            CompType = ""
                            '''''''''''''''''''''''2nd-Order Linelevelling'''''''''''''''''''''''
                        ElseIf CInt(StrExcel(7)) = 105 Or CInt(StrExcel(7)) = 106 Or CInt(StrExcel(7)) = 107 Or CInt(StrExcel(7)) = 108 Or CInt(StrExcel(7)) = 113 Or CInt(StrExcel(7)) = 114 Or CInt(StrExcel(7)) = 115 Or CInt(StrExcel(7)) = 116 Then
                            If intSelectedLanguageIndex >= 0 Then
                                CompType = strLanguageText(68)  '2nd-Order-Linelevelling Code
                            Else
                                CompType = "2nd Order Forward Direction"
                            End If
                            If CInt(StrExcel(7)) = 105 Then    'Backsight Obs-1
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 106 Then    'Foresight Obs-1
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 107 Then   'Foresight Obs-2
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 108 Then   'Backsight Obs-2
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 113 Then    'Start Foresight
                                StrExcel(7) = "F"
                                ' Start codes set the flag after the earlier reset, so these rows
                                ' are always highlighted.
                                s = 1
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 114 Then   'Start Backsight
                                StrExcel(7) = "B"
                                s = 1
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 115 Then
                                StrExcel(7) = "B"
                                s = 1
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 116 Then
                                StrExcel(7) = "F"
                                s = 1
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            End If

                        ElseIf CInt(StrExcel(7)) = 109 Or CInt(StrExcel(7)) = 110 Or CInt(StrExcel(7)) = 111 Or CInt(StrExcel(7)) = 112 Or CInt(StrExcel(7)) = 117 Or CInt(StrExcel(7)) = 118 Or CInt(StrExcel(7)) = 119 Or CInt(StrExcel(7)) = 120 Then
                            If intSelectedLanguageIndex >= 0 Then
                                CompType = strLanguageText(69)  '2nd-Order-Linelevelling Code
                            Else
                                CompType = "2nd-Order Return Direction"
                            End If
                            If CInt(StrExcel(7)) = 109 Then    'Backsight Obs-1
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 110 Then    'Foresight Obs-1
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 111 Then   'Foresight Obs-2
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 112 Then   'Backsight Obs-2
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 117 Then    'Start Foresight
                                StrExcel(7) = "F"
                                s = 1
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 118 Then   'Start Backsight
                                StrExcel(7) = "B"
                                s = 1
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 119 Then
                                StrExcel(7) = "B"
                                s = 1
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 120 Then
                                StrExcel(7) = "F"
                                s = 1
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            End If
                        ElseIf CInt(StrExcel(7)) = 121 Or CInt(StrExcel(7)) = 122 Or CInt(StrExcel(7)) = 123 Or CInt(StrExcel(7)) = 124 Then
                            If intSelectedLanguageIndex >= 0 Then
                                CompType = strLanguageText(70)
                            Else
                                CompType = "Return Journey, Forward-Direction"
                            End If
                            If CInt(StrExcel(7)) = 121 Then    'Backsight Obs-1
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                                ' Toggle trace: after a start code (s = 1), the next 121 turns s
                                ' to 0 and its set-up is not highlighted. The following 121 turns
                                ' it back to 1. After a non-kept code (s = 0), the first 121 gives
                                ' 1.
                                If s = 1 Then
                                    s = 0
                                ElseIf s = 0 Then
                                    s = 1
                                End If
                            ElseIf CInt(StrExcel(7)) = 122 Then    'Foresight Obs-1
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 123 Then   'Foresight Obs-2
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 124 Then   'Backsight Obs-2
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            End If
                        ElseIf CInt(StrExcel(7)) = 125 Or CInt(StrExcel(7)) = 126 Or CInt(StrExcel(7)) = 127 Or CInt(StrExcel(7)) = 128 Then
                            If intSelectedLanguageIndex >= 0 Then
                                CompType = strLanguageText(71)
                            Else
                                CompType = "Return Journey, Return-Direction"
                            End If
                            If CInt(StrExcel(7)) = 125 Then    'Backsight Obs-1
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                                If s = 1 Then
                                    s = 0
                                ElseIf s = 0 Then
                                    s = 1
                                End If
                            ElseIf CInt(StrExcel(7)) = 126 Then    'Foresight Obs-1
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 127 Then   'Foresight Obs-2
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 128 Then   'Backsight Obs-2
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            End If
                        ElseIf CInt(StrExcel(7)) = 129 Or CInt(StrExcel(7)) = 130 Or CInt(StrExcel(7)) = 131 Or CInt(StrExcel(7)) = 132 Then
                            If intSelectedLanguageIndex >= 0 Then
                                CompType = strLanguageText(72)
                            Else
                                CompType = "Single Journey, 1st Staff"
                            End If
                            If CInt(StrExcel(7)) = 129 Then    'Backsight Obs-1
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 130 Then    'Foresight Obs-1
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 131 Then   'Foresight Obs-2
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 132 Then   'Backsight Obs-2
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            End If
                        ElseIf CInt(StrExcel(7)) = 133 Or CInt(StrExcel(7)) = 134 Or CInt(StrExcel(7)) = 135 Or CInt(StrExcel(7)) = 136 Then
                            If intSelectedLanguageIndex >= 0 Then
                                CompType = strLanguageText(73)
                            Else
                                CompType = "Single Journey, 2nd Staff"
                            End If
                            If CInt(StrExcel(7)) = 133 Then    'Backsight Obs-1
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 134 Then    'Foresight Obs-1
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 135 Then   'Foresight Obs-2
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 136 Then   'Backsight Obs-2
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            End If
                        ElseIf CInt(StrExcel(7)) = 137 Or CInt(StrExcel(7)) = 138 Or CInt(StrExcel(7)) = 139 Or CInt(StrExcel(7)) = 140 Then
                            If intSelectedLanguageIndex >= 0 Then
                                CompType = strLanguageText(74)  '4th-Order-Linelevelling Code
                            Else
                                CompType = "4th Order"
                            End If

                            If CInt(StrExcel(7)) = 137 Then    'Backsight Obs-1  1st Journey
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                                If s = 1 Then
                                    s = 0
                                ElseIf s = 0 Then
                                    s = 1
                                End If
                            ElseIf CInt(StrExcel(7)) = 138 Then    'Backsight Obs-2
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                delta_I = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 139 Then   'Foresight Obs-1      2nd Journey
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 140 Then   'Foresight Obs-2
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)
                            End If
                        ElseIf CInt(StrExcel(7)) = 61 Or CInt(StrExcel(7)) = 62 Or CInt(StrExcel(7)) = 63 Then
                            Elev = "BIF"
                            previousType = ""
                            CompType = ""
                            If CInt(StrExcel(7)) = 61 Then    'Backsight Obs-1
                                StrExcel(7) = "B"
                                temp1 = StrExcel(3)
                                elevB = Double.Parse(temp1, NumberStyles.Any, myCult)
                            ElseIf CInt(StrExcel(7)) = 62 Then
                                StrExcel(7) = "F"
                                temp1 = StrExcel(3)
                                elevF = Double.Parse(temp1, NumberStyles.Any, myCult)

                                tempVal = elevB - elevF
                                StrExcel(13) = CStr(tempVal)
                            ElseIf CInt(StrExcel(7)) = 63 Then    '後視ＯＴＨＥＲ観測、やはり後視レベル
                                StrExcel(7) = "I"
                                temp1 = StrExcel(3)
                                delta_F = Double.Parse(temp1, NumberStyles.Any, myCult)

                                ' Uses the backsight stored by the last 61. For example, 1.500 -
                                ' 1.350 gives 0.15. delta_F is reused as scratch here, which
                                ' changes the value a later 53/107-style mean would read.
                                tempVal = elevB - delta_F
                                StrExcel(13) = CStr(tempVal)
                            End If

                        ElseIf CInt(StrExcel(7)) = 101 Or CInt(StrExcel(7)) = 102 Or CInt(StrExcel(7)) = 103 Then
                            If CInt(StrExcel(8)) = 1 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    Elev = strLanguageText(32)  'CF-Ref Code
                                Else
                                    Elev = "CF-Ref"       'CF-Ref Code
                                End If

                                ' culVal remembers column 10 so the next CF record can tell
                                ' whether that value changed. A change opens a new CF-D-Elv
                                ' section with its own header block.
                                culVal = StrExcel(10)        'Deferenz値を読み込み用

                            ElseIf StrComp(StrExcel(10), culVal) <> 0 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    Elev = strLanguageText(33)  'CF-D-Elv Code
                                Else
                                    Elev = "CF_D_Elv"       'CF-D-Elv Code
                                End If

                                culVal = StrExcel(10)        'Deferenz値を読み込み用

                            Else
                                If intSelectedLanguageIndex >= 0 Then
                                    Elev = strLanguageText(34)  'CF Code
                                Else
                                    Elev = "CF"       'CF Code
                                End If

                            End If
                            previousType = ""
                            CompType = ""
                            '
                            If CInt(StrExcel(7)) = 101 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    StrExcel(7) = strLanguageText(32)
                                Else
                                    StrExcel(7) = "CF-Ref"
                                End If
                            ElseIf CInt(StrExcel(7)) = 102 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    StrExcel(7) = strLanguageText(33)
                                Else
                                    StrExcel(7) = "CF-D.Elv"
                                End If
                            ElseIf CInt(StrExcel(7)) = 103 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    StrExcel(7) = strLanguageText(34)
                                Else
                                    StrExcel(7) = "CF"
                                End If
                            End If

                            ' Column 9 becomes elevJunn, and column 10 is compared with it. The
                            ' difference decides whether the record is a cut or a fill. elevJunn
                            ' also stays available for later Target rows.
                            temp1 = StrExcel(9)
                            elevJunn = Double.Parse(temp1, NumberStyles.Any, myCult)
                            temp1 = StrExcel(10)
                            temp3 = Double.Parse(temp1, NumberStyles.Any, myCult)
                            tempVal = temp3 - elevJunn

                            ' A negative difference goes to Cut, and zero or positive goes to
                            ' Fill, both as absolute values. For example, 99.750 - 100.000 = -0.25
                            ' gives Cut 0.25, while 100.200 - 100.000 gives Fill 0.2.
                            If tempVal < 0 Then
                                StrExcel(11) = CStr(Math.Abs(tempVal))
                            Else
                                StrExcel(12) = CStr(Math.Abs(tempVal))
                            End If
                        End If

                        ' A change of Elev writes a section block: one row for the red label, one
                        ' row of column titles, one row of unit labels with a bottom border, then
                        ' two rows further to the first data row. For example, starting from 5,
                        ' the label goes on row 6, titles on 7, units on 8 and data from 9.
                        If Elev <> refNO Then
                            HauptZeile = HauptZeile + 1
                            If Len(Elev) > 0 Then
                                ' An empty Elev still gets the title and unit rows. Only the label
                                ' row is left blank.
                                worksheet.Cells(HauptZeile, 1) = Elev
                                worksheet.Cells(HauptZeile, 1).Font.Color = RGB(255, 0, 0)
                            End If
                            HauptZeile = HauptZeile + 1

                            If intSelectedLanguageIndex >= 0 Then
                                ' The section titles repeat the row 3 titles, taken from
                                ' strLanguageText in language mode. In English mode, below, fixed
                                ' English words are used instead of the file's header.
                                worksheet.Cells(HauptZeile, 1) = strLanguageText(48)     'strArrayno(1)
                                worksheet.Cells(HauptZeile, 2) = strLanguageText(49)     'strPtNo(2)
                                worksheet.Cells(HauptZeile, 3) = strLanguageText(36)     'strHeight(3)
                                worksheet.Cells(HauptZeile, 4) = strLanguageText(37)     'strDistance(4)

                                worksheet.Cells(HauptZeile, 5) = strLanguageText(50)     'strStaffType(5)
                                worksheet.Cells(HauptZeile, 6) = strLanguageText(51)     'strReferNo(6)
                                worksheet.Cells(HauptZeile, 7) = strLanguageText(38)     'strMeasType(7)
                                worksheet.Cells(HauptZeile, 8) = strLanguageText(52)     'strIsRefer(8)

                                For i = 1 To 10 Step 1 '10

                                    If i = 3 Or i = 4 Or i = 9 Or i = 10 Then
                                        'Cells(計測の単位の出力)
                                        If UnitVal = 0 Then
                                            worksheet.Cells(HauptZeile + 1, i) = " [m]"
                                        ElseIf UnitVal = 1 Then
                                            worksheet.Cells(HauptZeile + 1, i) = " [int. ft]"
                                        ElseIf UnitVal = 2 Then
                                            worksheet.Cells(HauptZeile + 1, i) = " [us. ft]"
                                        ElseIf UnitVal = 3 Then
                                            worksheet.Cells(HauptZeile + 1, i) = " [us. ft 1/16]"
                                        Else
                                            worksheet.Cells(HauptZeile + 1, i) = " [m]"
                                        End If
                                        worksheet.Cells(HauptZeile + 1, i).Font.ColorIndex = 3
                                        worksheet.Cells(HauptZeile + 1, i).Font.Bold = True
                                    End If
                                Next
                            Else
                                ' English section titles are fixed strings. Unit labels go one row
                                ' below, under the four length columns only.
                                For i = 1 To 10 Step 1

                                    ''3.タイトルを付ける ▼
                                    worksheet.Cells(HauptZeile, 1) = "ArrayNo"
                                    worksheet.Cells(HauptZeile, 2) = "PtNo"
                                    worksheet.Cells(HauptZeile, 3) = "Height"
                                    worksheet.Cells(HauptZeile, 4) = "Distance"

                                    worksheet.Cells(HauptZeile, 5) = "StaffType"
                                    worksheet.Cells(HauptZeile, 6) = "ReferNo"
                                    worksheet.Cells(HauptZeile, 7) = "Meas-Type"
                                    worksheet.Cells(HauptZeile, 8) = "IsReferNo"

                                    If i = 3 Or i = 4 Or i = 9 Or i = 10 Then
                                        'Cells(計測の単位の出力)
                                        If UnitVal = 0 Then
                                            worksheet.Cells(HauptZeile + 1, i) = " [m]"
                                        ElseIf UnitVal = 1 Then
                                            worksheet.Cells(HauptZeile + 1, i) = " [int. ft]"
                                        ElseIf UnitVal = 2 Then
                                            worksheet.Cells(HauptZeile + 1, i) = " [us. ft]"
                                        ElseIf UnitVal = 3 Then
                                            worksheet.Cells(HauptZeile + 1, i) = " [us. ft 1/16]"
                                        Else
                                            worksheet.Cells(HauptZeile + 1, i) = " [m]"
                                        End If
                                        worksheet.Cells(HauptZeile + 1, i).Font.ColorIndex = 3
                                        worksheet.Cells(HauptZeile + 1, i).Font.Bold = True
                                    End If
                                Next
                            End If

                            ' Titles for columns 9 to 13. Unlike row 3 in English mode, here
                            ' column 10 is always titled "D.Elv".
                            If intSelectedLanguageIndex >= 0 Then
                                worksheet.Cells(HauptZeile, 9) = strLanguageText(19)
                                worksheet.Cells(HauptZeile, 10) = strLanguageText(53)
                                worksheet.Cells(HauptZeile, 11) = strLanguageText(20)
                                worksheet.Cells(HauptZeile, 12) = strLanguageText(21)
                                worksheet.Cells(HauptZeile, 13) = strLanguageText(22)
                            Else
                                worksheet.Cells(HauptZeile, 9) = "Elevation"
                                worksheet.Cells(HauptZeile, 10) = "D.Elv"
                                worksheet.Cells(HauptZeile, 11) = "Cut"
                                worksheet.Cells(HauptZeile, 12) = "Fill"
                                worksheet.Cells(HauptZeile, 13) = "Delta Height dH"
                            End If

                            ' Unit labels for Cut, Fill and Delta Height under the section titles,
                            ' using the same UnitVal mapping as above.
                            If UnitVal = 0 Then
                                worksheet.Cells(HauptZeile + 1, 11) = " [m]"
                                worksheet.Cells(HauptZeile + 1, 12) = " [m]"
                                worksheet.Cells(HauptZeile + 1, 13) = " [m]"
                            ElseIf UnitVal = 1 Then
                                worksheet.Cells(HauptZeile + 1, 11) = " [int. ft]"
                                worksheet.Cells(HauptZeile + 1, 12) = " [int. ft]"
                                worksheet.Cells(HauptZeile + 1, 13) = " [int. ft]"
                            ElseIf UnitVal = 2 Then
                                worksheet.Cells(HauptZeile + 1, 11) = " [us. ft]"
                                worksheet.Cells(HauptZeile + 1, 12) = " [us. ft]"
                                worksheet.Cells(HauptZeile + 1, 13) = " [us. ft]"
                            ElseIf UnitVal = 3 Then
                                worksheet.Cells(HauptZeile + 1, 11) = " [us. ft 1/16]"
                                worksheet.Cells(HauptZeile + 1, 12) = " [us. ft 1/16]"
                                worksheet.Cells(HauptZeile + 1, 13) = " [us. ft 1/16]"
                            Else
                                worksheet.Cells(HauptZeile + 1, 11) = " [m]"
                                worksheet.Cells(HauptZeile + 1, 12) = " [m]"
                                worksheet.Cells(HauptZeile + 1, 13) = " [m]"
                            End If
                            worksheet.Cells(HauptZeile + 1, 11).Font.ColorIndex = 3
                            worksheet.Cells(HauptZeile + 1, 11).Font.Bold = True
                            worksheet.Cells(HauptZeile + 1, 12).Font.ColorIndex = 3
                            worksheet.Cells(HauptZeile + 1, 12).Font.Bold = True
                            worksheet.Cells(HauptZeile + 1, 13).Font.ColorIndex = 3
                            worksheet.Cells(HauptZeile + 1, 13).Font.Bold = True

                            With worksheet
                                ' A blue bottom border under the unit row of every section
                                ' separates each header block from its data rows.
                                For i = 1 To 13 Step 1
                                    '
                                    .Cells(HauptZeile + 1, i).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous

                                    .Cells(HauptZeile + 1, i).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = 3

                                    .Cells(HauptZeile + 1, i).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Color = RGB(0, 0, 255)
                                    '
                                Next
                            End With

                            ' Recording the printed Elev stops the next records of the same
                            ' section from repeating the header block.
                            refNO = Elev
                            HauptZeile = HauptZeile + 2
                        End If

                        ' The sub-mode row is written after any section block, so a new section
                        ' that also changes CompType shows the label, then the titles, then the
                        ' blue sub-mode name.
                        If CompType <> previousType Then
                            If Len(CompType) > 0 Then
                                worksheet.Cells(HauptZeile, 1) = CompType
                                worksheet.Cells(HauptZeile, 1).Font.Color = RGB(0, 0, 255)
                            End If
                            previousType = CompType
                            HauptZeile = HauptZeile + 1
                        End If

                        ' Staff type 1 becomes Inverted, 2 becomes Upright, and any other number
                        ' becomes Auto. A non-numeric column 5 is written as it stands.
                        If IsNumeric(StrExcel(5)) Then
                            If CInt(StrExcel(5)) = 1 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    StrExcel(5) = strLanguageText(29)
                                Else
                                    StrExcel(5) = "Inverted"
                                End If
                            ElseIf CInt(StrExcel(5)) = 2 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    StrExcel(5) = strLanguageText(30)
                                Else
                                    StrExcel(5) = "Upright"
                                End If
                            Else
                                If intSelectedLanguageIndex >= 0 Then
                                    StrExcel(5) = strLanguageText(31)
                                Else
                                    StrExcel(5) = "Auto"
                                End If
                            End If
                        End If

                        'UnitValの判断をして変換する必要
                        If Len(StrExcel(3)) > 0 Then
                            ' Columns 3, 4 and 9 are parsed with en-US rules and replaced by the
                            ' result of UnitConversion for the current UnitVal. Empty slots, such
                            ' as those cleared for BFFB-Mean or line-levelling rows, are left
                            ' empty.
                            temp1 = StrExcel(3)
                            elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                            StrExcel(3) = UnitConversion(elevVal, UnitVal)
                        End If
                        If Len(StrExcel(4)) > 0 Then
                            temp1 = StrExcel(4)
                            elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                            StrExcel(4) = UnitConversion(elevVal, UnitVal)
                        End If

                        If Len(StrExcel(9)) > 0 Then
                            temp1 = StrExcel(9)
                            elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                            StrExcel(9) = UnitConversion(elevVal, UnitVal)
                        End If

                        ' Column 10 is kept, after conversion, only in CF-D-Elv and CF sections.
                        ' CF-Ref and every non-CF section show it empty. The test uses Elev, so it
                        ' follows the section, not the record's own code.
                        If intSelectedLanguageIndex >= 0 Then
                            If Elev = strLanguageText(32) Then
                                StrExcel(10) = ""
                            ElseIf Elev = strLanguageText(33) Or Elev = strLanguageText(34) Then
                                temp1 = StrExcel(10)
                                elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                                StrExcel(10) = UnitConversion(elevVal, UnitVal)
                            Else
                                StrExcel(10) = ""
                            End If
                        Else
                            If Elev = "CF-Ref" Then
                                StrExcel(10) = ""
                            ElseIf Elev = "CF_D_Elv" Or Elev = "CF" Then
                                temp1 = StrExcel(10)
                                elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                                StrExcel(10) = UnitConversion(elevVal, UnitVal)
                            Else
                                StrExcel(10) = ""
                            End If
                        End If

                        ' Computed columns 11 to 13 are converted when they hold a value, and are
                        ' forced empty in a CF-Ref section. The test compares Elev with the
                        ' language or English CF-Ref label, matching how Elev was set.
                        If intSelectedLanguageIndex >= 0 Then
                            If Len(StrExcel(11)) > 0 And Elev <> strLanguageText(32) Then
                                temp1 = StrExcel(11)
                                elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                                StrExcel(11) = UnitConversion(elevVal, UnitVal)
                            ElseIf Elev = strLanguageText(32) Then
                                StrExcel(11) = ""
                            End If
                        Else
                            If Len(StrExcel(11)) > 0 And Elev <> "CF-Ref" Then
                                temp1 = StrExcel(11)
                                elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                                StrExcel(11) = UnitConversion(elevVal, UnitVal)
                            ElseIf Elev = "CF-Ref" Then
                                StrExcel(11) = ""
                            End If
                        End If

                        If intSelectedLanguageIndex >= 0 Then
                            If Len(StrExcel(12)) > 0 And Elev <> strLanguageText(32) Then
                                temp1 = StrExcel(12)
                                elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                                StrExcel(12) = UnitConversion(elevVal, UnitVal)
                            ElseIf Elev = strLanguageText(32) Then
                                StrExcel(12) = ""
                            End If
                        Else
                            If Len(StrExcel(12)) > 0 And Elev <> "CF-Ref" Then
                                temp1 = StrExcel(12)
                                elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                                StrExcel(12) = UnitConversion(elevVal, UnitVal)
                            ElseIf Elev = "CF-Ref" Then
                                StrExcel(12) = ""
                            End If
                        End If

                        If intSelectedLanguageIndex >= 0 Then
                            If Len(StrExcel(13)) > 0 And Elev <> strLanguageText(32) Then
                                temp1 = StrExcel(13)
                                elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                                StrExcel(13) = UnitConversion(elevVal, UnitVal)
                            ElseIf Elev = strLanguageText(32) Then
                                StrExcel(13) = ""
                            End If
                        Else
                            If Len(StrExcel(13)) > 0 And Elev <> "CF-Ref" Then
                                temp1 = StrExcel(13)
                                elevVal = Double.Parse(temp1, NumberStyles.Any, myCult)
                                StrExcel(13) = UnitConversion(elevVal, UnitVal)
                            ElseIf Elev = "CF-Ref" Then
                                StrExcel(13) = ""
                            End If
                        End If

                        ' All thirteen slots are written right-aligned on the current row. Only
                        ' column 7 takes the bold blue highlight when s is 1.
                        For Zeilen As Integer = 1 To 13 Step 1

                            '
                            'Create Table Excel sheet and Dataplot
                            ''4.表に値を入力する▼
                            worksheet.Cells(HauptZeile, Zeilen) = StrExcel(Zeilen)
                            worksheet.Cells(HauptZeile, Zeilen).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlRight
                            If Zeilen = 7 And s = 1 Then
                                worksheet.Cells(HauptZeile, Zeilen).font.Color = RGB(0, 0, 255)
                                worksheet.Cells(HauptZeile, Zeilen).Font.Bold = True
                            End If

                        Next '4.表に値を入力する▲
                        ' Each record that passes the length test takes exactly one row.
                        HauptZeile = HauptZeile + 1
                    End If  'Len(AltStrLine) > 10 の超え
                    ' A record's own errors are cleared, so only EOF's can end the loop above.
                    Err.Clear()
                End While  'While Not EOF(FileNummer)

                ' Reached after EOF or after the error exit. Either way the file is closed before
                ' formatting starts.
                FileClose(FileNummer)
                '
                '      書式設定　▼
                '■書式・列幅や並べ方などを設定する

                With worksheet
                    ' Formatting runs once after all rows are written. AutoFit therefore sizes
                    ' each column to the finished data, and the bottom border under row 4 closes
                    ' the top header.
                    For i = 1 To 13 Step 1

                        .Columns(i).HorizontalAlignment = 4

                        ' 罫線を設定する

                        .Cells(4, i).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous

                        .Cells(4, i).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = 3

                        .Cells(4, i).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Color = RGB(255, 0, 0)

                        .Columns(i).AutoFit()
                        ' Length columns get fixed decimal formats. In metres, rounding index 1
                        ' gives four decimals and anything else three. US survey and international
                        ' feet get three, and sixteenths (UnitVal 3 or more) get two.
                        If i = 3 Or i = 9 Or i = 10 Or i = 11 Or i = 12 Or i = 13 Then
                            If UnitVal = 0 Then

                                ' Read once per column from the form's rounding combo. Only index
                                ' 1 changes the format; every other index, including none
                                ' selected, uses the default.
                                FNummer = cboRounding.SelectedIndex

                                If FNummer = 1 Then
                                    .Columns(i).NumberFormat = "0.0000"
                                Else
                                    .Columns(i).NumberFormat = "0.000"
                                End If
                            ElseIf UnitVal < 3 Then
                                .Columns(i).NumberFormat = "0.000"

                            Else
                                .Columns(i).NumberFormat = "0.00"
                            End If

                        ElseIf i = 4 Then
                            ' The distance column uses one decimal fewer. In metres, rounding
                            ' index 1 gives three decimals and anything else two. Every other unit
                            ' gives two.
                            If UnitVal = 0 Then

                                FNummer = cboRounding.SelectedIndex

                                If FNummer = 1 Then
                                    .Columns(i).NumberFormat = "0.000"
                                Else
                                    .Columns(i).NumberFormat = "0.00"

                                End If
                            Else
                                .Columns(i).NumberFormat = "0.00"

                            End If

                        End If

                    Next i
                End With

                '■Microsoft Excelの表示
                workbook.Application.Visible = True
                ' The workbook is shown only after all rows and formats are in place, so the user
                ' never sees it half-built.
                workbook.Windows(1).Visible = True

                ' Dropping these references leaves the visible Excel instance open for the user.
                ' Nothing is saved to disk.
                workbook = Nothing
                Excel = Nothing
                '
                '      書式設定　▲
                '<------ end of 1 file input -----

                currThread.CurrentCulture = savCulture
                ' The wait cursor set at the start of the parse is cleared here on the normal
                ' path, after the culture has been restored.
                Me.Cursor = System.Windows.Forms.Cursors.Default
            Else
                '日本語/英語環境設定を戻す
                currThread.CurrentCulture = savCulture
                ' Taken when the transfer reported a non-zero status or the size was zero. The
                ' culture is restored and the export ends without opening Excel, leaving the
                ' written local file in place.
                Exit Sub
            End If

        End While
    End Sub
End Class
