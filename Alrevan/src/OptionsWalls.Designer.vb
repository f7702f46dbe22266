<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class OptionsWalls
    Inherits System.Windows.Forms.Form

    Friend FrameWalls As FlowLayoutPanel
    Friend WithEvents cmbFormatWall As ComboBox
    Friend cmbWallScale As ComboBox
    Friend rtxtRoadWallMaxDist As TextBox
    Friend chbAutoIncPrefix As CheckBox
    Friend optRoadlevelSection, optRoadlevelTriangles As RadioButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        cmbFormatWall = OptCmb("Format 1", "Format 2")
        cmbWallScale = OptScales()
        rtxtRoadWallMaxDist = OptTxt()
        chbAutoIncPrefix = OptChk("Increase the name prefix")
        optRoadlevelSection = OptRadio("Road level from the cross sections")
        optRoadlevelTriangles = OptRadio("Road level from the triangles")
        FrameWalls = OptFrame(OptRow("Format:", cmbFormatWall), OptRow("Scale:", cmbWallScale), OptRow("Maximum distance from the road:", rtxtRoadWallMaxDist),
            chbAutoIncPrefix, OptGroup("", optRoadlevelSection, optRoadlevelTriangles))
        Controls.Add(FrameWalls)
        Name = "OptionsWalls"
    End Sub
End Class
