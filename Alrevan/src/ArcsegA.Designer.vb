<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArcsegA
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public R As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "ArcsegA"
        Text = "Arc Segment"
        A = AddPoint("Start")
        B = AddPoint("End")
        R = AddValue("Radius")
    End Sub
End Class
