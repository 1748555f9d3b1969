' Pulls the measurement record file from an instrument over USB, saves it as a local text file and
' rebuilds it as a formatted field-book worksheet in a new Excel instance. The click handler is
' the whole pipeline: it checks the connection, sizes and transfers the file, then reads it back
' line by line. Each tab-separated line is split into fields, classified by its record code, and
' written to sheet cells. State kept across lines decides both the computed height differences and
' the row each reading lands on: the last backsight and foresight readings, the current section
' type, the last point ID and elevation, and the row counter. The thread culture is en-US from the
' switch until each exit after it, and progress text, localized when a language is selected, is
' appended to a log box.
Imports Microsoft.Office.Interop
Imports System.Threading
Imports System.Globalization
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Runs on the UI thread from start to end; the Application.DoEvents calls between stages let
	''' the log box repaint while the transfer and the Excel writes block. Its results are the local
	''' copy of E_RECORD.TXT in the application folder, a visible unsaved workbook and the text in
	''' rtbDataExport.
	''' </summary>
	Private Sub cmdFieldBook_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFieldBook.Click
        ' A zero USBConnect ends the export before the thread culture is changed, so this early
        ' exit has nothing to restore.
        If USBConnect = 0 Then
            Errorhandler(21, "") 'export failed, no connection
            Exit Sub
        End If
        ' From here on any runtime error moves on to the next statement instead of leaving the
        ' handler, so a malformed field or a failing Excel call leaves a gap in the sheet rather
        ' than ending the export. Err is looked at only at the top of the read loop.
        On Error Resume Next
        Dim BSVal, ISVal, FSVal, ESVal, ASVal, DSVal, HTVal, DETail, MeasElev As Double
        Dim DETail_Type, DETail_Type_Mem, CF_Elv_Mem, MForB, ActivePtID, LastPtID, MeasureData As String
        ' PrevMeasType holds the step of the last sequence record written, 0 or 1 after a single
        ' foresight or backsight, and 10 right after a section heading, a subheading or a
        ' line-levelling start record. The sequence branches read it to decide whether to leave a
        ' gap row.
        Dim RepeatCnt, PrevMeasType As Short
        Dim currentCulture, newCulture As CultureInfo
        Dim t As Thread
        ' Number parsing and number-to-text conversion in this handler assume a "." decimal
        ' separator. Double.Parse is given newCulture explicitly, and making it the thread culture
        ' also makes CInt and the implicit Double-to-String assignments (such as Str0(13) = DETail
        ' or Str0(3) = DSVal) use it, so those slots parse back correctly later. currentCulture is
        ' kept so each exit path can put it back.
        newCulture = New CultureInfo("en-US")
        currentCulture = CultureInfo.CurrentCulture
        t = Thread.CurrentThread
        ' Only the current culture of the thread changes; the UI culture is left as it was.
        t.CurrentCulture = newCulture
        Dim strActualMeasType As String  'actual measurement type, indicates two staff readings
        Dim MeasTypeMem As Short 'used to identify the first profile point of new layout section and the first measured point (separately) if the measurement Type and backsight switches after the first reading
        Dim ResultRows As Integer
        Dim data, data1, strLog As String
        ' Str0 holds the fields of the current line in slots 1 to 10 and derived values in slot 11
        ' (cut amount), slot 12 (fill amount) and slot 13 (target height difference); slot 0 is
        ' never used. Str11 holds one row of column headings before it is copied to the sheet.
        Dim Str0(13), Str11(13) As String
        ' Declared with upper bound 12, so it has 13 bytes; the loop below fills elements 0 to 11
        ' with the name and element 12 keeps its default 0 after it.
        Dim UserFilename(12) As Byte
        Dim RawDataArray() As Byte
        ' Running state shared by every record of the file. BSVal, FSVal, ASVal, ESVal and ISVal
        ' hold the latest raw staff reading stored by each record kind, HTVal the reference
        ' height, DETail_Type_Mem the type of the last section heading written, MForB the last
        ' blue subheading, and LastPtID and ActivePtID the last point ID and field-9 value used
        ' for row breaks. ActivePtID starts as "0.0" so the first elevation comparison has a
        ' number to parse.
        DETail_Type_Mem = ""
        MForB = ""
        HTVal = 0
        DSVal = 0
        MeasElev = 0
        ASVal = 0
        ESVal = 0
        BSVal = 0
        FSVal = 0
        ISVal = 0
        DETail_Type = ""
        strActualMeasType = ""
        CF_Elv_Mem = ""
        LastPtID = ""
        ActivePtID = "0.0"
        MeasureData = ""
        RepeatCnt = 0
        ' Declared As Object, so calls through objExcel and objBook are late-bound; objSheet is
        ' typed as a Worksheet and its members resolve at compile time.
        Dim objExcel As Object
        Dim objBook As Object

        Dim objSheet As Excel.Worksheet

        Dim y As Short ' Year
        Dim m As Short ' Month
        Dim d As Short ' Day
        Dim h As Short ' Hour
        Dim n As Short ' Minute
        Dim FileNr As Short
        Dim Alt As Object
        Dim Alt1, Alt2, Title As String
        Dim strAlt As Double
        Dim strHelp As String
        ' The date and time parts are numbers, so the caption and sheet name show them without
        ' zero padding: minute 5 of hour 9 appears as "9h5".
        m = Month(Today)

        y = Year(Today)
        d = DateAndTime.Day(Today)
        h = Hour(Now)
        n = Minute(Now)

        ' Makes the application folder the current directory so the relative name E_RECORD.TXT
        ' used by FileExists, DeleteFile and FileOpen resolves there; ChDrive takes the drive from
        ' the first letter of the same path.
        ChDir(My.Application.Info.DirectoryPath)
        ChDrive(My.Application.Info.DirectoryPath)
        Title = My.Application.Info.DirectoryPath

        data = "E_RECORD.TXT"
        ' UnitVal is read after this call and then drives the unit label, every UnitConversion
        ' call and the number formats; the code treats 0 to 3 as its known values.
        USBGetUnit(UnitVal)

        ' A non-negative intSelectedLanguageIndex selects strLanguageText entries for every log
        ' line, label and heading; a negative index uses the built-in English text. The same test
        ' recurs throughout, and the display branches compare against whichever language was used
        ' during classification.
        If intSelectedLanguageIndex >= 0 Then
            strLog = strLanguageText(2) & vbNewLine
        Else
            strLog = "Requesting Datafile from instrument" & vbNewLine
        End If
        ' The log box text is replaced as a whole with strLog each time, so strLog has to carry
        ' every earlier line.
        rtbDataExport.Text = strLog
        data1 = "E_RECORD.TXT"
        Dim I2 As Integer
        ' Builds the name buffer handed to the USB calls: each of the 12 characters of the name
        ' becomes its Asc code in elements 0 to 11, so a longer name would be cut after its
        ' twelfth character.
        For I2 = 1 To 12
            UserFilename(I2 - 1) = CByte(Asc(Mid(data1, I2, 1)))
        Next I2
        Dim lngFileSize As Integer
        ' USBGetFileSize gets the first element of the name buffer. Sizes of 0 or less, or above
        ' 400000, are refused before any array is allocated, which bounds the memory this export
        ' can take.
        lngFileSize = USBGetFileSize(UserFilename(0))
        If (lngFileSize <= 0 Or lngFileSize > 400000) Then
            ' The refusal reports error 53, adds two log lines and restores the culture before
            ' leaving, since the culture was already switched at the top.
            Errorhandler(53, "")
            If intSelectedLanguageIndex >= 0 Then
                strLog = strLog & strLanguageText(3) & vbNewLine
                strLog = strLog & strLanguageText(4) & vbNewLine
            Else
                strLog = strLog & "No measurement Data / Filesize invalid" & vbNewLine
                strLog = strLog & "Data export cancelled" & vbNewLine
            End If
            rtbDataExport.Text = strLog
            t.CurrentCulture = currentCulture

            Exit Sub
        Else
            ' ReDim takes the upper bound, so the array holds exactly lngFileSize bytes.
            ReDim RawDataArray(lngFileSize - 1)
            If intSelectedLanguageIndex >= 0 Then
                strLog = strLog & strLanguageText(5) & vbNewLine
            Else
                strLog = strLog & "Transferring Data to PC" & vbNewLine
            End If
            rtbDataExport.Text = strLog


            Dim I1 As Integer
            'change transfer - first reset the file contents on PC
            'If the file exists in the folder - delete it
            If My.Computer.FileSystem.FileExists(data) Then
                My.Computer.FileSystem.DeleteFile(data)
            End If
            ' Lets the form repaint the log text before the blocking transfer starts.
            Application.DoEvents()
            ' USBGetFile gets the name buffer, the first element of RawDataArray and the byte
            ' count; its result is kept in I1 and tested after the copy is written.
            I1 = USBGetFile(UserFilename(0), RawDataArray(0), lngFileSize)
            ' FreeFile gives an unused file number; the same number is reused for the read-back
            ' after FileClose releases it.
            FileNr = FreeFile()
            FileOpen(FileNr, data, OpenMode.Binary, OpenAccess.Write)
            Dim Pos2 As Integer = 1
            ' Pos2 = 1 starts the write at the first byte, since Binary positions are 1-based.
            ' ArrayIsDynamic False writes the bytes alone without an array descriptor, so the file
            ' on disk matches the transferred data byte for byte. The copy is written whatever I1
            ' holds; I1 only decides whether it is parsed.
            FilePut(FileNr, RawDataArray, Pos2, False, False)
            FileClose(FileNr)
            Dim strBuffer As String

            ' I1 is the transfer's status, 0 when it worked; a failed transfer ends the export.
            If lngFileSize > 0 And I1 = 0 Then

                ' The wait cursor stays on until the end of this branch and is reset only on the
                ' path that builds the workbook.
                Cursor = System.Windows.Forms.Cursors.WaitCursor

                FileOpen(FileNr, data, OpenMode.Binary, OpenAccess.Read)
                ' The first line is the header, read and split on its own before the record loop.
                ' LineInput stops at the line break and drops it, so the last field carries no
                ' line-break characters.
                strBuffer = LineInput(FileNr)
                ' i is the 1-based start of the current field, f the position of the next tab and
                ' k the slot of Str0 being filled.
                Dim i, f As Integer
                Dim k As Short
                i = 1
                k = 1
                If intSelectedLanguageIndex >= 0 Then
                    strLog = strLog & strLanguageText(6) & vbNewLine
                Else
                    strLog = strLog & "Exporting Header to Excel" & vbNewLine
                End If
                rtbDataExport.Text = strLog
                Application.DoEvents()
                ' Splits the header on tabs into Str0(1) to Str0(10); an empty field gives an empty
                ' slot. The split stops when no tab is left, and the rest of the line goes into
                ' the current slot. Text after a tenth tab is dropped.
                Do While (k <= 10)
                    ' InStr returns 0 when no tab remains, which fails f >= i and sends the rest
                    ' of the line to the current slot; Mid with Len(strBuffer) as its length
                    ' simply takes everything to the end.
                    f = InStr(i, strBuffer, vbTab)
                    If f >= i Then
                        Str0(k) = Mid(strBuffer, i, f - i)

                        k = k + 1
                        i = f + 1
                    Else
                        Str0(k) = Mid(strBuffer, i, Len(strBuffer))
                        ' Setting k to 11 is what ends the loop after the last field.
                        k = 11
                    End If
                Loop
                ' Create an instance of Excel
                objExcel = New Excel.Application
                ' A fresh Excel instance with a new workbook; its first worksheet receives all
                ' output.
                objBook = objExcel.Workbooks.Add
                If intSelectedLanguageIndex >= 0 Then
                    ' Title is rebuilt from the date and time parts and becomes the sheet name;
                    ' Trim only removes the outer spaces. The caption is shown in the Excel window
                    ' title.
                    objExcel.Caption = "Sprinter: " & strLanguageText(12) & d & "-" & m & "-" & y & " " & h & "h" & n
                    Title = Trim(strLanguageText(15) & " " & d & "-" & m & "-" & y & " " & h & "h" & n)
                Else
                    objExcel.Caption = "Sprinter: Excel Field Book Report, " & d & "-" & m & "-" & y & " " & h & "h" & n
                    Title = Trim("Field-Book " & d & "-" & m & "-" & y & " " & h & "h" & n)
                End If

                ' Worksheets.item(1) is cast to the typed Worksheet so the rest of the code can
                ' use it without late binding. If Excel rejects the sheet name, On Error Resume
                ' Next leaves the default name in place.
                objSheet = CType(objExcel.ActiveWorkbook.Worksheets.item(1), Excel.Worksheet)
                objSheet.Activate()
                objSheet.Name = Title
                'Create the header for the Excel WorkSheet
                If intSelectedLanguageIndex >= 0 Then
                    ' Row 1, cells 1 to 4, is merged to hold the report title; row 3 holds the
                    ' units label in column 1 and the unit in column 2. The localized units label
                    ' is read straight from TranslationData for the selected language.
                    With objSheet
                        objSheet.Range(objSheet.Cells(1, 1), objSheet.Cells(1, 4)).Merge()
                        Alt2 = "Sprinter " & strLanguageText(15) & " " & strLanguageText(18)
                        objSheet.Cells(1, 1) = Alt2
                        objSheet.Cells(3, 1) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(10).strTranslation
                    End With
                Else
                    With objSheet
                        objSheet.Range(objSheet.Cells(1, 1), objSheet.Cells(1, 4)).Merge()
                        Alt2 = "Sprinter Fieldbook Report"
                        objSheet.Cells(1, 1) = Alt2
                        objSheet.Cells(3, 1) = "Units: "
                    End With
                End If
                ' Colour index 3 and bold are applied to each of the four merged title cells one
                ' by one.
                objSheet.Cells(1, 1).Font.ColorIndex = 3
                objSheet.Cells(1, 2).Font.ColorIndex = 3
                objSheet.Cells(1, 3).Font.ColorIndex = 3
                objSheet.Cells(1, 4).Font.ColorIndex = 3
                objSheet.Cells(1, 1).Font.Bold = True
                objSheet.Cells(1, 2).Font.Bold = True
                objSheet.Cells(1, 3).Font.Bold = True
                objSheet.Cells(1, 4).Font.Bold = True
                ' UnitVal 0 to 3 map to the four unit labels; any other value is labelled as
                ' metres, the same as 0.
                If UnitVal = 0 Then
                    objSheet.Cells(3, 2) = " [m]"
                ElseIf UnitVal = 1 Then
                    objSheet.Cells(3, 2) = " [int. ft]"
                ElseIf UnitVal = 2 Then
                    objSheet.Cells(3, 2) = " [us. ft]"
                ElseIf UnitVal = 3 Then
                    objSheet.Cells(3, 2) = " [us. ft 1/16]"
                Else
                    objSheet.Cells(3, 2) = " [m]"
                End If
                objSheet.Cells(3, 2).Font.ColorIndex = 3
                objSheet.Cells(3, 2).Font.Bold = True
                ' ResultRows is the next row to write. Starting at 5 leaves rows 1 to 4 for the
                ' title block; the first section then puts its type on row 6, its column headings
                ' on row 7 and its first record on row 8.
                ResultRows = 5
                If intSelectedLanguageIndex >= 0 Then
                    strLog = strLog & strLanguageText(7) & vbNewLine
                Else
                    strLog = strLog & "Exporting Data to Excel" & vbNewLine
                End If
                rtbDataExport.Text = strLog
                Application.DoEvents()
                'If no error, place the measured data in the Excel worksheet
                On Error Resume Next
                'loop through the exported data
                Do While (Not EOF(FileNr))
                    ' EOF raises an error only when the local copy could not be opened. The error is
                    ' then shown and the export ends here, where skipping it would loop for ever.
                    If Err.Number <> 0 Then Trap_err_Handler(data) : Exit Do
                    ' All thirteen slots are emptied because slots 11 to 13 are filled only by
                    ' cut/fill and target records and are tested with Len further down; without
                    ' the reset a value from an earlier record would be converted and written
                    ' again on a later row.
                    For k = 1 To 13
                        Str0(k) = ""
                    Next 'reset data string variable before subsequent data set is imported
                    ' data held the file name up to here; from now on it holds the current record
                    ' line.
                    data = ""
                    data = LineInput(FileNr)
                    ' Lines of ten characters or fewer are skipped entirely and do not advance
                    ' ResultRows.
                    If Len(data) > 10 Then
                        'processing the text line by line
                        f = 0
                        i = 1
                        k = 1
                        ' Same split as for the header. Example: "a<tab><tab>b" gives Str0(1) =
                        ' "a", an empty Str0(2) and Str0(3) = "b".
                        ' Fields used below: 2 is written to the PtID column, 3 is the staff
                        ' reading, 4 the distance, 5 the orientation code, 7 the record code, 8 a
                        ' flag, 9 the elevation and 10 the D.ELV of cut/fill records.
                        Do While (k <= 10)
                            f = InStr(i, data, vbTab)
                            If f >= i Then
                                Str0(k) = Mid(data, i, f - i)

                                k = k + 1
                                i = f + 1
                            Else
                                Str0(k) = Mid(data, i, Len(data))
                                k = 11
                            End If
                        Loop
                        ' setup variables for measurement types
                        If CInt(Str0(7)) = 3 And (CInt(Str0(8)) = 0) Then 'setup variables for target or target - backsight measurement
                            If intSelectedLanguageIndex >= 0 Then
                                DETail_Type = strLanguageText(24)
                                Str0(7) = strLanguageText(25)
                            Else
                                DETail_Type = "Ht-Delta"
                                Str0(7) = "Target"
                            End If
                            strActualMeasType = "Target"
                            ' RepeatCnt is cleared for every height-difference record; it is set
                            ' to 1 again only when such a record opens a new section.
                            RepeatCnt = 0
                            ' The target difference uses raw readings: with a Ref reading of 1.500
                            ' kept in HTVal and a target reading of 1.250, DETail is 0.250. It is
                            ' placed in slot 13 as text and goes through the unit conversion with
                            ' the other fields.
                            DETail = HTVal - Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                            Str0(13) = DETail
                        ElseIf CInt(Str0(7)) = 2 And (CInt(Str0(8)) = 1) Then
                            If intSelectedLanguageIndex >= 0 Then
                                DETail_Type = strLanguageText(24)
                                Str0(7) = strLanguageText(26)
                            Else
                                DETail_Type = "Ht-Delta"
                                Str0(7) = "Ref"
                            End If
                            strActualMeasType = "Ref"
                            RepeatCnt = 0
                            ' HTVal keeps the reference reading for the Target records that
                            ' follow. Cut/fill records overwrite HTVal with their field 9, so a
                            ' Target read after a cut/fill record without a new Ref uses that
                            ' value.
                            HTVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                        ElseIf CInt(Str0(7)) = 2 And (CInt(Str0(8)) = 0) Then
                            If intSelectedLanguageIndex >= 0 Then
                                DETail_Type = strLanguageText(27)
                            Else
                                DETail_Type = "Ht/Dist"
                            End If
                            ' Clearing both strActualMeasType and MForB makes the two equal, so no
                            ' blue subheading is written for height/distance records.
                            strActualMeasType = ""
                            MForB = ""
                            Str0(7) = ""
                        ElseIf CInt(Str0(7)) = 41 Or CInt(Str0(7)) = 42 And (CInt(Str0(8)) = 1) Then  'Setup varaiables for backsight measurement (single)
                            ' Single backsight/foresight records keep their readings in BSVal and
                            ' FSVal, from which the display branch computes dH. strActualMeasType
                            ' and MForB are cleared together, so this layout gets no subheading.
                            DETail_Type = "BF"
                            strActualMeasType = ""
                            MForB = ""

                            If CInt(Str0(7)) = 41 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                            Else
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                            End If
                        ElseIf CInt(Str0(7)) = 51 Or CInt(Str0(7)) = 52 Or CInt(Str0(7)) = 53 Or CInt(Str0(7)) = 54 Or CInt(Str0(7)) = 55 Then 'Double Heights
                            ' The five double-height codes map to steps 1 to 5 in MeasTypeMem, and
                            ' the display branch uses the step to choose the row and the columns.
                            ' Steps 1 and 4 are backsights stored in BSVal and ESVal, steps 2 and
                            ' 3 foresights stored in FSVal and ASVal, and step 5 carries no
                            ' reading of its own.
                            DETail_Type = "BFFB"
                            strActualMeasType = ""
                            MForB = ""
                            'Setup varaiables for backsight measurement
                            If CInt(Str0(7)) = 51 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 1
                            ElseIf CInt(Str0(7)) = 52 Then
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 2
                            ElseIf CInt(Str0(7)) = 53 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 3
                            ElseIf CInt(Str0(7)) = 54 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 4
                            ElseIf CInt(Str0(7)) = 55 Then
                                'store the average elevation in the string array with the info to which Elevation average
                                'refers to
                                If intSelectedLanguageIndex >= 0 Then
                                    Str0(7) = strLanguageText(28)
                                Else
                                    Str0(7) = "BFFB-Mean"
                                End If
                                ' With BSVal 1.500, FSVal 1.200, ASVal 1.210 and ESVal 1.510,
                                ' DSVal = (1.200 + 1.210 - (1.500 + 1.510)) / 2 = -0.300. It
                                ' replaces field 3 as text; the mean column on the sheet is
                                ' computed separately in the display branch.
                                DSVal = CDbl((FSVal + ASVal - (BSVal + ESVal)) / 2)
                                Str0(3) = DSVal
                                MeasTypeMem = 5
                            End If
                        ElseIf CInt(Str0(7)) = 142 Then 'Linelevelling 2nd Order N: CCDD-DDCC
                            ' Codes 142, 143 and 144 only choose the layout: DETail_Type selects
                            ' one of the three line-levelling display branches, and MeasTypeMem 10
                            ' marks a start record, for which those branches write just the point
                            ' ID. Field 7 keeps its numeric text here.
                            If intSelectedLanguageIndex >= 0 Then
                                DETail_Type = strLanguageText(65)
                            Else
                                DETail_Type = "2nd Order Linelevelling: BFFB-FBBF"
                            End If
                            strActualMeasType = ""
                            MeasTypeMem = 10

                        ElseIf CInt(Str0(7)) = 143 Then 'Linelevelling 3rd Order N: CCDD
                            If intSelectedLanguageIndex >= 0 Then
                                DETail_Type = strLanguageText(66)
                            Else
                                DETail_Type = "3rd Order Linelevelling: BFFB"
                            End If
                            strActualMeasType = ""
                            MeasTypeMem = 10

                        ElseIf CInt(Str0(7)) = 144 Then 'Linelevelling 4th Order N: CCCC
                            If intSelectedLanguageIndex >= 0 Then
                                DETail_Type = strLanguageText(67)
                            Else
                                DETail_Type = "4th Order Linelevelling: BBFF"
                            End If
                            strActualMeasType = ""
                            MeasTypeMem = 10

                        ElseIf CInt(Str0(7)) = 105 Or CInt(Str0(7)) = 106 Or CInt(Str0(7)) = 107 Or CInt(Str0(7)) = 108 Or CInt(Str0(7)) = 113 Or CInt(Str0(7)) = 114 Or CInt(Str0(7)) = 115 Or CInt(Str0(7)) = 116 Then
                            'Linelevelling 2nd Order Foreward Direction:C-DD-CD
                            If intSelectedLanguageIndex >= 0 Then
                                ' Codes 105 to 140 do not touch DETail_Type, so they are laid out
                                ' by whichever line-levelling type the last 142, 143 or 144 record
                                ' set. They change only the subheading text, the field-7 label,
                                ' one running reading and the step number.
                                strActualMeasType = strLanguageText(68)
                            Else
                                strActualMeasType = "2nd Order Forward Direction"
                            End If
                            ' Steps 1 to 4 follow the order B, F, F, B of the double-height
                            ' sequence; codes 113 to 116 continue as steps 6 to 9 in the order F,
                            ' B, B, F, storing FSVal, BSVal, ESVal and ASVal in turn.
                            If CInt(Str0(7)) = 105 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 1
                            ElseIf CInt(Str0(7)) = 106 Then
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 2
                            ElseIf CInt(Str0(7)) = 107 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 3
                            ElseIf CInt(Str0(7)) = 108 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 4
                            ElseIf CInt(Str0(7)) = 113 Then
                                'Linelevelling 2nd Order Foreward Direction inverted staff:D-DC-CC
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 6
                            ElseIf CInt(Str0(7)) = 114 Then
                                ' backsight measurement 1
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 7
                            ElseIf CInt(Str0(7)) = 115 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 8
                            ElseIf CInt(Str0(7)) = 116 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 9
                            End If
                        ElseIf CInt(Str0(7)) = 109 Or CInt(Str0(7)) = 110 Or CInt(Str0(7)) = 111 Or CInt(Str0(7)) = 112 Or CInt(Str0(7)) = 117 Or CInt(Str0(7)) = 118 Or CInt(Str0(7)) = 119 Or CInt(Str0(7)) = 120 Then 'Linelevelling 2nd Order return direction: F-CC-FC
                            If intSelectedLanguageIndex >= 0 Then
                                strActualMeasType = strLanguageText(69)
                            Else
                                strActualMeasType = "2nd Order Return Direction"
                            End If
                            ' Return-direction codes use the same step numbers and reading
                            ' variables as 105 to 116, each code four higher.
                            If CInt(Str0(7)) = 109 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 1
                            ElseIf CInt(Str0(7)) = 110 Then
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 2
                            ElseIf CInt(Str0(7)) = 111 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 3
                            ElseIf CInt(Str0(7)) = 112 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 4
                            ElseIf CInt(Str0(7)) = 117 Then
                                'Linelevelling 2nd Order Foreward Direction inverted staff:C-CD-FD
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 6
                            ElseIf CInt(Str0(7)) = 118 Then
                                ' backsight measurement 1
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 7
                            ElseIf CInt(Str0(7)) = 119 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 8
                            ElseIf CInt(Str0(7)) = 120 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 9
                            End If
                        ElseIf CInt(Str0(7)) = 121 Or CInt(Str0(7)) = 122 Or CInt(Str0(7)) = 123 Or CInt(Str0(7)) = 124 Then 'Linelevelling 4th Order foreward direction:CCC-C
                            If intSelectedLanguageIndex >= 0 Then
                                strActualMeasType = strLanguageText(70)
                            Else
                                strActualMeasType = "Return Journey, Forward-Direction"
                            End If
                            ' Codes 121 to 136 form four groups of four steps, each in the order
                            ' B, F, F, B with steps 1 to 4; the groups differ only in their
                            ' subheading text.
                            If CInt(Str0(7)) = 121 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 1
                            ElseIf CInt(Str0(7)) = 122 Then
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 2
                            ElseIf CInt(Str0(7)) = 123 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 3
                            ElseIf CInt(Str0(7)) = 124 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 4
                            End If
                        ElseIf CInt(Str0(7)) = 125 Or CInt(Str0(7)) = 126 Or CInt(Str0(7)) = 127 Or CInt(Str0(7)) = 128 Then 'Linelevelling 4th Order return direction:F-F-F-B
                            If intSelectedLanguageIndex >= 0 Then
                                strActualMeasType = strLanguageText(71)
                            Else
                                strActualMeasType = "Return Journey, Return-Direction"
                            End If
                            If CInt(Str0(7)) = 125 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 1
                            ElseIf CInt(Str0(7)) = 126 Then
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 2
                            ElseIf CInt(Str0(7)) = 127 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 3
                            ElseIf CInt(Str0(7)) = 128 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 4
                            End If
                        ElseIf CInt(Str0(7)) = 129 Or CInt(Str0(7)) = 130 Or CInt(Str0(7)) = 131 Or CInt(Str0(7)) = 132 Then 'Single Journey 1st Staff:C-F-FF
                            If intSelectedLanguageIndex >= 0 Then
                                strActualMeasType = strLanguageText(72)
                            Else
                                strActualMeasType = "Single Journey, 1st Staff"
                            End If
                            If CInt(Str0(7)) = 129 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 1
                            ElseIf CInt(Str0(7)) = 130 Then
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 2
                            ElseIf CInt(Str0(7)) = 131 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 3
                            ElseIf CInt(Str0(7)) = 132 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 4
                            End If
                        ElseIf CInt(Str0(7)) = 133 Or CInt(Str0(7)) = 134 Or CInt(Str0(7)) = 135 Or CInt(Str0(7)) = 136 Then 'Single Journey 2nd Staff:D-D-DB
                            If intSelectedLanguageIndex >= 0 Then
                                strActualMeasType = strLanguageText(73)
                            Else
                                strActualMeasType = "Single Journey, 2nd Staff"
                            End If
                            If CInt(Str0(7)) = 133 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 1
                            ElseIf CInt(Str0(7)) = 134 Then
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 2
                            ElseIf CInt(Str0(7)) = 135 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 3
                            ElseIf CInt(Str0(7)) = 136 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 4
                            End If
                        ElseIf CInt(Str0(7)) = 137 Or CInt(Str0(7)) = 138 Or CInt(Str0(7)) = 139 Or CInt(Str0(7)) = 140 Then ' 4th Order N: CCCC
                            If intSelectedLanguageIndex >= 0 Then
                                strActualMeasType = strLanguageText(74)
                            Else
                                strActualMeasType = "4th Order"
                            End If
                            ' This group uses another order: steps 1 and 2 are both backsights
                            ' (BSVal then ESVal) and steps 3 and 4 are foresights (FSVal then
                            ' ASVal), which is the order the BBFF display branch expects.
                            If CInt(Str0(7)) = 137 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 1
                            ElseIf CInt(Str0(7)) = 138 Then
                                ' backsight measurement 2
                                Str0(7) = "B"
                                ESVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 2
                            ElseIf CInt(Str0(7)) = 139 Then
                                ' foresight measurement 1
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 3
                            ElseIf CInt(Str0(7)) = 140 Then
                                ' foresight measurement 2
                                Str0(7) = "F"
                                ASVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                                MeasTypeMem = 4
                            End If
                        ElseIf CInt(Str0(7)) = 61 Or CInt(Str0(7)) = 62 Or CInt(Str0(7)) = 63 Then 'setup variables for backsight intermediate foresight measurement
                            DETail_Type = "BIF"
                            strActualMeasType = ""
                            MForB = ""

                            ' Intermediate sights get the label "I" and their own reading ISVal,
                            ' from which the display branch computes BSVal - ISVal.
                            If CInt(Str0(7)) = 61 Then
                                Str0(7) = "B"
                                BSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                            ElseIf CInt(Str0(7)) = 62 Then
                                Str0(7) = "F"
                                FSVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                            ElseIf CInt(Str0(7)) = 63 Then
                                Str0(7) = "I"
                                ISVal = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                            End If
                        ElseIf CInt(Str0(7)) = 101 Or CInt(Str0(7)) = 102 Or CInt(Str0(7)) = 103 Then
                            'setup cut fill variables
                            If CInt(Str0(8)) = 1 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    DETail_Type = strLanguageText(32)
                                Else
                                    DETail_Type = "CF-Ref"
                                End If
                                CF_Elv_Mem = Str0(10)
                            Else
                                If StrComp(Str0(10), CF_Elv_Mem) <> 0 Then
                                    If intSelectedLanguageIndex >= 0 Then
                                        DETail_Type = strLanguageText(33)
                                    Else
                                        DETail_Type = "CF_D_Elv"
                                    End If
                                    CF_Elv_Mem = Str0(10)
                                Else
                                    If intSelectedLanguageIndex >= 0 Then
                                        DETail_Type = strLanguageText(34)
                                    Else
                                        DETail_Type = "CF"
                                    End If
                                End If
                            End If
                            strActualMeasType = ""
                            MForB = ""


                            ' The field-7 label follows the code and is set independently of the
                            ' type chosen above from the flag and field 10.
                            If CInt(Str0(7)) = 101 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    Str0(7) = strLanguageText(32)
                                Else
                                    Str0(7) = "CF-Ref"
                                End If
                            ElseIf CInt(Str0(7)) = 102 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    Str0(7) = strLanguageText(33)
                                Else
                                    Str0(7) = "CF-D.Elv"
                                End If
                            ElseIf CInt(Str0(7)) = 103 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    Str0(7) = strLanguageText(34)
                                Else
                                    Str0(7) = "CF"
                                End If
                            End If

                            ' Field 9 and field 10 are parsed before the unit conversion below, so
                            ' the amount is computed in raw units and converted with the other
                            ' slots. Example: field 9 of 100.250 and field 10 of 100.000 give
                            ' DETail = -0.250, so slot 11 gets 0.25 and slot 12 stays empty; a
                            ' field 10 of 100.400 gives 0.15 in slot 12 instead.
                            HTVal = Double.Parse(Str0(9), NumberStyles.Any, newCulture)
                            MeasElev = Double.Parse(Str0(10), NumberStyles.Any, newCulture)

                            DETail = MeasElev - HTVal
                            If DETail < 0 Then
                                Str0(11) = Math.Abs(DETail)
                            Else
                                Str0(12) = Math.Abs(DETail)
                            End If
                        End If
                        ' Field 5 values 1 and 2 get fixed labels and any other number falls to
                        ' the third label; every layout writes this label in its last column.
                        If CInt(Str0(5)) = 1 Then
                            If intSelectedLanguageIndex >= 0 Then
                                Str0(5) = strLanguageText(29)
                            Else
                                Str0(5) = "Inverted"
                            End If
                        ElseIf (CInt(Str0(5)) = 2) Then
                            If intSelectedLanguageIndex >= 0 Then
                                Str0(5) = strLanguageText(30) 'upright
                            Else
                                Str0(5) = "Upright" 'upright
                            End If

                        Else


                            If intSelectedLanguageIndex >= 0 Then
                                Str0(5) = strLanguageText(31) 'auto
                            Else
                                Str0(5) = "Auto" 'auto
                            End If

                        End If


                        'Unit conversion
                        strAlt = Double.Parse(Str0(3), NumberStyles.Any, newCulture)
                        Str0(3) = UnitConversion(strAlt, UnitVal)
                        strAlt = Double.Parse(Str0(4), NumberStyles.Any, newCulture)
                        Str0(4) = UnitConversion(strAlt, UnitVal)
                        strAlt = Double.Parse(Str0(9), NumberStyles.Any, newCulture)
                        Str0(9) = UnitConversion(strAlt, UnitVal)
                        strAlt = Double.Parse(Str0(10), NumberStyles.Any, newCulture)
                        Str0(10) = UnitConversion(strAlt, UnitVal)
                        If Len(Str0(11)) > 0 Then
                            strAlt = Double.Parse(Str0(11), NumberStyles.Any, newCulture)
                            Str0(11) = UnitConversion(strAlt, UnitVal)
                        End If
                        If Len(Str0(12)) > 0 Then
                            strAlt = Double.Parse(Str0(12), NumberStyles.Any, newCulture)
                            Str0(12) = UnitConversion(strAlt, UnitVal)
                        End If
                        If Len(Str0(13)) > 0 Then
                            strAlt = Double.Parse(Str0(13), NumberStyles.Any, newCulture)
                            Str0(13) = UnitConversion(strAlt, UnitVal)
                        End If
                        ' A record whose DETail_Type differs from the last heading written opens a
                        ' new section: a red type row, a row of column headings with a medium
                        ' bottom border, and a reset of MeasureData, LastPtID and ActivePtID, so
                        ' the first record of the section is not compared with the previous one.
                        ' PrevMeasType 10 stops the sequence branches from adding a gap row under
                        ' the headings.
                        If DETail_Type <> DETail_Type_Mem Then
                            ' print variable detail type td   Print Type of Operation
                            PrevMeasType = 10
                            If intSelectedLanguageIndex >= 0 Then
                                ' RepeatCnt 1 suppresses the blue subheading for the first record
                                ' of a new height-difference section; it is cleared right after
                                ' that test, so only that record is affected.
                                If DETail_Type = strLanguageText(24) Then RepeatCnt = 1
                            Else
                                If DETail_Type = "Ht-Delta" Then
                                    RepeatCnt = 1
                                End If
                            End If
                            ' Two rows are used: the type goes on the next row and the headings on
                            ' the one after, and the last increment of this block points
                            ' ResultRows at the first data row. From the starting value 5 that
                            ' gives rows 6, 7 and 8.
                            ResultRows = ResultRows + 1
                            objSheet.Cells(ResultRows, 1) = DETail_Type
                            objSheet.Cells(ResultRows, 1).Font.Color = RGB(255, 0, 0)
                            DETail_Type_Mem = DETail_Type
                            ResultRows = ResultRows + 1
                            ' Three heading sets exist: four columns for height/distance, eleven
                            ' for the levelling layouts and eight for the three cut/fill types.
                            ' The middle test excludes the cut/fill types, so the last test is its
                            ' exact complement and one set is always written.
                            If intSelectedLanguageIndex >= 0 Then
                                If DETail_Type = strLanguageText(27) Then
                                    Str11(1) = strLanguageText(35)
                                    Str11(2) = strLanguageText(36)
                                    Str11(3) = strLanguageText(37)
                                    Str11(4) = strLanguageText(38)
                                    For k = 1 To 4
                                        objSheet.Cells(ResultRows, k) = Str11(k)
                                        objSheet.Cells(ResultRows, k).HorizontalAlignment = Excel.Constants.xlRight
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).ColorIndex = 5
                                    Next
                                    MeasureData = ""
                                    LastPtID = ""
                                    ActivePtID = ""
                                ElseIf DETail_Type <> strLanguageText(32) And DETail_Type <> strLanguageText(33) And DETail_Type <> strLanguageText(34) Then
                                    Str11(1) = strLanguageText(35)
                                    Str11(2) = strLanguageText(39)
                                    Str11(3) = strLanguageText(40)
                                    Str11(4) = strLanguageText(41)
                                    Str11(5) = strLanguageText(42)
                                    Str11(6) = strLanguageText(43)
                                    Str11(7) = strLanguageText(44)
                                    Str11(8) = strLanguageText(45)
                                    Str11(9) = strLanguageText(46)
                                    Str11(10) = strLanguageText(47)
                                    Str11(11) = strLanguageText(38)
                                    For k = 1 To 11
                                        objSheet.Cells(ResultRows, k) = Str11(k)
                                        objSheet.Cells(ResultRows, k).HorizontalAlignment = Excel.Constants.xlRight
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).ColorIndex = 5
                                    Next
                                    MeasureData = ""
                                    LastPtID = ""
                                    ActivePtID = ""
                                ElseIf DETail_Type = strLanguageText(32) Or DETail_Type = strLanguageText(33) Or DETail_Type = strLanguageText(34) Then
                                    Str11(1) = strLanguageText(35)
                                    Str11(2) = strLanguageText(36)
                                    Str11(3) = strLanguageText(37)
                                    Str11(4) = strLanguageText(20)
                                    Str11(5) = strLanguageText(21)
                                    Str11(6) = strLanguageText(53)
                                    Str11(7) = strLanguageText(44)
                                    Str11(8) = strLanguageText(38)
                                    For k = 1 To 8
                                        objSheet.Cells(ResultRows, k) = Str11(k)
                                        objSheet.Cells(ResultRows, k).HorizontalAlignment = Excel.Constants.xlRight
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).ColorIndex = 5
                                    Next
                                    MeasureData = ""
                                    LastPtID = ""
                                    ActivePtID = ""
                                End If
                            Else
                                If DETail_Type = "Ht/Dist" Then

                                    Str11(1) = "PtID"
                                    Str11(2) = "HEIGHT"
                                    Str11(3) = "DISTANCE"
                                    Str11(4) = "MEAS TYPE"
                                    For k = 1 To 4
                                        objSheet.Cells(ResultRows, k) = Str11(k)
                                        objSheet.Cells(ResultRows, k).HorizontalAlignment = Excel.Constants.xlRight
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).ColorIndex = 5
                                    Next
                                    MeasureData = ""
                                    LastPtID = ""
                                    ActivePtID = ""
                                ElseIf DETail_Type <> "CF-Ref" And DETail_Type <> "CF_D_Elv" And DETail_Type <> "CF" Then
                                    ' The eleven columns fix where each display branch writes: 1
                                    ' point ID, 2 backsight, 3 intermediate, 4 foresight, 5 dH, 6
                                    ' mean dH, 7 elevation, 8 to 10 the three distances and 11 the
                                    ' field-5 label. The localized set uses the same positions, so
                                    ' both sets have to keep this order.
                                    Str11(1) = "PtID"
                                    Str11(2) = "BS_HEIGHT"
                                    Str11(3) = "IS_HEIGHT"
                                    Str11(4) = "FS_HEIGHT"
                                    Str11(5) = "dH"
                                    Str11(6) = "MEAN_dH"
                                    Str11(7) = "Elevation"

                                    Str11(8) = "BS_DIST"
                                    Str11(9) = "IS_DIST"
                                    Str11(10) = "FS_DIST"
                                    Str11(11) = "MEAS TYPE"
                                    For k = 1 To 11
                                        objSheet.Cells(ResultRows, k) = Str11(k)
                                        objSheet.Cells(ResultRows, k).HorizontalAlignment = Excel.Constants.xlRight
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).ColorIndex = 5
                                    Next
                                    MeasureData = ""
                                    LastPtID = ""
                                    ActivePtID = ""
                                ElseIf DETail_Type = "CF-Ref" Or DETail_Type = "CF_D_Elv" Or DETail_Type = "CF" Then
                                    ' print variable detail type td   Print Type of Operation
                                    Str11(1) = "PtID"
                                    Str11(2) = "HEIGHT"
                                    Str11(3) = "DISTANCE"
                                    Str11(4) = "CUT"
                                    Str11(5) = "FILL"
                                    Str11(6) = "D.ELV"
                                    Str11(7) = "ELEVATION"
                                    Str11(8) = "MEAS TYPE"
                                    For k = 1 To 8
                                        objSheet.Cells(ResultRows, k) = Str11(k)
                                        objSheet.Cells(ResultRows, k).HorizontalAlignment = Excel.Constants.xlRight
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium
                                        objSheet.Cells(ResultRows, k).Borders(Excel.XlBordersIndex.xlEdgeBottom).ColorIndex = 5
                                    Next
                                    MeasureData = ""
                                    LastPtID = ""
                                    ActivePtID = ""
                                End If
                            End If
                            ResultRows = ResultRows + 1
                        End If
                        'subsequent measure type
                        If strActualMeasType <> MForB And Not RepeatCnt = 1 Then
                            objSheet.Cells(ResultRows, 1) = strActualMeasType
                            objSheet.Cells(ResultRows, 1).Font.Color = RGB(0, 0, 255)
                            MForB = strActualMeasType
                            ResultRows = ResultRows + 1
                            PrevMeasType = 10
                        End If
                        RepeatCnt = 0
                        ' From here exactly one branch writes the record, chosen by DETail_Type
                        ' and, for height-difference records, by the field-7 label. Each writes on
                        ' row ResultRows unless it moves that row first.
                        If (intSelectedLanguageIndex < 0 And DETail_Type = "Ht/Dist") Or (intSelectedLanguageIndex >= 0 And DETail_Type = strLanguageText(27)) Then
                            ' print variable detail type   td Print Type of Operation
                            objSheet.Cells(ResultRows, 1) = Str0(2)
                            objSheet.Cells(ResultRows, 2) = Str0(3)
                            ' Heights are shown with four decimals in metres, three for UnitVal 1
                            ' and 2 and two otherwise; distances with three decimals in metres and
                            ' two in any other unit. Most layouts below repeat these formats.
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 3) = Str0(4)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 4) = Str0(5)
                        ElseIf (intSelectedLanguageIndex < 0 And DETail_Type = "Ht-Delta") And (Str0(7) = "Ref") Or (intSelectedLanguageIndex >= 0 And DETail_Type = strLanguageText(24)) And (Str0(7) = strLanguageText(26)) Then
                            ' print variable detail type   td Print Type of Operation
                            objSheet.Cells(ResultRows, 1) = Str0(2)
                            objSheet.Cells(ResultRows, 2) = Str0(3)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 7) = Str0(9)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                            End If

                            objSheet.Cells(ResultRows, 8) = Str0(4)

                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 8).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 11) = Str0(5)


                        ElseIf (intSelectedLanguageIndex < 0 And DETail_Type = "Ht-Delta") And (Str0(7) = "Target") Or (intSelectedLanguageIndex >= 0 And DETail_Type = strLanguageText(24)) And (Str0(7) = strLanguageText(25)) Then
                            ' print variable detail type   td Print Type of Operation
                            objSheet.Cells(ResultRows, 1) = Str0(2)
                            objSheet.Cells(ResultRows, 3) = Str0(3)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 5) = Str0(13)

                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                            End If

                            objSheet.Cells(ResultRows, 7) = Str0(9)

                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                            End If


                            objSheet.Cells(ResultRows, 9) = Str0(4)

                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 9).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 9).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 11) = Str0(5)

                        ElseIf DETail_Type = "BF" Then
                            'Print Backsight/Foresight measurement
                            If Len(ActivePtID) = 0 Then
                                If Len(Str0(9)) > 0 Then
                                    ActivePtID = Str0(9)
                                Else
                                    Str0(9) = "0.0"
                                    ActivePtID = Str0(9)
                                End If
                            End If
                            'If first point or new measurement(measure type changed) or first point after new layout section
                            'write the heading of the measurement
                            If Not PrevMeasType = 10 Then
                                ' For a B record ResultRows moves up by one when the last point ID
                                ' is set and differs from this one, or when field 9 differs from
                                ' ActivePtID by more than 10; also up by one when the previous
                                ' record was a B; down by one when this B is on the point of the
                                ' last record. Example: a B on P1 goes on row 8, the F on P2 on
                                ' row 9, then a B on P2 matches LastPtID and returns to row 9,
                                ' sharing it with that F.
                                If ((Not Trim(LastPtID) = "") And (Not Trim(LastPtID) = Trim(Str0(2))) Or (Math.Abs(Double.Parse(ActivePtID, NumberStyles.Any, newCulture) - Double.Parse(Str0(9), NumberStyles.Any, newCulture)) > 10)) And Str0(7) = "B" Then
                                    ResultRows = ResultRows + 1
                                ElseIf (MeasureData = "B") And (Str0(7) = "B") Then 'new measurement if a repeated Bacsight measurement is taken
                                    ResultRows = ResultRows + 1
                                ElseIf Trim(LastPtID) = Trim(Str0(2)) And (Str0(7) = "B") Then 'new foresight measurement if a foresight measurement is taken before a backsight measurement is taken
                                    ResultRows = ResultRows - 1
                                End If
                            End If
                            objSheet.Cells(ResultRows, 1) = Str0(2)
                            If Str0(7) = "B" Then
                                objSheet.Cells(ResultRows, 2) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 8) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 11) = Str0(5)
                                MeasureData = "B"
                                LastPtID = Str0(2)
                                'last point to compare is the most recent backsight measurement
                                PrevMeasType = 1
                            Else
                                'fore sight
                                If Str0(7) = "F" And MeasureData = "B" Then
                                    objSheet.Cells(ResultRows, 4) = Str0(3)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 4).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 4).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 4).NumberFormat = "0.00"
                                    End If
                                    strAlt = BSVal - FSVal
                                    strHelp = UnitConversion(strAlt, UnitVal)
                                    objSheet.Cells(ResultRows, 5) = strHelp

                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                    End If
                                    objSheet.Cells(ResultRows, 7) = Str0(9)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                    End If
                                    objSheet.Cells(ResultRows, 10) = Str0(4)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 10).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 10).NumberFormat = "0.00"
                                    End If
                                    objSheet.Cells(ResultRows, 11) = Str0(5)
                                    MeasureData = "F"
                                    LastPtID = Str0(2)
                                    ActivePtID = Str0(9)
                                    'last point to compare is the most recent Foresight measurement
                                    PrevMeasType = 0
                                End If
                            End If
                        ElseIf DETail_Type = "BFFB" Then
                            ' Steps 2 and 4 move back one row so each shares a row with the step
                            ' before it. From row R: step 1 writes ID, backsight, elevation and
                            ' distance on R; step 2 returns to R for the foresight and dH = BSVal
                            ' - FSVal; step 3 writes ID and foresight on R+1; step 4 returns to
                            ' R+1 for the second backsight and dH = ESVal - ASVal; step 5 writes
                            ' ID, mean and elevation on R+2, and the next record starts on R+3.
                            If MeasTypeMem = 2 Or MeasTypeMem = 4 Then
                                ResultRows = ResultRows - 1
                            End If
                            If MeasTypeMem = 1 Then
                                ' Only step 1 can open a gap row. Alt2 is the previous point ID
                                ' without its last character, and an ID not containing it counts
                                ' as a new run: last "A12" and current "A13" give Alt2 "A1" and no
                                ' break, while current "B1" gives a break.
                                Alt = Trim(Strings.Left(Str0(2), Len(Str0(2))))
                                Alt1 = Trim(Strings.Left(LastPtID, Len(LastPtID)))
                                Alt2 = ""
                                If Len(Alt) > 1 And Len(Alt1) > 1 Then Alt2 = Strings.Left(Alt1, Len(Alt1) - 1)
                                If Len(ActivePtID) = 0 Then
                                    If Len(Str0(9)) > 0 Then
                                        ActivePtID = Str0(9)
                                    Else
                                        Str0(9) = "0.0"
                                        ActivePtID = Str0(9)
                                    End If
                                End If
                                'If first point or new measurement(measure type changed) or first point after new layout section
                                'write the heading of the measurement
                                If Not PrevMeasType = 10 Then
                                    'If measure type different from previou measure type then a new line will always be created for the next measurement
                                    If (PrevMeasType <> 0 And Not PrevMeasType = 5) Or Math.Abs(Double.Parse(ActivePtID, NumberStyles.Any, newCulture) - Double.Parse(Str0(9), NumberStyles.Any, newCulture)) > 10 Or (Len(Alt2) > 0 And InStr(Alt, Alt2) = 0) Then
                                        ' The ResultRows > 8 test keeps row 8, the first data row
                                        ' of the first section, directly under its headings.
                                        If ResultRows > 8 Then ResultRows = ResultRows + 1 'skips the column headings
                                    End If
                                End If
                            End If
                            If (MeasTypeMem = 1 Or MeasTypeMem = 3 Or MeasTypeMem = 5) Then
                                objSheet.Cells(ResultRows, 1) = Str0(2)
                                ' Step 5 stores the point ID and field 9 that the next sequence's
                                ' step 1 compares against.
                                If MeasTypeMem = 5 Then
                                    LastPtID = Str0(2)
                                    ActivePtID = Str0(9)
                                End If
                            End If
                            If (MeasTypeMem = 1) Then
                                objSheet.Cells(ResultRows, 2) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 2) = Str0(3)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If (MeasTypeMem = 2) Or (MeasTypeMem = 3) Then
                                objSheet.Cells(ResultRows, 4) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.00"
                                End If
                            End If
                            If (MeasTypeMem = 2) Then
                                strAlt = BSVal - FSVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                objSheet.Cells(ResultRows, 5) = strHelp
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                strAlt = ESVal - ASVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 5) = strHelp
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If MeasTypeMem = 5 Then
                                ' The mean of the two dH values: with the readings of the DSVal
                                ' example, (1.510 - 1.210 + 1.500 - 1.200) / 2 = 0.300, the same
                                ' size as DSVal with the opposite sign.
                                strAlt = (ESVal - ASVal + BSVal - FSVal) / 2 ' calculate the average height difference
                                strHelp = UnitConversion(strAlt, UnitVal)
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 6) = strHelp
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 6).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 6).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 6).NumberFormat = "0.00"
                                    End If
                                End If
                                PrevMeasType = CInt("5")
                            End If
                            If MeasTypeMem = 1 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 5 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            End If
                            If MeasTypeMem = 1 Then
                                objSheet.Cells(ResultRows, 8) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 8) = Str0(4)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If MeasTypeMem = 2 Or MeasTypeMem = 3 Then
                                objSheet.Cells(ResultRows, 10) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.00"
                                End If
                            End If
                            ' The field-5 label goes on the rows of steps 1 to 3; the row of step
                            ' 4 already has the one step 3 wrote.
                            If MeasTypeMem >= 1 And MeasTypeMem <= 3 Then
                                objSheet.Cells(ResultRows, 11) = Str0(5)
                            End If
                            ' PrevMeasType keeps the last step so the next step 1 can tell whether
                            ' the previous sequence ended at step 5.
                            PrevMeasType = MeasTypeMem
                        ElseIf ((intSelectedLanguageIndex < 0 And DETail_Type = "2nd Order Linelevelling: BFFB-FBBF") Or (intSelectedLanguageIndex >= 0 And DETail_Type = strLanguageText(65))) Then
                            ' Steps 2, 4, 7 and 9 move back one row, pairing steps 1 and 2 and
                            ' steps 3 and 4 as in the double-height layout, and steps 6 and 7 and
                            ' steps 8 and 9 in the second half. A start record with step 10 keeps
                            ' a row of its own.
                            If MeasTypeMem = 2 Or MeasTypeMem = 4 Or MeasTypeMem = 7 Or MeasTypeMem = 9 Then
                                ResultRows = ResultRows - 1
                            End If
                            If MeasTypeMem = 1 Then
                                Alt = Trim(Strings.Left(Str0(2), Len(Str0(2))))
                                Alt1 = Trim(Strings.Left(LastPtID, Len(LastPtID)))
                                Alt2 = ""
                                If Len(Alt) > 1 And Len(Alt1) > 1 Then Alt2 = Strings.Left(Alt1, Len(Alt1) - 1)
                                If Len(ActivePtID) = 0 Then
                                    If Len(Str0(9)) > 0 Then
                                        ActivePtID = Str0(9)
                                    Else
                                        Str0(9) = "0.0"
                                        ActivePtID = Str0(9)
                                    End If
                                End If
                                'If first point or new measurement(measure type changed) or first point after new layout section
                                'write the heading of the measurement
                                If Not PrevMeasType = 10 Then
                                    ' Here a gap row follows a previous step of 1 to 3 or 6 to 8,
                                    ' that is any step except those closing a group (4 and 9) or a
                                    ' start record; the elevation and point-ID tests are the same
                                    ' as in the double-height layout.
                                    If (PrevMeasType > 0 And PrevMeasType < 4) Or (PrevMeasType > 5 And PrevMeasType < 9) Or ((Len(ActivePtID) > 0) And Math.Abs(CDbl(ActivePtID) - CDbl(Str0(9))) > 10) Or (Len(Alt2) > 0 And InStr(Alt, Alt2) = 0) Then
                                        If ResultRows > 8 Then ResultRows = ResultRows + 1 'skips the column headings
                                    End If
                                End If
                            End If
                            ' Forward and return sequences write the point ID on the rows of steps
                            ' 1, 3, 7 and 9, and store LastPtID and ActivePtID at steps 3 and 9.
                            If (intSelectedLanguageIndex < 0 And StrComp(strActualMeasType, "2nd Order Forward Direction") = 0) Or (intSelectedLanguageIndex >= 0 And StrComp(strActualMeasType, strLanguageText(68)) = 0) Then
                                If (MeasTypeMem = 1 Or MeasTypeMem = 3) Then
                                    objSheet.Cells(ResultRows, 1) = Str0(2)
                                    If MeasTypeMem = 3 Then
                                        LastPtID = Str0(2)
                                        ActivePtID = Str0(9)
                                    End If
                                ElseIf (MeasTypeMem = 7 Or MeasTypeMem = 9) Then
                                    objSheet.Cells(ResultRows, 1) = Str0(2)
                                    If MeasTypeMem = 9 Then
                                        LastPtID = Str0(2)
                                        ActivePtID = Str0(9)
                                    End If
                                End If
                            ElseIf (intSelectedLanguageIndex < 0 And StrComp(strActualMeasType, "2nd Order Return Direction") = 0) Or (intSelectedLanguageIndex >= 0 And StrComp(strActualMeasType, strLanguageText(69)) = 0) Then
                                If (MeasTypeMem = 1 Or MeasTypeMem = 3) Then
                                    objSheet.Cells(ResultRows, 1) = Str0(2)
                                    If MeasTypeMem = 3 Then
                                        LastPtID = Str0(2)
                                        ActivePtID = Str0(9)
                                    End If
                                ElseIf (MeasTypeMem = 7 Or MeasTypeMem = 9) Then
                                    objSheet.Cells(ResultRows, 1) = Str0(2)
                                    If MeasTypeMem = 9 Then
                                        LastPtID = Str0(2)
                                        ActivePtID = Str0(9)
                                    End If

                                End If
                            End If
                            ' This layout shows heights with one decimal more than the others,
                            ' five in metres and four for UnitVal 1 and 2, and distances with four
                            ' decimals in metres or three otherwise.
                            If (MeasTypeMem = 1) Then
                                objSheet.Cells(ResultRows, 2) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 2) = Str0(3)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.00000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                    Else
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If (MeasTypeMem = 2) Or (MeasTypeMem = 3) Then
                                objSheet.Cells(ResultRows, 4) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.00"
                                End If
                            End If
                            If (MeasTypeMem = 2) Then
                                strAlt = BSVal - FSVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                objSheet.Cells(ResultRows, 5) = strHelp
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                strAlt = ESVal - ASVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 5) = strHelp
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.00000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                    Else
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                    End If
                                End If
                            End If

                            ' Elevation is written on the rows of steps 1 and 4 of the first half
                            ' and of steps 7 and 9 of the second.
                            If MeasTypeMem = 1 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            End If
                            If MeasTypeMem = 1 Then
                                objSheet.Cells(ResultRows, 8) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 8) = Str0(4)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.0000"
                                    Else
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                    End If
                                End If
                            End If
                            If MeasTypeMem = 2 Or MeasTypeMem = 3 Then
                                objSheet.Cells(ResultRows, 10) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.000"
                                End If
                            End If
                            If MeasTypeMem >= 1 And MeasTypeMem <= 3 Then
                                objSheet.Cells(ResultRows, 11) = Str0(5)
                            End If
                            ' The second half from row S: step 6 writes foresight and distance on
                            ' S; step 7 returns to S for the backsight, dH = BSVal - FSVal,
                            ' elevation and distance; step 8 writes the second backsight on S+1;
                            ' step 9 returns to S+1 for the foresight, dH = ESVal - ASVal and
                            ' elevation. The point IDs of steps 7 and 9 are written by the
                            ' direction test above.
                            If MeasTypeMem = 7 Then
                                objSheet.Cells(ResultRows, 2) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 8 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 2) = Str0(3)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.00000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                    Else
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If (MeasTypeMem = 6 Or MeasTypeMem = 9) Then
                                objSheet.Cells(ResultRows, 4) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.00"
                                End If
                            End If
                            If (MeasTypeMem = 7) Then
                                strAlt = BSVal - FSVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                objSheet.Cells(ResultRows, 5) = strHelp
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 9 Then
                                strAlt = ESVal - ASVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 5) = strHelp
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.00000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                    Else
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If MeasTypeMem = 7 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 9 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            End If
                            If MeasTypeMem = 7 Then
                                objSheet.Cells(ResultRows, 8) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                End If
                            ElseIf MeasTypeMem = 8 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 8) = Str0(4)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.0000"
                                    Else
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                    End If
                                End If
                            End If
                            If MeasTypeMem = 6 Or MeasTypeMem = 9 Then
                                objSheet.Cells(ResultRows, 10) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.0000"
                                Else
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.000"
                                End If
                            End If
                            If MeasTypeMem >= 6 And MeasTypeMem <= 9 Then
                                objSheet.Cells(ResultRows, 11) = Str0(5)
                            End If
                            PrevMeasType = MeasTypeMem
                            ' A start record has step 10, so no step test matches and only its
                            ' point ID is written, on its own row; the PrevMeasType of 10 set just
                            ' above then keeps the next step 1 from adding a gap.
                            If MeasTypeMem = 10 Then
                                objSheet.Cells(ResultRows, 1) = Str0(2)
                            End If
                        ElseIf ((intSelectedLanguageIndex < 0 And DETail_Type = "3rd Order Linelevelling: BFFB") Or (intSelectedLanguageIndex >= 0 And DETail_Type = strLanguageText(66))) Then
                            ' Same row pairing and columns as the double-height layout for steps 1
                            ' to 4, with no step 5: step 3 stores LastPtID and ActivePtID, and
                            ' step 4 writes the elevation.
                            If MeasTypeMem = 2 Or MeasTypeMem = 4 Then
                                ResultRows = ResultRows - 1
                            End If
                            If MeasTypeMem = 1 Then
                                Alt = Trim(Strings.Left(Str0(2), Len(Str0(2))))
                                Alt1 = Trim(Strings.Left(LastPtID, Len(LastPtID)))
                                Alt2 = ""
                                If Len(Alt) > 1 And Len(Alt1) > 1 Then Alt2 = Strings.Left(Alt1, Len(Alt1) - 1)
                                If Len(ActivePtID) = 0 Then
                                    If Len(Str0(9)) > 0 Then
                                        ActivePtID = Str0(9)
                                    Else
                                        Str0(9) = "0.0"
                                        ActivePtID = Str0(9)
                                    End If
                                End If
                                'If first point or new measurement(measure type changed) or first point after new layout section
                                'write the heading of the measurement
                                If Not PrevMeasType = 10 Then
                                    If (PrevMeasType > 0 And PrevMeasType < 4) Or ((Len(ActivePtID) > 0) And Math.Abs(Double.Parse(ActivePtID, NumberStyles.Any, newCulture) - Double.Parse(Str0(9), NumberStyles.Any, newCulture)) > 10) Or (Len(Alt2) > 0 And InStr(Alt, Alt2) = 0) Then
                                        If ResultRows > 8 Then ResultRows = ResultRows + 1 'skips the column headings
                                    End If
                                End If
                            End If
                            If (MeasTypeMem = 1 Or MeasTypeMem = 3) Then
                                objSheet.Cells(ResultRows, 1) = Str0(2)
                                If MeasTypeMem = 3 Then
                                    LastPtID = Str0(2)
                                    ActivePtID = Str0(9)
                                End If
                            End If
                            If (MeasTypeMem = 1) Then
                                objSheet.Cells(ResultRows, 2) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 2) = Str0(3)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If (MeasTypeMem = 2 Or MeasTypeMem = 3) Then
                                objSheet.Cells(ResultRows, 4) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.00"
                                End If
                            End If
                            If (MeasTypeMem = 2) Then
                                strAlt = BSVal - FSVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                objSheet.Cells(ResultRows, 5) = strHelp
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                strAlt = ESVal - ASVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 5) = strHelp
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                    End If
                                End If
                            End If

                            If MeasTypeMem = 1 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            End If
                            If MeasTypeMem = 1 Then
                                objSheet.Cells(ResultRows, 8) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 8) = Str0(4)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If (MeasTypeMem = 2 Or MeasTypeMem = 3) Then
                                objSheet.Cells(ResultRows, 10) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.00"
                                End If
                            End If
                            If MeasTypeMem >= 1 And MeasTypeMem <= 3 Then
                                objSheet.Cells(ResultRows, 11) = Str0(5)
                            End If
                            If MeasTypeMem = 10 Then
                                objSheet.Cells(ResultRows, 1) = Str0(2)
                            End If
                            PrevMeasType = MeasTypeMem
                        ElseIf ((intSelectedLanguageIndex < 0 And DETail_Type = "4th Order Linelevelling: BBFF") Or (intSelectedLanguageIndex >= 0 And DETail_Type = strLanguageText(67))) Then ' BBFF
                            ' Step 3 moves back two rows so the foresights line up with the
                            ' backsights. From row R: step 1 (B) on R, step 2 (B) on R+1, step 3
                            ' (F) back on R with dH = BSVal - FSVal, step 4 (F) on R+1 with dH =
                            ' ESVal - ASVal; the next record starts on R+2.
                            If MeasTypeMem = 3 Then
                                ResultRows = ResultRows - 2
                            End If
                            If MeasTypeMem = 1 Then
                                Alt = Trim(Strings.Left(Str0(2), Len(Str0(2))))
                                Alt1 = Trim(Strings.Left(LastPtID, Len(LastPtID)))
                                Alt2 = ""
                                If Len(Alt) > 1 And Len(Alt1) > 1 Then Alt2 = Strings.Left(Alt1, Len(Alt1) - 1)
                                If Len(ActivePtID) = 0 Then
                                    If Len(Str0(9)) > 0 Then
                                        ActivePtID = Str0(9)
                                    Else
                                        Str0(9) = "0.0"
                                        ActivePtID = Str0(9)
                                    End If
                                End If
                                'If first point or new measurement(measure type changed) or first point after new layout section
                                'write the heading of the measurement
                                If Not PrevMeasType = 10 Then
                                    If (PrevMeasType > 0 And PrevMeasType < 4) Or ((Len(ActivePtID) > 0) And Math.Abs(Double.Parse(ActivePtID, NumberStyles.Any, newCulture) - Double.Parse(Str0(9), NumberStyles.Any, newCulture)) > 10) Or (Len(Alt2) > 0 And InStr(Alt, Alt2) = 0) Then
                                        If ResultRows > 8 Then ResultRows = ResultRows + 1 'skips the column headings
                                    End If
                                End If
                            End If
                            ' BBFF writes the point ID on the rows of step 1 and step 4, and stores
                            ' LastPtID and ActivePtID at step 4.
                            If (MeasTypeMem = 1 Or MeasTypeMem = 4) Then
                                objSheet.Cells(ResultRows, 1) = Str0(2)
                                If MeasTypeMem = 4 Then
                                    LastPtID = Str0(2)
                                    ActivePtID = Str0(9)
                                End If
                            End If
                            If (MeasTypeMem = 1) Then
                                objSheet.Cells(ResultRows, 2) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 2 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 2) = Str0(3)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If MeasTypeMem = 3 Or MeasTypeMem = 4 Then
                                objSheet.Cells(ResultRows, 4) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.00"
                                End If
                            End If
                            If (MeasTypeMem = 3) Then
                                strAlt = BSVal - FSVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                objSheet.Cells(ResultRows, 5) = strHelp
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                strAlt = ESVal - ASVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 5) = strHelp
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                    ElseIf UnitVal < 3 Then
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                    End If
                                End If
                            End If

                            If MeasTypeMem = 1 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 4 Then
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                            End If
                            If MeasTypeMem = 1 Then
                                objSheet.Cells(ResultRows, 8) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.00"
                                End If
                            ElseIf MeasTypeMem = 2 Then
                                If ResultRows > 1 Then
                                    objSheet.Cells(ResultRows, 8) = Str0(4)
                                    If UnitVal = 0 Then
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                    Else
                                        objSheet.Cells(ResultRows, 8).NumberFormat = "0.00"
                                    End If
                                End If
                            End If
                            If (MeasTypeMem = 3 Or MeasTypeMem = 4) Then
                                objSheet.Cells(ResultRows, 10) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.00"
                                End If
                            End If
                            ' The field-5 label goes on steps 1 to 3; step 4 shares its row with
                            ' step 2, which already wrote one.
                            If MeasTypeMem >= 1 And MeasTypeMem <= 3 Then
                                objSheet.Cells(ResultRows, 11) = Str0(5)
                            End If
                            If MeasTypeMem = 10 Then
                                objSheet.Cells(ResultRows, 1) = Str0(2)
                            End If
                            PrevMeasType = MeasTypeMem
                        ElseIf DETail_Type = "BIF" Then
                            ' Same row-break rules as the single backsight/foresight layout, but a
                            ' foresight is written whatever came before it, and an intermediate
                            ' sight changes neither ActivePtID nor PrevMeasType.
                            If Len(ActivePtID) = 0 Then
                                If Len(Str0(9)) > 0 Then
                                    ActivePtID = Str0(9)
                                Else
                                    Str0(9) = "0.0"
                                    ActivePtID = Str0(9)
                                End If
                            End If
                            'If first point or new measurement(measure type changed) or first point after new layout section
                            'write the heading of the measurement
                            If Not PrevMeasType = 10 Then
                                If ((Not Trim(LastPtID) = "") And (Not Trim(LastPtID) = Trim(Str0(2))) Or (Math.Abs(Double.Parse(ActivePtID, NumberStyles.Any, newCulture) - Double.Parse(Str0(9), NumberStyles.Any, newCulture)) > 10)) And Str0(7) = "B" Then
                                    ResultRows = ResultRows + 1
                                ElseIf (MeasureData = "B") And (Str0(7) = "B") Then 'new measurement if a repeated Bacsight measurement is taken
                                    ResultRows = ResultRows + 1
                                ElseIf Trim(LastPtID) = Trim(Str0(2)) And (Str0(7) = "B") Then 'new foresight measurement if a foresight measurement is taken before a backsight measurement is taken
                                    ResultRows = ResultRows - 1
                                End If
                            End If
                            objSheet.Cells(ResultRows, 1) = Str0(2)
                            If Str0(7) = "B" Then
                                objSheet.Cells(ResultRows, 2) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 8) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 8).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 11) = Str0(5)
                                MeasureData = "B"
                                LastPtID = Str0(2)
                                'last point to compare is the most recent backsight measurement
                                PrevMeasType = 1
                            ElseIf Str0(7) = "F" Then
                                objSheet.Cells(ResultRows, 4) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 4).NumberFormat = "0.00"
                                End If
                                strAlt = BSVal - FSVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                objSheet.Cells(ResultRows, 5) = strHelp
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 10) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 10).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 11) = Str0(5)
                                MeasureData = "F"
                                LastPtID = Str0(2)
                                ActivePtID = Str0(9)
                                'last point to compare is the most recent Foresight measurement
                                PrevMeasType = 0
                            ElseIf Str0(7) = "I" Then
                                ' An intermediate sight gets its own row with dH = BSVal - ISVal;
                                ' with BSVal 1.500 and ISVal 0.800 that is 0.700. It sets
                                ' MeasureData to "I", so a following B is not counted as a
                                ' repeated backsight.
                                objSheet.Cells(ResultRows, 3) = Str0(3)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 3).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 3).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 3).NumberFormat = "0.00"
                                End If
                                strAlt = BSVal - ISVal
                                strHelp = UnitConversion(strAlt, UnitVal)
                                objSheet.Cells(ResultRows, 5) = strHelp
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 7) = Str0(9)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                                ElseIf UnitVal < 3 Then
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 9) = Str0(4)
                                If UnitVal = 0 Then
                                    objSheet.Cells(ResultRows, 9).NumberFormat = "0.000"
                                Else
                                    objSheet.Cells(ResultRows, 9).NumberFormat = "0.00"
                                End If
                                objSheet.Cells(ResultRows, 11) = Str0(5)
                                MeasureData = "I"
                                LastPtID = Str0(2)
                            End If
                        ElseIf intSelectedLanguageIndex < 0 And DETail_Type = "CF-Ref" Or intSelectedLanguageIndex >= 0 And DETail_Type = strLanguageText(32) Then
                            'Print Cut/Fill Data print variable detail type   td Print Type of Operation
                            objSheet.Cells(ResultRows, 1) = Str0(2)
                            objSheet.Cells(ResultRows, 2) = Str0(3)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 3) = Str0(4)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 7) = Str0(9)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 8) = Str0(5)

                            'print Cut/Fill Data with measured elevation
                        ElseIf intSelectedLanguageIndex < 0 And DETail_Type = "CF_D_Elv" Or intSelectedLanguageIndex >= 0 And DETail_Type = strLanguageText(33) Then
                            ' Cut and fill land in columns 4 and 5; only one of them is set per
                            ' record, since slot 11 and slot 12 are filled in exclusive cases.
                            objSheet.Cells(ResultRows, 1) = Str0(2)
                            objSheet.Cells(ResultRows, 2) = Str0(3)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 3) = Str0(4)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 4) = Str0(11)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 4).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 4).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 4).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 5) = Str0(12)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 6) = Str0(10)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 6).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 6).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 6).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 7) = Str0(9)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 8) = Str0(5)
                        ElseIf intSelectedLanguageIndex < 0 And DETail_Type = "CF" Or intSelectedLanguageIndex >= 0 And DETail_Type = strLanguageText(34) Then
                            'Print Cut/Fill Data  print variable detail type   td Print Type of Operation
                            objSheet.Cells(ResultRows, 1) = Str0(2)
                            objSheet.Cells(ResultRows, 2) = Str0(3)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 2).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 3) = Str0(4)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 3).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 4) = Str0(11)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 4).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 4).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 4).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 5) = Str0(12)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 5).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 5).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 5).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 6) = Str0(10)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 6).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 6).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 6).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 7) = Str0(9)
                            If UnitVal = 0 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.0000"
                            ElseIf UnitVal < 3 Then
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.000"
                            Else
                                objSheet.Cells(ResultRows, 7).NumberFormat = "0.00"
                            End If
                            objSheet.Cells(ResultRows, 8) = Str0(5)
                        End If
                        ' Every record longer than ten characters moves on one row here after
                        ' whichever branch ran; the branches that moved back a row rely on this
                        ' increment to return to the row after.
                        ResultRows = ResultRows + 1
                    End If
                    ' A record's own errors are cleared, so only EOF's can end the loop above.
                    Err.Clear()
                Loop
                ' The read-back file is closed before the formatting pass, so E_RECORD.TXT is no
                ' longer held open by this process.
                FileClose(FileNr)

                ' Row 4 gets a bottom border across the eleven layout columns, closing the title
                ' block. AutoFit runs after all data is written so widths match the widest value,
                ' and right alignment is set on whole columns.
                For I2 = 1 To 11
                    objSheet.Cells(4, I2).Borders(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
                    objSheet.Cells(4, I2).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = Excel.XlBorderWeight.xlMedium
                    objSheet.Cells(4, I2).Borders(Excel.XlBordersIndex.xlEdgeBottom).ColorIndex = 5

                    objSheet.Columns(I2).AutoFit()
                    objSheet.Columns(I2).HorizontalAlignment = Excel.Constants.xlRight
                Next

                ' Excel is made visible and left to the user; setting the references to Nothing
                ' only drops this code's hold on them and leaves the workbook open and unsaved.
                objBook.Application.Visible = True
                objBook.Windows(1).Visible = True
                objBook = Nothing
                objExcel = Nothing
                ' Puts back the culture saved at the top, after the last culture-dependent
                ' conversion.
                t.CurrentCulture = currentCulture
                Cursor = System.Windows.Forms.Cursors.Default
            Else
                ' A non-zero transfer status ends here: no workbook is created, only the culture
                ' is restored, and the wait cursor was never set on this path.
                t.CurrentCulture = currentCulture
            End If

        End If

    End Sub
End Class
