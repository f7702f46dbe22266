<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoccirA
    Inherits CogoPanel

    Public C As CogoPoint
    Public A As CogoPoint
    Public Arc As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "LoccirA"
        Text = "Arc - Center + 1 Point"
        C = AddPoint("Center")
        A = AddPoint("Point")
        Arc = AddValue("Arc length (+ clockwise)")
    End Sub
End Class
