<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocangA
    Inherits CogoPanel

    Public S As CogoPoint
    Public B As CogoPoint
    Public Alfa As TextBox
    Public Dis As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "LocangA"
        Text = "Locate Point by Angle"
        S = AddPoint("Station")
        B = AddPoint("Backsight")
        Alfa = AddValue("Angle")
        Dis = AddValue("Distance")
    End Sub
End Class
