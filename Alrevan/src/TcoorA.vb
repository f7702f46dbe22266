' Designer-generated half of a Windows Forms form that shows a point list with Point, X, Y, Z,
' Code and Angle column headers, a toolbar of command buttons, a panel of six rich text boxes
' whose names match those columns, and open and save file dialogs. The constructor runs the base
' Form constructor and then InitializeComponent, which builds and wires these controls. Dispose
' releases the shared component container before the base form releases the window. Most control
' fields are declared WithEvents, so handlers with Handles clauses attach to whatever control the
' field holds.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TcoorA
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        ' The base Form must exist before InitializeComponent adds controls to it; VB also runs
        ' the field initializers, such as the items list, right after this call.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, so the finalizer path never touches
        ' managed components.
        If Disposing Then
            ' The container stays Nothing when the form created no components that need it, so it
            ' is checked before use.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs in both branches so the form's own handle and controls are always
        ' released.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Not WithEvents, since no events of the tooltip are handled through this field.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ModeBox As System.Windows.Forms.ListBox
    Public WithEvents Block_mode As System.Windows.Forms.CheckBox
    Public WithEvents Lines_show As System.Windows.Forms.Label
    Public WithEvents FrameBox As System.Windows.Forms.GroupBox
    Public WithEvents Coorlist As System.Windows.Forms.ListView
    Public WithEvents Saveas As System.Windows.Forms.ToolStripButton
    Public WithEvents Insert As System.Windows.Forms.ToolStripButton
    Public WithEvents Erasee As System.Windows.Forms.ToolStripButton
    Public WithEvents Clearall As System.Windows.Forms.ToolStripButton
    Public WithEvents Markall As System.Windows.Forms.ToolStripButton
    Public WithEvents Copy As System.Windows.Forms.ToolStripButton
    Public WithEvents Paste As System.Windows.Forms.ToolStripButton
    Public WithEvents Status As System.Windows.Forms.ToolStripButton
    Public WithEvents Print As System.Windows.Forms.ToolStripButton
    Public WithEvents Freeze As System.Windows.Forms.ToolStripButton
    Public WithEvents Locate As System.Windows.Forms.ToolStripButton
    Public WithEvents Sort As System.Windows.Forms.ToolStripButton
    Public WithEvents Find As System.Windows.Forms.ToolStripButton
    Public WithEvents Autonumbers As System.Windows.Forms.ToolStripButton
    Public WithEvents Plush As System.Windows.Forms.ToolStripButton
    Public WithEvents Exchange As System.Windows.Forms.ToolStripButton
    Public WithEvents dH As System.Windows.Forms.ToolStripButton
    Public WithEvents Update As System.Windows.Forms.ToolStripButton
    Public WithEvents Filtertext As System.Windows.Forms.ToolStripButton
    Public WithEvents Report As System.Windows.Forms.ToolStripButton
    Public WithEvents Locatetable As System.Windows.Forms.ToolStripButton
    Public WithEvents Undo As System.Windows.Forms.ToolStripButton
    Public WithEvents NewSystem As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolbarTopo As ExtensionsUI.ToolStripEx
    Public WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Public WithEvents Point As System.Windows.Forms.ColumnHeader
    Public WithEvents X As System.Windows.Forms.ColumnHeader
    Public WithEvents Y As System.Windows.Forms.ColumnHeader
    Public WithEvents Z As System.Windows.Forms.ColumnHeader
    Public WithEvents Code As System.Windows.Forms.ColumnHeader
    Public WithEvents Angle As System.Windows.Forms.ColumnHeader
    Public WithEvents Coordeal As System.Windows.Forms.Panel
    Public WithEvents CoordealAngle As System.Windows.Forms.RichTextBox
    Public WithEvents CoordealCode As System.Windows.Forms.RichTextBox
    Public WithEvents CoordealZ As System.Windows.Forms.RichTextBox
    Public WithEvents CoordealY As System.Windows.Forms.RichTextBox
    Public WithEvents CoordealX As System.Windows.Forms.RichTextBox
    Public WithEvents CoordealName As System.Windows.Forms.RichTextBox
    Public WithEvents Reorder As System.Windows.Forms.ToolStripButton
    Public WithEvents LoadFrom As System.Windows.Forms.ToolStripButton
#End Region
    Private Const LOGPIXELSX As Integer = 88, LOGPIXELSY As Integer = 90
    ''' <summary>
    ''' Public flag, False until some caller sets it.
    ''' </summary>
    Public CoorDealNotChange As Boolean
    ''' <summary>
    ''' Created empty for each form instance, before the constructor body runs.
    ''' </summary>
    Dim items As List(Of ListViewItem) = New List(Of ListViewItem)   ' <= Ona će mi služiti za čuvanje numerike.

End Class
