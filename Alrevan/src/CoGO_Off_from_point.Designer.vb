<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CoGO_Off_from_point
    Inherits CogoPanel

    Public A As CogoPoint
    Public DX As TextBox
    Public DY As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "CoGO_Off_from_point"
        Text = "Coordinate Difference"
        A = AddPoint("Point")
        DX = AddValue("dX")
        DY = AddValue("dY")
    End Sub
End Class
