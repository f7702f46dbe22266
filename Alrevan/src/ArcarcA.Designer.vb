<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArcarcA
    Inherits CogoPanel

    Public A As CogoPoint
    Public DA As TextBox
    Public B As CogoPoint
    Public DB As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "ArcarcA"
        Text = "Intersection - 2 Distances"
        A = AddPoint("Point A")
        DA = AddValue("Distance from A")
        B = AddPoint("Point B")
        DB = AddValue("Distance from B")
    End Sub
End Class
