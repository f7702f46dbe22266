<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CoGO_Off_Inter
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public O1 As TextBox
    Public C As CogoPoint
    Public D As CogoPoint
    Public O2 As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "CoGO_Off_Inter"
        Text = "Offset Intersection"
        A = AddPoint("Line 1 from")
        B = AddPoint("Line 1 to")
        O1 = AddValue("Offset 1 (+ right)")
        C = AddPoint("Line 2 from")
        D = AddPoint("Line 2 to")
        O2 = AddValue("Offset 2 (+ right)")
    End Sub
End Class
