<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class A2dA
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public Dis As TextBox
    Public Alfa As TextBox
    Public Beta As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "A2dA"
        Text = "Intersection - 2 Angles + Distance"
        A = AddPoint("Point A")
        B = AddPoint("Toward B")
        Dis = AddValue("Base (empty: A-B)")
        Alfa = AddValue("Angle at A")
        Beta = AddValue("Angle at B")
    End Sub
End Class
