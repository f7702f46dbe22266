Partial Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

    Public WithEvents ArcThru As System.Windows.Forms.ToolStripButton
    Public WithEvents Ucs51 As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolbarDES As ExtensionsUI.ToolStripEx
    Public WithEvents Buttons2 As System.Windows.Forms.Panel
    Public WithEvents copy_st As System.Windows.Forms.ToolStripButton
    Public WithEvents Get1 As System.Windows.Forms.ToolStripButton
    Public WithEvents Get2 As System.Windows.Forms.ToolStripButton
    Public WithEvents TopoClear As System.Windows.Forms.ToolStripButton
    Public WithEvents Toolbar1 As ExtensionsUI.ToolStripEx
    Public WithEvents Buttons1 As System.Windows.Forms.Panel
    Public WithEvents ArcMode As System.Windows.Forms.CheckBox
    Public WithEvents ArcFrame As System.Windows.Forms.Panel
    Public WithEvents Choose_Renamed As System.Windows.Forms.ComboBox
    Public WithEvents Stopo As System.Windows.Forms.Label
    Public WithEvents Sdesign As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents StBox As System.Windows.Forms.Label
    Public WithEvents EleBox As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Bframe As System.Windows.Forms.Panel
    Public WithEvents Design As SDFGrid.SDFlexGrid
    Public WithEvents Topo1 As SDFGrid.SDFlexGrid
    Public WithEvents Modebox As System.Windows.Forms.ListBox
    Public WithEvents Topo As SDFGrid.SDFlexGrid
    Public WithEvents Design1 As SDFGrid.SDFlexGrid
    Public WithEvents AlternativeDes As SDFGrid.SDFlexGrid
    Public WithEvents destype As System.Windows.Forms.Label
    Public WithEvents Slp As System.Windows.Forms.Label
    Public WithEvents XV3 As System.Windows.Forms.Label
    Public WithEvents YV3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
End Class
