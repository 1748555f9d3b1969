' A Windows Forms form, split across partial class files, whose fields hold its controls (buttons,
' combo boxes, radio buttons, text and rich-text boxes, tree views, timers and file dialogs) plus
' working state for font, layout and data files and for several numeric settings. The constructor
' calls InitializeComponent to build the controls. Dispose calls Form_Terminate at most once,
' guarded by the isTerminated flag, before it releases the component container and hands off to
' the base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmMain
	Inherits System.Windows.Forms.Form
#Region "Fields"
	''' <summary>
	''' Container for non-visual components; Dispose releases it only when it is not Nothing.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents tmrDelay As System.Windows.Forms.Timer
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents cboContrast As System.Windows.Forms.ComboBox
	''' <summary>
	''' The four unit radio buttons are separate fields; WithEvents lets each one's events be bound
	''' by Handles clauses on the field name.
	''' </summary>
	Public WithEvents _optUnit_3 As System.Windows.Forms.RadioButton
	Public WithEvents _optUnit_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optUnit_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optUnit_0 As System.Windows.Forms.RadioButton
	Public WithEvents cmdUpdateInstrument As System.Windows.Forms.Button
	Public WithEvents cboRounding As System.Windows.Forms.ComboBox
	Public WithEvents cboLanguageSelect As System.Windows.Forms.ComboBox
	Public WithEvents cboStaffPosition As System.Windows.Forms.ComboBox
	Public WithEvents txtAverageNo As System.Windows.Forms.TextBox
	Public WithEvents rtbUpdate As System.Windows.Forms.RichTextBox
	Public WithEvents lblContrast As System.Windows.Forms.Label
	Public WithEvents lblRounding As System.Windows.Forms.Label
	Public WithEvents lblStaffPosition As System.Windows.Forms.Label
	Public WithEvents lblLanguage As System.Windows.Forms.Label
	Public WithEvents lblUnits As System.Windows.Forms.Label
	Public WithEvents lblAverage As System.Windows.Forms.Label
	Public WithEvents fraCockpit As System.Windows.Forms.GroupBox
	Public WithEvents cmdAsciiExport As System.Windows.Forms.Button
	Public WithEvents cmdFieldBook As System.Windows.Forms.Button
	Public WithEvents rtbDataExport As System.Windows.Forms.RichTextBox
	Public WithEvents cmdDataTransfer As System.Windows.Forms.Button
	Public WithEvents lblExcelHdr2 As System.Windows.Forms.Label
	Public WithEvents fraDataExport As System.Windows.Forms.GroupBox
	Public WithEvents fraMultiLanguage As System.Windows.Forms.GroupBox
	Public WithEvents cmdUSBConnect As System.Windows.Forms.Button
	Public cmDialog1Open As System.Windows.Forms.OpenFileDialog
	Public cmDialog1Save As System.Windows.Forms.SaveFileDialog
	Public cmDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents cmdNextInstrument As System.Windows.Forms.Button
	Public WithEvents cmdManualRecovery As System.Windows.Forms.Button
	Public WithEvents cmdReleaseInstrument As System.Windows.Forms.Button
	Public WithEvents FontView As System.Windows.Forms.TreeView
	Public WithEvents LayoutView As System.Windows.Forms.TreeView
	Public WithEvents txtFirmwareVer As System.Windows.Forms.TextBox
	Public WithEvents txtProductName As System.Windows.Forms.TextBox
	Public WithEvents txtProductType As System.Windows.Forms.TextBox
	Public WithEvents txtSerialNo As System.Windows.Forms.TextBox
	Public WithEvents lblLayoutversion As System.Windows.Forms.Label
	Public WithEvents lblFontVersion As System.Windows.Forms.Label
	Public WithEvents lblFirmwareVersion As System.Windows.Forms.Label
	Public WithEvents lblProductName As System.Windows.Forms.Label
	Public WithEvents lblProductType As System.Windows.Forms.Label
	Public WithEvents lblSerialNo As System.Windows.Forms.Label
	Friend WithEvents lblLanguageSelector As System.Windows.Forms.Label

    ''' <summary>
    ''' The font, layout and data files each get a path string and a Short handle; font and layout
    ''' also keep a byte array of their contents.
    ''' </summary>
    Private FontFile As String
    Private FontFilehandle As Short
    Private FontData() As Byte
    Private LayoutFile As String
	Private LayoutFilehandle As Short
    Private LayoutData() As Byte


	Private DataFile As String
	Private DataFilehandle As Short

	Private FontNodX As System.Windows.Forms.TreeNode
    Private K_Count As Short

	Private mstrLabelPrinter As String
	Private mstrMCPrinter As String
	Private strDownLoad_Select As String
	Private strSelect_concat As String
    Private OptDownload_Select As Short

	Private File_size As Integer
	Private File_Read_Pos As Integer
	Private AverageNr As Integer
	Private UnitVal As Integer
	Private Rounding As Integer
	Private StaffPos As Integer
	Private TiltOnOff As Integer
	Private LanguageSelect As Integer
	Private ContrastSelect As Integer
	Private strUpdate As String
	''' <summary>
	''' Declaring mStatus(12) gives 13 elements, indices 0 through 12.
	''' </summary>
	Dim mStatus(12) As String
	''' <summary>
	''' One declaration makes both Cancel and FraVis of type Short.
	''' </summary>
	Private Cancel, FraVis As Short
	Private counter As Integer
	''' <summary>
	''' Defaults to False; Dispose sets it after the first Form_Terminate call, so a later
	''' Dispose(True) does not call Form_Terminate again.
	''' </summary>
	Private isTerminated As Boolean


#End Region

	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		' When Disposing is False, neither Form_Terminate nor components.Dispose is called; only
		' the base Dispose runs.
		If Disposing Then
			If Not isTerminated Then
				Form_Terminate()
				isTerminated = True
			End If
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		' Runs for both values of Disposing, after any cleanup of this form's own resources.
		MyBase.Dispose(Disposing)
	End Sub
End Class
