<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Arc3A
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public C As CogoPoint

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "Arc3A"
        Text = "Arc - 3 Points"
        A = AddPoint("Start")
        B = AddPoint("Middle")
        C = AddPoint("End")
    End Sub
End Class
