<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CondisA
    Inherits CogoPanel

    Public Plist As TextBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Name = "CondisA"
        Text = "Continuous Distance"
        Plist = AddValue("Points (1,2,5 or 10-25)", 180)
    End Sub
End Class
