<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TrianglesA
    Inherits System.Windows.Forms.Form

    Public Borderlabel As New Label
    Public WithEvents dH As New TextBox
    Public WithEvents reportbutton As New Button
    Public WithEvents Locate As New Button
    Public WithEvents Exitbutton As New Button
    Private Label1 As New Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Borderlabel.SetBounds(4, 6, 250, 16)
        Label1.Text = "dH" : Label1.SetBounds(4, 31, 90, 16)
        dH.Name = "dH" : dH.SetBounds(100, 28, 154, 20)
        reportbutton.Text = "Apply" : reportbutton.SetBounds(4, 56, 80, 24)
        Locate.Text = "Locate table" : Locate.SetBounds(88, 56, 86, 24)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(178, 56, 76, 24)
        Controls.AddRange(New Control() {Borderlabel, Label1, dH, reportbutton, Locate, Exitbutton})
        ClientSize = New Size(258, 86)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "TrianglesA"
        Text = "Triangles Earthworks"
    End Sub
End Class
