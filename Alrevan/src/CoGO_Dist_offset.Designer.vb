<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CoGO_Dist_offset
    Inherits CogoPanel

    Public A As CogoPoint
    Public Az As TextBox
    Public Dis As TextBox
    Public Offs As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "CoGO_Dist_offset"
        Text = "Distance and Offset"
        A = AddPoint("Start")
        Az = AddValue("Azimuth")
        Dis = AddValue("Distance")
        Offs = AddValue("Offset (+ right)")
    End Sub
End Class
