Imports Data_Loader

''' <summary>
''' Checks connecting, clearing and updating an instrument from the main window. Ui.PlugIn sets
''' lines of the sample's instrument.ini, the connect fills the identity fields, setting controls
''' and font and layout trees, and Ui.InstrumentSettings reads back what an update saved. Each Run
''' returns the message boxes, which the tests compare by Errorhandler number.
''' </summary>
Public Class InstrumentTests
    Inherits WindowTest

    <Fact>
    Public Sub ConnectShowsTheInstrument()
        ' These stored values are chosen to differ from the controls' first entries, so the
        ' mapping can be checked below.
        Ui.PlugIn("Unit=2", "Rounding=4", "AverageNr=7", "InverseStaff=2", "Language=3", "Contrast=60")
        Ui.Start(form)

        Dim messages As List(Of String) = Ui.Connect(form)

        ' A good connect shows exactly one box, the confirmation.
        Assert.Equal(1, messages.Count)
        Assert.Equal("12345678", form.txtSerialNo.Text)
        Assert.Equal("Sprinter250", form.txtProductName.Text)
        Assert.Equal("Standard", form.txtProductType.Text)
        Assert.Equal("P02.06.01", form.txtFirmwareVer.Text)
        Assert.True(form._optUnit_2.Checked)
        ' The stored Rounding of 4 appears as list index 1, and the update test saves index 1 back
        ' as 4.
        Assert.Equal(1, form.cboRounding.SelectedIndex)
        Assert.Equal("7", form.txtAverageNo.Text)
        Assert.Equal(2, form.cboStaffPosition.SelectedIndex)
        Assert.Equal("French", form.cboLanguageSelect.Text)
        Assert.Equal("60", form.cboContrast.Text)
        Assert.Equal("Font Page EN", form.FontView.Nodes(0).Text)
        Assert.Equal({"File Vers: V1.02", "File Type: FONT", "Release: 20080415", "Variant: STD", "Manufact.: Sample Works"},
                     form.FontView.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(node) node.Text).ToArray())
        Assert.Equal("Layout Standard", form.LayoutView.Nodes(0).Text)
        Assert.Equal("File Type: LAYOUT", form.LayoutView.Nodes(0).Nodes(1).Text)
        Assert.True(form.fraDataExport.Visible)
        ' A connect adds the product name and a release number to the window title.
        Assert.Equal("Sprinter Data Loader R1.49", form.Text)
    End Sub

    <Fact>
    Public Sub ConnectWithNoInstrumentFails()
        ' No instrument is plugged in here, so the connect must fail.
        Ui.Start(form, translations:=False)

        Dim messages As List(Of String) = Ui.Connect(form)

        Assert.Equal("USB Connection Failed!", messages.Last())
        Assert.Equal("", form.txtSerialNo.Text)
    End Sub

    <Fact>
    Public Sub ConnectGivesAnInstrumentWithoutSerialTheLastIdentity()
        Ui.PlugIn()
        Ui.Start(form)
        Ui.Connect(form)
        ' The second instrument has an empty SerialNo. Connecting it must not ask anything more
        ' than the first did.
        Dim device As String = Ui.PlugIn("SerialNo=", "Unit=2")

        Dim messages As List(Of String) = Ui.Connect(form)

        Assert.Equal(1, messages.Count)
        Dim saved As Dictionary(Of String, String) = Ui.InstrumentSettings(device)
        ' The instrument without a serial is saved with the identity of the instrument connected
        ' before it.
        Assert.Equal({"12345678", "Standard", "Sprinter250"}, {saved("SerialNo"), saved("ProductType"), saved("ProductName")})
        Assert.True(form._optUnit_2.Checked)
    End Sub

    <Fact>
    Public Sub NextInstrumentClearsTheWindow()
        Ui.PlugIn("Unit=1", "AverageNr=7")
        Ui.Start(form)
        Ui.Connect(form)

        Dim messages As List(Of String) = Ui.Run(Sub() form.cmdNextInstrument.PerformClick())

        Assert.Empty(messages)
        ' Next Instrument empties all four identity fields and both trees.
        Assert.Equal("", form.txtSerialNo.Text & form.txtProductName.Text & form.txtProductType.Text & form.txtFirmwareVer.Text)
        Assert.Equal(0, form.FontView.Nodes.Count + form.LayoutView.Nodes.Count)
        Assert.True(form._optUnit_0.Checked)
        Assert.Equal("1", form.txtAverageNo.Text)
        Assert.Equal(-1, form.cboLanguageSelect.SelectedIndex)
        ' After clearing, the window no longer counts as connected, so an update gives 21.
        Assert.Equal(21, Ui.ErrorNumber(Ui.Run(Sub() form.cmdUpdateInstrument.PerformClick()).Single()))
    End Sub

    <Fact>
    Public Sub UpdateSendsTheSettingsAndSavesThem()
        Dim device As String = Ui.PlugIn()
        Ui.Start(form)
        Ui.Connect(form)
        form._optUnit_1.Checked = True
        form.cboLanguageSelect.SelectedIndex = form.cboLanguageSelect.FindStringExact("German")
        form.cboStaffPosition.SelectedIndex = 1
        form.cboRounding.SelectedIndex = 1
        form.txtAverageNo.Text = "12"
        form.cboContrast.SelectedIndex = form.cboContrast.FindStringExact("30")

        Dim messages As List(Of String) = Ui.Run(Sub() form.cmdUpdateInstrument.PerformClick())

        ' A valid update shows only the completion box, number 51.
        Assert.Equal({51}, messages.Select(AddressOf Ui.ErrorNumber))
        Dim saved As Dictionary(Of String, String) = Ui.InstrumentSettings(device)
        ' German is stored as 2 and rounding index 1 as 4.
        Assert.Equal({"1", "2", "1", "4", "12", "30"}, {saved("Unit"), saved("Language"), saved("InverseStaff"), saved("Rounding"), saved("AverageNr"), saved("Contrast")})
    End Sub

    <Fact>
    Public Sub UpdateChecksItsInput()
        Dim device As String = Ui.PlugIn()
        Ui.Start(form)
        Assert.Equal({21}, Ui.Run(Sub() form.cmdUpdateInstrument.PerformClick()).Select(AddressOf Ui.ErrorNumber))
        Ui.Connect(form)

        form.txtAverageNo.Text = "many"
        ' Non-numeric Average gives 9 but the update still completes with 51.
        Assert.Equal({9, 51}, Ui.Run(Sub() form.cmdUpdateInstrument.PerformClick()).Select(AddressOf Ui.ErrorNumber))
        form.txtAverageNo.Text = "100"
        ' 100 measurements per point is refused with 47. The stored value stays 3, so neither bad
        ' value was saved.
        Assert.Equal({47, 51}, Ui.Run(Sub() form.cmdUpdateInstrument.PerformClick()).Select(AddressOf Ui.ErrorNumber))
        Assert.Equal("3", Ui.InstrumentSettings(device)("AverageNr"))

        form.txtAverageNo.Text = "5"
        form._optUnit_3.Checked = True
        form.cboLanguageSelect.SelectedIndex = form.cboLanguageSelect.FindStringExact("Japanese")
        form.cboRounding.SelectedIndex = 0
        ' Japanese with unit 3 and rounding index 0 gives 55, and the unit is put back to 0.
        Assert.Equal({55, 51}, Ui.Run(Sub() form.cmdUpdateInstrument.PerformClick()).Select(AddressOf Ui.ErrorNumber))
        Assert.True(form._optUnit_0.Checked)
        Dim saved As Dictionary(Of String, String) = Ui.InstrumentSettings(device)
        ' The saved values show the unit reset to 0, Japanese stored as 12, rounding index 0
        ' stored as 3, and the average of 5 kept.
        Assert.Equal({"0", "12", "3", "5"}, {saved("Unit"), saved("Language"), saved("Rounding"), saved("AverageNr")})
    End Sub
End Class
