<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCodeKey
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
	Public WithEvents cmd_Cancel As System.Windows.Forms.Button
	Public WithEvents cmd_OK As System.Windows.Forms.Button
    Public WithEvents txtKeyCode As System.Windows.Forms.TextBox
    Public WithEvents lblRelease As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmCodeKey))
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmd_Cancel = New System.Windows.Forms.Button
        Me.cmd_OK = New System.Windows.Forms.Button
        Me.txtKeyCode = New System.Windows.Forms.TextBox
        Me.lblRelease = New System.Windows.Forms.Label
        Me.SuspendLayout()
        Me.ToolTip1.Active = True
        Me.Text = "Code key Check"
        Me.ClientSize = New System.Drawing.Size(376, 169)
        Me.Location = New System.Drawing.Point(4, 23)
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
        Me.Name = "frmCodeKey"
        Me.cmd_Cancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmd_Cancel.Text = "Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(81, 25)
        Me.cmd_Cancel.Location = New System.Drawing.Point(276, 120)
        Me.cmd_Cancel.TabIndex = 3
        Me.cmd_Cancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_Cancel.CausesValidation = True
        Me.cmd_Cancel.Enabled = True
        Me.cmd_Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_Cancel.TabStop = True
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_OK.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cmd_OK.Text = "OK"
        Me.cmd_OK.Size = New System.Drawing.Size(81, 25)
        Me.cmd_OK.Location = New System.Drawing.Point(176, 120)
        Me.cmd_OK.TabIndex = 2
        Me.cmd_OK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmd_OK.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_OK.CausesValidation = True
        Me.cmd_OK.Enabled = True
        Me.cmd_OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmd_OK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmd_OK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmd_OK.TabStop = True
        Me.cmd_OK.Name = "cmd_OK"
        Me.txtKeyCode.AutoSize = False
        Me.txtKeyCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.txtKeyCode.Size = New System.Drawing.Size(165, 25)
        Me.txtKeyCode.Location = New System.Drawing.Point(192, 52)
        Me.txtKeyCode.TabIndex = 1
        Me.txtKeyCode.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtKeyCode.AcceptsReturn = True
        Me.txtKeyCode.BackColor = System.Drawing.SystemColors.Window
        Me.txtKeyCode.CausesValidation = True
        Me.txtKeyCode.Enabled = True
        Me.txtKeyCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtKeyCode.HideSelection = True
        Me.txtKeyCode.ReadOnly = False
        Me.txtKeyCode.MaxLength = 0
        Me.txtKeyCode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtKeyCode.MultiLine = False
        Me.txtKeyCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtKeyCode.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtKeyCode.TabStop = True
        Me.txtKeyCode.Visible = True
        Me.txtKeyCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtKeyCode.Name = "txtKeyCode"
        Me.lblRelease.Text = "Release Code :"
        Me.lblRelease.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRelease.Size = New System.Drawing.Size(121, 17)
        Me.lblRelease.Location = New System.Drawing.Point(16, 56)
        Me.lblRelease.TabIndex = 0
        Me.lblRelease.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.lblRelease.BackColor = System.Drawing.SystemColors.Control
        Me.lblRelease.Enabled = True
        Me.lblRelease.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRelease.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRelease.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRelease.UseMnemonic = True
        Me.lblRelease.Visible = True
        Me.lblRelease.AutoSize = False
        Me.lblRelease.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblRelease.Name = "lblRelease"
        Me.Controls.Add(cmd_Cancel)
        Me.Controls.Add(cmd_OK)
        Me.Controls.Add(txtKeyCode)
        Me.Controls.Add(lblRelease)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region 
End Class
