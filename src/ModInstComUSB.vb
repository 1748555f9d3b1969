''' <summary>
''' Declares the native entry points of IUSB.dll, plus kernel32 Sleep and a key routine in
''' GETNUM.DLL, and wraps a few of them in routines that open the instrument link, read its identity
''' and configuration, and set exposure. Every wrapper stores each native Int16 return code in the
''' shared intReCode and goes on only while that code is 0. InitInstrument calls USBInit and then
''' reads firmware version, serial number, product type, product name and service code, in that
''' order, into module-wide globals. It sets gblnInit only when all of these succeed. CloseUSB wraps
''' USBEnd, and the remaining routines report failures through message boxes or the Err object.
''' </summary>
Module ModInstComUSB

    ''' <summary>
    ''' Holds the code from the most recent native call made by any wrapper here. Because every
    ''' wrapper overwrites it, a caller that wants a wrapper's result code must read it right after
    ''' that wrapper returns.
    ''' </summary>
    Public intReCode As Int16

    ''' <summary>
    ''' The Windows Sleep function takes the pause length in milliseconds and is passed by value,
    ''' unlike most of the instrument calls below.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    ''' <summary>
    ''' InitInstrument calls USBInit before any other instrument call it makes, and CloseUSB is the
    ''' only shown caller of USBEnd. The wrappers treat a return of 0 as success.
    ''' </summary>
    Public Declare Function USBInit Lib "IUSB.dll" () As Int16
    Public Declare Function USBEnd Lib "IUSB.dll" () As Int16

    Public Declare Function USBCaptureImage Lib "IUSB.dll" () As Int16
    Public Declare Function USBCaptureMeasure Lib "IUSB.dll" () As Int16

    ''' <summary>
    ''' The image and buffer parameters are passed ByRef, so the callers hand over the first element
    ''' of a buffer, and lengths and indices go the same way.
    ''' </summary>
    Public Declare Function USBGetRowImage Lib "IUSB.dll" (ByRef nRow As Int16, _
                                                ByRef nLen As Int16, _
                                                ByRef image As Int16) As Int16
    Public Declare Function USBGetMeasureImage Lib "IUSB.dll" (ByRef nLen As Int16, _
                                                    ByRef image As Single) As Int16
    Public Declare Function USBGetImage Lib "IUSB.dll" (ByRef size As Int16, _
                                                    ByRef image As Int16) As Int16
    Public Declare Function USBGetColImage Lib "IUSB.dll" (ByRef nCol As Int16, _
                                                    ByRef nLen As Int16, _
                                                    ByRef image As Int16) As Int16

    Public Const intHeight As Int16 = 1280
    Public Const intWidth As Int16 = 1024

    ''' <summary>
    ''' These three take six Single outputs by reference. The caller passes variables, and the
    ''' results come back through them, while the Int16 return stays the status code.
    ''' </summary>
    Public Declare Function USBGetMeasure Lib "IUSB.dll" (ByRef Height As Single, _
                                                ByRef Distance As Single, _
                                                ByRef Correlation As Single, _
                                                ByRef MeasTime As Single, _
                                                ByRef expTime As Single, _
                                                ByRef Status As Single) As Int16
    Public Declare Function USBGetNewMeasure Lib "IUSB.dll" (ByRef Height As Single, _
                                                ByRef Distance As Single, _
                                                ByRef Correlation As Single, _
                                                ByRef MeasTime As Single, _
                                                ByRef expTime As Single, _
                                                ByRef Status As Single) As Int16
    Public Declare Function USBGetUSBReturn Lib "IUSB.dll" (ByRef Height As Single, _
                                                ByRef Distance As Single, _
                                                ByRef Correlation As Single, _
                                                ByRef MeasTime As Single, _
                                                ByRef expTime As Single, _
                                                ByRef Status As Single) As Int16

    ''' <summary>
    ''' Getters and setters alike take their value by reference, so a setter's argument is held in a
    ''' variable, as SetInstrExposureTime does with lngVal for USBSetExposureMode.
    ''' </summary>
    Public Declare Function USBGetExpTime Lib "IUSB.dll" (ByRef expTime As Int32) As Int16
    Public Declare Function USBSetExpTime Lib "IUSB.dll" (ByRef expTime As Int32) As Int16

    Public Declare Function USBSetExposureMode Lib "IUSB.dll" (ByRef Mode As Int32) As Int16
    Public Declare Function USBGetExposureMode Lib "IUSB.dll" (ByRef lVal As Int32) As Int16

    Public Declare Function USBSetCaptureMode Lib "IUSB.dll" (ByRef Mode As Int32) As Int16
    Public Declare Function USBGetCaptureMode Lib "IUSB.dll" (ByRef lVal As Int32) As Int16

    Public Declare Function USBGetCrossHair Lib "IUSB.dll" (ByRef nLen As Int16, _
                                            ByRef image As Int16) As Int16

    Public Declare Function USBSaveCalibration Lib "IUSB.dll" () As Int16

    Public Declare Function USBGetOpticScale Lib "IUSB.dll" (ByRef nVal As Single) As Int16
    Public Declare Function USBSetOpticScale Lib "IUSB.dll" (ByRef nVal As Single) As Int16
    Public Declare Function USBGetOpticOffset Lib "IUSB.dll" (ByRef nVal As Single) As Int16
    Public Declare Function USBSetOpticOffset Lib "IUSB.dll" (ByRef nVal As Single) As Int16
    Public Declare Function USBGetPixOffset Lib "IUSB.dll" (ByRef nVal As Single) As Int16
    Public Declare Function USBSetPixOffset Lib "IUSB.dll" (ByRef nVal As Single) As Int16

    Public Declare Function USBGetStartPix Lib "IUSB.dll" (ByRef nVal As Int32) As Int16
    Public Declare Function USBSetStartPix Lib "IUSB.dll" (ByRef nVal As Int32) As Int16

    Public Declare Function USBGetColOffset Lib "IUSB.dll" (ByRef nVal As Int32) As Int16
    Public Declare Function USBSetColOffset Lib "IUSB.dll" (ByRef nVal As Int32) As Int16

    Public Declare Function USBGetTiltSensorType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetTiltSensorType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetTiltValue Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetTiltOffset Lib "IUSB.dll" (ByRef offset As Single) As Int16
    Public Declare Function USBSetTiltOffset Lib "IUSB.dll" (ByRef offset As Single) As Int16
    Public Declare Function USBGetTiltThresh Lib "IUSB.dll" (ByRef nVal As Single) As Int16
    Public Declare Function USBSetTiltThresh Lib "IUSB.dll" (ByRef nVal As Single) As Int16
    Public Declare Function USBGetTiltAnalogSet Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetTiltAnalogSet Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetTiltAnalog Lib "IUSB.dll" (ByRef nVal As Single) As Int16
    Public Declare Function USBGetTiltSensor Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetTiltSensor Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetTempSensor Lib "IUSB.dll" (ByRef OnOff As Int32) As Int16
    Public Declare Function USBSetTempSensor Lib "IUSB.dll" (ByRef OnOff As Int32) As Int16
    Public Declare Function USBGetTempSensorType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetTempSensorType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetTemperature Lib "IUSB.dll" (ByRef temp As Single) As Int16
    Public Declare Function USBGetTemperatureOffset Lib "IUSB.dll" (ByRef offset As Single) As Int16
    Public Declare Function USBSetTemperatureOffset Lib "IUSB.dll" (ByRef offset As Single) As Int16
    Public Declare Function USBGetTemperatureAmplf Lib "IUSB.dll" (ByRef temp As Single) As Int16
    Public Declare Function USBSetTemperatureAmplf Lib "IUSB.dll" (ByRef temp As Single) As Int16

    Public Declare Function USBSaveSettings Lib "IUSB.dll" () As Int16

    Public Declare Function USBGetHwVersion Lib "IUSB.dll" (ByRef Ver As Int32) As Int16
    Public Declare Function USBSetHwVersion Lib "IUSB.dll" (ByRef Ver As Int32) As Int16

    Public Declare Function USBGetButton Lib "IUSB.dll" (ByRef OnOff As Int32) As Int16
    Public Declare Function USBSetButton Lib "IUSB.dll" (ByRef OnOff As Int32) As Int16
    Public Declare Function USBGetButtonType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetButtonType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetDisplay Lib "IUSB.dll" (ByRef OnOff As Int32) As Int16
    Public Declare Function USBSetDisplay Lib "IUSB.dll" (ByRef OnOff As Int32) As Int16
    Public Declare Function USBGetDisplayType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetDisplayType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetImageSensorType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetImageSensorType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetPowerType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetPowerType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetRS232 Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetRS232 Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetFlashCard Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetFlashCard Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGet Lib "IUSB.dll" (ByRef OnOff As Int32) As Int16
    Public Declare Function USBSet Lib "IUSB.dll" (ByRef OnOff As Int32) As Int16

    Public Declare Function USBGetBatteryType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetBatteryType Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetPwrStatus Lib "IUSB.dll" (ByRef Mode As Int32) As Int16
    Public Declare Function USBGetBatteryLevel Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetBatteryStatus Lib "IUSB.dll" (ByRef lVal As Int32) As Int16

    Public Declare Function USBGetWOI Lib "IUSB.dll" (ByRef Height As Int16, _
                                              ByRef Width As Int16) As Int16
    Public Declare Function USBSetWOI Lib "IUSB.dll" (ByRef Height As Int16, _
                                              ByRef Width As Int16) As Int16

    Public Declare Function USBGetAutoOff Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetAutoOff Lib "IUSB.dll" (ByRef lVal As Int32) As Int16

    Public Declare Function USBGetCalibrStatus Lib "IUSB.dll" (ByRef SubSystem As Int16, _
                                                       ByRef Status As Int16) As Int16
    Public Declare Function USBSetCalibrStatus Lib "IUSB.dll" (ByRef SubSystem As Int16, _
                                                       ByRef Status As Int16) As Int16

    Public Declare Function USBGetBaudRate Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetBaudRate115k Lib "IUSB.dll" () As Int16

    Public Declare Function USBGetStorageLimit Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetStorageLimit Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    ''' <summary>
    ''' Text values travel as Byte buffers passed through their first element. InitInstrument turns
    ''' such buffers into strings by appending each nonzero byte.
    ''' </summary>
    Public Declare Function USBGetSoftwareVer Lib "IUSB.dll" (ByRef btVal As Byte) As Int16

    Public Declare Function USBGetProductName Lib "IUSB.dll" (ByRef btVal As Byte) As Int16
    Public Declare Function USBGetProductType Lib "IUSB.dll" (ByRef btVal As Byte) As Int16
    Public Declare Function USBGetSerialNo Lib "IUSB.dll" (ByRef btVal As Byte) As Int16
    Public Declare Function USBSetProductName Lib "IUSB.dll" (ByRef btVal As Byte) As Int16
    Public Declare Function USBSetProductType Lib "IUSB.dll" (ByRef btVal As Byte) As Int16
    Public Declare Function USBSetSerialNo Lib "IUSB.dll" (ByRef btVal As Byte) As Int16

    Public Declare Function USBGetLanguage Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetLanguage Lib "IUSB.dll" (ByRef lVal As Int32) As Int16

    Public Declare Function USBGetAverageNr Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetAverageNr Lib "IUSB.dll" (ByRef lVal As Int32) As Int16

    Public Declare Function USBSetDisplayTest Lib "IUSB.dll" () As Int16
    Public Declare Function USBSetButtonTest Lib "IUSB.dll" () As Int16
    Public Declare Function USBSetBeepTest Lib "IUSB.dll" () As Int16
    Public Declare Function USBSetContrastTest Lib "IUSB.dll" () As Int16

    Public Declare Function USBSuspendTasks Lib "IUSB.dll" () As Int16
    Public Declare Function USBResumeTasks Lib "IUSB.dll" () As Int16

    Public Declare Function USBGetStorageAlarm Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetStorageAlarm Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetBeep Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetBeep Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetCommLine Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetCommLine Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetContrast Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetContrast Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetInverseStaff Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetInverseStaff Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetRecording Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetRecording Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetRounding Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetRounding Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetUnit Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetUnit Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetDefaultSettings Lib "IUSB.dll" () As Int16
    Public Declare Function USBResetSystemFile Lib "IUSB.dll" () As Int16
    Public Declare Function USBResetInstrument_ID Lib "IUSB.dll" (ByRef btVal As Byte) As Int16
    Public Declare Function USBGetServiceCode Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBResetServiceCode Lib "IUSB.dll" (ByRef btVal As Byte) As Int16
    Public Declare Function USBSetHeightErrorAngle Lib "IUSB.dll" (ByRef Angle As Single) As Int16
    Public Declare Function USBGetHeightErrorAngle Lib "IUSB.dll" (ByRef Angle As Single) As Int16
    Public Declare Function USBSetHeightErrorEnable Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBGetHeightErrorEnable Lib "IUSB.dll" (ByRef lVal As Int32) As Int16

    Public Declare Function USBGetCollimationMode Lib "IUSB.dll" (ByRef lVal As Int32) As Int16
    Public Declare Function USBSetCollimationMode Lib "IUSB.dll" (ByRef lVal As Int32) As Int16

    ''' <summary>
    ''' Unlike the other calls, Filesize is passed ByVal here, and USBGetFileSize and USBFileList
    ''' return an Int32 rather than an Int16 status.
    ''' </summary>
    Public Declare Function USBGetFile Lib "IUSB.dll" (ByRef Filename As Byte, _
                                ByRef File As Byte, ByVal Filesize As Int32) As Int16
    Public Declare Function USBGetFileSize Lib "IUSB.dll" (ByRef Filename As Byte) As Int32
    Public Declare Function USBFileList Lib "IUSB.dll" (ByRef FileList As Byte) As Int32

    Public Declare Function USBPutFile Lib "IUSB.dll" (ByRef File As Byte, ByVal Filesize As Int32) As Int16
    Public Declare Function USBDownLoad Lib "IUSB.dll" (ByRef reg As Byte, _
                ByVal Filesize As Int32, ByRef checksum_flag As Int16) As Int16
    Public Declare Function USBDeleteFile Lib "IUSB.dll" (ByRef Filename As Byte) As Int16

    ''' <summary>
    ''' Declared as a Sub, so it returns no status code and leaves intReCode unchanged.
    ''' </summary>
    Public Declare Sub USBGetLong2Byte Lib "IUSB.dll" (ByRef lngVal As Int32, ByRef ByteArray As Byte)

    Public Declare Function USBCompareCode Lib "IUSB.dll" (ByRef Code As Int32) As Int16
    Public Declare Function USBGetReleasedFlag Lib "IUSB.dll" (ByRef Code As Int32) As Int16

    ''' <summary>
    ''' Lives in a separate library from the instrument calls and takes both of its values by
    ''' reference.
    ''' </summary>
    Public Declare Function GetKey Lib "GETNUM.DLL" (ByRef Serial As Int32, ByRef KeyCode As Int32) As Int16

    ''' <summary>
    ''' Filled by InitInstrument from the instrument's byte buffers. Each string is reset to empty
    ''' just before its own read, so after a failed init the values read earlier stay filled and the
    ''' failing one is empty.
    ''' </summary>
    Public gstrFWversion As String, gstrSerNo As String, gstrProdName As String
    Public gstrProdType As String, glngServiceCode As Int32
    Public backupstrFWversion As String, backupstrSerNo As String, backupstrProdName As String
    Public backupstrProdType As String
    ''' <summary>
    ''' Becomes True only when InitInstrument reaches the end of its full chain of successful reads.
    ''' It is set to False on every failure path.
    ''' </summary>
    Public gblnInit As Boolean

    Public Function InitInstrument() As Int16
        ' Any runtime exception jumps to the shared failure label, which makes the function return
        ' 0 instead of raising the error to the caller.
        On Error GoTo Error_InitInstrument

        ' Every read below is nested inside the success of the previous one. The first nonzero
        ' code stops the chain and leaves that code in intReCode.
        intReCode = USBInit()
        If intReCode = 0 Then
            ' The buffers hold 11 elements for indices 0 To 10 and 17 elements for indices 0 To
            ' 16. The loops below read at most these ranges.
            Dim btVal1(0 To 10) As Byte, btVal2(0 To 10) As Byte
            Dim btVal3(0 To 16) As Byte, btVal4(0 To 16) As Byte
            ' Lets the application handle pending window messages before the sequence of
            ' instrument reads starts.
            System.Windows.Forms.Application.DoEvents()

            gstrFWversion = ""
            intReCode = USBGetSoftwareVer(btVal1(0))
            If intReCode = 0 Then
                Dim s1 As Int16
                For s1 = 0 To 10
                    ' Zero bytes are skipped wherever they appear, not only at the end. For
                    ' example, bytes 65, 0, 66 give "AB". Chr maps each byte through the current
                    ' code page.
                    If btVal1(s1) <> 0 Then gstrFWversion = gstrFWversion & Chr(btVal1(s1))
                Next
                gstrSerNo = ""
                intReCode = USBGetSerialNo(btVal2(0))
                If intReCode = 0 Then
                    ' Only indices 0 to 7 of the 11-byte serial buffer are read, so anything the
                    ' call writes into bytes 8 to 10 is ignored.
                    For s1 = 0 To 7
                        If btVal2(s1) <> 0 Then gstrSerNo = gstrSerNo & Chr(btVal2(s1))
                    Next

                    gstrProdType = ""
                    intReCode = USBGetProductType(btVal3(0))
                    If intReCode = 0 Then
                        ' Indices 0 to 15 are read from the 17-element buffer, so index 16 never
                        ' reaches the string. The product name loop below does the same.
                        For s1 = 0 To 15
                            If btVal3(s1) <> 0 Then gstrProdType = gstrProdType & Chr(btVal3(s1))
                        Next
                        gstrProdName = ""
                        intReCode = USBGetProductName(btVal4(0))
                        If intReCode = 0 Then
                            For s1 = 0 To 15
                                If btVal4(s1) <> 0 Then gstrProdName = gstrProdName & Chr(btVal4(s1))
                            Next
                            ' Passed by reference, so USBGetServiceCode writes straight into the
                            ' global. The global is zeroed first so that a value from an earlier
                            ' init does not carry over.
                            glngServiceCode = 0
                            intReCode = USBGetServiceCode(glngServiceCode)
                            If intReCode = 0 Then
                                gblnInit = True
                                ' This is the only path that returns 1. Every other path falls
                                ' through to the label below.
                                Return 1
                            End If
                        End If
                    End If
                End If
            End If
        End If

' Reached both by a runtime error and by falling out of the nested Ifs when any return code is
' nonzero. In the second case intReCode still holds the failing call's code.
Error_InitInstrument:
        gblnInit = False
        Return 0
    End Function

    Public Sub CloseUSB()
        ' USBEnd is called without parentheses and still runs as a function call. A nonzero result
        ' is shown to the user and also left in intReCode.
        intReCode = USBEnd
        If intReCode <> 0 Then MsgBox("USBEnd" & " Error!")
    End Sub

    Public Sub GetInstrExposureTime(ByRef lngExpTime As Int32)
        Dim lngExptmp As Int32
        On Error GoTo Error_GetInstrExposureTime

        ' The value is read into a local and then copied to the output even when intReCode is
        ' nonzero, so the caller must check intReCode to know whether lngExpTime is valid.
        intReCode = USBGetExpTime(lngExptmp)
        lngExpTime = lngExptmp
        Exit Sub

Error_GetInstrExposureTime:
        ' If an exception occurs before the copy, lngExpTime keeps whatever the caller passed in.
        MsgBox(Err.Description & " " & "Error GetExpTime!")
    End Sub

    Public Sub SetInstrExposureTime(ByRef lngExpTime As Int32)
        On Error GoTo Error_SetInstrExposureTime

        Dim lngExptmp As Int32
        ' The input only selects between two fixed times, and it is not itself changed. For
        ' example, 20000 sends 450000, while 15000 sends 12000 because the test is strictly
        ' greater than.
        If lngExpTime > 15000 Then lngExptmp = 450000 _
        Else lngExptmp = 12000
        ' The time is set before the exposure mode is switched to 1, which is sent only when the
        ' time was taken. intReCode keeps the first nonzero return code, or 0.
        intReCode = USBSetExpTime(lngExptmp)

        Dim lngVal As Int32
        lngVal = 1
        If intReCode = 0 Then intReCode = USBSetExposureMode(lngVal)

        Exit Sub

Error_SetInstrExposureTime:
        Err.Number = Err.Number
        Err.Description = "Set Exposure Time Failed!"
        Err.Source = "SetInstrExposureTime"
    End Sub

    ''' <summary>
    ''' Reads five calibration values in a fixed order, each nested inside the previous call's
    ''' success, using the same return-code convention as the other wrappers.
    ''' </summary>
    Public Sub GetInstrEConfig(ByRef dblOptScale As Double, ByRef dblOptOff As Double, _
                                ByRef dblPixOff As Double, ByRef lngStartPix As Int32, _
                                ByRef lngColOff As Int32)
        On Error GoTo Error_ConfigInstrument

        ' The three Single values are read into locals and copied to the Double outputs only after
        ' all five calls succeed, so a failure leaves those three outputs as the caller passed
        ' them.
        Dim ftmp As Single
        intReCode = USBGetOpticScale(ftmp)
        If intReCode = 0 Then
            Dim ftmp1 As Single
            intReCode = USBGetOpticOffset(ftmp1)
            If intReCode = 0 Then
                Dim ftmp2 As Single
                intReCode = USBGetPixOffset(ftmp2)
                If intReCode = 0 Then
                    ' The start pixel and column offset are written straight into the caller's
                    ' variables. If USBGetColOffset fails, lngStartPix already holds the new value
                    ' while the Double outputs stay unchanged.
                    intReCode = USBGetStartPix(lngStartPix)
                    If intReCode = 0 Then
                        intReCode = USBGetColOffset(lngColOff)
                        If intReCode = 0 Then
                            ' Widening from Single to Double is exact, so the outputs carry the
                            ' instrument values without added rounding.
                            dblOptScale = ftmp
                            dblOptOff = ftmp1
                            dblPixOff = ftmp2
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

' Reached both by a runtime error and when any of the five return codes is nonzero. In the nonzero
' case intReCode holds that code for the caller to inspect.
Error_ConfigInstrument:
        MsgBox(Err.Description & " " & "Error Get EConfig")
    End Sub
End Module
