' Declares a Windows Forms form that holds its controls, as WithEvents fields, and public mouse,
' position, scale and flag values, plus private station and elevation arrays. The constructor
' calls InitializeComponent, and Dispose releases the components container only when called with
' Disposing set to True.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handlers bind to these controls through Handles clauses, and assigning a new
    ''' instance moves those handlers to it.
    ''' </summary>
    Public WithEvents Utilities As SDFGrid.SDFlexGrid
    Public WithEvents cmbTopo As System.Windows.Forms.ComboBox
    Public WithEvents txtWallData As ExtensionsUI.TextBoxEx
    Public WithEvents sdflexWallData As SDFGrid.SDFlexGrid
    Public WithEvents sdflexExist As SDFGrid.SDFlexGrid
    Public WithEvents sdflexBasin As SDFGrid.SDFlexGrid
    Public WithEvents sdflexElevations As SDFGrid.SDFlexGrid
    Public WithEvents frWallsVert As System.Windows.Forms.Panel
    Public WithEvents Pick As System.Windows.Forms.ToolStripButton
    Public WithEvents Ucs As System.Windows.Forms.ToolStripButton
    Public WithEvents DesClear As System.Windows.Forms.ToolStripButton
    Public WithEvents DhCMD As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' These public fields start as False or 0 until some code assigns them.
    ''' </summary>
    Public LoCate5 As Boolean
    Public Pick5 As Boolean
    Public Pick8 As Boolean
    Public LoCate8 As Boolean
    Public Scale_fact As Single
    Public Row55 As Short
    Public Xuu As Single
    Public Yuu As Single
    Public Exchange As Boolean
    Public top1 As Single
    Public Left1 As Single
    Public Right1 As Single
    Public bottom1 As Single
    Public top2 As Single
    Public left2 As Single
    Public right2 As Single
    Public bottom2 As Single
    Public Lastx1 As Single
    Public Lasty1 As Single
    Public new1 As Boolean
    Public xx As Single
    Public yy As Single
    Public nele As Short
    Public Ground As Single
    Public station1 As Single
    Public FLAG5 As Boolean
    Public Xuu1 As Single
    ''' <summary>
    ''' Station and ele have no bounds, so they are Nothing until ReDim gives them elements, and
    ''' indexing them before that throws.
    ''' </summary>
    Dim Station() As Single
    Dim ele() As Single
    Dim param2 As GeneralParameters.Parameters
    Public Gasstart As Short
    Dim vmViewMode As MODULE11.FormViewMode

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is False on the finalizer path, where other managed objects must not be
        ' touched.
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own resources are always released.
        MyBase.Dispose(Disposing)
    End Sub
End Class
