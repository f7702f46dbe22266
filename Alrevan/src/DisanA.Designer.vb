<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisanA
    Inherits CogoPanel

    Public S As CogoPoint
    Public B As CogoPoint
    Public F As CogoPoint

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "DisanA"
        Text = "Distance And Angle"
        S = AddPoint("Station")
        B = AddPoint("Backsight")
        F = AddPoint("Foresight")
    End Sub
End Class
