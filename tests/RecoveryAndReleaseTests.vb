Imports Data_Loader

''' <summary>
''' Checks the Manual Recovery and Release Instrument dialogs. A backup is a folder named by the
''' serial number inside the program folder, and Dispose deletes it. Recover and Release drive each
''' modal dialog from Run's handler and then check that it was disposed.
''' </summary>
Public Class RecoveryAndReleaseTests
    Inherits WindowTest

    ''' <summary>
    ''' The name matches the sample instrument's serial number, 12345678.
    ''' </summary>
    Private ReadOnly backup As String = Path.Combine(Ui.ProgramFolder, "12345678")

    Public Overrides Sub Dispose()
        MyBase.Dispose()
        If Directory.Exists(backup) Then Directory.Delete(backup, True)
    End Sub

    ''' <summary>
    ''' Clicks Manual Recovery and, in its dialog, recovers the instrument with the serial number
    ''' given, then closes the dialog, and checks that the program disposed of it. Returns the
    ''' texts of the message boxes.
    ''' </summary>
    Private Function Recover(serial As String) As List(Of String)
        Dim recovery As frmManualRecovery = Nothing
        ' All clicks run inside the dialog handler, so the message boxes they open are answered
        ' and counted by the same Run.
        Dim messages As List(Of String) = Ui.Run(Sub() form.cmdManualRecovery.PerformClick(),
                      Sub(dialog)
                          recovery = CType(dialog, frmManualRecovery)
                          recovery.txtSerialNo.Text = serial
                          recovery.cmdRecover.PerformClick()
                          recovery.cmdClose.PerformClick()
                      End Sub)
        Assert.True(recovery.IsDisposed)
        Return messages
    End Function

    <Fact>
    Public Sub ManualRecoveryUploadsTheBackup()
        Dim device As String = Ui.PlugIn()
        Directory.CreateDirectory(backup)
        ' 300 bytes repeat the pattern 0 to 255, so every byte value occurs and the upload must be
        ' byte-exact.
        Dim settings As Byte() = Enumerable.Range(0, 300).Select(Function(i) CByte(i Mod 256)).ToArray()
        File.WriteAllBytes(Path.Combine(backup, "SETTINGS.BHB"), settings)
        File.WriteAllText(Path.Combine(backup, "E_CONFIG.TXT"), "OpticScale=1.0012" & vbCrLf)
        Ui.Start(form)
        Ui.Connect(form)

        Dim messages As List(Of String) = Recover("12345678")

        Assert.StartsWith("Configuration of instrument 12345678 has been reloaded!", messages.Last())
        ' The device receives the settings file exactly as it was backed up.
        Assert.Equal(settings, File.ReadAllBytes(Path.Combine(device, "SETTINGS.BHB")))
        Assert.Equal("OpticScale=1.0012" & vbCrLf, File.ReadAllText(Path.Combine(device, "E_CONFIG.TXT")))
    End Sub

    <Fact>
    Public Sub ManualRecoveryRefusesWhatItCannotRecover()
        Dim device As String = Ui.PlugIn()
        Ui.Start(form)
        ' Without a connection, recovery is refused before its dialog opens.
        Assert.StartsWith("USB Connection not valid", Ui.Run(Sub() form.cmdManualRecovery.PerformClick()).Single())
        Ui.Connect(form)

        Assert.StartsWith("Backup of Instrument 87654321 was not found", Recover("87654321").Last())
        ' A serial number that is not numeric is refused with message 9.
        Assert.StartsWith("Actual Value is not a number!", Recover("SN-1").Last())
        ' A backup without its settings file sends the instrument nothing.
        Directory.CreateDirectory(backup)
        File.WriteAllText(Path.Combine(backup, "E_CONFIG.TXT"), "OpticScale=1.0012" & vbCrLf)
        ' Without SETTINGS.BHB the backup counts as not found, even though E_CONFIG.TXT exists.
        Assert.StartsWith("Backup of Instrument 12345678 was not found", Recover("12345678").Last())
        Assert.False(File.Exists(Path.Combine(device, "SETTINGS.BHB")))
        Assert.False(File.Exists(Path.Combine(backup, "SETTINGS.BHB")))
    End Sub

    ''' <summary>
    ''' Clicks Release Instrument and, in the code dialog, enters each code in turn, then cancels.
    ''' Checks that the program disposed of the dialog. Returns the texts of the message boxes.
    ''' </summary>
    Private Function Release(ParamArray codes As String()) As List(Of String)
        Dim codeKey As frmCodeKey = Nothing
        Dim messages As List(Of String) = Ui.Run(Sub() form.cmdReleaseInstrument.PerformClick(),
                      Sub(dialog)
                          codeKey = CType(dialog, frmCodeKey)
                          For Each code As String In codes
                              codeKey.txtKeyCode.Text = code
                              codeKey.cmd_OK.PerformClick()
                          Next
                          ' Cancel is clicked only if the dialog is still open after the codes
                          ' were entered.
                          If codeKey.Visible Then codeKey.cmd_Cancel.PerformClick()
                      End Sub)
        Assert.True(codeKey.IsDisposed)
        Return messages
    End Function

    <Fact>
    Public Sub ReleaseInstrumentRefusesTheCodes()
        Ui.PlugIn("ProductType=Variant")
        Ui.Start(form)
        Ui.Connect(form)

        Dim messages As List(Of String) = Release("4711")

        Assert.Equal(2, messages.Count)
        ' The first box prompts for the code, and a wrong code adds an Invalid Release Code box.
        Assert.Equal("Please enter the release code for instrument: 12345678", messages(0))
        Assert.StartsWith("Invalid Release Code for this Instrument", messages(1))
        ' The code 0 adds no second box.
        Assert.Equal({"Please enter the release code for instrument: 12345678"}, Release("0"))
        Assert.Equal("Please enter the release code for instrument: 12345678", Release().Single())
    End Sub
End Class
