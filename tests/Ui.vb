Imports System.Reflection
Imports Data_Loader

''' <summary>
''' Drives Data Loader's windows as a user does, on the display the tests run on.
''' </summary>
Friend Module Ui
    ''' <summary>
    ''' The program folder: the exe, settings.ini and the files the program keeps beside them.
    ''' </summary>
    Friend ReadOnly ProgramFolder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' Runs action while a timer answers each message box that opens with answer and hands each
    ''' other modal window, once, to onDialog. Returns the texts of the message boxes in order.
    ''' </summary>
    Friend Function Run(action As Action, Optional onDialog As Action(Of Form) = Nothing,
                        Optional answer As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 40}
        AddHandler timer.Tick,
            Sub()
                For Each window As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not window.Visible OrElse Not seen.Add(window) Then Continue For
                    If window.GetType().Name = "MessageBoxForm" Then
                        Dim field As FieldInfo = window.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                        texts.Add(CStr(field.GetValue(window)))
                        window.DialogResult = answer
                    ElseIf window.Modal AndAlso onDialog IsNot Nothing Then
                        window.BeginInvoke(Sub() onDialog(window))
                    Else
                        seen.Remove(window)
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
            Application.DoEvents()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return texts
    End Function

    ''' <summary>
    ''' Opens the main window as the program does, through its default instance, with
    ''' settings.ini holding settings, and without its workbook of translations if translations
    ''' is False. Returns the texts of the message boxes the start showed.
    ''' </summary>
    Friend Function Start(ByRef form As frmMain, Optional settings As String = "", Optional translations As Boolean = True) As List(Of String)
        File.WriteAllText(Path.Combine(ProgramFolder, "settings.ini"), settings)
        ' As in a new process, the language selector is not yet filled.
        ModGeneral.intFirstBoot = 0
        Dim workbook As String = Path.Combine(ProgramFolder, "Translation_Dataloader.xls")
        If Not translations Then File.Move(workbook, workbook & ".aside")
        Dim opened As frmMain = Nothing
        Try
            Return Run(Sub()
                           opened = Data_Loader.My.MyProject.Forms.frmMain
                           opened.Show()
                       End Sub)
        Finally
            form = opened
            If Not translations Then File.Move(workbook & ".aside", workbook)
        End Try
    End Function

    ''' <summary>
    ''' Closes the main window as the user does, answering what it asks.
    ''' </summary>
    Friend Sub Close(form As frmMain)
        If form IsNot Nothing AndAlso Not form.IsDisposed Then Run(Sub() form.Close())
    End Sub

    ''' <summary>
    ''' Plugs in a fresh copy of the sample instrument, its instrument.ini lines replaced by
    ''' settings where given, and returns its folder.
    ''' </summary>
    Friend Function PlugIn(ParamArray settings As String()) As String
        Dim device As String = Path.Combine(Path.GetTempPath(), "instrument-" & Path.GetRandomFileName())
        Directory.CreateDirectory(device)
        For Each file As String In Directory.GetFiles(Path.Combine(ProgramFolder, "instrument"))
            IO.File.Copy(file, Path.Combine(device, Path.GetFileName(file)))
        Next
        Dim ini As String = Path.Combine(device, "instrument.ini")
        Dim lines As List(Of String) = IO.File.ReadAllLines(ini).ToList()
        For Each setting As String In settings
            lines.RemoveAll(Function(line) line.Split("="c)(0) = setting.Split("="c)(0))
            lines.Add(setting)
        Next
        IO.File.WriteAllLines(ini, lines)
        Environment.SetEnvironmentVariable("IUSB_DEVICE", device)
        Return device
    End Function

    Friend Sub Unplug()
        Environment.SetEnvironmentVariable("IUSB_DEVICE", Nothing)
    End Sub

    ''' <summary>
    ''' The instrument's saved settings, by key.
    ''' </summary>
    Friend Function InstrumentSettings(device As String) As Dictionary(Of String, String)
        Return IO.File.ReadAllLines(Path.Combine(device, "instrument.ini")).
            Select(Function(line) line.Split("="c)).ToDictionary(Function(pair) pair(0), Function(pair) pair(1))
    End Function

    ''' <summary>
    ''' Connects the plugged-in instrument through the USB Connect button, answering the
    ''' confirm box with OK. Returns the texts of the message boxes.
    ''' </summary>
    Friend Function Connect(form As frmMain) As List(Of String)
        Return Run(Sub() form.cmdUSBConnect.PerformClick())
    End Function

    ''' <summary>
    ''' The number of the message, in Errorhandler's numbering, that a message box showed.
    ''' </summary>
    Friend Function ErrorNumber(text As String) As Integer
        Dim starts As New Dictionary(Of Integer, String) From {
            {3, "INI File is corrupted!"}, {9, "Actual Value is not a number!"},
            {21, "USB Connection not valid"}, {47, "Number of Measurements per Point"},
            {51, "Setting of Instrument completed"}, {53, "No Data Available to export"},
            {55, "For Japanese Unit Setting"}}
        Return starts.Single(Function(start) text.StartsWith(start.Value)).Key
    End Function

    ''' <summary>
    ''' Runs action and returns what it wrote to standard output, where Excel shows a workbook.
    ''' </summary>
    Friend Function Shown(action As Action) As String
        Dim output As New StringWriter
        Dim console As TextWriter = System.Console.Out
        System.Console.SetOut(output)
        Try
            action()
        Finally
            System.Console.SetOut(console)
        End Try
        Return output.ToString()
    End Function
End Module
