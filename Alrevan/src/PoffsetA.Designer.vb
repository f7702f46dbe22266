<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PoffsetA
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public P As CogoPoint

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "PoffsetA"
        Text = "Offset On Line"
        A = AddPoint("Line from")
        B = AddPoint("Line to")
        P = AddPoint("Point")
    End Sub
End Class
