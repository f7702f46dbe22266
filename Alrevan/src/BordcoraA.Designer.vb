<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BordcoraA
    Inherits System.Windows.Forms.Form

    Public WithEvents X1 As New TextBox
    Public WithEvents Y1 As New TextBox
    Public WithEvents X2 As New TextBox
    Public WithEvents Y2 As New TextBox
    Public WithEvents Steps As New TextBox
    Public WithEvents Frameborder As New CheckBox
    Public WithEvents Crosses As New CheckBox
    Public WithEvents Modebox As New ListBox
    Public WithEvents reportbutton As New Button
    Public WithEvents Exitbutton As New Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim captions() As String = {"First corner X/Y", "Second corner X/Y", "Steps"}
        Dim boxes() As TextBox = {X1, Y1, X2, Y2, Steps}
        For i As Integer = 0 To 2
            Dim l As New Label
            l.Text = captions(i) : l.SetBounds(4, 9 + i * 24, 96, 16)
            Controls.Add(l)
        Next
        For i As Integer = 0 To 4
            boxes(i).SetBounds(102 + (i Mod 2) * 78, 6 + (i \ 2) * 24, 74, 20)
            Controls.Add(boxes(i))
        Next
        Frameborder.Text = "Border" : Frameborder.SetBounds(4, 78, 124, 20)
        Crosses.Text = "Crosses" : Crosses.SetBounds(130, 78, 124, 20)
        Modebox.Items.AddRange(New Object() {"", "Select polyline"}) : Modebox.SetBounds(4, 102, 250, 34)
        reportbutton.Text = "Apply" : reportbutton.SetBounds(4, 142, 80, 24)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(174, 142, 80, 24)
        Controls.AddRange(New Control() {Frameborder, Crosses, Modebox, reportbutton, Exitbutton})
        ClientSize = New Size(258, 172)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "BordcoraA"
        Text = "Coordinates Frame"
    End Sub
End Class
