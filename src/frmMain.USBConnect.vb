' Drives the connect and disconnect menu commands for a USB instrument and switches the form's UI
' language from a spreadsheet. On connect, the instrument's name, type, serial and firmware are
' read through InitInstrument, and the firmware prefix, firmware string and product name then
' decide which settings are read back and which panels are enabled. When the firmware qualifies,
' the font and layout description files are fetched from the instrument and parsed by
' GetVersion_Instr before the tree views are filled. Disconnect clears the same shared identity
' globals that connect fills. A language change reloads translation text from an Excel workbook
' and reapplies it through LanguageSet.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.IO.File
Imports System.IO
Imports System.Math
Imports Data_Loader.clsPrint

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub mnuUSBConnect_Click(ByRef Index As Short)

        ' Errors raised here or inside called routines such as GetVersion_Instr, which has no
        ' handler of its own, jump to ErrHandler at the end.
        On Error GoTo ErrHandler
        Dim CBstyle As String
        Dim CBMsg As String
        Dim IcomMsg As String
        Dim USBtmp() As Byte = New Byte(12) {}
        Dim strSerNo As String
        Dim GR As Integer
        Dim i As Short
        Dim USBStringByte() As Byte = New Byte(16) {}

        KeyInvalid = 1
        IsPlus = 0
        ' InstrPlus is set only when the firmware string starts with "P"; it is cleared only on
        ' disconnect, so a flag from an earlier instrument stays set until then.
        If StrComp(Mid(gstrFWversion, 1, 1), "P") = 0 Then
            InstrPlus = 1
        End If

        Select Case Index
            Case 0 ' Connect to Instrument

                CBMsg = "INSTRUMENT CONNECT"

                If intSelectedLanguageIndex >= 0 Then
                    IcomMsg = strLanguageText(0)
                Else
                    IcomMsg = "Connect USB Cable and Switch On Instrument " & Chr(13) & Chr(10) & "Press ENTER or Click OK when USB ICON appears on Display"
                End If
                ' 65 is OKCancel (1) plus Information (64) in the MsgBox style flags.
                CBstyle = 65

' MsgBox returns 1 for OK, so Cancel or closing the box ends the command without touching the
' instrument.
ConnComsUSB:        If MsgBox(IcomMsg, CBstyle, CBMsg) <> 1 Then Exit Sub ' Cancel
                System.Windows.Forms.Application.DoEvents()

                ' The identity of a previously connected instrument is kept so it can be restored
                ' if the next one reports an empty serial.
                If Len(gstrSerNo) > 0 Then
                    backupstrFWversion = gstrFWversion
                    backupstrProdName = gstrProdName
                    backupstrProdType = gstrProdType
                    backupstrSerNo = gstrSerNo
                End If
                ' A positive result from InitInstrument means the identity globals were filled;
                ' the UI is then updated from them.
                If InitInstrument() > 0 Then
                    USBConnect = -1
                    txtFirmwareVer.Text = gstrFWversion
                    txtProductName.Text = gstrProdName
                    txtProductType.Text = gstrProdType
                    txtSerialNo.Text = gstrSerNo

                    ' Rechecked because InitInstrument has just replaced gstrFWversion.
                    If StrComp(Mid(gstrFWversion, 1, 1), "P") = 0 Then
                        InstrPlus = 1
                    End If
                    System.Windows.Forms.Application.DoEvents()
                    ' If the instrument reports an empty serial, the previous identity is written
                    ' back to it and saved: 12 bytes of name, 8 of type and 8 of serial, each
                    ' padded with zero bytes past the end of its text, as Asc of an empty
                    ' character would raise an error.
                    If Len(Trim(gstrSerNo)) = 0 Then
                        intIsChinavariant = 0
                        If Len(Trim(backupstrSerNo)) > 0 Then
                            gstrProdName = backupstrProdName
                            gstrProdType = backupstrProdType
                            gstrSerNo = backupstrSerNo
                            For i = 1 To 12 ' write product name
                                USBStringByte(i - 1) = Asc(Mid(gstrProdName, i, 1) & Chr(0))
                            Next i

                            Call USBSetProductName(USBStringByte(0))

                            For i = 1 To 8
                                USBStringByte(i - 1) = Asc(Mid(gstrProdType, i, 1) & Chr(0))
                            Next i
                            Call USBSetProductType(USBStringByte(0))
                            For i = 1 To 8 ' write serial Nr
                                USBStringByte(i - 1) = Asc(Mid(gstrSerNo, i, 1) & Chr(0))
                            Next i
                            Call USBSetSerialNo(USBStringByte(0))
                            Call USBSaveSettings()
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                    ' Values 0 to 3 pick the matching unit radio button; any other value leaves
                    ' the radios as they were.
                    Call USBGetUnit(UnitVal)
                    If UnitVal = 0 Then
                        Me._optUnit_0.Checked = True
                        Me._optUnit_1.Checked = False
                        Me._optUnit_2.Checked = False
                        Me._optUnit_3.Checked = False
                    ElseIf UnitVal = 1 Then
                        Me._optUnit_0.Checked = False
                        Me._optUnit_1.Checked = True
                        Me._optUnit_2.Checked = False
                        Me._optUnit_3.Checked = False
                    ElseIf UnitVal = 2 Then
                        Me._optUnit_0.Checked = False
                        Me._optUnit_1.Checked = False
                        Me._optUnit_2.Checked = True
                        Me._optUnit_3.Checked = False
                    ElseIf UnitVal = 3 Then
                        Me._optUnit_0.Checked = False
                        Me._optUnit_1.Checked = False
                        Me._optUnit_2.Checked = False
                        Me._optUnit_3.Checked = True
                    End If
                    Call USBGetRounding(Rounding)
                    ' Rounding codes 4 and 5 map to the second entry of the rounding list; every
                    ' other code maps to the first.
                    If Rounding = 4 Or Rounding = 5 Then
                        Me.cboRounding.SelectedIndex = 1
                    Else
                        Me.cboRounding.SelectedIndex = 0
                    End If

                    ' The first two characters of the serial are compared as text, so "23", "25"
                    ' or "3A" all count as at or past "23" and mark the instrument as the Chinese
                    ' variant.
                    strSerNo = ""
                    For i = 1 To 2
                        strSerNo = strSerNo & Mid(gstrSerNo, i, 1)
                    Next i

                    USBStringByte(2) = 0

                    If StrComp(strSerNo, "23") >= 0 Then
                        intIsChinavariant = 1
                    End If

                    ' StrComp orders firmware strings character by character; "P05.10" passes
                    ' against "P05.06C.03" because '1' is greater than '0' in the fifth place.
                    ' When this test fails, the variant flag set above is cleared again.
                    If InstrPlus = 1 And intIsChinavariant = 1 And StrComp(txtFirmwareVer.Text, "P05.06C.03") >= 0 And (gstrProdName = "Sprinter150" Or gstrProdName = "Sprinter250" Or gstrProdName = "Sprinter350") Then ' Is Chinavariant
                        LanguageSelection(1).strLangauge = "Chinese Simplified" ' change Names
                        LanguageSelection(1).intIndex = 2
                        LanguageSelection(2).strLangauge = "English"
                        LanguageSelection(2).intIndex = 1
                        LanguageSelection(3).strLangauge = "Chinese Traditional"
                        LanguageSelection(3).intIndex = 3
                        cboLanguageSelect.Items.Clear()
                        cboLanguageSelect.Items.Add("Chinese Simplified")
                        cboLanguageSelect.Items.Add("Chinese Traditional")
                        cboLanguageSelect.Items.Add("English")

                    Else
                        intIsChinavariant = 0
                    End If

                    ' Average count, staff position, language and contrast are read only for Plus
                    ' firmware at or past "P02.05.03" on the four named products; other
                    ' instruments get a disabled language frame and an error report instead.
                    If InstrPlus = 1 And StrComp(txtFirmwareVer.Text, "P02.05.03") >= 0 And (gstrProdName = "Sprinter50" Or gstrProdName = "Sprinter150" Or gstrProdName = "Sprinter250" Or gstrProdName = "Sprinter350") Then ' can measure average 0 every thing available
                        Call USBGetAverageNr(AverageNr)
                        txtAverageNo.Text = CStr(AverageNr)
                        Call USBGetInverseStaff(StaffPos)
                        ' Staff codes 0 and 2 select those list positions; any other code selects
                        ' position 1.
                        If StaffPos = 2 Then
                            cboStaffPosition.SelectedIndex = 2
                        ElseIf StaffPos = 0 Then
                            cboStaffPosition.SelectedIndex = 0
                        Else
                            cboStaffPosition.SelectedIndex = 1
                        End If
                        Call USBGetLanguage(LanguageSelect)
                        ' For the standard list, the entry whose intIndex matches the instrument's
                        ' language code is looked up by its text and selected; setting i past the
                        ' item count ends the loop after the first match.
                        Dim LSNr As Short = cboLanguageSelect.Items.Count
                        For i = 0 To LSNr
                            If intIsChinavariant = 0 Then
                                If LanguageSelection(i).intIndex = LanguageSelect Then
                                    GR = cboLanguageSelect.FindString(LanguageSelection(i).strLangauge)
                                    cboLanguageSelect.Select(GR, 1)
                                    cboLanguageSelect.SelectedIndex = GR
                                    i = cboLanguageSelect.Items.Count + 1
                                End If
                            Else
                                ' In the Chinese variant the list order is Simplified,
                                ' Traditional, English, so instrument code 1 selects index 2, code
                                ' 2 selects index 0 and code 3 selects index 1.
                                If LanguageSelect = 1 Then 'english
                                    cboLanguageSelect.Select(2, 1)
                                    cboLanguageSelect.SelectedIndex = 2
                                ElseIf LanguageSelect = 2 Then ' chins simplified
                                    cboLanguageSelect.Select(0, 1)
                                    cboLanguageSelect.SelectedIndex = 0
                                ElseIf LanguageSelect = 3 Then ' chiness traditiona
                                    cboLanguageSelect.Select(1, 1)
                                    cboLanguageSelect.SelectedIndex = 1
                                End If
                                i = cboLanguageSelect.Items.Count + 1
                            End If
                        Next i

                        Call USBGetContrast(ContrastSelect)
                        ' The contrast level is found by its text in the list, so a level missing
                        ' from the list gives -1 and no selection.
                        i = cboContrast.FindString(CStr(ContrastSelect))
                        cboContrast.SelectedIndex = i
                        i = cboContrast.Items.Count + 1

                        fraMultiLanguage.Visible = True
                        fraMultiLanguage.Enabled = True

                        ' The data export frame is shown for every product except the smallest
                        ' model, and the window title changes to match.
                        If gstrProdName <> "Sprinter50" Then
                            fraDataExport.Visible = True
                            fraDataExport.Enabled = True
                            If intSelectedLanguageIndex >= 0 Then
                                Me.Text = "Sprinter Data Loader R1.49"
                            Else
                                Me.Text = "Sprinter Data Loader R1.39"
                            End If

                        Else
                            fraDataExport.Visible = False
                            fraDataExport.Enabled = False
                            If intSelectedLanguageIndex >= 0 Then
                                Me.Text = "Sprinter Configurer R1.49"
                            Else
                                Me.Text = "Sprinter Configurer R1.39"
                            End If

                        End If
                        System.Windows.Forms.Application.DoEvents()
                    Else
                        fraMultiLanguage.Visible = True
                        fraMultiLanguage.Enabled = False
                        Call Errorhandler(49, "")
                    End If
                    ' Change fontpage and layout
                    If StrComp(txtFirmwareVer.Text, "04.05.01") >= 0 And StrComp(txtFirmwareVer.Text, "01.01.01") <> 0 And StrComp(txtFirmwareVer.Text, "10.10.10") <> 0 Then
                        ' Plus firmware always passes this test, because "P" sorts after every
                        ' digit in the comparison. Both file names are exactly 12 characters,
                        ' filling the first 12 bytes of USBtmp.
                        FontFile = "FONTPAGE.TXT"
                        For i = 1 To 12
                            USBtmp(i - 1) = Asc((Mid(FontFile, i, 1)))
                        Next i
                        GR = USBGetFileSize(USBtmp(0))
                        ' Files of 10 bytes or less are skipped, so GetVersion_Instr, which reads
                        ' near the end of the data, is never given a tiny buffer.
                        If GR > 10 Then
                            ' ReDim to GR gives indices 0 to GR, so GetVersion_Instr may read
                            ' FontData(GR).
                            ReDim FontData((GR))
                            Call USBGetFile(USBtmp(0), FontData(0), GR)
                            ' Font_Array receives the six description fields cut from the tail of
                            ' the file before the tree view is refilled.
                            Call GetVersion_Instr(FontData, GR, Font_Array)
                            Call FontView_Enter(FontView, New System.EventArgs)
                            System.Windows.Forms.Application.DoEvents()
                        End If

                        LayoutFile = "LAYOUTSS.TXT"
                        For i = 1 To 12
                            USBtmp(i - 1) = Asc((Mid(LayoutFile, i, 1)))
                        Next i
                        GR = USBGetFileSize(USBtmp(0))
                        If GR > 10 Then
                            ReDim LayoutData((GR))
                            Call USBGetFile(USBtmp(0), LayoutData(0), GR)
                            Call GetVersion_Instr(LayoutData, GR, Layout_Array)
                            Call LayoutView_Enter(LayoutView, New System.EventArgs)
                        End If

                    End If
                End If
                ' gblnInit is expected to be set by InitInstrument; without it the command ends
                ' here and no settings file is read.
                If Not gblnInit Then
                    If intSelectedLanguageIndex >= 0 Then
                        IcomMsg = strLanguageText(0)
                        Exit Sub
                    Else
                        MsgBox("USB Connection Failed!")
                        Exit Sub
                    End If
                End If

                ' The key passed to ReadSettingData is the upper-case model name, with "M" added
                ' when the product type is not "Standard" in either casing; other models use "Not
                ' set" with no suffix.
                IcomMsg = ""
                If gstrProdName = "Sprinter100" Then
                    IcomMsg = "SPRINTER 100"
                ElseIf gstrProdName = "Sprinter200" Then
                    IcomMsg = "SPRINTER 200"
                Else
                    IcomMsg = "Not set"
                End If

                If gstrProdType <> "Standard" And gstrProdType <> "STANDARD" And IcomMsg <> "Not set" Then
                    IcomMsg = IcomMsg & "M"
                End If

                CBMsg = ""
                ReadSettingData("SPRINTER", IcomMsg, CBMsg)

            Case 1 ' Disconnect from Instrument
                ' CloseUSB is called only when a connection was opened; the identity globals,
                ' fields and both tree views are cleared either way.
                If gblnInit Then
                    CloseUSB()
                End If
                gblnInit = False
                gstrSerNo = ""
                gstrProdType = ""
                gstrProdName = ""
                gstrFWversion = ""

                txtFirmwareVer.Text = ""
                txtProductType.Text = ""
                txtProductName.Text = ""
                txtSerialNo.Text = ""

                FontView.Nodes.Clear()
                LayoutView.Nodes.Clear()
                USBConnect = 0
                InstrPlus = 0
            Case Else
        End Select
        Exit Sub

ErrHandler:
        ' FontLoadHandle is closed here whatever step failed, so an error anywhere in the command
        ' leaves that file handle closed.
        Call Trap_err_Handler(CStr(FontLoadHandle))
        Call Errorhandler(4, "")
        FileClose(FontLoadHandle)

    End Sub
    ''' <summary>
    ''' Parses the text line at the end of a description file into six fixed-width fields in
    ''' Descr_Array(1) to Descr_Array(6), returning 1 when it finishes.
    ''' </summary>
    Private Function GetVersion_Instr(ByRef FileData() As Byte, ByRef Filesize As Integer, ByRef Descr_Array() As String) As Short
        ' looks for 0A at the end of file 
        Dim TmpString As String
        Dim TmpChar As Object
        Dim TmpData As Object
        Dim Y2 As Object
        Dim Pos_Start(6, 2) As Short
        Dim c As Integer

        GetVersion_Instr = 0

        ' The scan starts 4 bytes before the end and walks back at most 100 bytes looking for a
        ' line feed (10). Because the index is lowered after each read, stopping on a line feed at
        ' position p leaves File_Read_Pos at p - 1.
        TmpData = Filesize - 4
        File_Read_Pos = TmpData
        TmpChar = FileData(File_Read_Pos)
        Y2 = 0
        Do While TmpChar <> 10 And Y2 < 100
            TmpChar = FileData(File_Read_Pos)
            Y2 = Y2 + 1
            TmpData = TmpData - 1
            File_Read_Pos = TmpData
        Loop

        TmpString = ""
        c = 1
        ' The tail string therefore starts at p + 3 and runs to Filesize inclusive; if byte
        ' Filesize - 4 is already a line feed, the loop never runs and only the last byte is
        ' taken.
        For Y2 = File_Read_Pos + 4 To Filesize
            TmpString = TmpString & Chr(FileData(Y2))
            c = c + 1
        Next Y2

        ' Column 1 holds each field's start position in the tail string and column 2 its length,
        ' so field 4 is characters 29 to 48. Mid returns a shorter or empty field when the tail is
        ' too short.
        Pos_Start(1, 1) = 10 : Pos_Start(1, 2) = 5
        Pos_Start(2, 1) = 15 : Pos_Start(2, 2) = 6
        Pos_Start(3, 1) = 21 : Pos_Start(3, 2) = 8
        Pos_Start(4, 1) = 29 : Pos_Start(4, 2) = 20
        Pos_Start(5, 1) = 49 : Pos_Start(5, 2) = 3
        Pos_Start(6, 1) = 52 : Pos_Start(6, 2) = 15

        For Y2 = 1 To 6
            Descr_Array(Y2) = Mid(TmpString, Pos_Start(Y2, 1), Pos_Start(Y2, 2))
        Next Y2
        FileClose(Filehandle)
        Filehandle = 0
        GetVersion_Instr = 1

    End Function
    Private Sub tmrDelay_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrDelay.Tick
        ' Each tick adds one to the shared counter; the timer interval decides how fast it grows.
        counter = counter + 1
    End Sub

    Private Sub cboLanguageSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboLanguageSelect.SelectedIndexChanged

    End Sub

    Private Sub cboAppLanguageSelector_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAppLanguageSelector.SelectedIndexChanged
        On Error GoTo ErrHandler
        Dim xlApp As Object
        ' While intFirstBoot is zero or less, changes to the selector are ignored, so filling the
        ' list during startup does not reload translations.
        If intFirstBoot <= 0 Then Exit Sub
        strLanguageSelected = cboAppLanguageSelector.SelectedItem

        ' The workbook is read only when it sits beside the executable and a translation is
        ' already active; otherwise nothing changes.
        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Translation_Dataloader.xls") And intSelectedLanguageIndex >= 0 Then
            Dim newWorkSheet As Microsoft.Office.Interop.Excel.Worksheet
            xlApp = New Microsoft.Office.Interop.Excel.Application
            newWorkSheet = xlApp.Workbooks.Open(My.Application.Info.DirectoryPath & "\Translation_Dataloader.xls").Worksheets(1)

            Dim xx As Short
            Dim i As Short
            Dim LanguageColumn As Integer
            Dim TranslationLine As Integer


            intSelectedLanguageIndex = -1

            ' cboBoxTextCollection is zero-based while language numbers start at 1; the index
            ' stays -1 when the selected text matches no entry.
            For xx = 1 To LanguageItems
                If StrComp(cboBoxTextCollection(xx - 1), strLanguageSelected) = 0 Then
                    intSelectedLanguageIndex = xx
                    xx = LanguageItems + 1
                End If
            Next xx

            ' Column 1 holds the English text and language number xx sits in column xx + 1, so
            ' language 3 is read from column 4, rows 3 to TranslationItems + 2.
            LanguageColumn = 2
            For xx = 1 To LanguageItems
                If xx = intSelectedLanguageIndex Then
                    TranslationLine = 3
                    For i = 1 To TranslationItems

                        TranslationData.tLanguageTranslation(xx).tTranslation(i).TranslationID = 1
                        TranslationData.tLanguageTranslation(xx).tTranslation(i).strTranslation = newWorkSheet.Cells(TranslationLine, LanguageColumn).Text
                        TranslationData.tLanguageTranslation(xx).tTranslation(i).strEnglish = newWorkSheet.Cells(TranslationLine, 1).Text
                        TranslationLine = TranslationLine + 1
                    Next i
                End If
                LanguageColumn = LanguageColumn + 1
            Next xx

            ' Alerts are turned off so quitting does not stop on a save prompt for the opened
            ' workbook.
            xlApp.Application.DisplayAlerts = False
            xlApp.Application.Quit()
            xlApp = Nothing
            ' LanguageSet applies the newly loaded texts, and the two result boxes are emptied so
            ' no text in the old language remains.
            LanguageSet()
            rtbUpdate.Text = ""
            rtbDataExport.Text = ""
        End If
        Exit Sub
ErrHandler:
        Call Errorhandler(3, "")
        ' An error while Excel reads the workbook quits it as the normal path does.
        If Not xlApp Is Nothing Then
            xlApp.Application.DisplayAlerts = False
            xlApp.Application.Quit()
        End If
    End Sub


End Class
