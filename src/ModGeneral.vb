' Holds the shared state, record layouts and message routines that the rest of the application
' reads and fills: structures with fixed-width character fields, global 1-based arrays of
' languages, types, manufacturers, firmware names and their folder paths, and the counts that
' bound them. Write_INI_File serializes those globals into LanguageSetup.ini in the application
' folder, so the counts and arrays must be filled before it is called. GetVersion_Instr finds a
' trailing descriptor in a file's bytes, cuts it into six text fields, and closes the shared
' Filehandle as it finishes. Errorhandler, Error_OkCancel and Trap_err_Handler turn a message
' number, or the current Err.Number, into a message box. Some messages come from strLanguageText
' once intSelectedLanguageIndex is 0 or more.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop

Module ModGeneral
    'Download Type structure definition
    Structure Download_Type
        ''' <summary>
        ''' Filesize is kept beside FileData rather than taken from the array bound, so the two must
        ''' agree for any code that walks FileData by size.
        ''' </summary>
        Dim Filename As String
        Dim Filesize As Integer
        Dim FileData() As Byte
    End Structure
    'Font,Layout and Path information:
    'Structure Type with common fields of Font, Layout and Path
    Public Structure Font_Layout_Path
        ''' <summary>
        ''' The attributes fix each field's width for marshaling and for VB file I/O. Write_INI_File
        ''' writes whole records of this type back to back and advances its position by Len of the
        ''' record, so changing a width changes the file layout.
        ''' </summary>
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Dim strManufacturers() As Char
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Dim strLanguages() As Char
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Dim strTypes() As Char
        <VBFixedString(255), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=255)> Dim strPath() As Char
    End Structure
    ''' <summary>
    ''' Same record idea as Font_Layout_Path but with a single 40-char name field before the
    ''' 255-char path. It is written in the [Firmware Paths] section.
    ''' </summary>
    Public Structure Firmware_Path
        <VBFixedString(40), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Dim strFirmwares() As Char
        <VBFixedString(255), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=255)> Dim strPath() As Char
    End Structure
    'Global Variables with filehandles for the Font,Layout and load file and the filehandle for logging errors
    Public Filehandle As Short
    Public FontLoadHandle As Short
    Public LayoutLoadHandle As Short
    ''' <summary>
    ''' Handles hold numbers from FreeFile. GetVersion_Instr sets Filehandle back to 0 after closing
    ''' it, so 0 is the value meaning no file is held.
    ''' </summary>
    Public FileLogHandle As Short
    'Filehandle for save settings in language.ini
    Public INI_FileHandle As Short
    Public Const strFile As String = "ManufacturerConfirmation.doc"
    ''' <summary>
    ''' A relative name. Write_INI_File switches the current directory to the application folder
    ''' before using it, so the file always lands next to the executable.
    ''' </summary>
    Private Const INI_FileName As String = "LanguageSetup.ini"
    ''' <summary>
    ''' Written as the very first bytes of the INI file. Its 17 characters decide where the first
    ''' vbCrLf goes.
    ''' </summary>
    Public Const INI_FileVersion As String = "Fileversion: 1.00"
    'Definitions to write and retrieve data to and from INI-file
    Public Const StrDefLength As Short = 40


    'Metric to US conversion factor
    Public Const METER_TO_US_FEET As Double = 3.2808333333333333
    ''' <summary>
    ''' The US factor above is 39.37 / 12 = 3.28083..., from 1 m = 39.37 in. This international
    ''' factor is 1 / 0.3048 rounded to seven places. The two differ by about 0.0000066, roughly 2
    ''' parts per million, which only shows over long distances.
    ''' </summary>
    Public Const METER_TO_INT_FEET As Double = 3.2808399
    'Files for Font,Layout and load files
    Public Const No_File_Properties As Short = 6
    'Font File array with name of Manufacturer,language and type
    Public Font_Array(No_File_Properties) As String
    'Layout File array with name of Manufacturer,language and type
    Public Layout_Array(No_File_Properties) As String
    'Data Loader File array with name of Manufacturer,language and type
    Public FontLoad_Array(No_File_Properties) As String
    'Data Loader File array with name of Manufacturer,language and type
    Public LayoutLoad_Array(No_File_Properties) As String

    Public FontData() As Byte
    Public LayoutData() As Byte

    'Declaration of Translation structure
    Structure ApplicationLanguageType
        Dim intLanguageID As Integer
        Dim strNativeLanguage As String
        Dim strEnglishLanguage As String
    End Structure

    'Languages loading program
    Structure TranslationType
        Dim TranslationID As Integer
        Dim strEnglish As String
        Dim strTranslation As String
    End Structure

    Structure LanguageTranslationType
        ''' <summary>
        ''' The wrapper lets TranslationArray hold an array of translation arrays, since a structure
        ''' field cannot be declared as a jagged array directly.
        ''' </summary>
        Dim tTranslation() As TranslationType
    End Structure

    Structure TranslationArray
        Dim tLanguage() As ApplicationLanguageType
        Dim tLanguageTranslation() As LanguageTranslationType
    End Structure

    Public Const strMultiLanVersion = "1.49"
    Public Const strNormalLanVersion = "1.39"


    ''' <summary>
    ''' Eight 16-bit fields in the Win32 SYSTEMTIME order. Short matches the unsigned WORD width, so
    ''' the layout lines up when the structure is marshaled, though values above 32767 would read as
    ''' negative.
    ''' </summary>
    Public Structure SYSTEMTIME
        Dim wYear As Short
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short
        Dim wMinute As Short
        Dim wSecond As Short
        Dim wMilliseconds As Short
    End Structure ' SYSTEMTIME

    'Error message for User log
    Public Structure EventType
        Dim EventNr As Short ' Message number from user
        Dim Eventtime As SYSTEMTIME  ' Time facility connection was set
        ''' <summary>
        ''' The event texts are fixed at 30 and 20 characters, so longer text is cut off when the
        ''' record is stored with these widths.
        ''' </summary>
        <VBFixedString(30), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Dim EventTxt1() As Char
        <VBFixedString(20), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Dim EventTxt2() As Char
    End Structure

    ''' <summary>
    ''' Shows the message box for Error_nr and returns what MsgBox returns, converted to Short. With
    ''' only an Exclamation style and the default OK button, that is the OK result. Error_nr is only
    ''' read, never changed. The msg argument is used only by the cases that build a sentence around
    ''' an instrument or serial number.
    ''' </summary>
    Public Function Errorhandler(ByRef Error_nr As Short, ByRef msg As String) As Short

        ' There is no Case Else. A number outside 0 to 56 shows nothing and returns the Short
        ' default of 0.
        Select Case Error_nr
            Case 0
                Errorhandler = MsgBox("New Log File created", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 1
                Errorhandler = MsgBox("No File specified" & vbCrLf & vbCrLf & "Please open a file first in order to proceed!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 2
                Errorhandler = MsgBox("Required Device Driver is nor Found or Wrong Address specified" & vbCrLf & vbCrLf & "Please check the Device Driver and its Address!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 3
                ' Translated cases follow this pattern: a language index of 0 or more means
                ' strLanguageText is loaded and the indexed entry is shown; a negative index falls
                ' back to the built-in English text.
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(64), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("INI File is corrupted!" & vbCrLf & vbCrLf & "Please select Dataloader Language", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 4
                Errorhandler = MsgBox("File Handling Error Detected!" & vbCrLf & vbCrLf & "Please check the existence of the File", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 5
                Errorhandler = MsgBox("Ini File does not exist or is corrupted !" & vbCrLf & vbCrLf & "Please create new ini-file by specifying set-up parameters!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 6
                Errorhandler = MsgBox("Useraccess Administration is corrupted or missing!" & vbCrLf & vbCrLf & "Inform System administrator immediately!!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 7
                Errorhandler = MsgBox("Access Denied!" & vbCrLf & vbCrLf & " ", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 8
                Errorhandler = MsgBox("Retyping of New Password not correct!" & vbCrLf & vbCrLf & "No changes to Password made! ", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 9
                Errorhandler = MsgBox("Actual Value is not a number!" & vbCrLf & vbCrLf & "Please enter a valid number! ", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 10
                Errorhandler = MsgBox("Rate out of bounds!" & vbCrLf & vbCrLf & "Rate must be within Range [0.5 <= x <= 25000]" & vbCrLf & vbCrLf & "Please enter a valid number! ", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 11
                Errorhandler = MsgBox("One of the Parameters is not a number!" & vbCrLf & vbCrLf & "Please enter a valid number! ", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 12
                Errorhandler = MsgBox("No Measurement data Available" & vbCrLf & vbCrLf & "Please open a Measurement file and Analysis Calculator first! ", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 13
                Errorhandler = MsgBox("You specified a non valid Password Entry: Please enter a text string for your Password", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 14
                Errorhandler = MsgBox("Can only delete last Item in the list!" & vbCrLf & vbCrLf & "Action denied!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 15
                Errorhandler = MsgBox("Selection Not Compatible with Instrument Type!" & vbCrLf & vbCrLf & "Action denied!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 16
                Errorhandler = MsgBox("Warning Instrument Type Not Defined!" & vbCrLf & vbCrLf & "Please Set the Instrument Type!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 17
                Errorhandler = MsgBox("Serial number, Product name or Material Number Not Defined!" & vbCrLf & vbCrLf & "Printing Not Allowed!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 18
                Errorhandler = MsgBox("Settings are saved!" & vbCrLf & vbCrLf & "Reconnecting Instrument for Verification!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 19
                Errorhandler = MsgBox("Instrument name already set!" & vbCrLf & vbCrLf & "Continue with Updating the Units!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 20
                Errorhandler = MsgBox("Units have not been set!" & vbCrLf & vbCrLf & "Updating Aborted!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 21
                If intSelectedLanguageIndex >= 0 Then
                    ' Case 21 and case 50 both read entry 55. With a language selected they show
                    ' the same translated text even though their English fallbacks differ.
                    Errorhandler = MsgBox(strLanguageText(55) & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("USB Connection not valid" & vbCrLf & vbCrLf & "Please Connect USB!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 22
                Errorhandler = MsgBox("Selection Not Found!" & vbCrLf & vbCrLf & "Possibly Incompatible Types or Setup Specification Wrong!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 23
                Errorhandler = MsgBox("No Download Option Selected!" & vbCrLf & vbCrLf & "Please Select Download Option!" & vbCrLf & vbCrLf, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 24
                Errorhandler = MsgBox("The Maximum Value is LESSER than the Minimum Value!" & vbCrLf & vbCrLf & "Please correct Maximum or Minimum level", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 25
                Errorhandler = MsgBox("Error The Line Of Sight Inspection Failed!" & vbCrLf & vbCrLf & "Please correct the Line of Sight!", MsgBoxStyle.Exclamation, "Data Loader:")
            Case 26
                Errorhandler = MsgBox("Please Switch OFF & ON the Instrument!" & vbCrLf & vbCrLf & "If upgrading to Sprinter Plus, Wait for double Beeps and switch OFF & ON again" & vbCrLf & vbCrLf & "Wait for USB Connect and Press <OK> for filesystem cleanup!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 27
                Errorhandler = MsgBox("Please Select a Path Option Checkbox!" & vbCrLf & vbCrLf & "Command Aborted!", MsgBoxStyle.Exclamation, "Data Loader:")
            Case 28
                ' msg is spliced into the sentence as given. An empty msg leaves a double space
                ' where the serial number would be.
                Errorhandler = MsgBox("Backup of Instrument " & msg & " was not found" & vbCrLf & vbCrLf & "Please check serial number & backup subdirectory", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 29
                Errorhandler = MsgBox("Please enter the serialnumber of the instrument" & vbCrLf & vbCrLf & "You can find the serialnumber on the label at the bottom of the telescope", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 30
                Errorhandler = MsgBox("Configuration of instrument " & msg & " has been reloaded! " & vbCrLf & vbCrLf & "Please switch the instrument OFF & ON and reconnect the USB", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 31
                Errorhandler = MsgBox("Invalid Path " & vbCrLf & vbCrLf & " path must be in a sub folder of the application path! ", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 32
                Errorhandler = MsgBox("Please switch OFF & ON your Instrument for the changes to take effect" & vbCrLf & vbCrLf & " Wait for the USB to connect before proceding! ", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 33
                Errorhandler = MsgBox("Please press OK upon reconnect of the USB", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 34
                Errorhandler = MsgBox("Serial Number is not valid!" & vbCrLf & vbCrLf & "Downloading aborted!" & vbCrLf & vbCrLf & "Try manual recovery of the instrument", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 35
                Errorhandler = MsgBox("Selected Font/Layout file type is not compatible with Firmware Version in the instrument" & vbCrLf & vbCrLf & "Downloading aborted!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 36
                Errorhandler = MsgBox("Downloading of Firmware Completed" & vbCrLf & vbCrLf & "Please remember to switch OFF/ON your instrument" & vbCrLf & vbCrLf & "prior to downloading of Fonts/Layouts!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 37
                Errorhandler = MsgBox("Invalid Release Code for this Instrument" & vbCrLf & vbCrLf & "Please try Again!" & vbCrLf & vbCrLf & "If problem persists, please contact your Dealer or Alrinor Service!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 38
                Errorhandler = MsgBox("Downloading of Sprinter+ Firmware in to" & vbCrLf & vbCrLf & "Standard Type instrument not released, loading aborted!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 39
                Errorhandler = MsgBox("Please enter the release code for instrument: " & msg, MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 40
                Errorhandler = MsgBox("instrument: " & msg & vbCrLf & vbCrLf & "could not be released!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 41
                Errorhandler = MsgBox("Reconfiguring Instrument: " & msg & vbCrLf & vbCrLf & "Please Wait!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 42
                Errorhandler = MsgBox("instrument: " & msg & vbCrLf & vbCrLf & "has already been released!", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 43
                Errorhandler = MsgBox("Downloading of Sprinter Plus Firmware Completed", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 44
                Errorhandler = MsgBox("Please note that when downgrading, you need to correct the Point Reference ID", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 45
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(63), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("No valid Language selected, Please use the language selector to select a valid Language", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 46
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(62), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("No valid Staff Position selected, Please use the Staff position selector to select a position", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 47
                Errorhandler = MsgBox("Number of Measurements per Point should be in range [1,99], Please enter a number in this range", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 48
                Errorhandler = MsgBox("Function not implemented for non Sprinter Plus Instrument", MsgBoxStyle.Exclamation, "Data Loader: ")
            Case 49
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(1), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("Instrument is not a Sprinter 50/Sprinter150/Sprinter250" & vbCrLf & vbCrLf & "Instrument Cockpit not available", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 50
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(55), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("Communication with Instrument not successfull" & vbCrLf & vbCrLf & "Transaction cancelled", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 51
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(61), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("Setting of Instrument completed" & vbCrLf & vbCrLf & "Instrument can be switched off safely", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 52
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(60), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("Setting of Instrument failed", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 53
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(59), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("No Data Available to export", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 54
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(58), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("Function not available for this instrument type", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 55
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(57), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("For Japanese Unit Setting can only be [m]", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
            Case 56
                If intSelectedLanguageIndex >= 0 Then
                    Errorhandler = MsgBox(strLanguageText(56), MsgBoxStyle.Exclamation, "Data Loader: ")
                Else
                    Errorhandler = MsgBox("No Contrast Setting, Please use the Contrast selector to select a valid Contrast", MsgBoxStyle.Exclamation, "Data Loader: ")
                End If
        End Select
    End Function

    ''' <summary>
    ''' Asks a question and returns the MsgBoxResult boxed as Object. The caller must compare
    ''' against the buttons the chosen case offers: Yes/No for case 0 and unknown numbers, OK/Cancel
    ''' for cases 1 to 8.
    ''' </summary>
    Public Function Error_OkCancel(ByRef Msg_nr As Short, ByRef msg As String) As Object
        Select Case Msg_nr

            Case 0
                ' DefaultButton2 makes No the default, so pressing Enter does not overwrite the
                ' file.
                Error_OkCancel = MsgBox("Overwrite existing file?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Data Loader: ")
            Case 1
                Error_OkCancel = MsgBox("File already exists!" & vbCrLf & vbCrLf & "Overwrite the existing File?", MsgBoxStyle.OkCancel, "Data Loader: ")
            Case 2
                Error_OkCancel = MsgBox("     Do You really want to leave this Sheet?    " & vbCrLf & vbCrLf & "     ALL THE CHANGES WILL BE LOST!", MsgBoxStyle.OkCancel, "Data Loader: ")
            Case 3
                Error_OkCancel = MsgBox("     Measurement File alreay Opened!!    " & vbCrLf & vbCrLf & "     Do You want to open a new file " & vbCrLf & vbCrLf & " (OK opens new File) !", MsgBoxStyle.OkCancel, "Data Loader: ")
            Case 4
                Error_OkCancel = MsgBox("     On-Line Excel File is already open!!   " & vbCrLf & vbCrLf & "  Changing this parameter will close the online Excel link !!   ", MsgBoxStyle.OkCancel, "Data Loader: ")
            Case 5
                Error_OkCancel = MsgBox("     Application is already running!!   " & vbCrLf & vbCrLf & "  Do you want to create an other instance?   ", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical, "Data Loader: ")
            Case 6
                Error_OkCancel = MsgBox("Warning ! The Line of Sight (LOS) of this instrument has not been checked!" & vbCrLf & vbCrLf & "Do you want to check it? ", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Data Loader: ")
            Case 7
                Error_OkCancel = MsgBox("Warning !" & vbCrLf & vbCrLf & "Instrument Serial Number: " & msg & vbCrLf & vbCrLf & "Do you really want to recover the configuration & calibration", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Data Loader: ")
            Case 8
                Error_OkCancel = MsgBox("Warning !" & vbCrLf & vbCrLf & "Instrument Serial Number: " & msg & vbCrLf & vbCrLf & "You have selected to downgrade from Sprinter Plus to Sprinter M" & vbCrLf & vbCrLf & "Please press OK to proceed", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Data Loader: ")
            ' Any other number, including negatives, still asks a Yes/No question with No as the
            ' default. An unknown code therefore never returns OK or Cancel.
            Case Else
                Error_OkCancel = MsgBox("Unidentified Problem!, Continue?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Data Loader: ")
        End Select
    End Function


    ''' <summary>
    ''' Maps the current Err.Number to a message and returns nothing. It must be called while the
    ''' error is still current, such as from an On Error handler, before Err is cleared. Filename
    ''' appears only in the messages that name the file.
    ''' </summary>
    Public Sub Trap_err_Handler(ByRef Filename As String)
        ' Err.Number is read here rather than passed in, so the Err object's state at call time
        ' decides the message.
        Select Case Err.Number
            Case 54
                MsgBox("File has zero length while trying to read. " & Filename & ": not opened!", MsgBoxStyle.Exclamation, "Data Loader: ")

            Case 3025
                MsgBox("can't open anymore files. " & Filename & ": not opened!", MsgBoxStyle.Exclamation, "Data Loader: ")

            Case 3026
                MsgBox(" not enough space on disk.", MsgBoxStyle.Exclamation, "Data Loader: ")

            Case 3040
                MsgBox("Disk I/O error during read.", MsgBoxStyle.Exclamation, "Data Loader: ")

            Case 3043
                MsgBox("disk or network error.", MsgBoxStyle.Exclamation, "Data Loader: ")

            Case 3051
                MsgBox("could not open file: " & Filename, MsgBoxStyle.Exclamation, "Data Loader: ")

            Case 3055
                MsgBox(Filename & ": not a valid filename!", MsgBoxStyle.Exclamation, "Data Loader: ")

                'Caused by Print Preview with no valid printer connected
            Case 5142
                MsgBox("Printer is not available!", MsgBoxStyle.Exclamation, "Data Loader: ")

            ' Any number not listed, including 0 when no error is pending, gets the generic retry
            ' message.
            Case Else
                MsgBox("Error encountered while trying to open file, please retry.", MsgBoxStyle.Exclamation, "Data Loader: ")

        End Select
    End Sub ' Trap_Err_Handler

    'Write all setting to language.ini file
    Public Sub Write_INI_File()

        ' Every failure below, from the directory change through the last write, jumps to
        ' err_Write. That handler closes the file and reports the error, so no partly written
        ' handle stays open.
        On Error GoTo err_Write

        'Set the current path to the application path
        ChDir(My.Application.Info.DirectoryPath)
        ' ChDir alone does not change the current drive when the application runs from another
        ' drive. ChDrive makes the relative INI_FileName resolve there as well.
        ChDrive(My.Application.Info.DirectoryPath)

        'Create new language.ini file
        INI_FileHandle = FreeFile()
        ' The file is written in Binary mode at explicit byte positions. nPointer starts at 1 and
        ' each write advances it by the length just written, so every section follows the previous
        ' one directly. Binary mode does not shorten an existing file, so an older one is deleted
        ' first and none of its longer content is left behind the new.
        If My.Computer.FileSystem.FileExists(INI_FileName) Then My.Computer.FileSystem.DeleteFile(INI_FileName)
        ' The handle comes from FreeFile just above, so it does not clash with a handle already
        ' open elsewhere.
        FileOpen(INI_FileHandle, INI_FileName, OpenMode.Binary)
        Dim nPointer, i As Integer
        Dim strTmp As String

        ' Worked layout: the 17-char version line ends at byte 17, so nPointer becomes 18. The
        ' vbCrLf makes it 20, and "[Languages]" (11 chars) makes it 31, where the first language
        ' is written.
        nPointer = 1
        strTmp = INI_FileVersion
        FilePut(INI_FileHandle, INI_FileVersion, nPointer, False)
        nPointer = nPointer + Len(strTmp)

        strTmp = vbCrLf
        FilePut(INI_FileHandle, vbCrLf, nPointer, False)
        nPointer = nPointer + Len(strTmp)

        'Store the Language settings
        strTmp = "[Languages]"
        FilePut(INI_FileHandle, strTmp, nPointer, False)
        nPointer = nPointer + Len(strTmp)
        ' The arrays are read from index 1 up to the count; a count of 0 writes only the header.
        ' Language and type names are written back to back with no separator between them, unlike
        ' the manufacturer and firmware names below.
        For i = 1 To NumLanguages
            strTmp = strLanguages(i)
            FilePut(INI_FileHandle, strTmp, nPointer, False)
            nPointer = nPointer + Len(strTmp)
        Next i

        strTmp = vbCrLf
        FilePut(INI_FileHandle, vbCrLf, nPointer, False)
        nPointer = nPointer + Len(strTmp)

        'Store the Type settings
        strTmp = "[Types]"
        FilePut(INI_FileHandle, strTmp, nPointer, False)
        nPointer = nPointer + Len(strTmp)
        For i = 1 To NumTypes
            strTmp = strTypes(i)
            FilePut(INI_FileHandle, strTmp, nPointer, False)
            nPointer = nPointer + Len(strTmp)
        Next i

        strTmp = vbCrLf
        FilePut(INI_FileHandle, vbCrLf, nPointer, False)
        nPointer = nPointer + Len(strTmp)

        'Store the Manufacturer settings
        'Store the Name of the Manufacturers and provide Carriage Return at the end!
        strTmp = "[Manufacturers]"
        FilePut(INI_FileHandle, strTmp, nPointer, False)
        nPointer = nPointer + Len(strTmp)
        ' Each manufacturer name is followed by its own vbCrLf. Len(strTmp) includes those two
        ' characters, so the pointer steps past them.
        For i = 1 To NumManufacturers
            'Append string with carriage return characters
            strTmp = strManufacturers(i) & vbCrLf
            FilePut(INI_FileHandle, strTmp, nPointer, False)
            nPointer = nPointer + Len(strTmp)
        Next i

        strTmp = vbCrLf
        FilePut(INI_FileHandle, vbCrLf, nPointer, False)
        nPointer = nPointer + Len(strTmp)

        'Store the Firmware settings
        'Store the Name of the Firmware and provide Carriage Return at the end!
        strTmp = "[Firmware]"
        FilePut(INI_FileHandle, strTmp, nPointer, False)
        nPointer = nPointer + Len(strTmp)
        ' Same per-line format as the manufacturers, bounded by NumFirmwares rather than by the
        ' length of strFirmwares.
        For i = 1 To NumFirmwares
            'Append string with carriage return characters
            strTmp = strFirmwares(i) & vbCrLf
            FilePut(INI_FileHandle, strTmp, nPointer, False)
            nPointer = nPointer + Len(strTmp)
        Next i

        strTmp = vbCrLf
        FilePut(INI_FileHandle, vbCrLf, nPointer, False)
        nPointer = nPointer + Len(strTmp)

        'Store the Firmware Folder Paths settings
        'Store the names of the Firmware folders
        strTmp = "[Firmware Paths]"
        FilePut(INI_FileHandle, strTmp, nPointer, False)
        nPointer = nPointer + Len(strTmp)
        For i = 1 To NumFirmwarePaths
            ' Whole structures are written as fixed-width records, not as text lines. The pointer
            ' steps by Len of the record so the next record follows it directly.
            FilePut(INI_FileHandle, firmpath(i), nPointer)
            nPointer = nPointer + Len(firmpath(i))
        Next i

        strTmp = vbCrLf
        FilePut(INI_FileHandle, vbCrLf, nPointer, False)
        nPointer = nPointer + Len(strTmp)

        'Store the Folder Paths settings
        'Store the names of the Folders
        strTmp = "[Layout Paths]"
        FilePut(INI_FileHandle, strTmp, nPointer, False)
        nPointer = nPointer + Len(strTmp)
        ' NumPaths must not exceed the upper bound of tpePath, or the loop raises an error and the
        ' handler takes over with the file partly written.
        For i = 1 To NumPaths
            FilePut(INI_FileHandle, tpePath(i), nPointer)
            nPointer = nPointer + Len(tpePath(i))
        Next i

        ' Normal exit closes the file here so the handler's FileClose runs only on failure.
        FileClose(INI_FileHandle)
        Exit Sub

' Reached from any runtime error above. Closing first releases the handle before the message box
' blocks.
err_Write:
        FileClose(INI_FileHandle)
        ' Err is still current at this point, so Trap_err_Handler can read its number and pick the
        ' matching message.
        Trap_err_Handler(INI_FileName)
    End Sub 'Write_INI_File

    ''' <summary>
    ''' Reads the text descriptor near the end of FileData and fills Descr_Array(1) to
    ''' Descr_Array(6) with fixed-position slices of it. It scans back from Filesize - 4 for a line
    ''' feed (byte 10), at most 100 steps, then takes the text from three bytes past that line feed
    ''' through index Filesize. FileData must therefore hold indexes up to Filesize, and Descr_Array
    ''' up to 6. An index outside either array raises an error, since no handler is set.
    ''' </summary>
    Public Function GetVersion_Instr(ByRef FileData() As Byte, ByRef Filesize As Integer, ByRef Descr_Array() As String) As Short
        Dim CurrentByte As Byte
        Dim Position, Off_Set, i, DescrPosition As Integer
        Dim Comment_Page As String
        ' The bound No_File_Properties gives rows 0 to 6 and columns 0 to 2. Only rows 1 to 6 and
        ' columns 1 (start) and 2 (length) are used.
        Dim Descr_position(No_File_Properties, 2) As Short

        ' With Option Strict Off, False converts to 0 for the Short result.
        GetVersion_Instr = False
        ' The last three bytes before Filesize are skipped before the search starts.
        Off_Set = Filesize - 4
        Position = Off_Set
        CurrentByte = FileData(Position)
        i = 0
        ' Trace with Filesize = 200 and a line feed at index 150: reads go 196, 195 … 150. When
        ' 150 is read, Off_Set and Position drop to 149 and the loop stops. If no line feed turns
        ' up, the loop stops after 100 reads, which leaves Position = 95.
        Do While Not (CurrentByte = 10) And i < 100
            CurrentByte = FileData(Position)
            i = i + 1
            Off_Set = Off_Set - 1
            Position = Off_Set
        Loop
        Comment_Page = ""
        DescrPosition = 1
        ' Continuing the trace, Position + 4 = 153, three bytes past the line feed at 150. Indexes
        ' 153 to 200 give a 48-character Comment_Page. Chr maps each byte through the current ANSI
        ' code page.
        For i = (Position + 4) To Filesize
            Comment_Page = Comment_Page & Chr(FileData(i))
            DescrPosition = DescrPosition + 1
        Next i
        'Check for Correct Address in the Comment_Page
        Descr_position(1, 1) = 10
        Descr_position(1, 2) = 5
        Descr_position(2, 1) = 15
        Descr_position(2, 2) = 6
        Descr_position(3, 1) = 21
        Descr_position(3, 2) = 8
        Descr_position(4, 1) = 29
        Descr_position(4, 2) = 20
        Descr_position(5, 1) = 49
        Descr_position(5, 2) = 3
        Descr_position(6, 1) = 52
        Descr_position(6, 2) = 15

        For i = 1 To No_File_Properties
            ' Mid returns an empty string when the start is past the end of Comment_Page, and a
            ' shorter string when the field runs off the end. A short descriptor therefore yields
            ' blank or cut fields instead of an error.
            Descr_Array(i) = Mid(Comment_Page, Descr_position(i, 1), Descr_position(i, 2))
        Next i
        ' This closes whatever file the shared Filehandle refers to and clears it to 0. After this
        ' returns, callers must not read through that handle.
        FileClose(Filehandle)
        Filehandle = 0
        ' This is the only return path, so a successful call always returns 1. A failure surfaces
        ' as a runtime error, not as 0.
        GetVersion_Instr = 1
        Exit Function
    End Function

    ''' <summary>
    ''' A single shared Download_Type instance. Code that fills it sees whatever the previous user
    ''' left in it.
    ''' </summary>
    Public strucDownload As Download_Type
    ''' <summary>
    ''' Excel.Constants comes from the Office interop imported at the top, so this module needs that
    ''' interop assembly referenced.
    ''' </summary>
    Public Const xlRight As Excel.Constants = Excel.Constants.xlRight

    ''' <summary>
    ''' These counts are the upper bounds of the 1-based loops in Write_INI_File. Each must stay
    ''' within its array's upper bound.
    ''' </summary>
    Public NumLanguages As Short
    Public NumTypes As Short
    Public NumManufacturers As Short
    Public NumPaths As Short
    'Number of existing Firmwares
    Public NumFirmwares As Short
    'Number of existing Firmware Paths
    Public NumFirmwarePaths As Short
    Public strLanguages() As String
    Public strDataloaderLanguage As String
    Public strTypes() As String
    Public strManufacturers() As String
    'Firmware : used for Firmware settings display
    Public strFirmwares() As String
    ''' <summary>
    ''' Fixed-width path records written whole into the [Layout Paths] section, NumPaths of them
    ''' from index 1.
    ''' </summary>
    Public tpePath() As Font_Layout_Path
    'Firmware Path and Firmware: used for Firmware settings display
    Public firmpath() As Firmware_Path
    Public DownloadFonts As Short
    Public DownloadItem As String
    Public DownloadCancel As Short
    Public KeyInvalid As Short
    Public CodeResult As Integer
    'Found Sprinter Type in Plus or Standard Sprinter : determines transaction processing
    Public IsPlus As Short
    'If IsPlus then Instruction Set Index
    Public InstrPlus As Short
    ' Global variable to test if USB is connected
    Public USBConnect As Short
    'Instrument Language Setting
    Public Loaderlanguage As Integer

    Public cboBoxTextCollection() As String
    Public strLanguageSelected As String
    ''' <summary>
    ''' A negative value makes Errorhandler use its English fallbacks. A value of 0 or more assumes
    ''' strLanguageText already holds the entries it reads.
    ''' </summary>
    Public intSelectedLanguageIndex As Integer
    ''' <summary>
    ''' Errorhandler reads entries 1 and 55 through 64, so the array must reach at least index 64
    ''' before a language index of 0 or more is set.
    ''' </summary>
    Public strLanguageText() As String
    Public TranslationData As TranslationArray
    Public TranslationItems As Integer
    Public LanguageItems As Integer
    Public intFirstBoot As Integer


    'Chinese Variant--------------------------
    Public intIsChinavariant As Integer
    'Chinese Variant ends here--------------------------

    'used in the save Translation file and read translation file routines
    Public LanguageSelection(30) As LanguageType
    Public ArrayNum As Short    'used to uniquely import the translation in the combo box

    Structure LanguageType
        ''' <summary>
        ''' Element type of LanguageSelection above, whose bound of 30 gives 31 slots, indexes 0 to
        ''' 30.
        ''' </summary>
        Dim intIndex As Integer
        Dim strLangauge As String
    End Structure
End Module
