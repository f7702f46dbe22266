Partial Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Public WithEvents RightSl As System.Windows.Forms.ComboBox
    Public WithEvents LeftSl As System.Windows.Forms.ComboBox
    Public WithEvents left_Renamed As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents FrSlopes As System.Windows.Forms.Panel
    Public WithEvents SuperElev As System.Windows.Forms.CheckBox
    Public WithEvents templist As System.Windows.Forms.ListBox
    Public WithEvents newbutton As System.Windows.Forms.ToolStripButton
    Public WithEvents Autobutton As System.Windows.Forms.ToolStripButton
    Public WithEvents copybutton As System.Windows.Forms.ToolStripButton
    Public WithEvents pastebutton As System.Windows.Forms.ToolStripButton
    Public WithEvents setcenterline As System.Windows.Forms.ToolStripButton
    Public WithEvents erasebutton As System.Windows.Forms.ToolStripButton
    Public WithEvents deleteall As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolAlt As ExtensionsUI.ToolStripEx
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents FrAlt As System.Windows.Forms.Panel
    Public WithEvents chbUnlockWallDatum As System.Windows.Forms.CheckBox
    Public WithEvents Frame4 As System.Windows.Forms.Panel
    Public WithEvents cmbWallSelect As System.Windows.Forms.ComboBox
    Public WithEvents txtView As ExtensionsUI.TextBoxEx
    Public WithEvents frView As System.Windows.Forms.Panel
    Public WithEvents rtxtTo As ExtensionsUI.TextBoxEx
    Public WithEvents rtxtFrom As ExtensionsUI.TextBoxEx
    Public WithEvents rtxtLength As ExtensionsUI.TextBoxEx
    Public WithEvents rtxtHeight As ExtensionsUI.TextBoxEx
    Public WithEvents Init As System.Windows.Forms.ToolStripButton
    Public WithEvents Update1 As System.Windows.Forms.ToolStripButton
    Public WithEvents PickStation As System.Windows.Forms.ToolStripButton
    Public WithEvents GetHeight As System.Windows.Forms.ToolStripButton
    Public WithEvents Optionsb As System.Windows.Forms.ToolStripButton
    Public WithEvents toolbarWallVert As ExtensionsUI.ToolStripEx
    Public WithEvents lblWall As System.Windows.Forms.Label
    Public WithEvents lblHeight As System.Windows.Forms.Label
    Public WithEvents lblLength As System.Windows.Forms.Label
    Public WithEvents lblTotalRange As System.Windows.Forms.Label
    Public WithEvents lblTotal As System.Windows.Forms.Label
    Public WithEvents lblTo As System.Windows.Forms.Label
    Public WithEvents lblFrom As System.Windows.Forms.Label
    Public WithEvents frWallsList As System.Windows.Forms.Panel
    Public WithEvents BySec As System.Windows.Forms.RadioButton
    Public WithEvents Acc As System.Windows.Forms.RadioButton
    Public WithEvents TimerRoadList As System.Windows.Forms.Timer
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents exitbutton As System.Windows.Forms.Button
    Public WithEvents Loadfrom_button As System.Windows.Forms.ToolStripButton
    Public WithEvents Saveas_button As System.Windows.Forms.ToolStripButton
    Public WithEvents Erase_button As System.Windows.Forms.ToolStripButton
    Public WithEvents LocateReport As System.Windows.Forms.ToolStripButton
    Public WithEvents GOffset As System.Windows.Forms.ToolStripButton
    Public WithEvents RoadEdges As System.Windows.Forms.ToolStripButton
    Public WithEvents Statusbutton As System.Windows.Forms.ToolStripButton
    Public WithEvents Util As System.Windows.Forms.ToolStripButton
    Public WithEvents Toolbar1 As ExtensionsUI.ToolStripEx
    Public WithEvents Sel3 As System.Windows.Forms.ComboBox
    Public WithEvents Roadselect As System.Windows.Forms.ComboBox
    Public WithEvents Frame3 As System.Windows.Forms.Panel
    Public WithEvents Text1 As ExtensionsUI.TextBoxEx
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Ret1 As ExtensionsUI.TextBoxEx
    Public WithEvents Lef1 As ExtensionsUI.TextBoxEx
    Public WithEvents IncludeDR As System.Windows.Forms.CheckBox
    Public WithEvents IncludeDL As System.Windows.Forms.CheckBox
End Class
