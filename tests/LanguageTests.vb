Imports Data_Loader

''' <summary>
''' Checks the window's language handling: the translation workbook fills the language selector and
''' ModGeneral.strLanguageText, a selection relabels controls and message boxes, and closing writes
''' the selection to settings.ini, where the next Start reads it.
''' </summary>
Public Class LanguageTests
    Inherits WindowTest

    <Fact>
    Public Sub FirstStartSelectsTheFirstLanguageOfTheWorkbook()
        Dim messages As List(Of String) = Ui.Start(form)

        Assert.Empty(messages)
        Assert.True(form.cboAppLanguageSelector.Visible)
        Assert.Equal({"English (English)", "Français (French)"}, form.cboAppLanguageSelector.Items.Cast(Of String))
        Assert.Equal(0, form.cboAppLanguageSelector.SelectedIndex)
        Assert.Equal("Serial Number:", form.lblSerialNo.Text)
        ' Message texts come from the workbook into a shared table as well as onto the controls.
        Assert.Equal("Requesting Datafile from instrument", ModGeneral.strLanguageText(2))
    End Sub

    <Fact>
    Public Sub ChosenLanguageRelabelsTheProgramAndHoldsAtTheNextStart()
        Ui.Start(form)

        Assert.Empty(Ui.Run(Sub() form.cboAppLanguageSelector.SelectedIndex = 1))

        Assert.Equal("Connexion USB", form.cmdUSBConnect.Text)
        Assert.Equal("Identification de l'instrument", form.fraInstrumentID.Text)
        Assert.Equal({"Droite", "Inversée", "Auto"}, form.cboStaffPosition.Items.Cast(Of String))
        ' Message boxes are translated too; this is number 21's text in French.
        Assert.Equal("Connexion USB non valide" & vbCrLf & vbCrLf & "Veuillez connecter l'USB !" & vbCrLf & vbCrLf,
                     Ui.Run(Sub() form.cmdUpdateInstrument.PerformClick()).Single())

        Ui.Close(form)
        Dim settings As String = File.ReadAllText(Path.Combine(Ui.ProgramFolder, "settings.ini"))
        ' settings.ini holds only the selector's text, with no line break.
        Assert.Equal("Français (French)", settings)
        Ui.Start(form, settings)

        Assert.Equal("Français (French)", form.cboAppLanguageSelector.Text)
        Assert.Equal("Connexion USB", form.cmdUSBConnect.Text)
    End Sub

    <Fact>
    Public Sub SettingsNamingNoLanguageAskForTheLanguage()
        ' A language the workbook lacks gives message 3, a corrupted INI file.
        Dim messages As List(Of String) = Ui.Start(form, "Klingon (Klingon)")

        Assert.Equal({3}, messages.Select(AddressOf Ui.ErrorNumber))
    End Sub
End Class
