<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoclinA
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public Dis As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "LoclinA"
        Text = "Locate Point On Line"
        A = AddPoint("Line from")
        B = AddPoint("Line to")
        Dis = AddValue("Distance from start")
    End Sub
End Class
