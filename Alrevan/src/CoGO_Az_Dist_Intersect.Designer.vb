<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CoGO_Az_Dist_Intersect
    Inherits CogoPanel

    Public A As CogoPoint
    Public Az As TextBox
    Public B As CogoPoint
    Public Dis As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "CoGO_Az_Dist_Intersect"
        Text = "Azimuth Distance Intersection"
        A = AddPoint("Point A")
        Az = AddValue("Azimuth from A")
        B = AddPoint("Point B")
        Dis = AddValue("Distance from B")
    End Sub
End Class
