' Handles the ASCII export button. It asks for a target file name, fetches the record file from
' the instrument over USB into a local copy named E_RECORD.TXT in the application directory, and
' rewrites that copy as a tab-separated UTF-16 text report. The first line of the device file
' supplies ten column titles. Every later line longer than ten characters is split into the same
' ten fields, classed by the mode code in field 7, and extended with computed Cut, Fill and dH
' columns. Readings from back, fore and reference records are kept in local variables across
' lines, so later records of a sequence can compute height differences or a mean. A section
' heading with the column titles and unit row is written each time the section name changes. The
' thread culture is en-US while parsing and the user's culture while formatting each output row,
' and every way out restores it.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System

Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Threading

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub cmdAsciiExport_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAsciiExport.Click

        ' Section name of the current record, chosen by the mode-code chain. It is not reset per
        ' record, so a record whose code matches no branch inherits the previous record's section.
        ' Comparing it with lastline decides when a new section heading is written.
        Dim asciiDisplayLine As String
        Dim asciiExportFile As String
        Dim deviceFile As String
        Dim requestFile As String
        ' These are captured once, at the start, and used both in the suggested file name and in
        ' the report title, so both show the same minute.
        Dim day As Short
        Dim month As Short
        Dim year As Short
        Dim fixhour As Short
        Dim fixminute As Short

        ' Both arrays are used from index 1, and index 0 is never read. Slots 1 to 10 hold the
        ' split fields of one line, and slots 11, 12 and 13 hold the Cut, Fill and dH columns.
        ' numValue keeps the parsed number of a slot so the output loop can round it.
        Dim linedata(13) As String
        Dim numValue(13) As Double
        Dim i As Integer
        Dim j As Integer
        Dim k As Short
        Dim l As Integer
        Dim s As String
        Dim currentline As String
        ' Section name of the last heading written. It starts empty, so the first record that sets
        ' a different section name writes a heading.
        Dim lastline As String
        Dim dataline As String
        ' Column 10 text of the last cut-and-fill reference or changed-staff record; each
        ' cut-and-fill record compares its own column 10 with it.
        Dim lastStaff As String
        Dim Value As Double
        ' Value1 holds the reference reading for Ht-Delta records, but every cut-and-fill record
        ' also overwrites it with column 9. A Ht-Delta target that follows cut-and-fill records is
        ' therefore measured against that column-9 value.
        Dim Value1 As Double
        Dim Value2 As Double
        Dim Value3 As Double
        ' ValueB1, ValueB2, ValueF1 and ValueF2 are shared by every back/fore mode and keep their
        ' values across records and sections. A BFFB mean or a BF or BIF difference uses whatever
        ' the most recent records of any mode stored.
        Dim ValueF1 As Double
        Dim ValueF2 As Double
        Dim ValueF3 As Double
        Dim ValueB1 As Double
        Dim ValueB2 As Double
        Dim ValueMean As Double

        ' Holds the device file name as one byte per character in elements 0 to 11; element 12 is
        ' never written and stays zero.
        Dim deviceFileContentString() As Byte = New Byte(12) {}
        Dim deviceFileSize As Integer
        Dim filesize As Integer
        Dim filePosition As Integer
        Dim deviceFileContentByte() As Byte
        ' File number from FreeFile. It is used first to write the local copy and then again to
        ' read it, each time after the previous handle was closed.
        Dim sngFileNum As Short
        Dim edlgFilter As String
        ' Accumulated status text. Each step appends a line ending in CR LF and assigns the whole
        ' text to rtbDataExport, so the box shows the history of the run.
        Dim strBoxText As Object
        Dim userCancel As Short
        Dim currentDirectory As String

        ' This en-US culture is used for every Double.Parse and for implicit number-to-text
        ' conversions while a record is processed, so fields with a point as decimal separator
        ' parse the same whatever the user's regional settings.
        Dim ci As New CultureInfo("en-US")
        Dim originalCulture As CultureInfo
        Dim t As Thread

        Dim strFileWrite As System.IO.StreamWriter   'FileNumber for writing to the ascii file

        ' Without a USB connection the handler only reports error code 21 through Errorhandler,
        ' and touches neither files nor the culture.
        If USBConnect = False Then
            Errorhandler(21, "")
        Else
            ' From here on a failing statement is skipped and execution continues with the next
            ' one, so a failed Double.Parse leaves its target variable holding its previous value
            ' instead of stopping the export.
            On Error Resume Next
            'Set USA Format for value writing to file
            originalCulture = CultureInfo.CurrentCulture
            ' The culture is changed on the current thread, the UI thread running this click
            ' handler. Each exit path sets it back to originalCulture, so any new exit must do the
            ' same.
            t = Thread.CurrentThread
            t.CurrentCulture = ci

            'Initialise Variables
            ValueB2 = 0
            ValueF2 = 0
            ValueMean = 0
            Value1 = 0
            Value2 = 0
            ValueF1 = 0
            ValueB1 = 0
            asciiDisplayLine = ""
            lastline = ""
            lastStaff = ""

            'Initialise Export File Timestamp
            month = VB.Month(Today)
            year = VB.Year(Today)
            day = VB.DateAndTime.Day(Today)
            fixhour = VB.Hour(Now)
            fixminute = VB.Minute(Now)

            'Set Default Directory and place for export file
            ChDir(My.Application.Info.DirectoryPath)
            ChDrive(My.Application.Info.DirectoryPath)
            currentDirectory = My.Application.Info.DirectoryPath
            deviceFile = "E_RECORD.TXT"

            ' Every pass through this loop either sets userCancel to 1 after a transfer and export
            ' or leaves with Exit Do, so the body runs once per click.
            userCancel = 0
            Do Until userCancel
                edlgFilter = "ASCII data files (*.txt)| *.txt"
                cmDialog1Save.Filter = edlgFilter
                cmDialog1Save.FilterIndex = 2
                ' The suggested name is built from the unpadded numbers day, month, year, hour and
                ' minute. For example, day 5, month 3, hour 9 and minute 7 give ASCII_53, followed
                ' by the four-digit year, a space and 9h7.txt.
                cmDialog1Save.FileName = "ASCII_" & day & month & year & " " & fixhour & "h" & fixminute & ".txt"
                cmDialog1Save.CreatePrompt = True
                cmDialog1Save.CheckPathExists = False
                cmDialog1Save.DefaultExt = "txt"
                ' CreatePrompt asks before a new file is named. With OverwritePrompt off, an
                ' existing file is accepted silently and later replaced by OpenTextFileWriter with
                ' append set to False.
                cmDialog1Save.OverwritePrompt = False

                ' Cancel, or a name of four characters or fewer, ends the export without writing
                ' any file.
                If cmDialog1Save.ShowDialog() = System.Windows.Forms.DialogResult.OK And Len(cmDialog1Save.FileName) > 4 Then
                    asciiExportFile = cmDialog1Save.FileName
                Else
                    ' Leaving without an export restores the culture first, as every later exit
                    ' does.
                    t.CurrentCulture = originalCulture
                    Exit Do
                End If
                ' UnitVal is read from here on to label the unit row and to convert each value.
                ' Codes 0 to 3 get their own labels, and any other code is labelled in metres.
                Call USBGetUnit(UnitVal)

                ' A non-negative intSelectedLanguageIndex selects texts from strLanguageText;
                ' otherwise fixed English strings are used. The same test picks between the two
                ' throughout, and section names compared later must come from the same source as
                ' the ones assigned.
                If intSelectedLanguageIndex >= 0 Then
                    strBoxText = strLanguageText(2) & Chr(13) & Chr(10)
                Else
                    strBoxText = "Requesting Datafile from instrument" & Chr(13) & Chr(10)
                End If
                rtbDataExport.Text = strBoxText

                'Request Filetransfer if possible
                requestFile = "E_RECORD.TXT"
                ' Copies the twelve characters of the name into bytes 0 to 11 with Asc. The loop
                ' bound and the buffer size match this twelve-character name.
                For i = 1 To 12
                    deviceFileContentString(i - 1) = Asc(Mid(requestFile, i, 1))
                Next

                ' The size query receives the first element of the name buffer. A first answer
                ' from 1 to 400000 is accepted as it is. Otherwise up to eleven more queries run,
                ' and among those only an answer from 1 to 99999 is accepted.
                deviceFileSize = USBGetFileSize(deviceFileContentString(0))
                If deviceFileSize <= 0 Or deviceFileSize > 400000 Then
                    For j = 0 To 10
                        deviceFileSize = USBGetFileSize(deviceFileContentString(0))
                        If deviceFileSize > 0 And deviceFileSize < 100000 Then
                            ' Setting j to 99 marks success and ends the loop, because Next then
                            ' raises it to 100, past the bound of 10.
                            j = 99
                        End If
                    Next
                    ' After eleven failed retries j is 11, so j < 99 means no valid size came
                    ' back; on success j is 100. This test is reached only when the first answer
                    ' was out of range.
                    If j < 99 Then
                        ' Error code 53 is reported and the export ends; the chosen export file
                        ' has not been created at this point.
                        Errorhandler(53, "")
                        If intSelectedLanguageIndex >= 0 Then
                            strBoxText = strBoxText + strLanguageText(3) + Chr(13) + Chr(10)
                            strBoxText = strBoxText + strLanguageText(4) + Chr(13) + Chr(10)
                        Else
                            strBoxText = strBoxText + "No measurement Data / Filesize invalid" + Chr(13) + Chr(10)
                            strBoxText = strBoxText + "Data export cancelled" + Chr(13) + Chr(10)
                        End If
                        rtbDataExport.Text = strBoxText
                        t.CurrentCulture = originalCulture
                        Exit Do
                    End If
                End If
                'If j=99 Then continue, else Exit Do
                'Compiler doesn't want to enter deviceFilesize for deviceFileContentByte
                filesize = deviceFileSize
                ' ReDim takes the upper bound, so filesize - 1 gives exactly filesize bytes.
                ReDim deviceFileContentByte(filesize - 1)

                If intSelectedLanguageIndex >= 0 Then
                    strBoxText = strBoxText + strLanguageText(5) + Chr(13) + Chr(10)
                Else
                    strBoxText = strBoxText + "Transferring Data to PC" + Chr(13) + Chr(10)
                End If
                rtbDataExport.Text = strBoxText

                ' The local copy is deleted first because FilePut in Binary mode writes over an
                ' existing file from its first byte without shortening it. Bytes of a longer
                ' earlier copy would otherwise remain at its end and be read as records.
                If My.Computer.FileSystem.FileExists(deviceFile) Then
                    My.Computer.FileSystem.DeleteFile(deviceFile)
                End If

                ' Processes pending window messages so the status text just assigned is drawn
                ' before the transfer call, which runs on this same thread.
                System.Windows.Forms.Application.DoEvents()
                ' The transfer's status, 0 when it worked, replaces deviceFileSize. The steps
                ' below go by filesize, and a failed transfer ends the export.
                deviceFileSize = USBGetFile(deviceFileContentString(0), deviceFileContentByte(0), filesize)
                sngFileNum = FreeFile()

                'Get Device File Data
                FileOpen(sngFileNum, deviceFile, OpenMode.Binary, OpenAccess.Write)
                filePosition = 1
                ' Writing starts at byte 1 and covers the whole buffer of filesize bytes.
                FilePut(sngFileNum, deviceFileContentByte, filePosition)

                FileClose(sngFileNum)

                ' The export runs only when the size is positive and the transfer returned status
                ' 0.
                If filesize > 0 And deviceFileSize = 0 Then
                    ' The wait cursor stays on until the record loop has finished and both files
                    ' are closed.
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                    ' With append set to False any existing file at the chosen path is replaced.
                    ' Encoding.Unicode writes UTF-16 text, and the writer stays open until after
                    ' the last record.
                    strFileWrite = My.Computer.FileSystem.OpenTextFileWriter(asciiExportFile, False, System.Text.Encoding.Unicode)

                    'Read the deviceFile
                    userCancel = 1
                    sngFileNum = FreeFile()
                    ' The local copy is reopened for reading; LineInput then returns it line by
                    ' line without the line terminators.
                    FileOpen(sngFileNum, deviceFile, OpenMode.Binary, OpenAccess.Read)
                    'Get Header Data, Reads 1. line of file
                    currentline = LineInput(sngFileNum)

                    ' i and k restart the split: i is the character position where the next field
                    ' begins and k is the slot to fill.
                    i = 1
                    k = 1
                    If intSelectedLanguageIndex >= 0 Then
                        strBoxText = strBoxText + strLanguageText(8) + Chr(13) + Chr(10)
                    Else
                        strBoxText = strBoxText + "Exporting Header to Ascii Export File" + Chr(13) + Chr(10)
                    End If
                    rtbDataExport.Text = strBoxText

                    ' Split at tabs into linedata(1) to linedata(10); an empty field gives an
                    ' empty slot. When no further tab is found, the current slot takes the rest
                    ' of the line and splitting stops. A line with fewer fields therefore leaves
                    ' the higher slots untouched.
                    Do Until k > 10
                        ' InStr returns 0 when no tab follows, which is below i and selects the
                        ' last-field branch. For A, tab, tab, C the slots become A, empty and C.
                        l = InStr(i, currentline, Chr(9))
                        If l >= i Then
                            linedata(k) = Mid(currentline, i, l - i)
                            k = k + 1
                            i = l + 1
                        Else
                            linedata(k) = Mid(currentline, i, Len(currentline))
                            k = 11
                        End If
                    Loop
                    'Dimension linedata(1 ....10)

                    If intSelectedLanguageIndex >= 0 Then
                        ' The title ends with two vbNewLine plus the WriteLine terminator, which
                        ' leaves two blank lines before the first section. The localized form uses
                        ' the button's caption as the title text.
                        s = "Sprinter: " & cmdAsciiExport.Text & day & "-" & month & "-" & year & " " & fixhour & "h" & fixminute & vbNewLine & vbNewLine
                    Else
                        s = "Sprinter: Ascii Data Report, " & day & "-" & month & "-" & year & " " & fixhour & "h" & fixminute & vbNewLine & vbNewLine
                    End If
                    strFileWrite.WriteLine(s)
                    ' The title row is built in s but not written here. It becomes part of
                    ' currentline, which is written again with every section heading.
                    s = ""

                    'Write Header Description
                    If intSelectedLanguageIndex >= 0 Then
                        'write in the appropriate display language
                        s = s + strLanguageText(48) & Chr(9) 'Local Time  
                        s = s + strLanguageText(49) & Chr(9) 'Operator   
                        s = s + strLanguageText(36) & Chr(9) 'Job Name
                        s = s + strLanguageText(37) & Chr(9) 'Run / Line Name
                        s = s + strLanguageText(50) & Chr(9) 'Point Name
                        s = s + strLanguageText(51) & Chr(9) 'Meas. Unit
                        s = s + strLanguageText(38) & Chr(9) 'Starting Point Name
                        s = s + strLanguageText(52) & Chr(9) 'Comment
                        s = s + strLanguageText(44) & Chr(9) 'Project Name
                        s = s + strLanguageText(53) & Chr(9) 'Instrument Name
                    Else 'Default write in English
                        ' English titles are the header line's own ten fields, except that column
                        ' 9 is always titled Elevation.
                        For j = 1 To 10
                            If j = 9 Then
                                s = s & "Elevation" & Chr(9)
                            Else
                                s = s & linedata(j) & Chr(9)
                            End If
                        Next j
                    End If
                    If intSelectedLanguageIndex >= 0 Then
                        s = s & strLanguageText(20) & Chr(9) 'Cut 
                        s = s & strLanguageText(21) & Chr(9) 'Fill
                        ' The localized dH title already ends in CR LF. With the vbNewLine added
                        ' next, a blank line separates the title row from the unit row in that
                        ' language mode only.
                        s = s & strLanguageText(22) & Chr(13) & Chr(10) 'dH / Delta Height
                    Else
                        s = s & "Cut" & Chr(9)
                        s = s & "Fill" & Chr(9)
                        s = s & "Delta Height dH"
                    End If

                    ' From here on currentline holds the two-row heading, titles and then units,
                    ' that is written after each section name; it no longer holds a line read from
                    ' the file.
                    currentline = s & vbNewLine
                    'Write Unit z. dem Line

                    s = ""
                    ' Only columns 3, 4, 9 and 10 carry a unit label, matching the columns
                    ' converted later. The other six columns get just a tab so the labels line up
                    ' under their titles.
                    For j = 1 To 10
                        If j = 3 Or j = 4 Or j = 9 Or j = 10 Then
                            If UnitVal = 0 Then
                                s = s & " [m]" & Chr(9)
                            ElseIf UnitVal = 1 Then
                                s = s & " [int. ft]" & Chr(9)
                            ElseIf UnitVal = 2 Then
                                s = s & " [us. ft]" & Chr(9)
                            ElseIf UnitVal = 3 Then
                                s = s & " [us. ft 1/16]" & Chr(9)
                            Else
                                s = s & " [m]" & Chr(9)
                            End If
                        Else
                            s = s & Chr(9)
                        End If
                    Next j
                    ' Cut, Fill and dH share one unit. The last label has no trailing tab because
                    ' the WriteLine that writes the heading ends the row.
                    If UnitVal = 0 Then
                        s = s & " [m]" & Chr(9)
                        s = s & " [m]" & Chr(9)
                        s = s & " [m]"
                    ElseIf UnitVal = 1 Then
                        s = s & " [int. ft]" & Chr(9)
                        s = s & " [int. ft]" & Chr(9)
                        s = s & " [int. ft]"
                    ElseIf UnitVal = 2 Then
                        s = s & " [us. ft]" & Chr(9)
                        s = s & " [us. ft]" & Chr(9)
                        s = s & " [us. ft]"
                    ElseIf UnitVal = 3 Then
                        s = s & " [us. ft 1/16]" & Chr(9)
                        s = s & " [us. ft 1/16]" & Chr(9)
                        s = s & " [us. ft 1/16]"
                    Else
                        s = s & " [m]" & Chr(9)
                        s = s & " [m]" & Chr(9)
                        s = s & " [m]"
                    End If
                    currentline = currentline & s

                    s = ""

                    i = 5 'Number of Titles in File Header

                    If intSelectedLanguageIndex >= 0 Then
                        strBoxText = strBoxText + strLanguageText(23) + Chr(13) + Chr(10)
                    Else
                        strBoxText = strBoxText + "Exporting Data to the Ascii File" + Chr(13) + Chr(10)
                    End If
                    rtbDataExport.Text = strBoxText

                    'Get Line Data and Export to Ascii File
                    On Error Resume Next
                    ' EOF on this Binary-mode file turns true once LineInput has consumed the last
                    ' byte.
                    Do While EOF(sngFileNum) <> True
                        ' EOF raises an error only when the local copy could not be opened. The error is
                        ' then shown and the export ends here, where skipping it would loop for ever.
                        If Err.Number <> 0 Then Trap_err_Handler(deviceFile) : Exit Do

                        ' The culture is set back to en-US for each record because the end of the
                        ' previous record restored the user's culture for formatting.
                        t.CurrentCulture = ci
                        ' D.Elv, cut, fill and dH are set only by some modes. Clearing them for
                        ' each record keeps earlier values out of lines that do not compute them.
                        linedata(11) = ""
                        linedata(12) = ""
                        linedata(13) = ""
                        numValue(10) = 0
                        numValue(11) = 0
                        numValue(12) = 0
                        numValue(13) = 0

                        'Get line data
                        dataline = LineInput(sngFileNum)

                        If Len(dataline) > 10 Then  'Don't process "empty" lines
                            ' Each record is split into slots 1 to 10. Field 7, a numeric mode
                            ' code, together with the flag in field 8, then selects one branch of
                            ' the chain that follows. A branch names the section in
                            ' asciiDisplayLine, replaces field 7 with a short label, and may store
                            ' a reading or put a difference into slot 13; only the first match
                            ' runs.
                            j = 1
                            k = 1
                            ' This is the same split as for the header. A record with more than
                            ' ten fields keeps only ten, because the tenth slot ends at the next
                            ' tab and the rest is dropped. Slots that a short record does not
                            ' reach keep text from the previous record, or from the header line
                            ' for the first record.
                            Do Until k > 10
                                l = InStr(j, dataline, Chr(9))
                                If l >= j Then
                                    linedata(k) = Mid(dataline, j, l - j)
                                    k = k + 1
                                    j = l + 1
                                Else
                                    linedata(k) = Mid(dataline, j, Len(dataline)) ' Length to end of line
                                    k = 11
                                End If
                            Loop

                            'Reformat line data ..............................................
                            s = ""
                            'Ht-Delta
                            If CInt(linedata(7)) = 3 And CInt(linedata(8)) = 0 Then

                                ' Code 3 with flag 0 is a Ht-Delta target.
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(24)
                                    linedata(7) = strLanguageText(25)
                                Else
                                    asciiDisplayLine = "Ht-Delta"
                                    linedata(7) = "Target"
                                End If
                                ' dH is the stored reference reading minus this target's column 3
                                ' reading; for example, 1.500 minus 1.250 puts 0.250 into slot 13.
                                ValueF3 = Value1 - Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ' Assigning the Double to a string slot converts it under the
                                ' en-US culture now in force. Slot 13 therefore holds a point
                                ' decimal that the later Double.Parse with ci reads back.
                                linedata(13) = ValueF3
                                'Reference/Benchmark
                            ElseIf CInt(linedata(7)) = 2 And CInt(linedata(8)) = 1 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(24)
                                    linedata(7) = strLanguageText(26)
                                Else
                                    asciiDisplayLine = "Ht-Delta"
                                    linedata(7) = "Ref"
                                End If
                                ' Code 2 with flag 1 is the reference; its column 3 reading is
                                ' kept in Value1 for later targets.
                                Value1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                            ElseIf CInt(linedata(7)) = 2 And CInt(linedata(8)) = 0 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(27)
                                Else
                                    asciiDisplayLine = "Ht/Dist"
                                End If
                                ' Code 2 with flag 0 gets the Ht/Dist section and an empty column
                                ' 7.
                                linedata(7) = ""
                                'Back and Foresight...........................................     
                            ElseIf CInt(linedata(7)) = 41 Or CInt(linedata(7)) = 42 And CInt(linedata(8)) = 1 Then  ' B and F redundant Measurement
                                asciiDisplayLine = "BF"
                                If CInt(linedata(7)) = 41 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci) 'eBack1
                                Else
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci) 'eFore1
                                    ' dH is the last stored back reading minus this fore reading;
                                    ' for example, back 1.500 and fore 1.200 give 0.300.
                                    ValueF3 = ValueB1 - Double.Parse(CStr(ValueF1), NumberStyles.Any, ci)
                                    linedata(13) = ValueF3
                                End If
                            ElseIf CInt(linedata(7)) = 51 Or CInt(linedata(7)) = 52 Or CInt(linedata(7)) = 53 Or CInt(linedata(7)) = 54 Or CInt(linedata(7)) = 55 Then  'B and F Sequence
                                ' Codes 51 to 54 store B1, F1, F2 and B2 in that order, and code
                                ' 55 writes their mean instead of a reading.
                                asciiDisplayLine = "BFFB"
                                If CInt(linedata(7)) = 51 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 52 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 53 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 54 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 55 Then 'Mean Value
                                    If intSelectedLanguageIndex >= 0 Then
                                        linedata(7) = strLanguageText(28)
                                    Else
                                        linedata(7) = "BFFB-Mean"
                                    End If
                                    ' Dividing by -2 gives the mean of the two back-minus-fore
                                    ' differences. For example, B1 1.500, F1 1.200, F2 1.210 and
                                    ' B2 1.510 give (2.410 - 3.010) / -2 = 0.300.
                                    ValueMean = ((ValueF1 + ValueF2) - (ValueB1 + ValueB2)) / -2
                                    linedata(3) = "" 'Delete the irrelevant middle Values from the output file
                                    linedata(4) = ""
                                    linedata(13) = ValueMean
                                End If
                            ElseIf CInt(linedata(7)) = 61 Or CInt(linedata(7)) = 62 Or CInt(linedata(7)) = 63 Then 'BIF-Return- Measurement
                                ' Code 61 stores the back reading. Codes 62 and 63 each give dH as
                                ' that back reading minus their own; for example, 1.500 minus
                                ' 0.900 gives 0.600 for code 63.
                                asciiDisplayLine = "BIF"
                                If CInt(linedata(7)) = 61 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 62 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                    ValueF3 = ValueB1 - Double.Parse(CStr(ValueF1), NumberStyles.Any, ci)
                                    linedata(13) = ValueF3
                                ElseIf CInt(linedata(7)) = 63 Then
                                    linedata(7) = "I"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                    ValueF3 = ValueB1 - Double.Parse(CStr(ValueF2), NumberStyles.Any, ci)
                                    linedata(13) = ValueF3
                                End If
                            ElseIf CInt(linedata(7)) = 142 Then
                                ' Codes 142 to 144 only set the section name. Field 7 keeps its
                                ' number and no reading is stored.
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(65)
                                Else
                                    asciiDisplayLine = "2nd Order Linelevelling"
                                End If
                            ElseIf CInt(linedata(7)) = 143 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(66)
                                Else
                                    asciiDisplayLine = "3rd Order Linelevelling"
                                End If
                            ElseIf CInt(linedata(7)) = 144 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(67)
                                Else
                                    asciiDisplayLine = "4th Order Linelevelling"
                                End If
                                'FB11
                            ElseIf CInt(linedata(7)) = 105 Or CInt(linedata(7)) = 106 Or CInt(linedata(7)) = 107 Or CInt(linedata(7)) = 108 Or CInt(linedata(7)) = 113 Or CInt(linedata(7)) = 114 Or CInt(linedata(7)) = 115 Or CInt(linedata(7)) = 116 Then 'FB11
                                ' These codes, like the other second-order and journey sections
                                ' that follow, only store readings in B1, B2, F1 and F2 and label
                                ' field 7 as B or F. They compute no difference, so slot 13 stays
                                ' empty for them, but the stored values remain for any later
                                ' record that reads them.
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(68)
                                Else
                                    asciiDisplayLine = "2nd Order Forward Direction"
                                End If
                                ' Codes 105 and 108 map to B1 and B2, and 106 and 107 to F1 and
                                ' F2; codes 113 to 116 fill the same four values in the order F1,
                                ' B1, B2, F2.
                                If CInt(linedata(7)) = 105 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 106 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 107 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 108 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 113 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 114 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 115 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 116 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                End If
                                'FB12
                            ElseIf CInt(linedata(7)) = 109 Or CInt(linedata(7)) = 110 Or CInt(linedata(7)) = 111 Or CInt(linedata(7)) = 112 Or CInt(linedata(7)) = 117 Or CInt(linedata(7)) = 118 Or CInt(linedata(7)) = 119 Or CInt(linedata(7)) = 120 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(69)
                                Else
                                    asciiDisplayLine = "2nd-Order Return Direction"
                                End If
                                ' Codes 109 to 112 fill B1, F1, F2 and B2, and codes 117 to 120
                                ' fill F1, B1, B2 and F2.
                                If CInt(linedata(7)) = 109 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 110 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 111 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 112 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 117 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 118 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 119 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 120 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                End If
                                'DBF21
                            ElseIf CInt(linedata(7)) = 121 Or CInt(linedata(7)) = 122 Or CInt(linedata(7)) = 123 Or CInt(linedata(7)) = 124 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(70)
                                Else
                                    asciiDisplayLine = "Return Journey, Forward-Direction"
                                End If
                                ' Codes 121 to 124 fill B1, F1, F2 and B2 in that order; the next
                                ' three sections follow the same order with their own codes.
                                If CInt(linedata(7)) = 121 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 122 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 123 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 124 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                End If

                                'DBF22
                            ElseIf CInt(linedata(7)) = 125 Or CInt(linedata(7)) = 126 Or CInt(linedata(7)) = 127 Or CInt(linedata(7)) = 128 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(71)
                                Else
                                    asciiDisplayLine = "Return Journey, Return-Direction"
                                End If
                                If CInt(linedata(7)) = 125 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 126 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 127 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 128 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                End If
                                'SBF11
                            ElseIf CInt(linedata(7)) = 129 Or CInt(linedata(7)) = 130 Or CInt(linedata(7)) = 131 Or CInt(linedata(7)) = 132 Then
                                ' The two single-journey sections get a heading without the title
                                ' and unit rows when the section changes.
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(72)
                                Else
                                    asciiDisplayLine = "Single Journey, 1st Staff"
                                End If
                                If CInt(linedata(7)) = 129 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 130 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 131 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 132 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                End If
                                'SBF12        
                            ElseIf CInt(linedata(7)) = 133 Or CInt(linedata(7)) = 134 Or CInt(linedata(7)) = 135 Or CInt(linedata(7)) = 136 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(73)
                                Else
                                    asciiDisplayLine = "Single Journey, 2nd Staff"
                                End If
                                If CInt(linedata(7)) = 133 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 134 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 135 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 136 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                End If
                                'FBFB - Streckenmessung
                            ElseIf CInt(linedata(7)) = 137 Or CInt(linedata(7)) = 138 Or CInt(linedata(7)) = 139 Or CInt(linedata(7)) = 140 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    asciiDisplayLine = strLanguageText(74)
                                Else
                                    asciiDisplayLine = "4th Order"
                                End If
                                ' Unlike the sections before it, this one takes both back readings
                                ' first: 137 and 138 fill B1 and B2, then 139 and 140 fill F1 and
                                ' F2.
                                If CInt(linedata(7)) = 137 Then
                                    linedata(7) = "B"
                                    ValueB1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 138 Then
                                    linedata(7) = "B"
                                    ValueB2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 139 Then
                                    linedata(7) = "F"
                                    ValueF1 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                ElseIf CInt(linedata(7)) = 140 Then
                                    linedata(7) = "F"
                                    ValueF2 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                End If
                                'Cut and Fill
                            ElseIf CInt(linedata(7)) = 101 Or CInt(linedata(7)) = 102 Or CInt(linedata(7)) = 103 Then   'Add Height to cut Fill Points 

                                ' For cut-and-fill records the section name comes from field 8 and
                                ' column 10, while the field 7 label comes from the code 101 to
                                ' 103, so the two can differ. Flag 1 starts a reference section
                                ' and remembers its column 10.
                                If CInt(linedata(8)) = 1 Then 'Point is Reference Point
                                    If intSelectedLanguageIndex >= 0 Then
                                        asciiDisplayLine = strLanguageText(32)
                                    Else
                                        asciiDisplayLine = "CF-Ref"
                                    End If
                                    lastStaff = linedata(10)
                                ElseIf StrComp(linedata(10), lastStaff) Then ' 1st staff differs from the last one
                                    ' StrComp returns a nonzero value when column 10 differs from
                                    ' the remembered text, and any nonzero value counts as True. A
                                    ' changed column 10 therefore starts a CF_D_Elv section and
                                    ' becomes the new remembered text.
                                    If intSelectedLanguageIndex >= 0 Then
                                        asciiDisplayLine = strLanguageText(33)
                                    Else
                                        ' These English section names are tested again when column
                                        ' 10 and slots 11 to 13 are formatted, so a change here
                                        ' needs the matching tests changed too.
                                        asciiDisplayLine = "CF_D_Elv"
                                    End If
                                    lastStaff = linedata(10)
                                Else
                                    ' Column 10 matches the remembered text, so the record belongs
                                    ' to the plain CF section.
                                    If intSelectedLanguageIndex >= 0 Then
                                        asciiDisplayLine = strLanguageText(34)
                                    Else
                                        asciiDisplayLine = "CF"
                                    End If
                                End If

                                If CInt(linedata(7)) = 101 Then
                                    If intSelectedLanguageIndex >= 0 Then
                                        linedata(7) = strLanguageText(32)
                                    Else
                                        linedata(7) = "CF-Ref"
                                    End If
                                ElseIf CInt(linedata(7)) = 102 Then
                                    If intSelectedLanguageIndex >= 0 Then
                                        linedata(7) = strLanguageText(33)
                                    Else
                                        linedata(7) = "CF-D.Elv"
                                    End If
                                ElseIf CInt(linedata(7)) = 103 Then
                                    If intSelectedLanguageIndex >= 0 Then
                                        linedata(7) = strLanguageText(34)
                                    Else
                                        linedata(7) = "CF"
                                    End If
                                End If
                                ' Columns 9 and 10 are parsed, and column 10 minus column 9 is
                                ' sorted by sign. Column 9 at 10.250 and column 10 at 10.100 give
                                ' -0.150, so Cut gets 0.150; a zero or positive difference goes to
                                ' Fill. This also overwrites Value1, the Ht-Delta reference.
                                Value1 = Double.Parse(linedata(9), NumberStyles.Any, ci)
                                Value2 = Double.Parse(linedata(10), NumberStyles.Any, ci)
                                ValueF3 = Value2 - Value1

                                If ValueF3 < 0 Then
                                    linedata(11) = Math.Abs(ValueF3)
                                Else
                                    linedata(12) = Math.Abs(ValueF3)
                                End If
                            End If

                            ' A heading is written only when the section name differs from the
                            ' last one written. It consists of a blank line and the section name,
                            ' then, except for the single-journey sections, the title and unit
                            ' rows. Later records of the same section get no new heading.
                            If asciiDisplayLine <> lastline Then
                                lastline = asciiDisplayLine
                                s = s + Chr(13) + Chr(10) 'Chr(13) Carriage Return - goes to the beginning of the line, 
                                s = s + asciiDisplayLine & Chr(13) & Chr(10) 'after Extra line and return
                                'Add Titles
                                If intSelectedLanguageIndex >= 0 Then
                                    If Not (asciiDisplayLine = strLanguageText(73) Or asciiDisplayLine = strLanguageText(72)) Then
                                        s = s & currentline
                                    End If
                                Else
                                    If Not (asciiDisplayLine = "Single Journey, 2nd Staff" Or asciiDisplayLine = "Single Journey, 1st Staff") Then
                                        s = s & currentline
                                    End If
                                End If
                                strFileWrite.WriteLine(s)
                                'Count lines written
                                i = i + 1
                            End If


                            ' Field 5 is replaced by text: 1 becomes Inverted, 2 becomes Upright,
                            ' and any other number becomes Auto, or the localized texts 29 to 31.
                            If CInt(linedata(5)) = 1 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    linedata(5) = strLanguageText(29)
                                Else
                                    linedata(5) = "Inverted"
                                End If
                            ElseIf CInt(linedata(5)) = 2 Then
                                If intSelectedLanguageIndex >= 0 Then
                                    linedata(5) = strLanguageText(30)
                                Else
                                    linedata(5) = "Upright"
                                End If
                            Else
                                If intSelectedLanguageIndex >= 0 Then
                                    linedata(5) = strLanguageText(31)
                                Else
                                    linedata(5) = "Auto"
                                End If
                            End If

                            'Round off Data
                            'UnitVal (0=m; 1=Int. Foot, 2=US Foot; 3=Missouri Mode)
                            If Len(linedata(3)) > 0 Then
                                ' Columns 3, 4 and 9 are parsed with en-US and passed through
                                ' UnitConversion with the unit code. The returned text is parsed
                                ' again into numValue for rounding, and an empty column skips all
                                ' three steps.
                                Value3 = Double.Parse(linedata(3), NumberStyles.Any, ci)
                                linedata(3) = UnitConversion(Value3, UnitVal)
                                numValue(3) = Double.Parse(linedata(3), NumberStyles.Any, ci)
                            End If
                            If Len(linedata(4)) > 0 Then
                                Value3 = Double.Parse(linedata(4), NumberStyles.Any, ci)
                                linedata(4) = UnitConversion(Value3, UnitVal)
                                numValue(4) = Double.Parse(linedata(4), NumberStyles.Any, ci)
                            End If

                            If Len(linedata(9)) > 0 Then
                                Value3 = Double.Parse(linedata(9), NumberStyles.Any, ci)
                                linedata(9) = UnitConversion(Value3, UnitVal)
                                numValue(9) = Double.Parse(linedata(9), NumberStyles.Any, ci)
                            End If
                            ' Column 10 survives only in the changed-staff and plain cut-and-fill
                            ' sections, where it is converted like the other columns. It is
                            ' cleared in the CF-Ref section and in every other section. The test
                            ' uses the section name, not the field 7 label.
                            If intSelectedLanguageIndex >= 0 Then
                                '     Sprinter     ' 
                                If asciiDisplayLine = strLanguageText(32) Then
                                    linedata(10) = ""
                                ElseIf asciiDisplayLine = strLanguageText(33) Or _
                                    asciiDisplayLine = strLanguageText(34) Then
                                    If Len(linedata(10)) > 0 Then
                                        Value3 = Double.Parse(linedata(10), NumberStyles.Any, ci)
                                        linedata(10) = UnitConversion(Value3, UnitVal)
                                        numValue(10) = Double.Parse(linedata(10), NumberStyles.Any, ci)
                                    End If
                                Else 'delete any value in field
                                    linedata(10) = ""
                                End If
                            Else
                                If asciiDisplayLine = "CF-Ref" Then
                                    linedata(10) = "" 'Deletes any value in field 10 if Ref Point used
                                ElseIf asciiDisplayLine = "CF_D_Elv" Or _
                                 asciiDisplayLine = "CF" Then
                                    If Len(linedata(10)) > 0 Then
                                        Value3 = Double.Parse(linedata(10), NumberStyles.Any, ci)
                                        linedata(10) = UnitConversion(Value3, UnitVal)
                                        numValue(10) = Double.Parse(linedata(10), NumberStyles.Any, ci)
                                    End If
                                Else ' Not Equal CF
                                    linedata(10) = ""
                                End If
                            End If
                            ' Cut, Fill and dH are converted when present. In the CF-Ref section
                            ' all three are cleared, even when a difference was computed for that
                            ' record.
                            If intSelectedLanguageIndex >= 0 Then
                                'Sprinter
                                If Len(linedata(11)) > 0 And asciiDisplayLine <> strLanguageText(32) Then
                                    Value3 = Double.Parse(linedata(11), NumberStyles.Any, ci)
                                    linedata(11) = UnitConversion(Value3, UnitVal)
                                    numValue(11) = Double.Parse(linedata(11), NumberStyles.Any, ci)
                                ElseIf asciiDisplayLine = strLanguageText(32) Then
                                    linedata(11) = ""
                                End If
                            Else 'Norm
                                If Len(linedata(11)) > 0 And asciiDisplayLine <> "CF-Ref" Then
                                    Value3 = Double.Parse(linedata(11), NumberStyles.Any, ci)
                                    linedata(11) = UnitConversion(Value3, UnitVal)
                                    numValue(11) = Double.Parse(linedata(11), NumberStyles.Any, ci)
                                ElseIf asciiDisplayLine = "CF-Ref" Then 'Avoids error "value not double" in case of empty cut displayed if CF/Ref
                                    linedata(11) = ""
                                End If
                            End If
                            If intSelectedLanguageIndex >= 0 Then
                                'Sprinter   
                                If Len(linedata(12)) > 0 And asciiDisplayLine <> strLanguageText(32) Then
                                    Value3 = Double.Parse(linedata(12), NumberStyles.Any, ci)
                                    linedata(12) = UnitConversion(Value3, UnitVal)
                                    numValue(12) = Double.Parse(linedata(12), NumberStyles.Any, ci)
                                ElseIf asciiDisplayLine = strLanguageText(32) Then
                                    linedata(12) = ""
                                End If
                            Else 'Norm
                                If Len(linedata(12)) > 0 And asciiDisplayLine <> "CF-Ref" Then
                                    Value3 = Double.Parse(linedata(12), NumberStyles.Any, ci)
                                    linedata(12) = UnitConversion(Value3, UnitVal)
                                    numValue(12) = Double.Parse(linedata(12), NumberStyles.Any, ci)
                                ElseIf asciiDisplayLine = "CF-Ref" Then 'Avoids error "value not double" in case of empty cut displayed if CF/Ref
                                    linedata(12) = ""
                                End If
                            End If
                            If intSelectedLanguageIndex >= 0 Then
                                'Sprinter
                                If Len(linedata(13)) > 0 And asciiDisplayLine <> strLanguageText(32) Then
                                    Value3 = Double.Parse(linedata(13), NumberStyles.Any, ci)
                                    linedata(13) = UnitConversion(Value3, UnitVal)
                                    numValue(13) = Double.Parse(linedata(13), NumberStyles.Any, ci)
                                ElseIf asciiDisplayLine = strLanguageText(32) Then
                                    linedata(13) = ""
                                End If
                            Else 'Norm
                                If Len(linedata(13)) > 0 And asciiDisplayLine <> "CF-Ref" Then
                                    Value3 = Double.Parse(linedata(13), NumberStyles.Any, ci)
                                    linedata(13) = UnitConversion(Value3, UnitVal)
                                    numValue(13) = Double.Parse(linedata(13), NumberStyles.Any, ci)
                                ElseIf asciiDisplayLine = "CF-Ref" Then 'Avoids error "value not double" in case of empty cut displayed if CF/Ref
                                    linedata(13) = ""
                                End If
                            End If

                            ' The user's culture is restored before formatting, so Format and the
                            ' implicit number-to-text conversions that follow use its decimal
                            ' separator. Output numbers therefore follow regional settings, while
                            ' parsing stayed on en-US.
                            t.CurrentCulture = originalCulture

                            s = ""
                            ' All thirteen slots are written with a tab after each, including the
                            ' last, so every data row ends in a tab.
                            For j = 1 To 13
                                'Caution at the moment the text is hard coded as it
                                'Should reflect the order of the data when saved to the file
                                If (j = 3 Or j = 9 Or j = 10 Or j = 11 Or j = 12 Or j = 13) And Len(linedata(j)) > 0 Then  'Round off measured Values to User given Value; text values can be rounded too
                                    ' A column left empty above stays empty, as numValue then
                                    ' holds no value of this record.
                                    ' Metric: columns 3 and 9 to 13 are rounded to 4 decimals.
                                    ' With the Japanese language, rounding index 1 keeps 4
                                    ' decimals and any other index gives 3.
                                    If UnitVal = 0 Then 'm
                                        If strDataloaderLanguage = "Japanese" Then
                                            Select Case cboRounding.SelectedIndex
                                                Case 1
                                                    ' Math.Round without a mode rounds a midpoint to the
                                                    ' even digit. The pattern then pads to four
                                                    ' decimals, so 1.2 is written as 1.2000 with the
                                                    ' culture's separator.
                                                    Value = Math.Round(numValue(j), 4)
                                                    linedata(j) = Format(Value, "####0.0000") '0.1 mm
                                                Case Else
                                                    Value = Math.Round(numValue(j), 3)
                                                    linedata(j) = Format(Value, "####0.000") '1 mm
                                            End Select
                                        Else
                                            Value = Math.Round(numValue(j), 4)
                                            linedata(j) = Format(Value, "####0.0000") '0.1 mm
                                        End If
                                    Else 'ft
                                        ' Feet: unit codes 1 and 2 round to 3 decimals, and code 3
                                        ' keeps UnitConversion's feet*inches*sixteenths text. No
                                        ' format pattern is used, so trailing zeros drop: 1.250 is
                                        ' written as 1.25.
                                        If UnitVal < 3 Then
                                            linedata(j) = Math.Round(numValue(j), 3)
                                        End If
                                    End If
                                ElseIf j = 4 And Len(linedata(j)) > 0 Then
                                    ' Column 4 is kept one decimal coarser than the other measured
                                    ' columns. That means 3 decimals in metres, or 2 under the
                                    ' Japanese setting with any index other than 1, and 2 decimals
                                    ' in decimal feet; code 3 keeps UnitConversion's text.
                                    If UnitVal = 0 Then 'm
                                        If strDataloaderLanguage = "Japanese" Then
                                            Select Case cboRounding.SelectedIndex
                                                Case 1
                                                    Value = Math.Round(numValue(j), 3)
                                                    linedata(j) = Format(Value, "####0.000") '1 mm
                                                Case Else
                                                    Value = Math.Round(numValue(j), 2)
                                                    linedata(j) = Format(Value, "####0.00") '1 cm
                                            End Select
                                        Else
                                            Value = Math.Round(numValue(j), 3)
                                            linedata(j) = Format(Value, "####0.000") '1 mm
                                        End If
                                    ElseIf UnitVal < 3 Then 'ft
                                        '2 decimal places
                                        linedata(j) = Math.Round(numValue(j), 2)
                                    End If
                                End If
                                s = s & linedata(j) & Chr(9)
                            Next
                            s = s
                            ' One output row is written per record that passed the length test.
                            strFileWrite.WriteLine(s)
                            'Count lines written
                            i = i + 1
                        End If
                        ' A record's own errors are cleared, so only EOF's can end the loop above.
                        Err.Clear()
                    Loop

                    ' Both files are closed once the loop ends. The local copy E_RECORD.TXT stays
                    ' in the application directory.
                    FileClose(sngFileNum)
                    strFileWrite.Close()
                    strFileWrite.Dispose() 'Klartextdaten
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                    If intSelectedLanguageIndex >= 0 Then
                        strBoxText = strBoxText + strLanguageText(9) + Chr(13) + Chr(10)
                    Else
                        strBoxText = strBoxText + "Export to Ascii File completed" + Chr(13) + Chr(10)
                    End If
                    rtbDataExport.Text = strBoxText
                    ' Restores the culture on the success path; the outer loop then ends because
                    ' userCancel is 1.
                    t.CurrentCulture = originalCulture
                Else
                    ' Reached when filesize is not positive or the transfer failed. The culture
                    ' is restored and the export ends.
                    t.CurrentCulture = originalCulture
                    Exit Do
                End If
            Loop
        End If

    End Sub

End Class
