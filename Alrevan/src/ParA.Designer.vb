<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ParA
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public Offs As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "ParA"
        Text = "Parallel Lines"
        A = AddPoint("Line from")
        B = AddPoint("Line to")
        Offs = AddValue("Offset (+ right)")
    End Sub
End Class
