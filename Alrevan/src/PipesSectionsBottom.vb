' Designer half of a Windows Forms form: the constructor builds the base form and then calls
' InitializeComponent, and Dispose frees the components container before handing off to the base
' form. It declares the form's controls, among them four SDFlexGrid grids and a vertical tool
' strip with its buttons, plus private and public state fields.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PipesSectionsBottom
    Inherits System.Windows.Forms.Form
#Region "Código generado por el Diseñador de Windows Forms "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()
    End Sub
    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, so managed components are released
        ' only then and not during finalization.
        If Disposing Then
            ' The Nothing check avoids a NullReferenceException when no container was ever
            ' assigned.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs whatever the flag is, so the form's own resources are always
        ' released.
        MyBase.Dispose(Disposing)
    End Sub
    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events, and rebinds them if a field
    ''' is reassigned.
    ''' </summary>
    Public WithEvents Label1 As ExtensionsUI.TextBoxEx
    Public WithEvents combo_topo As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As ExtensionsUI.TextBoxEx
    Public WithEvents Frame6 As System.Windows.Forms.Panel
    Public WithEvents cmbDevice As System.Windows.Forms.ComboBox
    Public WithEvents cmbMaterials As System.Windows.Forms.ComboBox
    Public WithEvents fr2 As System.Windows.Forms.Panel
    Public WithEvents cmType As System.Windows.Forms.ComboBox
    Public WithEvents listdesign As SDFGrid.SDFlexGrid
    Public WithEvents listcables As SDFGrid.SDFlexGrid
    Public WithEvents listmanholes As SDFGrid.SDFlexGrid
    Public WithEvents listtopo As SDFGrid.SDFlexGrid
    Public WithEvents D As System.Windows.Forms.ToolStripButton
    Public WithEvents S As System.Windows.Forms.ToolStripButton
    Public WithEvents EraseRight As System.Windows.Forms.ToolStripButton
    Public WithEvents Deleteb As System.Windows.Forms.ToolStripButton
    Public WithEvents DhBottom As System.Windows.Forms.ToolStripButton
    Public WithEvents Toolbar_Vertical_Right As ExtensionsUI.ToolStripEx
    Public WithEvents KeepSlopeMH As System.Windows.Forms.ToolStripButton
#End Region
	''' <summary>
	''' A class-level Dim is Private in Visual Basic, so these fields are visible only inside the
	''' form.
	''' </summary>
	Dim CurPipeType As Short
	Dim groundind As Short
	Dim pipesname As String
	Dim cellselect As Short
	Dim cellselectvalue As Single
	Dim locate As Boolean
	Dim Recentrow As Short
	Dim Keepslope As Boolean
	Dim Ground As String
	''' <summary>
	''' Being Public, these two flags can be read and set by code outside the form.
	''' </summary>
	Public FlagVerChanged As Boolean
	Public ScaleChange As Boolean
	Private topoColsWidth As Short
	Private listdesignColsWidth As Short
	Private listcablesColsWidth As Short
	Private listmanholesColsWidth As Short
End Class
