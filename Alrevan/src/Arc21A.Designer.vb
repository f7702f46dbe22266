<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Arc21A
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public R As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "Arc21A"
        Text = "Arc - 2 Points"
        A = AddPoint("Start")
        B = AddPoint("End")
        R = AddValue("Radius (+ right, - left)")
    End Sub
End Class
