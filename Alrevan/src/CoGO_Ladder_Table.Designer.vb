<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CoGO_Ladder_Table
    Inherits CogoPanel

    Public S As CogoPoint
    Public B As CogoPoint
    Public Plist As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "CoGO_Ladder_Table"
        Text = "Ladder Table"
        S = AddPoint("Station")
        B = AddPoint("Backsight")
        Plist = AddValue("Points (1,2,5 or 10-25)", 180)
    End Sub
End Class
