<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class OptionsEarthworks
    Inherits System.Windows.Forms.Form

    Friend FrameEarthworks As FlowLayoutPanel
    Friend ScalesEarthGeneral, ScalesEarthTriangles, ScalesEarthGrid As ComboBox
    Friend Gdesign, Gtopo, Gintervals, Volumes, BarracksEarthworksGen, Tbarracks As CheckBox
    Friend Tridesign, Tritopo, Trintervals, BarracksEarthworksTrian, TbarracksTrian As CheckBox
    Friend VolumesGrid, GdesignGrid, GtopoGrid, GintervalsGrid, BarracksEarthworksGrid, TbarracksGrid As CheckBox
    Friend GenGridMethod, GenTrianMethod, opt2Tri, opt3Tri, GridGridMethod, GridTrianMethod As RadioButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        ScalesEarthGeneral = OptScales()
        Gdesign = OptChk("Design elevations")
        Gtopo = OptChk("Topography elevations")
        Gintervals = OptChk("Height differences")
        Volumes = OptChk("Volumes")
        BarracksEarthworksGen = OptChk("Design elevations in brackets")
        Tbarracks = OptChk("Topography elevations in brackets")
        GenGridMethod = OptRadio("Grid")
        GenTrianMethod = OptRadio("Triangles")
        ScalesEarthTriangles = OptScales()
        Tridesign = OptChk("Design elevations")
        Tritopo = OptChk("Topography elevations")
        Trintervals = OptChk("Height differences")
        BarracksEarthworksTrian = OptChk("Design elevations in brackets")
        TbarracksTrian = OptChk("Topography elevations in brackets")
        opt2Tri = OptRadio("0.00")
        opt3Tri = OptRadio("0.000")
        ScalesEarthGrid = OptScales()
        VolumesGrid = OptChk("Volumes")
        GdesignGrid = OptChk("Design elevations")
        GtopoGrid = OptChk("Topography elevations")
        GintervalsGrid = OptChk("Height differences")
        BarracksEarthworksGrid = OptChk("Design elevations in brackets")
        TbarracksGrid = OptChk("Topography elevations in brackets")
        GridGridMethod = OptRadio("Grid")
        GridTrianMethod = OptRadio("Triangles")
        FrameEarthworks = OptFrame(
            OptGroup("General", OptRow("Scale:", ScalesEarthGeneral), Gdesign, Gtopo, Gintervals, Volumes, BarracksEarthworksGen, Tbarracks, OptGroup("Method", GenGridMethod, GenTrianMethod)),
            OptGroup("Triangles", OptRow("Scale:", ScalesEarthTriangles), Tridesign, Tritopo, Trintervals, BarracksEarthworksTrian, TbarracksTrian, OptGroup("Precision", opt2Tri, opt3Tri)),
            OptGroup("Grid", OptRow("Scale:", ScalesEarthGrid), VolumesGrid, GdesignGrid, GtopoGrid, GintervalsGrid, BarracksEarthworksGrid, TbarracksGrid, OptGroup("Method", GridGridMethod, GridTrianMethod)))
        Controls.Add(FrameEarthworks)
        Name = "OptionsEarthworks"
    End Sub
End Class
