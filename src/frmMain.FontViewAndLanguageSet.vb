' Fills the FontView tree from Font_Array and loads the main form's visible text from the
' translation table of the selected language. FontView_Enter clears and rebuilds the tree whenever
' it runs. Font_Array(4) becomes the root, and entries 1, 2, 3, 5 and 6 become labelled children.
' LanguageSet reads TranslationData at intSelectedLanguageIndex, so that index and the table must
' be ready before it is called. It sets control captions and combo-box items, and fills the
' form-level strLanguageText array. Closing the form calls WriteToFile.
Option Strict Off
Option Explicit On

Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds FontView from scratch: one root from Font_Array(4) and five children from entries
    ''' 1, 2, 3, 5 and 6, each child prefixed with a fixed English label. K_Count is reset here and
    ''' advanced once per step, so node Names run "0" for the root and "1" to "6" for the children.
    ''' The Name "4" is never used, and each child's Name matches the Font_Array index its text came
    ''' from.
    ''' </summary>
    Private Sub FontView_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FontView.Enter
        ' eventSender is typed Object, so ContainsFocus is resolved late-bound, which compiles
        ' only because Option Strict is Off. When the sender already reports focus inside it,
        ' nothing happens and the existing tree is kept as it is.
        If eventSender.ContainsFocus = False Then
            Dim NodeKey As Short
            Dim strNodeText As String
            ' Resetting K_Count before the rebuild makes the Names restart at 0 each time instead
            ' of growing across repeated entries.
            K_Count = 0
            FontView.Nodes.Clear()
            ' Trim strips surrounding spaces; entry 4 is used as the root text with no label
            ' prefix.
            strNodeText = Trim(Font_Array(4))
            FontView.Nodes.Add("N1", strNodeText)
            ' Nodes.Add already set this node's Name to "N1". This assignment replaces it with
            ' K_Count as text, so the root's Name, which is also its key in the Nodes collection,
            ' becomes "0".
            FontView.Nodes(FontView.Nodes.Count - 1).Name = K_Count
            FontView.ShowLines = True
            FontView.ShowPlusMinus = True
            ' Selecting the root is what makes the loop's SelectedNode.Nodes.Add calls create
            ' children of the root rather than new top-level nodes.
            FontView.SelectedNode = FontView.Nodes(FontView.Nodes.Count - 1)
            K_Count = K_Count + 1
            ' The key is built as "NC" & NodeKey + 1. Addition binds tighter than concatenation,
            ' so the keys are "NC2" to "NC7", with no "NC5" because entry 4 is skipped. Each child
            ' just added, the root's last node, is then named by K_Count.
            For NodeKey = 1 To 6
                strNodeText = Trim(Font_Array(NodeKey))
                ' NodeKey 4 has no Case, so Font_Array(4) is not repeated as a child; it already
                ' serves as the root text.
                Select Case NodeKey
                    Case 1
                        FontView.SelectedNode.Nodes.Add("NC" & NodeKey + 1, "File Vers: " & strNodeText)
                        FontView.SelectedNode.LastNode.Name = K_Count
                    Case 2
                        FontView.SelectedNode.Nodes.Add("NC" & NodeKey + 1, "File Type: " & strNodeText)
                        FontView.SelectedNode.LastNode.Name = K_Count
                    Case 3
                        FontView.SelectedNode.Nodes.Add("NC" & NodeKey + 1, "Release: " & strNodeText)
                        FontView.SelectedNode.LastNode.Name = K_Count
                    Case 5
                        FontView.SelectedNode.Nodes.Add("NC" & NodeKey + 1, "Variant: " & strNodeText)
                        FontView.SelectedNode.LastNode.Name = K_Count
                    Case 6
                        FontView.SelectedNode.Nodes.Add("NC" & NodeKey + 1, "Manufact.: " & strNodeText)
                        FontView.SelectedNode.LastNode.Name = K_Count
                End Select
                ' K_Count advances even for the skipped NodeKey 4, which keeps each child's Name
                ' equal to its NodeKey. For example, NodeKey 5 runs with K_Count 5 because K_Count
                ' started at 1 and rose once for each of NodeKey 1 to 4.
                K_Count = K_Count + 1
            Next
            ' The tree has a single top-level node, so Nodes.Count - 1 is 0 and this reselects the
            ' root after the loop.
            FontView.SelectedNode = FontView.Nodes(FontView.Nodes.Count - 1)
            FontView.Refresh()
            ' Expanding the root shows the five children at once, without the user clicking the
            ' plus sign that ShowPlusMinus turned on.
            FontView.Nodes(0).Expand()
        End If
    End Sub

    ''' <summary>
    ''' WriteToFile runs in FormClosed, after the form is already closed, so nothing here can cancel
    ''' the close; FormClosedEventArgs has no Cancel flag.
    ''' </summary>
    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        WriteToFile()
    End Sub

    ''' <summary>
    ''' Every lookup indexes tTranslation directly with fixed numbers. intSelectedLanguageIndex must
    ''' be valid for tLanguageTranslation, tTranslation must reach index 114, and strLanguageText
    ''' must hold at least 85 elements (0 to 84). Otherwise an exception stops the method part-way,
    ''' leaving the captions set before that point already changed.
    ''' </summary>
    Private Sub LanguageSet()
        ' Entries 1 to 18 map one-to-one onto frame, label and button captions in the order they
        ' are assigned here.
        fraInstrumentID.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(1).strTranslation
        lblSerialNo.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(2).strTranslation
        lblProductType.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(3).strTranslation
        lblProductName.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(4).strTranslation
        lblFirmwareVersion.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(5).strTranslation
        lblFontVersion.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(6).strTranslation
        lblLayoutversion.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(7).strTranslation
        fraMultiLanguage.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(8).strTranslation
        fraCockpit.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(9).strTranslation
        lblUnits.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(10).strTranslation
        lblLanguage.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(11).strTranslation
        lblStaffPosition.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(12).strTranslation
        lblRounding.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(13).strTranslation
        lblAverage.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(14).strTranslation
        lblContrast.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(15).strTranslation
        cmdUpdateInstrument.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(16).strTranslation
        cmdUSBConnect.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(17).strTranslation
        cmdNextInstrument.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(18).strTranslation

        ' Entry 19 becomes the shared text of both combo boxes. It is assigned before their item
        ' lists are cleared and refilled.
        cboStaffPosition.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(19).strTranslation
        cboRounding.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(19).strTranslation
        ' Clearing first keeps repeated calls of LanguageSet from appending a second set of items
        ' to the list.
        cboRounding.Items.Clear()
        cboRounding.Items.Add(TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(20).strTranslation)
        cboRounding.Items.Add(TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(21).strTranslation)
        cboStaffPosition.Items.Clear()
        ' Items go in as entries 58, 57, 59, so item index 0 holds entry 58 and index 1 holds
        ' entry 57. Anything mapping SelectedIndex back to the table must follow this order, not
        ' the table's.
        cboStaffPosition.Items.Add(TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(58).strTranslation)
        cboStaffPosition.Items.Add(TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(57).strTranslation)
        cboStaffPosition.Items.Add(TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(59).strTranslation)

        ' Entries 23 and 24 are not read here; the three export buttons take entries 25 to 27.
        fraDataExport.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(22).strTranslation
        cmdDataTransfer.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(25).strTranslation
        cmdFieldBook.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(26).strTranslation
        cmdAsciiExport.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(27).strTranslation
        ' Entry 46 is used twice: here as a label caption and again below for strLanguageText(18).
        lblExcelHdr2.Text = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(46).strTranslation

        ' From here strLanguageText(i) takes tTranslation(i + 28). For example, strLanguageText(0)
        ' gets entry 28, and strLanguageText(29) gets entry 57, the same text as the second
        ' staff-position item.
        strLanguageText(0) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(28).strTranslation
        strLanguageText(1) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(29).strTranslation
        strLanguageText(2) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(30).strTranslation
        strLanguageText(3) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(31).strTranslation
        strLanguageText(4) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(32).strTranslation
        strLanguageText(5) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(33).strTranslation
        strLanguageText(6) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(34).strTranslation
        strLanguageText(7) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(35).strTranslation
        strLanguageText(8) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(36).strTranslation
        strLanguageText(9) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(37).strTranslation
        strLanguageText(10) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(38).strTranslation
        strLanguageText(11) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(39).strTranslation
        strLanguageText(12) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(40).strTranslation
        strLanguageText(13) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(41).strTranslation
        strLanguageText(14) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(42).strTranslation
        strLanguageText(15) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(43).strTranslation
        strLanguageText(16) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(44).strTranslation
        strLanguageText(17) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(45).strTranslation
        strLanguageText(18) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(46).strTranslation
        strLanguageText(19) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(47).strTranslation
        strLanguageText(20) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(48).strTranslation
        strLanguageText(21) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(49).strTranslation
        strLanguageText(22) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(50).strTranslation
        strLanguageText(23) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(51).strTranslation
        strLanguageText(24) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(52).strTranslation
        strLanguageText(25) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(53).strTranslation
        strLanguageText(26) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(54).strTranslation
        strLanguageText(27) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(55).strTranslation
        strLanguageText(28) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(56).strTranslation
        strLanguageText(29) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(57).strTranslation
        strLanguageText(30) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(58).strTranslation
        strLanguageText(31) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(59).strTranslation
        strLanguageText(32) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(60).strTranslation
        strLanguageText(33) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(61).strTranslation
        strLanguageText(34) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(62).strTranslation
        strLanguageText(35) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(63).strTranslation
        strLanguageText(36) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(64).strTranslation
        strLanguageText(37) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(65).strTranslation
        strLanguageText(38) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(66).strTranslation
        strLanguageText(39) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(67).strTranslation
        strLanguageText(40) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(68).strTranslation
        strLanguageText(41) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(69).strTranslation
        strLanguageText(42) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(70).strTranslation
        strLanguageText(43) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(71).strTranslation
        strLanguageText(44) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(72).strTranslation
        strLanguageText(45) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(73).strTranslation
        strLanguageText(46) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(74).strTranslation
        strLanguageText(47) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(75).strTranslation
        strLanguageText(48) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(76).strTranslation
        strLanguageText(49) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(77).strTranslation
        strLanguageText(50) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(78).strTranslation
        strLanguageText(51) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(79).strTranslation
        strLanguageText(52) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(80).strTranslation
        strLanguageText(53) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(81).strTranslation
        strLanguageText(54) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(82).strTranslation
        strLanguageText(55) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(83).strTranslation
        strLanguageText(56) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(84).strTranslation
        strLanguageText(57) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(85).strTranslation
        strLanguageText(58) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(86).strTranslation
        strLanguageText(59) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(87).strTranslation

        ' The offset of 28 still holds up to strLanguageText(64), which gets entry 92.
        strLanguageText(60) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(88).strTranslation
        strLanguageText(61) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(89).strTranslation
        strLanguageText(62) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(90).strTranslation
        strLanguageText(63) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(91).strTranslation
        strLanguageText(64) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(92).strTranslation
        ' Entry 93 is not read, so from here the offset is 29: strLanguageText(65) gets entry 94
        ' and strLanguageText(74) gets entry 103.
        strLanguageText(65) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(94).strTranslation
        strLanguageText(66) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(95).strTranslation
        strLanguageText(67) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(96).strTranslation
        strLanguageText(68) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(97).strTranslation
        strLanguageText(69) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(98).strTranslation
        strLanguageText(70) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(99).strTranslation
        strLanguageText(71) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(100).strTranslation
        strLanguageText(72) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(101).strTranslation
        strLanguageText(73) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(102).strTranslation
        strLanguageText(74) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(103).strTranslation
        ' Entry 104 is skipped too, raising the offset to 30: strLanguageText(75) gets entry 105,
        ' and strLanguageText(84), the last element set, gets entry 114.
        strLanguageText(75) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(105).strTranslation
        strLanguageText(76) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(106).strTranslation
        strLanguageText(77) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(107).strTranslation
        strLanguageText(78) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(108).strTranslation
        strLanguageText(79) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(109).strTranslation
        strLanguageText(80) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(110).strTranslation
        strLanguageText(81) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(111).strTranslation
        strLanguageText(82) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(112).strTranslation
        strLanguageText(83) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(113).strTranslation
        strLanguageText(84) = TranslationData.tLanguageTranslation(intSelectedLanguageIndex).tTranslation(114).strTranslation

    End Sub

End Class
