<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GparamA
    Inherits System.Windows.Forms.Form

    Public WithEvents Degrees As New RadioButton
    Public WithEvents Grads As New RadioButton
    Public WithEvents Autonames As New CheckBox
    Public WithEvents Fromc As New TextBox
    Public WithEvents okbutton As New Button
    Public WithEvents exitbutton As New Button
    Private Label1 As New Label
    Private Label2 As New Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Label1.Text = "Angles" : Label1.SetBounds(4, 8, 80, 16)
        Degrees.Text = "Degrees" : Degrees.SetBounds(90, 6, 80, 20)
        Grads.Text = "Grads" : Grads.SetBounds(172, 6, 80, 20)
        Autonames.Text = "Automatic point names" : Autonames.SetBounds(4, 34, 250, 20)
        Label2.Text = "Last point number" : Label2.SetBounds(4, 63, 150, 16)
        Fromc.SetBounds(174, 60, 80, 20)
        okbutton.Text = "OK" : okbutton.SetBounds(4, 92, 80, 24)
        exitbutton.Text = "Exit" : exitbutton.SetBounds(174, 92, 80, 24)
        Controls.AddRange(New Control() {Label1, Degrees, Grads, Autonames, Label2, Fromc, okbutton, exitbutton})
        ClientSize = New Size(258, 124)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "GparamA"
        Text = "Geometry Parameters"
    End Sub
End Class
