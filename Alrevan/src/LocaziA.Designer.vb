<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LocaziA
    Inherits CogoPanel

    Public A As CogoPoint
    Public Az As TextBox
    Public Dis As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "LocaziA"
        Text = "Locate Point by Azimuth"
        A = AddPoint("Point")
        Az = AddValue("Azimuth")
        Dis = AddValue("Distance")
    End Sub
End Class
