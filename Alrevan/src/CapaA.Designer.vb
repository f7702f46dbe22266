<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CapaA
    Inherits System.Windows.Forms.Form

    Public WithEvents Coorlist As New ListBox
    Public WithEvents Modebox As New ListBox
    Public WithEvents Fromlevel As New TextBox
    Public WithEvents Tolevel As New TextBox
    Public WithEvents Steplevel As New TextBox
    Public WithEvents reportbutton As New Button
    Public WithEvents Locate As New Button
    Public WithEvents Exitbutton As New Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Coorlist.SetBounds(4, 4, 250, 82)
        Modebox.Items.AddRange(New Object() {"", "Select polyline"}) : Modebox.SetBounds(4, 90, 250, 34)
        Dim captions() As String = {"From level", "To level", "Step"}
        Dim boxes() As TextBox = {Fromlevel, Tolevel, Steplevel}
        For i As Integer = 0 To 2
            Dim l As New Label
            l.Text = captions(i) : l.SetBounds(4, 133 + i * 24, 90, 16)
            boxes(i).SetBounds(100, 130 + i * 24, 154, 20)
            Controls.AddRange(New Control() {l, boxes(i)})
        Next
        reportbutton.Text = "Apply" : reportbutton.SetBounds(4, 204, 80, 24)
        Locate.Text = "Locate table" : Locate.SetBounds(88, 204, 86, 24)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(178, 204, 76, 24)
        Controls.AddRange(New Control() {Coorlist, Modebox, reportbutton, Locate, Exitbutton})
        ClientSize = New Size(258, 234)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "CapaA"
        Text = "Reservoirs"
    End Sub
End Class
