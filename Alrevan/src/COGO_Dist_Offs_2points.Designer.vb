<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class COGO_Dist_Offs_2points
    Inherits CogoPanel

    Public A As CogoPoint
    Public B As CogoPoint
    Public Dis As TextBox
    Public Offs As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "COGO_Dist_Offs_2points"
        Text = "Distance - 2 points and offset"
        A = AddPoint("Start")
        B = AddPoint("Toward")
        Dis = AddValue("Distance")
        Offs = AddValue("Offset (+ right)")
    End Sub
End Class
