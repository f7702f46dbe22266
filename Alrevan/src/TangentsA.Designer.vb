<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TangentsA
    Inherits CogoPanel

    Public P As CogoPoint
    Public C As CogoPoint
    Public R As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "TangentsA"
        Text = "Tangents"
        P = AddPoint("Point")
        C = AddPoint("Center")
        R = AddValue("Radius")
    End Sub
End Class
