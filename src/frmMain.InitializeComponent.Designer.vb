Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cboRounding = New System.Windows.Forms.ComboBox()
        Me.cboLanguageSelect = New System.Windows.Forms.ComboBox()
        Me.cboStaffPosition = New System.Windows.Forms.ComboBox()
        Me.cboAppLanguageSelector = New System.Windows.Forms.ComboBox()
        Me.tmrDelay = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.fraMultiLanguage = New System.Windows.Forms.GroupBox()
        Me.fraCockpit = New System.Windows.Forms.GroupBox()
        Me.cboContrast = New System.Windows.Forms.ComboBox()
        Me._optUnit_3 = New System.Windows.Forms.RadioButton()
        Me._optUnit_2 = New System.Windows.Forms.RadioButton()
        Me._optUnit_1 = New System.Windows.Forms.RadioButton()
        Me._optUnit_0 = New System.Windows.Forms.RadioButton()
        Me.cmdUpdateInstrument = New System.Windows.Forms.Button()
        Me.txtAverageNo = New System.Windows.Forms.TextBox()
        Me.rtbUpdate = New System.Windows.Forms.RichTextBox()
        Me.lblContrast = New System.Windows.Forms.Label()
        Me.lblRounding = New System.Windows.Forms.Label()
        Me.lblStaffPosition = New System.Windows.Forms.Label()
        Me.lblLanguage = New System.Windows.Forms.Label()
        Me.lblUnits = New System.Windows.Forms.Label()
        Me.lblAverage = New System.Windows.Forms.Label()
        Me.fraDataExport = New System.Windows.Forms.GroupBox()
        Me.cmdAsciiExport = New System.Windows.Forms.Button()
        Me.cmdFieldBook = New System.Windows.Forms.Button()
        Me.rtbDataExport = New System.Windows.Forms.RichTextBox()
        Me.cmdDataTransfer = New System.Windows.Forms.Button()
        Me.lblExcelHdr2 = New System.Windows.Forms.Label()
        Me.cmdUSBConnect = New System.Windows.Forms.Button()
        Me.cmDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.cmDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.cmDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.cmdNextInstrument = New System.Windows.Forms.Button()
        Me.cmdManualRecovery = New System.Windows.Forms.Button()
        Me.cmdReleaseInstrument = New System.Windows.Forms.Button()
        Me.fraInstrumentID = New System.Windows.Forms.GroupBox()
        Me.FontView = New System.Windows.Forms.TreeView()
        Me.LayoutView = New System.Windows.Forms.TreeView()
        Me.txtFirmwareVer = New System.Windows.Forms.TextBox()
        Me.txtProductName = New System.Windows.Forms.TextBox()
        Me.txtProductType = New System.Windows.Forms.TextBox()
        Me.txtSerialNo = New System.Windows.Forms.TextBox()
        Me.lblLayoutversion = New System.Windows.Forms.Label()
        Me.lblFontVersion = New System.Windows.Forms.Label()
        Me.lblFirmwareVersion = New System.Windows.Forms.Label()
        Me.lblProductName = New System.Windows.Forms.Label()
        Me.lblProductType = New System.Windows.Forms.Label()
        Me.lblSerialNo = New System.Windows.Forms.Label()
        Me.Image2 = New System.Windows.Forms.PictureBox()
        Me.lblLanguageSelector = New System.Windows.Forms.Label()
        Me.fraMultiLanguage.SuspendLayout()
        Me.fraCockpit.SuspendLayout()
        Me.fraDataExport.SuspendLayout()
        Me.fraInstrumentID.SuspendLayout()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cboRounding
        '
        Me.cboRounding.BackColor = System.Drawing.SystemColors.Window
        Me.cboRounding.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboRounding.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboRounding.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboRounding.Items.AddRange(New Object() {"Standard (1mm)", "Precise (0.1mm)"})
        Me.cboRounding.Location = New System.Drawing.Point(111, 113)
        Me.cboRounding.Name = "cboRounding"
        Me.cboRounding.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboRounding.Size = New System.Drawing.Size(151, 22)
        Me.cboRounding.TabIndex = 45
        Me.cboRounding.Text = "Please Select"
        Me.ToolTip1.SetToolTip(Me.cboRounding, "Selects the rounding precision of the instrument")
        '
        'cboLanguageSelect
        '
        Me.cboLanguageSelect.AllowDrop = True
        Me.cboLanguageSelect.AutoCompleteCustomSource.AddRange(New String() {"Albanian", "Bulgarian", "Chinese Simplified", "Chinese Traditional", "Croatian", "Czech", "Danish", "Dutch", "English", "Finnish", "French", "German", "Greek", "Hungarian", "Italian", "Japanese", "Korean", "Latvian", "Norwegian", "Polish", "Portuguese", "Romanian", "Russian", "Serbian", "Slovak", "Slovenian", "Spanish", "Swedish", "Turkish"})
        Me.cboLanguageSelect.BackColor = System.Drawing.SystemColors.Window
        Me.cboLanguageSelect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLanguageSelect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboLanguageSelect.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLanguageSelect.Items.AddRange(New Object() {"Albanian", "Bulgarian", "Chinese Simplified", "Chinese Traditional", "Croatian", "Czech", "Danish", "Dutch", "English", "Finnish", "French", "German", "Greek", "Hungarian", "Italian", "Japanese", "Korean", "Latvian", "Norwegian", "Polish", "Portuguese", "Romanian", "Russian", "Serbian", "Slovak", "Slovenian", "Spanish", "Swedish", "Turkish"})
        Me.cboLanguageSelect.Location = New System.Drawing.Point(111, 56)
        Me.cboLanguageSelect.Name = "cboLanguageSelect"
        Me.cboLanguageSelect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLanguageSelect.Size = New System.Drawing.Size(151, 22)
        Me.cboLanguageSelect.TabIndex = 40
        Me.cboLanguageSelect.Text = "Please Select"
        Me.ToolTip1.SetToolTip(Me.cboLanguageSelect, "selects the language of the user interface")
        '
        'cboStaffPosition
        '
        Me.cboStaffPosition.BackColor = System.Drawing.SystemColors.Window
        Me.cboStaffPosition.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboStaffPosition.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboStaffPosition.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboStaffPosition.Items.AddRange(New Object() {"Upright", "Inverted", "Auto"})
        Me.cboStaffPosition.Location = New System.Drawing.Point(111, 84)
        Me.cboStaffPosition.Name = "cboStaffPosition"
        Me.cboStaffPosition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboStaffPosition.Size = New System.Drawing.Size(151, 22)
        Me.cboStaffPosition.TabIndex = 39
        Me.cboStaffPosition.Text = "Please Select"
        Me.ToolTip1.SetToolTip(Me.cboStaffPosition, "selects the staff orientation ")
        '
        'cboAppLanguageSelector
        '
        Me.cboAppLanguageSelector.FormattingEnabled = True
        Me.cboAppLanguageSelector.Location = New System.Drawing.Point(618, 12)
        Me.cboAppLanguageSelector.Name = "cboAppLanguageSelector"
        Me.cboAppLanguageSelector.Size = New System.Drawing.Size(201, 22)
        Me.cboAppLanguageSelector.Sorted = True
        Me.cboAppLanguageSelector.TabIndex = 34
        Me.cboAppLanguageSelector.Text = "Default (English)"
        Me.ToolTip1.SetToolTip(Me.cboAppLanguageSelector, "Select the Dataloader Language")
        Me.cboAppLanguageSelector.Visible = False
        '
        'tmrDelay
        '
        Me.tmrDelay.Interval = 500
        '
        'fraMultiLanguage
        '
        Me.fraMultiLanguage.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.fraMultiLanguage.Controls.Add(Me.fraCockpit)
        Me.fraMultiLanguage.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraMultiLanguage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraMultiLanguage.Location = New System.Drawing.Point(328, 48)
        Me.fraMultiLanguage.Name = "fraMultiLanguage"
        Me.fraMultiLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraMultiLanguage.Size = New System.Drawing.Size(491, 262)
        Me.fraMultiLanguage.TabIndex = 32
        Me.fraMultiLanguage.TabStop = False
        Me.fraMultiLanguage.Text = "MultiLanguage"
        '
        'fraCockpit
        '
        Me.fraCockpit.BackColor = System.Drawing.SystemColors.Control
        Me.fraCockpit.Controls.Add(Me.cboContrast)
        Me.fraCockpit.Controls.Add(Me._optUnit_3)
        Me.fraCockpit.Controls.Add(Me._optUnit_2)
        Me.fraCockpit.Controls.Add(Me._optUnit_1)
        Me.fraCockpit.Controls.Add(Me._optUnit_0)
        Me.fraCockpit.Controls.Add(Me.cmdUpdateInstrument)
        Me.fraCockpit.Controls.Add(Me.cboRounding)
        Me.fraCockpit.Controls.Add(Me.cboLanguageSelect)
        Me.fraCockpit.Controls.Add(Me.cboStaffPosition)
        Me.fraCockpit.Controls.Add(Me.txtAverageNo)
        Me.fraCockpit.Controls.Add(Me.rtbUpdate)
        Me.fraCockpit.Controls.Add(Me.lblContrast)
        Me.fraCockpit.Controls.Add(Me.lblRounding)
        Me.fraCockpit.Controls.Add(Me.lblStaffPosition)
        Me.fraCockpit.Controls.Add(Me.lblLanguage)
        Me.fraCockpit.Controls.Add(Me.lblUnits)
        Me.fraCockpit.Controls.Add(Me.lblAverage)
        Me.fraCockpit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraCockpit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraCockpit.Location = New System.Drawing.Point(10, 20)
        Me.fraCockpit.Name = "fraCockpit"
        Me.fraCockpit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraCockpit.Size = New System.Drawing.Size(471, 233)
        Me.fraCockpit.TabIndex = 36
        Me.fraCockpit.TabStop = False
        Me.fraCockpit.Text = "Instrument Cockpit"
        '
        'cboContrast
        '
        Me.cboContrast.BackColor = System.Drawing.SystemColors.Window
        Me.cboContrast.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboContrast.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboContrast.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboContrast.Items.AddRange(New Object() {"90", "80", "70", "60", "50", "40", "30", "20", "10"})
        Me.cboContrast.Location = New System.Drawing.Point(111, 167)
        Me.cboContrast.Name = "cboContrast"
        Me.cboContrast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboContrast.Size = New System.Drawing.Size(59, 22)
        Me.cboContrast.TabIndex = 55
        Me.cboContrast.Text = "10"
        '
        '_optUnit_3
        '
        Me._optUnit_3.BackColor = System.Drawing.SystemColors.Menu
        Me._optUnit_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optUnit_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optUnit_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optUnit_3.Location = New System.Drawing.Point(315, 30)
        Me._optUnit_3.Name = "_optUnit_3"
        Me._optUnit_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optUnit_3.Size = New System.Drawing.Size(62, 18)
        Me._optUnit_3.TabIndex = 50
        Me._optUnit_3.TabStop = True
        Me._optUnit_3.Text = "ft [1/16]"
        Me._optUnit_3.UseVisualStyleBackColor = False
        '
        '_optUnit_2
        '
        Me._optUnit_2.BackColor = System.Drawing.SystemColors.Menu
        Me._optUnit_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optUnit_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optUnit_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optUnit_2.Location = New System.Drawing.Point(247, 30)
        Me._optUnit_2.Name = "_optUnit_2"
        Me._optUnit_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optUnit_2.Size = New System.Drawing.Size(62, 18)
        Me._optUnit_2.TabIndex = 49
        Me._optUnit_2.TabStop = True
        Me._optUnit_2.Text = "US ft"
        Me._optUnit_2.UseVisualStyleBackColor = False
        '
        '_optUnit_1
        '
        Me._optUnit_1.BackColor = System.Drawing.SystemColors.Menu
        Me._optUnit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optUnit_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optUnit_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optUnit_1.Location = New System.Drawing.Point(179, 31)
        Me._optUnit_1.Name = "_optUnit_1"
        Me._optUnit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optUnit_1.Size = New System.Drawing.Size(62, 18)
        Me._optUnit_1.TabIndex = 48
        Me._optUnit_1.TabStop = True
        Me._optUnit_1.Text = "Int ft"
        Me._optUnit_1.UseVisualStyleBackColor = False
        '
        '_optUnit_0
        '
        Me._optUnit_0.BackColor = System.Drawing.SystemColors.Menu
        Me._optUnit_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optUnit_0.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._optUnit_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._optUnit_0.Location = New System.Drawing.Point(111, 31)
        Me._optUnit_0.Name = "_optUnit_0"
        Me._optUnit_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optUnit_0.Size = New System.Drawing.Size(62, 17)
        Me._optUnit_0.TabIndex = 47
        Me._optUnit_0.TabStop = True
        Me._optUnit_0.Text = "m"
        Me._optUnit_0.UseVisualStyleBackColor = False
        '
        'cmdUpdateInstrument
        '
        Me.cmdUpdateInstrument.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUpdateInstrument.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUpdateInstrument.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdateInstrument.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUpdateInstrument.Location = New System.Drawing.Point(388, 200)
        Me.cmdUpdateInstrument.Name = "cmdUpdateInstrument"
        Me.cmdUpdateInstrument.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUpdateInstrument.Size = New System.Drawing.Size(77, 21)
        Me.cmdUpdateInstrument.TabIndex = 46
        Me.cmdUpdateInstrument.Text = "Update"
        Me.cmdUpdateInstrument.UseVisualStyleBackColor = False
        '
        'txtAverageNo
        '
        Me.txtAverageNo.AcceptsReturn = True
        Me.txtAverageNo.BackColor = System.Drawing.SystemColors.Window
        Me.txtAverageNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAverageNo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAverageNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAverageNo.Location = New System.Drawing.Point(111, 141)
        Me.txtAverageNo.MaxLength = 0
        Me.txtAverageNo.Name = "txtAverageNo"
        Me.txtAverageNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAverageNo.Size = New System.Drawing.Size(31, 20)
        Me.txtAverageNo.TabIndex = 37
        Me.txtAverageNo.Text = "01"
        '
        'rtbUpdate
        '
        Me.rtbUpdate.Cursor = System.Windows.Forms.Cursors.No
        Me.rtbUpdate.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbUpdate.Location = New System.Drawing.Point(284, 56)
        Me.rtbUpdate.Name = "rtbUpdate"
        Me.rtbUpdate.Size = New System.Drawing.Size(181, 133)
        Me.rtbUpdate.TabIndex = 51
        Me.rtbUpdate.Text = ""
        '
        'lblContrast
        '
        Me.lblContrast.BackColor = System.Drawing.SystemColors.Control
        Me.lblContrast.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblContrast.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblContrast.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblContrast.Location = New System.Drawing.Point(8, 170)
        Me.lblContrast.Name = "lblContrast"
        Me.lblContrast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblContrast.Size = New System.Drawing.Size(89, 17)
        Me.lblContrast.TabIndex = 54
        Me.lblContrast.Text = "Display Contrast:"
        '
        'lblRounding
        '
        Me.lblRounding.BackColor = System.Drawing.SystemColors.Control
        Me.lblRounding.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRounding.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRounding.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRounding.Location = New System.Drawing.Point(8, 116)
        Me.lblRounding.Name = "lblRounding"
        Me.lblRounding.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRounding.Size = New System.Drawing.Size(63, 17)
        Me.lblRounding.TabIndex = 44
        Me.lblRounding.Text = "Rounding:"
        '
        'lblStaffPosition
        '
        Me.lblStaffPosition.BackColor = System.Drawing.SystemColors.Control
        Me.lblStaffPosition.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStaffPosition.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStaffPosition.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStaffPosition.Location = New System.Drawing.Point(8, 88)
        Me.lblStaffPosition.Name = "lblStaffPosition"
        Me.lblStaffPosition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStaffPosition.Size = New System.Drawing.Size(81, 17)
        Me.lblStaffPosition.TabIndex = 43
        Me.lblStaffPosition.Text = "Staff:"
        '
        'lblLanguage
        '
        Me.lblLanguage.BackColor = System.Drawing.SystemColors.Control
        Me.lblLanguage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLanguage.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLanguage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLanguage.Location = New System.Drawing.Point(8, 60)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLanguage.Size = New System.Drawing.Size(77, 17)
        Me.lblLanguage.TabIndex = 42
        Me.lblLanguage.Text = "Language:"
        '
        'lblUnits
        '
        Me.lblUnits.BackColor = System.Drawing.SystemColors.Menu
        Me.lblUnits.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUnits.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUnits.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUnits.Location = New System.Drawing.Point(8, 32)
        Me.lblUnits.Name = "lblUnits"
        Me.lblUnits.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUnits.Size = New System.Drawing.Size(73, 17)
        Me.lblUnits.TabIndex = 41
        Me.lblUnits.Text = "Units:"
        '
        'lblAverage
        '
        Me.lblAverage.BackColor = System.Drawing.SystemColors.Control
        Me.lblAverage.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAverage.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAverage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAverage.Location = New System.Drawing.Point(8, 142)
        Me.lblAverage.Name = "lblAverage"
        Me.lblAverage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAverage.Size = New System.Drawing.Size(59, 17)
        Me.lblAverage.TabIndex = 38
        Me.lblAverage.Text = "Average:"
        '
        'fraDataExport
        '
        Me.fraDataExport.BackColor = System.Drawing.SystemColors.Control
        Me.fraDataExport.Controls.Add(Me.cmdAsciiExport)
        Me.fraDataExport.Controls.Add(Me.cmdFieldBook)
        Me.fraDataExport.Controls.Add(Me.rtbDataExport)
        Me.fraDataExport.Controls.Add(Me.cmdDataTransfer)
        Me.fraDataExport.Controls.Add(Me.lblExcelHdr2)
        Me.fraDataExport.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraDataExport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraDataExport.Location = New System.Drawing.Point(328, 318)
        Me.fraDataExport.Name = "fraDataExport"
        Me.fraDataExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraDataExport.Size = New System.Drawing.Size(491, 195)
        Me.fraDataExport.TabIndex = 33
        Me.fraDataExport.TabStop = False
        Me.fraDataExport.Text = "Data Export"
        '
        'cmdAsciiExport
        '
        Me.cmdAsciiExport.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAsciiExport.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAsciiExport.FlatAppearance.BorderColor = System.Drawing.Color.Red
        Me.cmdAsciiExport.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdAsciiExport.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdAsciiExport.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAsciiExport.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAsciiExport.Location = New System.Drawing.Point(348, 162)
        Me.cmdAsciiExport.Name = "cmdAsciiExport"
        Me.cmdAsciiExport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAsciiExport.Size = New System.Drawing.Size(133, 21)
        Me.cmdAsciiExport.TabIndex = 56
        Me.cmdAsciiExport.Text = "ASCII Data Listing: "
        Me.cmdAsciiExport.UseCompatibleTextRendering = True
        Me.cmdAsciiExport.UseVisualStyleBackColor = False
        '
        'cmdFieldBook
        '
        Me.cmdFieldBook.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFieldBook.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFieldBook.FlatAppearance.BorderColor = System.Drawing.Color.Red
        Me.cmdFieldBook.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdFieldBook.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdFieldBook.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdFieldBook.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFieldBook.Location = New System.Drawing.Point(348, 133)
        Me.cmdFieldBook.Name = "cmdFieldBook"
        Me.cmdFieldBook.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFieldBook.Size = New System.Drawing.Size(133, 21)
        Me.cmdFieldBook.TabIndex = 52
        Me.cmdFieldBook.Text = "EXCEL™ Field - Book"
        Me.cmdFieldBook.UseCompatibleTextRendering = True
        Me.cmdFieldBook.UseVisualStyleBackColor = False
        '
        'rtbDataExport
        '
        Me.rtbDataExport.Cursor = System.Windows.Forms.Cursors.No
        Me.rtbDataExport.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbDataExport.Location = New System.Drawing.Point(16, 24)
        Me.rtbDataExport.Name = "rtbDataExport"
        Me.rtbDataExport.Size = New System.Drawing.Size(310, 159)
        Me.rtbDataExport.TabIndex = 35
        Me.rtbDataExport.Text = ""
        '
        'cmdDataTransfer
        '
        Me.cmdDataTransfer.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDataTransfer.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDataTransfer.FlatAppearance.BorderColor = System.Drawing.Color.Red
        Me.cmdDataTransfer.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdDataTransfer.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.cmdDataTransfer.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDataTransfer.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDataTransfer.Location = New System.Drawing.Point(348, 104)
        Me.cmdDataTransfer.Name = "cmdDataTransfer"
        Me.cmdDataTransfer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDataTransfer.Size = New System.Drawing.Size(133, 21)
        Me.cmdDataTransfer.TabIndex = 34
        Me.cmdDataTransfer.Text = "EXCEL™ Data Listing"
        Me.cmdDataTransfer.UseCompatibleTextRendering = True
        Me.cmdDataTransfer.UseVisualStyleBackColor = False
        '
        'lblExcelHdr2
        '
        Me.lblExcelHdr2.BackColor = System.Drawing.SystemColors.Control
        Me.lblExcelHdr2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblExcelHdr2.Font = New System.Drawing.Font("Arial", 13.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExcelHdr2.ForeColor = System.Drawing.Color.Red
        Me.lblExcelHdr2.Location = New System.Drawing.Point(348, 24)
        Me.lblExcelHdr2.Name = "lblExcelHdr2"
        Me.lblExcelHdr2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblExcelHdr2.Size = New System.Drawing.Size(133, 27)
        Me.lblExcelHdr2.TabIndex = 53
        Me.lblExcelHdr2.Text = "Reports"
        '
        'cmdUSBConnect
        '
        Me.cmdUSBConnect.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdUSBConnect.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUSBConnect.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUSBConnect.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUSBConnect.Location = New System.Drawing.Point(8, 542)
        Me.cmdUSBConnect.Name = "cmdUSBConnect"
        Me.cmdUSBConnect.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUSBConnect.Size = New System.Drawing.Size(145, 33)
        Me.cmdUSBConnect.TabIndex = 19
        Me.cmdUSBConnect.Text = "USB Connect"
        Me.cmdUSBConnect.UseVisualStyleBackColor = False
        '
        'cmdNextInstrument
        '
        Me.cmdNextInstrument.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdNextInstrument.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNextInstrument.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNextInstrument.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNextInstrument.Location = New System.Drawing.Point(168, 542)
        Me.cmdNextInstrument.Name = "cmdNextInstrument"
        Me.cmdNextInstrument.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNextInstrument.Size = New System.Drawing.Size(153, 33)
        Me.cmdNextInstrument.TabIndex = 20
        Me.cmdNextInstrument.Text = "Next Instrument"
        Me.cmdNextInstrument.UseVisualStyleBackColor = False
        '
        'cmdManualRecovery
        '
        Me.cmdManualRecovery.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdManualRecovery.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdManualRecovery.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdManualRecovery.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdManualRecovery.Location = New System.Drawing.Point(328, 542)
        Me.cmdManualRecovery.Name = "cmdManualRecovery"
        Me.cmdManualRecovery.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdManualRecovery.Size = New System.Drawing.Size(153, 33)
        Me.cmdManualRecovery.TabIndex = 21
        Me.cmdManualRecovery.Text = "Manual Recovery"
        Me.cmdManualRecovery.UseVisualStyleBackColor = False
        '
        'cmdReleaseInstrument
        '
        Me.cmdReleaseInstrument.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdReleaseInstrument.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdReleaseInstrument.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReleaseInstrument.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdReleaseInstrument.Location = New System.Drawing.Point(496, 542)
        Me.cmdReleaseInstrument.Name = "cmdReleaseInstrument"
        Me.cmdReleaseInstrument.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdReleaseInstrument.Size = New System.Drawing.Size(153, 33)
        Me.cmdReleaseInstrument.TabIndex = 22
        Me.cmdReleaseInstrument.Text = "Release Instrument"
        Me.cmdReleaseInstrument.UseVisualStyleBackColor = False
        '
        'fraInstrumentID
        '
        Me.fraInstrumentID.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.fraInstrumentID.Controls.Add(Me.FontView)
        Me.fraInstrumentID.Controls.Add(Me.LayoutView)
        Me.fraInstrumentID.Controls.Add(Me.txtFirmwareVer)
        Me.fraInstrumentID.Controls.Add(Me.txtProductName)
        Me.fraInstrumentID.Controls.Add(Me.txtProductType)
        Me.fraInstrumentID.Controls.Add(Me.txtSerialNo)
        Me.fraInstrumentID.Controls.Add(Me.lblLayoutversion)
        Me.fraInstrumentID.Controls.Add(Me.lblFontVersion)
        Me.fraInstrumentID.Controls.Add(Me.lblFirmwareVersion)
        Me.fraInstrumentID.Controls.Add(Me.lblProductName)
        Me.fraInstrumentID.Controls.Add(Me.lblProductType)
        Me.fraInstrumentID.Controls.Add(Me.lblSerialNo)
        Me.fraInstrumentID.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraInstrumentID.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraInstrumentID.Location = New System.Drawing.Point(8, 48)
        Me.fraInstrumentID.Name = "fraInstrumentID"
        Me.fraInstrumentID.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraInstrumentID.Size = New System.Drawing.Size(313, 465)
        Me.fraInstrumentID.TabIndex = 0
        Me.fraInstrumentID.TabStop = False
        Me.fraInstrumentID.Text = "Instrument Identification"
        '
        'FontView
        '
        Me.FontView.Cursor = System.Windows.Forms.Cursors.No
        Me.FontView.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FontView.Indent = 18
        Me.FontView.Location = New System.Drawing.Point(111, 152)
        Me.FontView.Name = "FontView"
        Me.FontView.Size = New System.Drawing.Size(194, 121)
        Me.FontView.TabIndex = 5
        '
        'LayoutView
        '
        Me.LayoutView.Cursor = System.Windows.Forms.Cursors.No
        Me.LayoutView.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LayoutView.Indent = 18
        Me.LayoutView.LabelEdit = True
        Me.LayoutView.Location = New System.Drawing.Point(111, 277)
        Me.LayoutView.Name = "LayoutView"
        Me.LayoutView.Size = New System.Drawing.Size(194, 121)
        Me.LayoutView.TabIndex = 6
        '
        'txtFirmwareVer
        '
        Me.txtFirmwareVer.AcceptsReturn = True
        Me.txtFirmwareVer.BackColor = System.Drawing.SystemColors.Window
        Me.txtFirmwareVer.Cursor = System.Windows.Forms.Cursors.No
        Me.txtFirmwareVer.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte), True)
        Me.txtFirmwareVer.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFirmwareVer.Location = New System.Drawing.Point(112, 103)
        Me.txtFirmwareVer.MaxLength = 0
        Me.txtFirmwareVer.Name = "txtFirmwareVer"
        Me.txtFirmwareVer.ReadOnly = True
        Me.txtFirmwareVer.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFirmwareVer.Size = New System.Drawing.Size(193, 20)
        Me.txtFirmwareVer.TabIndex = 4
        '
        'txtProductName
        '
        Me.txtProductName.AcceptsReturn = True
        Me.txtProductName.BackColor = System.Drawing.SystemColors.Window
        Me.txtProductName.Cursor = System.Windows.Forms.Cursors.No
        Me.txtProductName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProductName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProductName.Location = New System.Drawing.Point(111, 80)
        Me.txtProductName.MaxLength = 0
        Me.txtProductName.Name = "txtProductName"
        Me.txtProductName.ReadOnly = True
        Me.txtProductName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProductName.Size = New System.Drawing.Size(194, 20)
        Me.txtProductName.TabIndex = 3
        '
        'txtProductType
        '
        Me.txtProductType.AcceptsReturn = True
        Me.txtProductType.BackColor = System.Drawing.SystemColors.Window
        Me.txtProductType.Cursor = System.Windows.Forms.Cursors.No
        Me.txtProductType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProductType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtProductType.Location = New System.Drawing.Point(111, 56)
        Me.txtProductType.MaxLength = 0
        Me.txtProductType.Name = "txtProductType"
        Me.txtProductType.ReadOnly = True
        Me.txtProductType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtProductType.Size = New System.Drawing.Size(194, 20)
        Me.txtProductType.TabIndex = 2
        '
        'txtSerialNo
        '
        Me.txtSerialNo.AcceptsReturn = True
        Me.txtSerialNo.BackColor = System.Drawing.SystemColors.Window
        Me.txtSerialNo.Cursor = System.Windows.Forms.Cursors.No
        Me.txtSerialNo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerialNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSerialNo.Location = New System.Drawing.Point(111, 32)
        Me.txtSerialNo.MaxLength = 0
        Me.txtSerialNo.Name = "txtSerialNo"
        Me.txtSerialNo.ReadOnly = True
        Me.txtSerialNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSerialNo.Size = New System.Drawing.Size(194, 20)
        Me.txtSerialNo.TabIndex = 1
        '
        'lblLayoutversion
        '
        Me.lblLayoutversion.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblLayoutversion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLayoutversion.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLayoutversion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLayoutversion.Location = New System.Drawing.Point(16, 277)
        Me.lblLayoutversion.Name = "lblLayoutversion"
        Me.lblLayoutversion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLayoutversion.Size = New System.Drawing.Size(105, 17)
        Me.lblLayoutversion.TabIndex = 26
        Me.lblLayoutversion.Text = "Layout Version:"
        '
        'lblFontVersion
        '
        Me.lblFontVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblFontVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFontVersion.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFontVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFontVersion.Location = New System.Drawing.Point(16, 152)
        Me.lblFontVersion.Name = "lblFontVersion"
        Me.lblFontVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFontVersion.Size = New System.Drawing.Size(129, 17)
        Me.lblFontVersion.TabIndex = 25
        Me.lblFontVersion.Text = "Font Version:"
        '
        'lblFirmwareVersion
        '
        Me.lblFirmwareVersion.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblFirmwareVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFirmwareVersion.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFirmwareVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFirmwareVersion.Location = New System.Drawing.Point(16, 104)
        Me.lblFirmwareVersion.Name = "lblFirmwareVersion"
        Me.lblFirmwareVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFirmwareVersion.Size = New System.Drawing.Size(97, 17)
        Me.lblFirmwareVersion.TabIndex = 24
        Me.lblFirmwareVersion.Text = "Firmware Version:"
        '
        'lblProductName
        '
        Me.lblProductName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblProductName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProductName.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProductName.Location = New System.Drawing.Point(16, 80)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProductName.Size = New System.Drawing.Size(89, 17)
        Me.lblProductName.TabIndex = 23
        Me.lblProductName.Text = "Product Name:"
        '
        'lblProductType
        '
        Me.lblProductType.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblProductType.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProductType.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProductType.Location = New System.Drawing.Point(16, 56)
        Me.lblProductType.Name = "lblProductType"
        Me.lblProductType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProductType.Size = New System.Drawing.Size(81, 17)
        Me.lblProductType.TabIndex = 22
        Me.lblProductType.Text = "Product Type:"
        '
        'lblSerialNo
        '
        Me.lblSerialNo.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSerialNo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSerialNo.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSerialNo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSerialNo.Location = New System.Drawing.Point(16, 32)
        Me.lblSerialNo.Name = "lblSerialNo"
        Me.lblSerialNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSerialNo.Size = New System.Drawing.Size(89, 17)
        Me.lblSerialNo.TabIndex = 21
        Me.lblSerialNo.Text = "Serial Number:"
        '
        'Image2
        '
        Me.Image2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image2.Image = CType(resources.GetObject("Image2.Image"), System.Drawing.Image)
        Me.Image2.Location = New System.Drawing.Point(720, 525)
        Me.Image2.Name = "Image2"
        Me.Image2.Size = New System.Drawing.Size(99, 50)
        Me.Image2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Image2.TabIndex = 33
        Me.Image2.TabStop = False
        '
        'lblLanguageSelector
        '
        Me.lblLanguageSelector.AutoSize = True
        Me.lblLanguageSelector.Location = New System.Drawing.Point(490, 20)
        Me.lblLanguageSelector.Name = "lblLanguageSelector"
        Me.lblLanguageSelector.Size = New System.Drawing.Size(110, 14)
        Me.lblLanguageSelector.TabIndex = 35
        Me.lblLanguageSelector.Text = "Dataloader Language"
        Me.lblLanguageSelector.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(209, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(829, 587)
        Me.Controls.Add(Me.lblLanguageSelector)
        Me.Controls.Add(Me.cboAppLanguageSelector)
        Me.Controls.Add(Me.fraMultiLanguage)
        Me.Controls.Add(Me.fraDataExport)
        Me.Controls.Add(Me.cmdUSBConnect)
        Me.Controls.Add(Me.cmdNextInstrument)
        Me.Controls.Add(Me.cmdManualRecovery)
        Me.Controls.Add(Me.cmdReleaseInstrument)
        Me.Controls.Add(Me.fraInstrumentID)
        Me.Controls.Add(Me.Image2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 10)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sprinter"
        Me.fraMultiLanguage.ResumeLayout(False)
        Me.fraCockpit.ResumeLayout(False)
        Me.fraCockpit.PerformLayout()
        Me.fraDataExport.ResumeLayout(False)
        Me.fraInstrumentID.ResumeLayout(False)
        Me.fraInstrumentID.PerformLayout()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
