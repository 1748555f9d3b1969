Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Globalization
Imports System.Threading
Imports System.Drawing.Font

Partial Friend Class frmMain
    Inherits System.Windows.Forms.Form
#Region "variables"

    ' DECLARATION OF P C . D A T A 
    ' ============================
    ' DECLARATION OF VARIABLES , TYPE , ARRAYS FOR
    ' P C . D A T A 

    '
    ' PUBLIC STUFF
    ' ------------
    Private Fileversion As Double

#End Region
#Region "Load Form"
    ' code to load form
    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim i As Short
        Dim intLanguageIndex As Short
        Dim strText As String
        Dim intColumnPointer As Integer
        Dim intRowPointer As Integer
        Dim objExcel As Object
        Dim localWorksheet1 As Microsoft.Office.Interop.Excel.Worksheet
        Dim usCulture = New System.Globalization.CultureInfo("en-US")

        Dim myCult As CultureInfo
        Dim myThread As Thread
        On Error GoTo ErrorHandler
        ' The culture is captured before the switch so either exit can restore it.
        myCult = CultureInfo.CurrentCulture()
        myThread = Thread.CurrentThread()

        ' Excel is driven under en-US and the caller's culture is restored afterwards. Both the
        ' normal path and the error handler put it back.
        myThread.CurrentCulture = usCulture

        gblnInit = False
        NumLanguages = 0
        NumManufacturers = 0
        NumTypes = 0
        NumPaths = 0
        NumFirmwares = 0
        NumFirmwarePaths = 0
        intSelectedLanguageIndex = -1
        'get the file path used to start the program
        VB.ChDir(My.Application.Info.DirectoryPath)
        ' The drive is the path's root less its separator, "C:" for example, and none where paths
        ' have no drive letter.
        VB.ChDrive(IO.Path.GetPathRoot(My.Application.Info.DirectoryPath).TrimEnd("/"c, "\"c))

        Fileversion = 1.0#
        backupstrFWversion = ""
        backupstrSerNo = ""
        backupstrProdName = ""
        backupstrProdType = ""

        For i = 1 To 30
            LanguageSelection(i).intIndex = i
        Next i
        LanguageSelection(29).strLangauge = "Albanian"
        LanguageSelection(27).strLangauge = "Bulgarian"
        LanguageSelection(13).strLangauge = "Chinese Simplified"
        LanguageSelection(14).strLangauge = "Chinese Traditional"
        LanguageSelection(24).strLangauge = "Croatian"
        LanguageSelection(19).strLangauge = "Czech"
        LanguageSelection(7).strLangauge = "Danish"
        LanguageSelection(5).strLangauge = "Dutch"
        LanguageSelection(1).strLangauge = "English"
        LanguageSelection(11).strLangauge = "Finnish"
        LanguageSelection(3).strLangauge = "French"
        LanguageSelection(2).strLangauge = "German"
        LanguageSelection(22).strLangauge = "Greek"
        LanguageSelection(20).strLangauge = "Hungarian"
        LanguageSelection(6).strLangauge = "Italian"
        LanguageSelection(12).strLangauge = "Japanese"
        LanguageSelection(16).strLangauge = "Korean"
        LanguageSelection(25).strLangauge = "Latvian"
        LanguageSelection(9).strLangauge = "Norwegian"
        LanguageSelection(17).strLangauge = "Polish"
        LanguageSelection(10).strLangauge = "Portuguese"
        LanguageSelection(21).strLangauge = "Romanian"
        LanguageSelection(15).strLangauge = "Russian"
        LanguageSelection(23).strLangauge = "Serbian"
        LanguageSelection(28).strLangauge = "Slovak"
        LanguageSelection(18).strLangauge = "Slovenian"
        LanguageSelection(4).strLangauge = "Spanish"
        LanguageSelection(8).strLangauge = "Swedish"
        LanguageSelection(26).strLangauge = "Turkish"

        'read an ini file that contains the name of the selected language   *****************************
        strLanguageSelected = System.IO.File.ReadAllText(My.Application.Info.DirectoryPath & Chr(92) & "settings.ini")
        '****************************************************************
        ' WE TOOK THE LANGUAGE ACCESS OUT OF THIS PROGRAM. EVERTHING NOW IS ENGLISH.
        ' INSTEAD OF THE ACCESSDATABASE WE READ AN EXCELSHEET TRANSLATION_DATALOADER.XLS
        ' WHERE ALL THE DATA FOR THE LANGUAGE HAS BEEN SAVED.

        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & Chr(92) & "Translation_Dataloader.xls") Then


            ' Excel is late bound. If it cannot be created, control goes to the error handler and
            ' no translations are loaded.
            objExcel = VB.CreateObject("Excel.Application")

            strText = My.Application.Info.DirectoryPath & "\" & "Translation_Dataloader.xls"
            localWorksheet1 = objExcel.Workbooks.Open(strText).Worksheets(1)

            '***************parse the excel file******************

            intColumnPointer = 1
            intRowPointer = 2
            ' Excel's Cells takes the row first, so despite the names this walks row 1 from column
            ' 2 to the right; each filled cell is one language column.
            strText = localWorksheet1.Cells(intColumnPointer, intRowPointer).Text

            Do Until Len(strText) = 0 Or intRowPointer >= 99
                intRowPointer = intRowPointer + 1
                strText = localWorksheet1.Cells(intColumnPointer, intRowPointer).Text
            Loop

            ' Example: columns 2 to 4 filled and column 5 empty leave the pointer at 5, giving 3
            ' languages. The scan stops at column 99, so at most 97 are counted.
            LanguageItems = intRowPointer - 2
            intColumnPointer = 3
            intRowPointer = 1
            ' This walks column 1 from row 3 downward. Each filled row is one text to translate,
            ' with its English source in column 1.
            strText = localWorksheet1.Cells(intColumnPointer, intRowPointer).Text

            Do Until Len(strText) = 0 Or intColumnPointer >= 120
                intColumnPointer = intColumnPointer + 1
                strText = localWorksheet1.Cells(intColumnPointer, intRowPointer).Text
            Loop
            ' Example: rows 3 to 10 filled and row 11 empty give 8 translation items.
            TranslationItems = intColumnPointer - 3

            ReDim strLanguageText(TranslationItems - 24)

            ' These arrays are used from index 1, so slot 0 is never filled.
            ReDim TranslationData.tLanguage(LanguageItems)
            ReDim TranslationData.tLanguageTranslation(LanguageItems)

            For i = 1 To LanguageItems
                ReDim TranslationData.tLanguageTranslation(i).tTranslation(TranslationItems)
            Next

            intRowPointer = 2
            intColumnPointer = 1
            For i = 1 To LanguageItems

                TranslationData.tLanguage(i).intLanguageID = 1
                TranslationData.tLanguage(i).strEnglishLanguage = localWorksheet1.Cells(intColumnPointer, intRowPointer).Text
                TranslationData.tLanguage(i).strNativeLanguage = localWorksheet1.Cells(intColumnPointer + 1, intRowPointer).Text
                intRowPointer = intRowPointer + 1
            Next

            ' The combo list is 0-based while the language arrays start at 1, so combo index =
            ' language index - 1.
            ReDim cboBoxTextCollection(LanguageItems)
            For i = 1 To LanguageItems
                cboBoxTextCollection(i - 1) = TranslationData.tLanguage(i).strNativeLanguage & " (" & TranslationData.tLanguage(i).strEnglishLanguage & ")"
                cboAppLanguageSelector.Items.Add(cboBoxTextCollection(i - 1))
                'do not forget to show the form
            Next
            cboAppLanguageSelector.Visible = True
            ' Setting index 0 fails when the sheet lists no languages, which jumps to the error
            ' handler.
            cboAppLanguageSelector.SelectedIndex = 0
            lblLanguageSelector.Visible = True

            'check if there is a language selected otherwise just use English

            If Len(strLanguageSelected) > 4 And Len(strLanguageSelected) < 60 Then
                intSelectedLanguageIndex = -1
                For i = 1 To LanguageItems
                    ' StrComp here is an exact, case-sensitive match against the combo text
                    ' "Native (English)". Any extra character in settings.ini, such as a trailing
                    ' line break, prevents a match.
                    If StrComp(cboBoxTextCollection(i - 1), strLanguageSelected) = 0 Then
                        intSelectedLanguageIndex = i
                        cboAppLanguageSelector.SelectedIndex = i - 1
                        'set the Application Language to the selected language index

                        '****************** excelfile
                        cboAppLanguageSelector.Text = cboBoxTextCollection(i - 1)
                        strDataloaderLanguage = TranslationData.tLanguage(i).strEnglishLanguage

                        'clear the rest of the loop
                        i = LanguageItems + 1
                    End If
                Next i
            Else        'at first time load the language is set to english.
                ' Index 1 is whatever language is in column 2 of the sheet, not a lookup by name.
                intSelectedLanguageIndex = 1
            End If

            'get all translations according to language

            intRowPointer = 2

            ' Language i sits in column i + 1. Only the selected column is read, so other
            ' languages keep empty translation entries. If no saved language matched, the index is
            ' -1 and nothing is read here.
            For intLanguageIndex = 1 To LanguageItems

                If intLanguageIndex = intSelectedLanguageIndex Then
                    intColumnPointer = 3
                    For i = 1 To TranslationItems

                        TranslationData.tLanguageTranslation(intLanguageIndex).tTranslation(i).TranslationID = 1
                        TranslationData.tLanguageTranslation(intLanguageIndex).tTranslation(i).strTranslation = localWorksheet1.Cells(intColumnPointer, intRowPointer).Text
                        TranslationData.tLanguageTranslation(intLanguageIndex).tTranslation(i).strEnglish = localWorksheet1.Cells(intColumnPointer, 1).Text
                        intColumnPointer = intColumnPointer + 1
                    Next i
                End If
                intRowPointer = intRowPointer + 1
            Next

            ' Alerts are switched off so Quit closes the opened workbook without a save prompt
            ' that would block.
            objExcel.Application.DisplayAlerts = False
            objExcel.Application.Quit()
            objExcel = Nothing

            intFirstBoot = 0
            intFirstBoot = 1
            LanguageSet()
        Else
            ' Without the workbook, slots 0 to 150 (151 entries) all hold "-1".
            TranslationItems = 150
            ReDim strLanguageText(TranslationItems)
            For i = 0 To TranslationItems
                strLanguageText(i) = "-1"
            Next i
        End If

        myThread.CurrentCulture = myCult


        ' USB starts disconnected, so manual recovery is refused until a connection sets this.
        USBConnect = 0


        Exit Sub

ErrorHandler:
        Errorhandler(3, "")
        myThread.CurrentCulture = myCult
        ' An error while Excel reads the workbook quits it as the normal path does.
        If Not objExcel Is Nothing Then
            objExcel.Application.DisplayAlerts = False
            objExcel.Application.Quit()
        End If

    End Sub
#End Region
#Region "Form Terminate"
    Private Sub Form_Terminate()
        'code to close form

        On Error Resume Next            'ignore errors.

        ' not 100% sure how to use this kill command
        Dim strFilePath As String

        ' The USB link is closed only after initialisation has set the flag.
        If gblnInit Then
            'make sure while running there is no connection to the instrument
            CloseUSB()
        End If
        strFilePath = My.Application.Info.DirectoryPath & "\E_RECORD.TXT"

        ' Kill raises when the file is absent. The Resume Next above lets the sub finish
        ' regardless.
        Kill(strFilePath)
    End Sub

#End Region

#Region "Layoutview"


    Private Sub LayoutView_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LayoutView.Enter

        Dim intIndex As Short
        Dim strNodeName As String

        ' The tree is rebuilt each time focus enters from outside. Moving focus within the view
        ' does not rebuild it.
        If eventSender.ContainsFocus = False Then

            K_Count = 0
            LayoutView.Nodes.Clear()
            ' Element 4 names the root, which is why the loop below has no case for 4.
            strNodeName = Trim(Layout_Array(4))

            FontNodX = LayoutView.Nodes.Add("N1", strNodeName)
            LayoutView.Nodes(LayoutView.Nodes.Count - 1).Name = CStr(K_Count)
            LayoutView.ShowLines = True
            LayoutView.ShowPlusMinus = True

            LayoutView.SelectedNode = LayoutView.Nodes(LayoutView.Nodes.Count - 1)

            K_Count = K_Count + 1

            For intIndex = 1 To 6
                strNodeName = Trim(Layout_Array(intIndex))
                ' Elements 1, 2, 3, 5 and 6 become children of the root, each named by K_Count
                ' once added. K_Count still advances for 4.
                Select Case intIndex
                    Case 1
                        LayoutView.SelectedNode.Nodes.Add("NC" & (intIndex + 1), "File Vers: " & strNodeName)
                        LayoutView.SelectedNode.LastNode.Name = CStr(K_Count)
                    Case 2
                        LayoutView.SelectedNode.Nodes.Add("NC" & (intIndex + 1), "File Type: " & strNodeName)
                        LayoutView.SelectedNode.LastNode.Name = CStr(K_Count)
                    Case 3
                        LayoutView.SelectedNode.Nodes.Add("NC" & (intIndex + 1), "Release: " & strNodeName)
                        LayoutView.SelectedNode.LastNode.Name = CStr(K_Count)
                    Case 5
                        LayoutView.SelectedNode.Nodes.Add("NC" & (intIndex + 1), "Variant: " & strNodeName)
                        LayoutView.SelectedNode.LastNode.Name = CStr(K_Count)
                    Case 6
                        LayoutView.SelectedNode.Nodes.Add("NC" & (intIndex + 1), "Manufact.: " & strNodeName)
                        LayoutView.SelectedNode.LastNode.Name = CStr(K_Count)
                End Select
                K_Count = K_Count + 1
            Next intIndex

            LayoutView.SelectedNode = LayoutView.Nodes(LayoutView.Nodes.Count - 1)
            LayoutView.Refresh()
            LayoutView.Nodes(0).Expand()

        End If

    End Sub

#End Region


#Region "menu"

    Private Sub cmdManualRecovery_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdManualRecovery.Click
        mnuManualRecovery_Click(0)
    End Sub

    Private Sub cmdReleaseInstrument_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdReleaseInstrument.Click
        mnuReleaseInstrument_Click(0)
    End Sub

    Private Sub mnuManualRecovery_Click(ByRef Index As Short)
        If USBConnect = 0 Then
            Call ModGeneral.Errorhandler(21, "")
            Exit Sub
        End If
        frmManualRecovery.ShowDialog()
        frmManualRecovery.Dispose()
    End Sub

    Private Sub mnuReleaseInstrument_Click(ByRef Index As Short)
        Dim iFlag As Integer
        'check  type and the firmware key and then with an unique serial nr a value can be calculated
        'turn this value into a code by using an algorithm with the help of this code the firmware code for release
        'is going to be calculated.
        'the codes are stored in an ini file

        iFlag = 0

        USBGetReleasedFlag(iFlag)

        ' Any positive flag counts as already released and stops here with message 42.
        If iFlag > 0 Then 'instrument released flag set
            ' Msg text: instrument has already been released
            Call ModGeneral.Errorhandler(42, Me.txtSerialNo.Text)
            Exit Sub
        End If
        'check to see if connected with a variant piston
        If UCase(Me.txtProductType.Text) = UCase("Variant") Then  'hmm but a product code can be Variant
            ' Only firmware versions starting with an uppercase "P" go on to code unlocking.
            If StrComp(Mid(gstrFWversion, 1, 1), "P") = 0 Then   ' firmwareversion min P
                IsPlus = 1
                Call ModGeneral.Errorhandler(39, Me.txtSerialNo.Text)
                ' if the instrument is code unlocked exist. nowhere in the program this flag is cleared.
                ' the instrument has to be code unlocked by switching ON to OFF to ON   ' at power up of instrument
                ' older firmware variants don't have the find file (+old files)  ' files have to be found with translation key
                frmCodeKey.ShowDialog()
                frmCodeKey.Dispose()
                ' The compare is skipped when the code dialog leaves the key marked invalid.
                If KeyInvalid = 1 Then Exit Sub
                'if unlocked the user presses the translate button which leads to the release function
                ' next proc = code result, gblncodevalid = sub = cfgtranskeyfr.frmmm -> released function
                USBCompareCode(CodeResult)

                USBGetReleasedFlag(iFlag)
            End If
        End If
    End Sub

#End Region

End Class
