' Declares the designer half of a Windows Forms dialog: the constructor calls InitializeComponent,
' Dispose releases the component container before the base form, and the fields hold the toolbar
' buttons, grids, list boxes and combo boxes along with private per-form working state.
Imports log4net.Repository.Hierarchy
Imports System.Diagnostics
Imports System.Runtime.InteropServices.Marshal
Imports ExtensionsUI
Imports System.Math
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Pipes_horizontalA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Owned components are released only when Disposing is True, meaning the call came through
        ' Dispose rather than from finalization.
        If Disposing Then
            ' components stays Nothing when nothing was added to the container, so this check
            ' avoids a null reference.
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs whether or not Disposing is True, so the base form always gets to release its own
        ' resources.
        MyBase.Dispose(Disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handler methods in the other partial part attach to these controls through
    ''' Handles clauses.
    ''' </summary>
    Public WithEvents Label2 As ExtensionsUI.TextBoxEx
    Public WithEvents Frame1 As System.Windows.Forms.Panel
    Public WithEvents Exitbutton As System.Windows.Forms.Button
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents List_shape As System.Windows.Forms.ListBox
    Public WithEvents GridRoad As SDFGrid.SDFlexGrid
    Public WithEvents listmanholes As SDFGrid.SDFlexGrid
    Public WithEvents ManholesGrid As SDFGrid.SDFlexGrid
    Public WithEvents Cablemanholes As SDFGrid.SDFlexGrid
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public WithEvents modeboxcab As System.Windows.Forms.ListBox
    Public WithEvents Insertion As System.Windows.Forms.CheckBox
    Public WithEvents modebox As System.Windows.Forms.ListBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Compute As System.Windows.Forms.ToolStripButton
    Public WithEvents Delete As System.Windows.Forms.ToolStripButton
    Public WithEvents Erasee As System.Windows.Forms.ToolStripButton
    Public WithEvents Status As System.Windows.Forms.ToolStripButton
    Public WithEvents Showe As System.Windows.Forms.ToolStripButton
    Public WithEvents reverse As System.Windows.Forms.ToolStripButton
    Public WithEvents pick As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolPipes_Horizontal As ExtensionsUI.ToolStripEx
    Public WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Friend fields are visible only within this assembly, unlike the Public fields above.
    ''' </summary>
    Friend WithEvents update As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlManholePrefix As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlPipeStationPrefix As System.Windows.Forms.Panel
    Friend WithEvents lblPrefix As System.Windows.Forms.Label

    ''' <summary>
    ''' Dim at class level makes these fields private to this form, shared by all its partial parts.
    ''' </summary>
    Dim pipesname As String
    Dim isNeedUpdate As Short

    Dim sel_cancel As Boolean
    Dim Index As Short

    Dim Flag As Boolean
    ''' <summary>
    ''' Nothing is assigned here, so this recordset field starts as Nothing until set elsewhere.
    ''' </summary>
    Dim Rs As DAO.Recordset
    Dim pipename As String
    Dim CurrentPipeType As Short

    Dim j As Short
    ''' <summary>
    ''' Short limits these sizes to the range -32768 to 32767.
    ''' </summary>
    Dim listmanholesColsWidth As Short
    Dim gridRoadColsWidth As Short
    Dim cableManholesColsWidth As Short
    Dim formHeight As Short
    Dim formWidth As Short
    ''' <summary>
    ''' Starts as False, the Boolean default.
    ''' </summary>
    Dim isPipeReverse As Boolean

End Class
