<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PparamA
    Inherits System.Windows.Forms.Form

    Public Values As New ListBox
    Public WithEvents Exitbutton As New Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Values.Font = New Font("Courier New", 9) : Values.SetBounds(4, 4, 250, 160)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(174, 170, 80, 24)
        Controls.AddRange(New Control() {Values, Exitbutton})
        ClientSize = New Size(258, 200)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "PparamA"
        Text = "Project Parameters"
    End Sub
End Class
