<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisazA
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "DisazA"
        Text = "Distance And Azimuth"
        A = AddPoint("From")
        B = AddPoint("To")
    End Sub
End Class
