' These form handlers push instrument settings over USB: units, language, staff position,
' rounding, averaging count and display contrast, then a final save. Each setter first checks
' USBConnect and validates its input against a fixed range, reporting problems through
' Errorhandler with a numeric code. It then calls a USB routine that returns zero on success and
' appends a result line to the shared strUpdate log, which is copied into rtbUpdate. Most messages
' come from strLanguageText when intSelectedLanguageIndex is non-negative, and from English
' literals otherwise. cmdUpdateInstrument_Click runs the setters in a fixed order, and
' cmdNextInstrument_Click clears the controls for another instrument.
Option Strict Off
Option Explicit On

Imports System.IO

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Has no Handles clause and is called from cmdUpdateInstrument_Click only when a language is
    ''' selected; maps the chosen combo text to a device language number through the
    ''' LanguageSelection table.
    ''' </summary>
    Private Sub cmdLanguageSelect_Click()
        Dim strText As String
        Dim strErrorstring As String
        Dim intLangSelect As Integer
        Dim intCount As Short
        Dim intError As Short
        Dim i As Short

        ' USBConnect of zero means no device is connected; error code 21 is reported and nothing
        ' is sent.
        If USBConnect = 0 Then
            intCount = 21
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If

        strText = cboLanguageSelect.GetItemText(cboLanguageSelect.SelectedItem)

        intCount = cboLanguageSelect.Items.Count
        ' The loop runs from 0 through Items.Count inclusive, so LanguageSelection is read at
        ' Count+1 positions. On a match, setting i past the bound ends the loop at the next step,
        ' so the first matching entry wins.
        For i = 0 To intCount 'Pulls out the language item ID from the list stored in modGeneral
            If LanguageSelection(i).strLangauge = strText Then
                intLangSelect = LanguageSelection(i).intIndex
                i = cboLanguageSelect.Items.Count + 1
            End If
        Next

        ' If no entry matched, intLangSelect keeps its default of 0 and is rejected here with code
        ' 45, as is any table value above 29.
        If intLangSelect < 1 Or intLangSelect > 29 Then
            intCount = 45
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If

        ' Processes pending window messages so the log text written by the caller is painted
        ' before the blocking USB call.
        Application.DoEvents()

        Cursor = Windows.Forms.Cursors.WaitCursor
        intError = USBSetLanguage(intLangSelect)
        Cursor = System.Windows.Forms.Cursors.Default

        ' Message 77 reports success and 78 reports failure; only the log records the outcome, so
        ' the caller carries on either way.
        If intError = 0 Then
            If intSelectedLanguageIndex >= 0 Then
                strUpdate = strUpdate & strLanguageText(77) & vbCrLf
            Else
                strUpdate = strUpdate & "Language Update set" & vbCrLf
            End If
            rtbUpdate.Text = strUpdate
        Else
            If intSelectedLanguageIndex >= 0 Then
                strUpdate = strUpdate & strLanguageText(78) & vbCrLf
            Else
                strUpdate = strUpdate & "Language Update Failed" & vbCrLf
            End If
            rtbUpdate.Text = strUpdate
        End If
    End Sub

    ''' <summary>
    ''' FraVis is 1 only while mnuUSBConnect_Click runs with argument 1, and is cleared right after.
    ''' </summary>
    Private Sub cmdNextInstrument_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNextInstrument.Click
        FraVis = 1

        mnuUSBConnect_Click(1)
        FraVis = 0

        InstrPlus = 0

        ' With these selections at -1, a later update skips the language and staff steps, and
        ' rounding falls back to the value 3.
        cboLanguageSelect.SelectedIndex = -1
        cboRounding.SelectedIndex = -1
        cboStaffPosition.SelectedIndex = -1

        _optUnit_0.Checked = True

        ' The average count goes back to 1, which cmdUpdateInstrument_Click sends unconditionally.
        txtAverageNo.Text = CStr(1)

        rtbUpdate.Text = ""
    End Sub

    ''' <summary>
    ''' Overwrites settings.ini in the application folder with the selected application language
    ''' item; any error is shown in a message box and otherwise ignored.
    ''' </summary>
    Private Sub WriteToFile()

        On Error GoTo WriteToFile_Error

        File.WriteAllText(My.Application.Info.DirectoryPath + "\settings.ini", cboAppLanguageSelector.SelectedItem)

        Exit Sub

WriteToFile_Error:

        MsgBox(Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Sends the averaging count typed in txtAverageNo. Non-numeric text gives code 9, and values
    ''' outside 1 to 99 give code 47.
    ''' </summary>
    Private Sub cmdSetAverage_Click()
        Dim intAverageNo As Integer
        Dim intError As Short
        Dim intCount As Short
        Dim strErrorstring As String

        If USBConnect = 0 Then
            intCount = 21
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If

        If IsNumeric(txtAverageNo.Text) Then
            ' IsNumeric accepts text such as "1e3", which CInt turns into 1000 and the range check
            ' then rejects; CInt rounds halves to even, so "2.5" becomes 2.
            intAverageNo = CInt(txtAverageNo.Text)
        Else
            intCount = 9
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If
        If intAverageNo < 1 Or intAverageNo > 99 Then
            intCount = 47
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If

        Application.DoEvents()
        intError = USBSetAverageNr(intAverageNo)
        If intError = 0 Then
            If intSelectedLanguageIndex >= 0 Then
                strUpdate = strUpdate & strLanguageText(79) & vbCrLf
            Else
                strUpdate = strUpdate & "Average Update set" & vbCrLf
            End If
            rtbUpdate.Text = strUpdate
        Else
            If intSelectedLanguageIndex >= 0 Then
                strUpdate = strUpdate & strLanguageText(80) & vbCrLf
            Else
                strUpdate = strUpdate & "Average Update Failed" & vbCrLf
            End If
            rtbUpdate.Text = strUpdate
        End If
    End Sub
    ''' <summary>
    ''' The staff position is the combo index itself, 0 to 2, sent unchanged; no selection (-1) is
    ''' reported with code 46.
    ''' </summary>
    Private Sub cmdStaffPosition_Click()
        Dim intStaffNo As Integer
        Dim intError As Short
        Dim intCount As Short
        Dim strErrorstring As String

        If USBConnect = 0 Then
            intCount = 21
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If


        intStaffNo = cboStaffPosition.SelectedIndex
        If intStaffNo < 0 Or intStaffNo > 2 Then
            intCount = 46
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If

        Application.DoEvents()
        intError = USBSetInverseStaff(intStaffNo)
        If intError = 0 Then
            If intSelectedLanguageIndex >= 0 Then
                strUpdate = strUpdate & strLanguageText(83) & vbCrLf
            Else
                strUpdate = strUpdate & "Staff Position set" & vbCrLf
            End If
            rtbUpdate.Text = strUpdate
        Else
            If intSelectedLanguageIndex >= 0 Then
                strUpdate = strUpdate & strLanguageText(84) & vbCrLf
            Else
                strUpdate = strUpdate & "Staff Update Failed" & vbCrLf
            End If
            rtbUpdate.Text = strUpdate
        End If

    End Sub

    ''' <summary>
    ''' Contrast messages are always English, unlike the other setters.
    ''' </summary>
    Private Sub cmdContrast_Click()
        Dim intContrastNo As Integer
        Dim intError As Short
        Dim intCount As Short
        Dim strErrorstring As String
        Dim intIndex As Short

        If USBConnect = 0 Then
            intCount = 21
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If

        intIndex = cboContrast.SelectedIndex

        ' Option Strict Off lets the item text convert implicitly to an integer; an item "50"
        ' sends 50, and only 10 to 90 passes the check below (code 56 otherwise).
        intContrastNo = cboContrast.GetItemText(cboContrast.Items.Item(intIndex))

        If intContrastNo < 10 Or intContrastNo > 90 Then
            intCount = 56
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If

        Application.DoEvents()

        intError = USBSetContrast(intContrastNo)

        If intError = 0 Then
            strUpdate = strUpdate & "Display Contrast set" & vbCrLf
            rtbUpdate.Text = strUpdate
        Else
            strUpdate = strUpdate & "Display Contrast Failed" & vbCrLf
            rtbUpdate.Text = strUpdate
        End If

    End Sub

    ''' <summary>
    ''' Sends every setting in a fixed order: units, language, staff position, rounding, average,
    ''' contrast, and finally USBSaveSettings. Failures in units or rounding stop the update with
    ''' code 50 and restore the cursor. Failures in the called setters are only logged, so the
    ''' sequence continues.
    ''' </summary>
    Private Sub cmdUpdateInstrument_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateInstrument.Click

        Dim intLoop As Object
        Dim intError As Integer
        Dim strLanguage As String

        Dim intUnit As Integer
        Dim intRounding As Integer
        Dim intCount As Short
        Dim strErrorstring As String

        If USBConnect = 0 Then
            intCount = 21
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If

        ' The log is cleared here, so it shows only the current update.
        rtbUpdate.Text = ""
        strUpdate = ""

        Cursor = Windows.Forms.Cursors.WaitCursor

        ' intUnit ends as the index of the first checked unit option, and stays 0 if none is
        ' checked.
        For intLoop = 0 To 3
            If (_optUnit_0.Checked = True) Then
                intUnit = 0
            ElseIf (_optUnit_1.Checked = True) Then
                intUnit = 1
            ElseIf (_optUnit_2.Checked = True) Then
                intUnit = 2
            ElseIf (_optUnit_3.Checked = True) Then
                intUnit = 3
            End If
        Next intLoop

        'Then calls the other programs to send the update.
        strLanguage = cboLanguageSelect.GetItemText(cboLanguageSelect.SelectedItem)
        ' For Japanese, any non-zero unit is forced back to unit 0, the radio buttons are reset to
        ' match, and code 55 is reported; the update then continues with unit 0.
        If strLanguage = "Japanese" Then
            If intUnit <> 0 Then
                intUnit = 0
                _optUnit_0.Checked = True
                _optUnit_1.Checked = False
                _optUnit_2.Checked = False
                _optUnit_3.Checked = False
                intCount = 55
                strErrorstring = ""
                Errorhandler(intCount, strErrorstring)
            End If
        End If

        intError = USBSetUnit(intUnit)

        If intError <> 0 Then
            intCount = 50
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Cursor = System.Windows.Forms.Cursors.Default

            Exit Sub
        End If

        If intSelectedLanguageIndex >= 0 Then
            strUpdate = strUpdate & strLanguageText(75) & vbCrLf
        Else
            strUpdate = strUpdate & "Units set" & vbCrLf
        End If
        rtbUpdate.Text = strUpdate

        ' The language and staff steps run only when their combos have a selection, so untouched
        ' settings are not sent.
        If cboLanguageSelect.SelectedIndex >= 0 Then
            If intSelectedLanguageIndex >= 0 Then
                strUpdate = strUpdate & strLanguageText(76) & vbCrLf
            Else
                strUpdate = strUpdate & "Setting Language" & vbCrLf
            End If
            rtbUpdate.Text = strUpdate
            Call cmdLanguageSelect_Click()
        End If

        If cboStaffPosition.SelectedIndex >= 0 Then
            Call cmdStaffPosition_Click()
        End If

        Application.DoEvents()

        ' A rounding index of 1 sends 4, and any other index sends 3, including -1 for no
        ' selection; for example, index 0 sends 3.
        intRounding = cboRounding.SelectedIndex
        If intRounding = 1 Then
            intRounding = 4
        Else
            intRounding = 3
        End If

        intError = USBSetRounding(intRounding)

        If intError <> 0 Then
            intCount = 50
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Cursor = System.Windows.Forms.Cursors.Default

            Exit Sub
        End If

        If intSelectedLanguageIndex >= 0 Then
            strUpdate = strUpdate & strLanguageText(81) & vbCrLf
        Else
            strUpdate = strUpdate & "Rounding set" & vbCrLf
        End If

        rtbUpdate.Text = strUpdate

        ' The average is sent on every update, whatever txtAverageNo holds, and may report its own
        ' validation error.
        Call cmdSetAverage_Click()

        If cboContrast.SelectedIndex >= 0 Then
            Call cmdContrast_Click()
        End If


        If intSelectedLanguageIndex >= 0 Then
            strUpdate = strUpdate & strLanguageText(82) & vbCrLf
        Else
            strUpdate = strUpdate & "Saving Setings" & vbCrLf
        End If
        rtbUpdate.Text = strUpdate

        Application.DoEvents()
        ' Settings are saved only after all setters have run; a zero result reports code 51, and
        ' any other result reports code 52.
        intError = USBSaveSettings()
        Cursor = Windows.Forms.Cursors.Default

        If intError = 0 Then
            intCount = 51
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        Else
            intCount = 52
            strErrorstring = ""
            Errorhandler(intCount, strErrorstring)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' After mnuUSBConnect_Click(0), the Enter handlers of FontView and LayoutView are invoked
    ''' directly with fresh EventArgs, just as if those views had gained focus.
    ''' </summary>
    Private Sub cmdUSBConnect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUSBConnect.Click
        mnuUSBConnect_Click(0)

        FontView_Enter(FontView, New System.EventArgs())
        LayoutView_Enter(LayoutView, New System.EventArgs())

    End Sub


End Class
