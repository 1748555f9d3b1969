Imports Data_Loader

''' <summary>
''' Checks that the main window opens quietly and that closing it removes the leftover record copy
''' and writes the selected language to settings.ini.
''' </summary>
Public Class StartTests
    Inherits WindowTest

    <Fact>
    Public Sub MainWindowOpensWithNoMessageBox()
        Dim messages As List(Of String) = Ui.Start(form)

        Assert.Empty(messages)
        Assert.True(form.Visible)
        Assert.Equal("Sprinter", form.Text)
    End Sub

    <Fact>
    Public Sub CloseDeletesTheRecordFileAndWritesSettings()
        Ui.Start(form)
        Dim record As String = Path.Combine(Ui.ProgramFolder, "E_RECORD.TXT")
        File.WriteAllText(record, "left from an export")
        ' With nothing selected the item is Nothing, and settings.ini is then expected to be
        ' empty.
        Dim selected As String = CStr(form.cboAppLanguageSelector.SelectedItem)

        Ui.Close(form)

        Assert.False(File.Exists(record))
        Assert.Equal(If(selected, ""), File.ReadAllText(Path.Combine(Ui.ProgramFolder, "settings.ini")))
    End Sub
End Class
