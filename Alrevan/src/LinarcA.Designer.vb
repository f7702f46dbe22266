<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LinarcA
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public C As CogoPoint
    Public R As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "LinarcA"
        Text = "Intersection - Line-Arc"
        A = AddPoint("Line from")
        B = AddPoint("Line to")
        C = AddPoint("Center")
        R = AddValue("Radius")
    End Sub
End Class
