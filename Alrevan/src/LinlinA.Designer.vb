<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LinlinA
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public C As CogoPoint
    Public D As CogoPoint

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "LinlinA"
        Text = "Intersection - Line-Line"
        A = AddPoint("Line 1 from")
        B = AddPoint("Line 1 to")
        C = AddPoint("Line 2 from")
        D = AddPoint("Line 2 to")
    End Sub
End Class
