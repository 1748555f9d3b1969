Imports Data_Loader

''' <summary>
''' Checks the three export buttons against a connected sample instrument whose record file
''' Connected fills with Records, comparing the reports line by line. The two spreadsheet reports
''' are read from standard output through Ui.Shown. The ASCII listing goes through the save dialog:
''' Save answers it with a fresh, empty temporary file, and AsciiReport reads that file back. The
''' unit passed to Connected picks the report's unit: 0 gives metres, 1 international feet, 2 US
''' feet and 3 feet, inches and sixteenths. The last tests cover missing records, a local copy that
''' cannot be made, a missing connection, and the private UnitConversion reached by reflection.
''' </summary>
Public Class ExportTests
    Inherits WindowTest

    ''' <summary>
    ''' Two sections of records, heights in millimetres: a backsight and a foresight, then a cut/fill
    ''' reference and two cut/fill readings against the design elevation 100.200 m.
    ''' </summary>
    Private Const Records As String =
        "ArrayNo" & vbTab & "PointNo" & vbTab & "Height" & vbTab & "Distance" & vbTab & "StaffType" & vbTab & "ReferNo" & vbTab & "Meas-Type" & vbTab & "IsReferNo" & vbTab & "Twin Height" & vbTab & "Twin Disdance" & vbTab & "D.Elv" & vbCrLf &
        "000001" & vbTab & "000001" & vbTab & "1500.0" & vbTab & "20000.0" & vbTab & "2" & vbTab & "0" & vbTab & "41" & vbTab & "1" & vbTab & "100500.0" & vbTab & "0.0" & vbTab & "0.0" & vbCrLf &
        "000001" & vbTab & "000002" & vbTab & "1200.0" & vbTab & "21000.0" & vbTab & "1" & vbTab & "0" & vbTab & "42" & vbTab & "1" & vbTab & "100800.0" & vbTab & "0.0" & vbTab & "0.0" & vbCrLf &
        "000002" & vbTab & "000003" & vbTab & "1000.0" & vbTab & "15000.0" & vbTab & "2" & vbTab & "1" & vbTab & "101" & vbTab & "1" & vbTab & "100500.0" & vbTab & "100200.0" & vbTab & "0.0" & vbCrLf &
        "000002" & vbTab & "000004" & vbTab & "1100.0" & vbTab & "16000.0" & vbTab & "2" & vbTab & "1" & vbTab & "103" & vbTab & "0" & vbTab & "100400.0" & vbTab & "100200.0" & vbTab & "0.0" & vbCrLf &
        "000002" & vbTab & "000005" & vbTab & "900.0" & vbTab & "16500.0" & vbTab & "0" & vbTab & "1" & vbTab & "103" & vbTab & "0" & vbTab & "100100.0" & vbTab & "100200.0" & vbTab & "0.0" & vbCrLf

    ''' <summary>
    ''' A Ht/Dist reading whose ReferNo field is empty, to follow the records.
    ''' </summary>
    Private Const HtDistWithoutReferNo As String =
        "000003" & vbTab & "000006" & vbTab & "1300.0" & vbTab & "18000.0" & vbTab & "2" & vbTab & "" & vbTab & "2" & vbTab & "0" & vbTab & "0.0" & vbTab & "0.0" & vbTab & "0.0" & vbCrLf

    ''' <summary>
    ''' The buttons of the three exports.
    ''' </summary>
    Private Function Exports() As Button()
        ' The tests that expect every export to fail the same way click these buttons in this
        ' order.
        Return {form.cmdDataTransfer, form.cmdFieldBook, form.cmdAsciiExport}
    End Function

    ''' <summary>
    ''' Writes Records as the device's record file before the window starts and connects, so the
    ''' first export already finds five records. It returns the device folder so that a test can
    ''' append further records to that file afterwards.
    ''' </summary>
    Private Function Connected(unit As Integer) As String
        Dim device As String = Ui.PlugIn("Unit=" & unit)
        File.WriteAllText(Path.Combine(device, "E_RECORD.TXT"), Records)
        Ui.Start(form)
        Ui.Connect(form)
        Return device
    End Function

    Private Shared Function Lines(text As String) As String()
        ' Dropping CR first lets CRLF and LF endings both split on LF. A trailing line break
        ' leaves one empty last element, which the Contains and Count checks ignore.
        Return text.Replace(vbCr, "").Split(ChrW(10))
    End Function

    Private Shared Function Row(ParamArray cells As String()) As String
        ' Empty cells give adjacent tabs, so Row("", "x") is a tab followed by x, matching the
        ' blank columns of the reports.
        Return String.Join(vbTab, cells)
    End Function

    <Fact>
    Public Sub ExcelDataListingReportsTheRecordsInFeet()
        ' Unit 1 is international feet. The appended Ht/Dist reading becomes a sixth record, in a
        ' third array.
        File.AppendAllText(Path.Combine(Connected(1), "E_RECORD.TXT"), HtDistWithoutReferNo)
        Dim messages As List(Of String) = Nothing

        ' The inner Run collects the message boxes while the outer Shown captures the report
        ' written during the same click, so messages is only set once the click has returned.
        Dim shown As String() = Lines(Ui.Shown(Sub() messages = Ui.Run(Sub() form.cmdDataTransfer.PerformClick())))

        Assert.Empty(messages)
        Assert.StartsWith("Sprinter: Excel Data Report, ", shown(0))
        Assert.StartsWith("Data-Report ", shown(1))
        ' In this report each column header is followed by a row of units, and both the header and
        ' the units row occur five times.
        Dim units As String = Row("", "", " [int. ft]", " [int. ft]", "", "", "", "", " [int. ft]", " [int. ft]", " [int. ft]", " [int. ft]", " [int. ft]")
        Assert.Equal(5, shown.Count(Function(line) line = units))
        Assert.Equal("Sprinter Data Listing Reports", shown(2))
        Assert.Equal(5, shown.Count(Function(line) line = Row("ArrayNo", "PtNo", "Height", "Distance", "StaffType", "ReferNo", "Meas-Type", "IsReferNo", "Elevation", "D.Elv", "Cut", "Fill", "Delta Height dH")))
        ' Where keeps the report's order, so the section titles must appear as BF, then CF-Ref,
        ' then CF.
        Assert.Equal({"BF", "CF-Ref", "CF"}, shown.Where(Function(line) line.StartsWith("BF") Or line.StartsWith("CF")))
        ' Heights and distances are stored in millimetres. 1500 mm / 304.8 = 4.9213 ft gives
        ' 4.921, 20000 mm gives 65.617, shown as 65.62, and 100500 mm gives 329.724.
        Assert.Contains(Row("000001", "000001", "4.921", "65.62", "Upright", "0", "B", "1", "329.724", "", "", "", ""), shown)
        ' The foresight's dH is the backsight height less its own: 1500 − 1200 = 300 mm = 0.984
        ' ft.
        Assert.Contains(Row("000001", "000002", "3.937", "68.90", "Inverted", "0", "F", "1", "330.709", "", "", "", "0.984"), shown)
        Assert.Contains(Row("000002", "000003", "3.281", "49.21", "Upright", "1", "CF-Ref", "1", "329.724", "", "", "", ""), shown)
        ' The elevation 100.4 m lies above the design 100.2 m, so the 0.2 m (0.656 ft) goes under
        ' Cut.
        Assert.Contains(Row("000002", "000004", "3.609", "52.49", "Upright", "1", "CF", "0", "329.396", "328.740", "0.656", "", ""), shown)
        ' Here 100.1 m lies below 100.2 m, so the 0.1 m (0.328 ft) goes under Fill instead.
        Assert.Contains(Row("000002", "000005", "2.953", "54.13", "Auto", "1", "CF", "0", "328.412", "328.740", "", "0.328", ""), shown)
        ' An empty ReferNo leaves both the ReferNo and Meas-Type cells empty, and the elevation
        ' falls to 0.000.
        Assert.Contains(Row("000003", "000006", "4.265", "59.06", "Upright", "", "", "0", "0.000", "", "", "", ""), shown)
        Assert.EndsWith("Exporting Data to Excel", form.rtbDataExport.Text.TrimEnd())
    End Sub

    <Fact>
    Public Sub ExcelFieldBookReportsTheRecordsInUsFeet()
        ' Unit 2 is the US survey foot of 1200/3937 m, which changes the third decimal of some
        ' elevations.
        File.AppendAllText(Path.Combine(Connected(2), "E_RECORD.TXT"), HtDistWithoutReferNo)
        Dim messages As List(Of String) = Nothing

        Dim shown As String() = Lines(Ui.Shown(Sub() messages = Ui.Run(Sub() form.cmdFieldBook.PerformClick())))

        Assert.Empty(messages)
        Assert.StartsWith("Sprinter: Excel Field Book Report, ", shown(0))
        Assert.Contains(Row("Units:", " [us. ft]"), shown)
        Assert.Contains(Row("PtID", "BS_HEIGHT", "IS_HEIGHT", "FS_HEIGHT", "dH", "MEAN_dH", "Elevation", "BS_DIST", "IS_DIST", "FS_DIST", "Meas-Type"), shown)
        ' The backsight fills only the BS columns; its height and distance match the
        ' international-feet report at this precision.
        Assert.Contains(Row("000001", "4.921", "", "", "", "", "329.724", "65.62", "", "", "Upright"), shown)
        ' 100.8 m × 3937/1200 = 330.7080 US ft, where the first report gave 330.709 international
        ' feet.
        Assert.Contains(Row("000002", "", "", "3.937", "0.984", "", "330.708", "", "", "68.90", "Inverted"), shown)
        ' The cut/fill part of this report has its own header, which appears twice.
        Assert.Equal(2, shown.Count(Function(line) line = Row("PtID", "Height", "Distance", "Cut", "Fill", "D.Elv", "Elevation", "Meas-Type")))
        Assert.Contains(Row("000003", "3.281", "49.21", "", "", "", "329.724", "Upright"), shown)
        Assert.Contains(Row("000004", "3.609", "52.49", "0.656", "", "328.740", "329.396", "Upright"), shown)
        ' 100.1 m × 3937/1200 = 328.4114 gives 328.411, against 328.412 in international feet.
        Assert.Contains(Row("000005", "2.953", "54.13", "", "0.328", "328.740", "328.411", "Auto"), shown)
        ' The reading without a ReferNo gets a row of four cells only.
        Assert.Contains(Row("000006", "4.265", "59.06", "Upright"), shown)
    End Sub

    ''' <summary>
    ''' The save dialog's controls, its own and theirs.
    ''' </summary>
    Private Shared Function AllControls(dialog As Form) As List(Of Control)
        ' The list is walked by index while it grows, so every control nested at any depth is
        ' reached once, starting with the dialog itself.
        Dim found As New List(Of Control) From {dialog}
        Dim i As Integer = 0
        While i < found.Count
            found.AddRange(found(i).Controls.Cast(Of Control))
            i += 1
        End While
        Return found
    End Function

    ''' <summary>
    ''' In the save dialog, types the name of a new report, made empty first so that the dialog
    ''' does not ask to create it, and clicks Save. Returns the report's name.
    ''' </summary>
    Private Shared Function Save(dialog As Form) As String
        ' A random name keeps runs apart, and the temporary folder keeps the report out of the
        ' program folder.
        Dim report As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".txt")
        File.WriteAllText(report, "")
        ' The file-name box is the combo box whose text starts with ASCII_, the name the dialog
        ' proposes.
        AllControls(dialog).OfType(Of ComboBox).First(Function(box) box.Text.StartsWith("ASCII_")).Text = report
        AllControls(dialog).OfType(Of Button).First(Function(button) button.Text = "Save").PerformClick()
        Return report
    End Function

    ''' <summary>
    ''' Clicks ASCII Data Listing, names a new report in the save dialog, checks that no message
    ''' box opened and returns the lines of the report.
    ''' </summary>
    Private Function AsciiReport() As String()
        Dim report As String = Nothing

        ' Save runs inside Run's dialog handler, so report is set before Run returns and can be
        ' read afterwards.
        Dim messages As List(Of String) = Ui.Run(Sub() form.cmdAsciiExport.PerformClick(), Sub(dialog) report = Save(dialog))

        Assert.Empty(messages)
        ' The report is read as UTF-16; any other encoding would make the line comparisons fail.
        Return Lines(File.ReadAllText(report, Text.Encoding.Unicode))
    End Function

    <Fact>
    Public Sub AsciiDataListingWritesTheRecordsInMetres()
        ' A Ht-Delta pair after the cut/fill readings: they have no design elevation. Then a BFFB
        ' station, whose mean has no height or distance, and a Ht/Dist reading with no ReferNo.
        File.AppendAllText(Path.Combine(Connected(0), "E_RECORD.TXT"), String.Join(vbCrLf, {
            Row("000003", "000006", "1500.0", "20000.0", "2", "0", "2", "1", "0.0", "0.0", "0.0"),
            Row("000003", "000007", "1200.0", "21000.0", "2", "0", "3", "0", "0.0", "0.0", "0.0"),
            Row("000004", "000008", "1500.0", "20000.0", "2", "0", "51", "1", "0.0", "0.0", "0.0"),
            Row("000004", "000009", "1200.0", "21000.0", "2", "0", "52", "1", "0.0", "0.0", "0.0"),
            Row("000004", "000010", "1202.0", "21000.0", "2", "0", "53", "1", "0.0", "0.0", "0.0"),
            Row("000004", "000011", "1498.0", "20000.0", "2", "0", "54", "1", "0.0", "0.0", "0.0"),
            Row("000004", "000012", "0.0", "0.0", "2", "0", "55", "1", "0.0", "0.0", "0.0"),
            Row("000005", "000013", "1300.0", "18000.0", "2", "", "2", "0", "0.0", "0.0", "0.0")}) & vbCrLf)
        ' Cancelling the save dialog must end the export quietly.
        Dim cancel As Action(Of Form) = Sub(dialog) AllControls(dialog).OfType(Of Button).First(Function(button) button.Text = "Cancel").PerformClick()

        ' Cancelling shows no message box.
        Assert.Empty(Ui.Run(Sub() form.cmdAsciiExport.PerformClick(), cancel))
        ' After a cancel the export log stays empty.
        Assert.Equal("", form.rtbDataExport.Text)
        ' After a cancel, no ASCII_ file is left in the program folder.
        Assert.Empty(Directory.GetFiles(Ui.ProgramFolder, "ASCII_*"))
        Dim written As String() = AsciiReport()

        Assert.StartsWith("Sprinter: ASCII Data Listing: ", written(0))
        ' The appended Ht-Delta and BFFB records add a sixth section, so the header appears six
        ' times here.
        Assert.Equal(6, written.Count(Function(line) line = Row("ArrayNo", "PtNo", "Height", "Distance", "StaffType", "ReferNo", "Meas-Type", "IsReferNo", "Elevation", "D.Elv", "Cut", "Fill", "Delta Height dH")))
        Assert.Equal({"BF", "CF-Ref", "CF", "BFFB"}, written.Where(Function(line) line.StartsWith("BF") Or line.StartsWith("CF")))
        Assert.Equal(6, written.Count(Function(line) line = Row("", "", " [m]", " [m]", "", "", "", "", " [m]", " [m]", " [m]", " [m]", " [m]")))
        ' In metres, heights have four decimals and distances three. Rows carry one more empty
        ' cell than the header's thirteen.
        Assert.Contains(Row("000001", "000002", "1.2000", "21.000", "Inverted", "0", "F", "1", "100.8000", "", "", "", "0.3000", ""), written)
        Assert.Contains(Row("000002", "000004", "1.1000", "16.000", "Upright", "1", "CF", "0", "100.4000", "100.2000", "0.2000", "", "", ""), written)
        Assert.Contains(Row("000002", "000005", "0.9000", "16.500", "Auto", "1", "CF", "0", "100.1000", "100.2000", "", "0.1000", "", ""), written)
        ' Meas-Type 2 is shown as Ref and 3 as Target; the Ht-Delta pair gets no design elevation
        ' and no cut or fill.
        Assert.Contains(Row("000003", "000006", "1.5000", "20.000", "Upright", "0", "Ref", "1", "0.0000", "", "", "", "", ""), written)
        Assert.Contains(Row("000003", "000007", "1.2000", "21.000", "Upright", "0", "Target", "0", "0.0000", "", "", "", "0.3000", ""), written)
        ' The BFFB mean averages the two differences: ((1500 − 1200) + (1498 − 1202)) / 2 = 298 mm
        ' = 0.2980 m. Its zero height and distance come out as empty cells.
        Assert.Contains(Row("000004", "000012", "", "", "Upright", "0", "BFFB-Mean", "1", "0.0000", "", "", "", "0.2980", ""), written)
        Assert.Contains(Row("000005", "000013", "1.3000", "18.000", "Upright", "", "", "0", "0.0000", "", "", "", "", ""), written)
        Assert.EndsWith("Export to Ascii File completed", form.rtbDataExport.Text.TrimEnd())
    End Sub

    <Fact>
    Public Sub AsciiDataListingWritesFeetInchesAndSixteenths()
        ' Unit 3 writes feet, inches and sixteenths separated by asterisks.
        Connected(3)

        Dim written As String() = AsciiReport()

        ' 1200 mm = 47.244 in = 3 ft 11.244 in, and 0.244 × 16 = 3.9 rounds to 04. Likewise 300 mm
        ' = 11.811 in gives 0*11*13.
        Assert.Contains(Row("000001", "000002", "3*11*04", "68*10*12", "Inverted", "0", "F", "1", "330*08*08", "", "", "", "0*11*13", ""), written)
        Assert.Contains(Row("000002", "000004", "3*07*05", "52*05*15", "Upright", "1", "CF", "0", "329*04*12", "328*08*14", "0*07*14", "", "", ""), written)
    End Sub

    <Fact>
    Public Sub ExportsOfAnInstrumentWithoutRecordsAreCancelled()
        ' Without the record file, every export must report that there is nothing to export.
        File.Delete(Path.Combine(Connected(0), "E_RECORD.TXT"))

        For Each export As Button In Exports()
            ' Save is passed so that any save dialog an export opens is answered rather than left
            ' open.
            Dim messages As List(Of String) = Ui.Run(Sub() export.PerformClick(), Sub(dialog) Save(dialog))

            ' Number 53 is the box for no data to export.
            Assert.Equal({53}, messages.Select(AddressOf Ui.ErrorNumber))
            Assert.EndsWith("Data export cancelled", form.rtbDataExport.Text.TrimEnd())
        Next
    End Sub

    <Fact>
    Public Sub ExportsEndWhenTheRecordsCannotBeCopied()
        ' Connected(0) leaves a valid record file on the device, so only the local copy can fail.
        Connected(0)
        ' A folder where the local copy of the records goes: it can be neither written nor read.
        Dim copy As String = Path.Combine(Ui.ProgramFolder, "E_RECORD.TXT")
        Directory.CreateDirectory(copy)

        Try
            For Each export As Button In Exports()
                Dim messages As List(Of String) = Nothing
                ' Shown keeps any report output off the real console.
                Ui.Shown(Sub() messages = Ui.Run(Sub() export.PerformClick(), Sub(dialog) Save(dialog)))

                Assert.Equal({"Error encountered while trying to open file, please retry."}, messages)
            Next
        Finally
            ' The folder is removed even when an assertion fails, so it cannot affect later tests.
            Directory.Delete(copy)
        End Try
    End Sub

    <Fact>
    Public Sub ExportsNeedAConnection()
        ' Plugging in without connecting must still refuse every export with message 21, no valid
        ' USB connection.
        Ui.PlugIn()
        Ui.Start(form)

        For Each export As Button In Exports()
            Assert.Equal({21}, Ui.Run(Sub() export.PerformClick()).Select(AddressOf Ui.ErrorNumber))
        Next
    End Sub

    Private Function UnitConversion(millimetres As Double, unit As Integer) As String
        ' UnitConversion is a non-public instance method of frmMain, so it is found by name and
        ' invoked on the open form.
        Dim convert As Reflection.MethodInfo = GetType(frmMain).GetMethod("UnitConversion", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        Return CStr(convert.Invoke(form, New Object() {millimetres, unit}))
    End Function

    <Fact>
    Public Sub UnitConversionGivesEachUnit()
        ' Start is needed so that form is an instance to invoke the method on.
        Ui.Start(form)

        ' Unit 0 converts millimetres to metres with six decimals.
        Assert.Equal("1.523400", UnitConversion(1523.4, 0))
        ' 100000 mm = 328.0840 international feet.
        Assert.Equal("328.084", UnitConversion(100000, 1))
        ' The same length in US feet is 328.0833, which gives 328.083.
        Assert.Equal("328.083", UnitConversion(100000, 2))
        ' 1000 mm = 39.37 in = 3 ft 3.37 in, and 0.37 × 16 = 5.92 rounds to 06.
        Assert.Equal("3*03*06", UnitConversion(1000, 3))
        ' A negative length keeps the same parts with one sign in front.
        Assert.Equal("-3*03*06", UnitConversion(-1000, 3))
        ' 3 ft 3.996 in: 15.94 sixteenths round to 16 and carry into the inch.
        Assert.Equal("3*04*00", UnitConversion(1015.9, 3))
        ' 11.998 in: the carried inch makes a whole foot.
        Assert.Equal("1*00*00", UnitConversion(304.76, 3))
    End Sub
End Class
