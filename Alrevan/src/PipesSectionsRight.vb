' Defines a Windows Forms dialog built from panels, text boxes, a combo box, a list box, radio
' buttons, check boxes and toolbar buttons, plus some private state fields. The constructor builds
' the base form and then calls InitializeComponent to create the controls. Dispose releases the
' component container before handing off to the base form. Controls are public WithEvents fields,
' so other parts of this partial class can attach handlers with Handles clauses and other code can
' read them directly.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PipesSectionsRight
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		' The base Form must be constructed first, because InitializeComponent adds controls to
		' it.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call. During finalization other managed
		' objects may already be gone, so they are not touched.
		If Disposing Then
			' The container stays Nothing when no component needed one, so this check avoids a
			' null dereference.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Runs on both paths, so the base form always releases its own handle and child controls.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
	Public WithEvents Frame5 As System.Windows.Forms.Panel
	Public WithEvents labeltype As ExtensionsUI.TextBoxEx
	Public WithEvents Frame3 As System.Windows.Forms.Panel
	Public WithEvents Modebox As System.Windows.Forms.ListBox
	Public WithEvents Dist As ExtensionsUI.TextBoxEx
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents Option2 As System.Windows.Forms.RadioButton
	Public WithEvents Option1 As System.Windows.Forms.RadioButton
	Public WithEvents Picture2 As System.Windows.Forms.Panel
	Public WithEvents okbutton As System.Windows.Forms.Button
	Public WithEvents Exitbutton1 As System.Windows.Forms.Button
	Public WithEvents Valvesmanual As System.Windows.Forms.CheckBox
	Public WithEvents SmoothAll As System.Windows.Forms.CheckBox
	Public WithEvents Loadb As System.Windows.Forms.ToolStripButton
	Public WithEvents Saveb As System.Windows.Forms.ToolStripButton
	Public WithEvents Dh As System.Windows.Forms.ToolStripButton
	Public WithEvents GetTAll As System.Windows.Forms.ToolStripButton
	Public WithEvents GetDAll As System.Windows.Forms.ToolStripButton
	Public WithEvents Status As System.Windows.Forms.ToolStripButton
	Public WithEvents polyline As System.Windows.Forms.ToolStripButton
	Public WithEvents Tool_VerticalLeft As ExtensionsUI.ToolStripEx
	Public WithEvents To1 As ExtensionsUI.TextBoxEx
	Public WithEvents From1 As ExtensionsUI.TextBoxEx
	Public WithEvents Fact As ExtensionsUI.TextBoxEx
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Frame4 As System.Windows.Forms.Panel
	Public WithEvents PipeName_lbl As System.Windows.Forms.Label
	Public WithEvents CurPipeType_lbl As System.Windows.Forms.Label
	Public WithEvents label_lasty As System.Windows.Forms.Label
	Public WithEvents label_lastx As System.Windows.Forms.Label
	Public WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
	Public WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
	Public WithEvents Panel1 As System.Windows.Forms.Panel
	Public WithEvents Panel2 As System.Windows.Forms.Panel
#End Region
	Dim CurPipeType As Short
	''' <summary>
	''' VB array bounds are inclusive, so this holds four strings, indexed 0 to 3.
	''' </summary>
	Dim type_pipes(3) As String
	Dim pipesname As String
	Dim flagcombo As Short
	Dim RangeChange As Boolean
	Private topoColsWidth As Short
	Private listdesignColsWidth As Short
	Private listcablesColsWidth As Short
	Private listmanholesColsWidth As Short
End Class
