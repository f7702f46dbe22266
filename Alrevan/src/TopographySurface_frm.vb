' Designer-generated part of a Windows Form for a topography surface, declaring its controls: a
' ListView of coordinate rows with six column headers, a toolbar of command buttons, a mode list,
' a block-mode check box and rich text boxes for a point's name, X, Y, Z, code and angle. The
' constructor builds these controls through InitializeComponent, and Dispose releases the
' component container before the base form cleans up.
Imports GlobalEnums

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TopographySurface_frm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Public WithEvents fields let other code reach each control and attach handlers with Handles
    ''' clauses; all stay Nothing until InitializeComponent assigns them.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ModeBox As System.Windows.Forms.ListBox
    Public WithEvents Block_mode As System.Windows.Forms.CheckBox
    Public WithEvents lblLinesItems As System.Windows.Forms.Label
    Public WithEvents FrameBox As System.Windows.Forms.GroupBox
    Public WithEvents CoorListTopo As System.Windows.Forms.ListView
    Public WithEvents Saveas As System.Windows.Forms.ToolStripButton
    Public WithEvents Insert As System.Windows.Forms.ToolStripButton
    Public WithEvents Erasee As System.Windows.Forms.ToolStripButton
    Public WithEvents Clearall As System.Windows.Forms.ToolStripButton
    Public WithEvents Markall As System.Windows.Forms.ToolStripButton
    Public WithEvents Copy As System.Windows.Forms.ToolStripButton
    Public WithEvents Paste As System.Windows.Forms.ToolStripButton
    Public WithEvents Status As System.Windows.Forms.ToolStripButton
    Public WithEvents Freeze As System.Windows.Forms.ToolStripButton
    Public WithEvents Locate As System.Windows.Forms.ToolStripButton
    Public WithEvents Sort As System.Windows.Forms.ToolStripButton
    Public WithEvents Find As System.Windows.Forms.ToolStripButton
    Public WithEvents Autonumbers As System.Windows.Forms.ToolStripButton
    Public WithEvents Plush As System.Windows.Forms.ToolStripButton
    Public WithEvents Exchange As System.Windows.Forms.ToolStripButton
    Public WithEvents dH As System.Windows.Forms.ToolStripButton
    Public WithEvents Update As System.Windows.Forms.ToolStripButton
    Public WithEvents FilterNames As System.Windows.Forms.ToolStripButton
    Public WithEvents Report As System.Windows.Forms.ToolStripButton
    Public WithEvents Locatetable As System.Windows.Forms.ToolStripButton
    Public WithEvents Undo As System.Windows.Forms.ToolStripButton
    Public WithEvents NewSystem As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolbarTopo As ExtensionsUI.ToolStripEx
    ''' <summary>
    ''' Friend limits these entry boxes and column headers to this assembly, unlike the Public
    ''' toolbar buttons above.
    ''' </summary>
    Friend WithEvents CoordealAngle As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealCode As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealZ As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealY As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealX As System.Windows.Forms.RichTextBox
    Friend WithEvents CoordealName As System.Windows.Forms.RichTextBox
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader

    ''' <summary>
    ''' currentSurface and currentPointsList start as Nothing, so code reading them must run after
    ''' they are assigned.
    ''' </summary>
    Private currentSurface As SurfacesType
    ''' <summary>
    ''' Created at field initialisation, so it exists before the constructor body runs, but nothing
    ''' here adds it to the form's Controls.
    ''' </summary>
    Private currentCoorList As New ListView
    Private currentPointsList As List(Of MyTopo.TDpoints)

    ''' <summary>
    ''' Defaults to False.
    ''' </summary>
    Public CoorDealNotChange As Boolean
    ''' <summary>
    ''' Declared without As, so the field is typed Object and holds a boxed False.
    ''' </summary>
    Private isReadOnlyMode = False

    ''' <summary>
    ''' InitializeComponent must run first because every control field is Nothing until it creates
    ''' them.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call, so the component container is
        ' released only then and not during finalization.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs in both cases so the base form always releases its own resources.
        MyBase.Dispose(Disposing)
    End Sub

End Class   'TopographySurface_frm class
