<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArcA
    Inherits CogoPanel

    Public A As CogoPoint
    Public V As CogoPoint
    Public B As CogoPoint
    Public R As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "ArcA"
        Text = "Arc - 3 Outside Points"
        A = AddPoint("Back")
        V = AddPoint("PI")
        B = AddPoint("Ahead")
        R = AddValue("Radius")
    End Sub
End Class
