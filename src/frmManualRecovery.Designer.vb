<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmManualRecovery
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtSerialNo As System.Windows.Forms.TextBox
	Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdRecover As System.Windows.Forms.Button
	Public WithEvents prgBar_Download As System.Windows.Forms.ProgressBar
	Public WithEvents lblSerialNo As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmManualRecovery))
		Me.components = New System.ComponentModel.Container()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.txtSerialNo = New System.Windows.Forms.TextBox
		Me.cmdClose = New System.Windows.Forms.Button
		Me.cmdRecover = New System.Windows.Forms.Button
		Me.prgBar_Download = New System.Windows.Forms.ProgressBar
		Me.lblSerialNo = New System.Windows.Forms.Label
		Me.SuspendLayout()
		Me.ToolTip1.Active = True
		Me.Text = "Manual recovery"
		Me.ClientSize = New System.Drawing.Size(362, 224)
		Me.Location = New System.Drawing.Point(4, 27)
		Me.Icon = CType(resources.GetObject("frmManualRecovery.Icon"), System.Drawing.Icon)
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
		Me.ControlBox = True
		Me.Enabled = True
		Me.KeyPreview = False
		Me.MaximizeBox = True
		Me.MinimizeBox = True
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = True
		Me.HelpButton = False
		Me.WindowState = System.Windows.Forms.FormWindowState.Normal
		Me.Name = "frmManualRecovery"
		Me.txtSerialNo.AutoSize = False
		Me.txtSerialNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.txtSerialNo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtSerialNo.Size = New System.Drawing.Size(113, 25)
		Me.txtSerialNo.Location = New System.Drawing.Point(224, 72)
		Me.txtSerialNo.TabIndex = 3
		Me.txtSerialNo.AcceptsReturn = True
		Me.txtSerialNo.BackColor = System.Drawing.SystemColors.Window
		Me.txtSerialNo.CausesValidation = True
		Me.txtSerialNo.Enabled = True
		Me.txtSerialNo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtSerialNo.HideSelection = True
		Me.txtSerialNo.ReadOnly = False
		Me.txtSerialNo.Maxlength = 0
		Me.txtSerialNo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtSerialNo.MultiLine = False
		Me.txtSerialNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtSerialNo.ScrollBars = System.Windows.Forms.ScrollBars.None
		Me.txtSerialNo.TabStop = True
		Me.txtSerialNo.Visible = True
		Me.txtSerialNo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.txtSerialNo.Name = "txtSerialNo"
		Me.cmdClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdClose.Text = "Close"
		Me.cmdClose.Size = New System.Drawing.Size(81, 25)
		Me.cmdClose.Location = New System.Drawing.Point(256, 184)
		Me.cmdClose.TabIndex = 1
		Me.cmdClose.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
		Me.cmdClose.CausesValidation = True
		Me.cmdClose.Enabled = True
		Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdClose.TabStop = True
		Me.cmdClose.Name = "cmdClose"
		Me.cmdRecover.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.cmdRecover.Text = "Recover"
		Me.cmdRecover.Size = New System.Drawing.Size(81, 25)
		Me.cmdRecover.Location = New System.Drawing.Point(256, 144)
		Me.cmdRecover.TabIndex = 0
		Me.cmdRecover.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmdRecover.BackColor = System.Drawing.SystemColors.Control
		Me.cmdRecover.CausesValidation = True
		Me.cmdRecover.Enabled = True
		Me.cmdRecover.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdRecover.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdRecover.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdRecover.TabStop = True
		Me.cmdRecover.Name = "cmdRecover"
		Me.prgBar_Download.Size = New System.Drawing.Size(237, 25)
		Me.prgBar_Download.Location = New System.Drawing.Point(4, 184)
		Me.prgBar_Download.TabIndex = 4
		Me.prgBar_Download.Name = "prgBar_Download"
		Me.lblSerialNo.Text = "Instrument Serial Number:"
		Me.lblSerialNo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSerialNo.Size = New System.Drawing.Size(161, 21)
		Me.lblSerialNo.Location = New System.Drawing.Point(16, 76)
		Me.lblSerialNo.TabIndex = 2
		Me.lblSerialNo.TextAlign = System.Drawing.ContentAlignment.TopLeft
		Me.lblSerialNo.BackColor = System.Drawing.SystemColors.Control
		Me.lblSerialNo.Enabled = True
		Me.lblSerialNo.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSerialNo.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSerialNo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSerialNo.UseMnemonic = True
		Me.lblSerialNo.Visible = True
		Me.lblSerialNo.AutoSize = False
		Me.lblSerialNo.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.lblSerialNo.Name = "lblSerialNo"
		Me.Controls.Add(txtSerialNo)
		Me.Controls.Add(cmdClose)
		Me.Controls.Add(cmdRecover)
		Me.Controls.Add(prgBar_Download)
		Me.Controls.Add(lblSerialNo)
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
