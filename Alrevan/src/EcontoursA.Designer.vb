<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EcontoursA
    Inherits System.Windows.Forms.Form

    Public WithEvents Intervals As New TextBox
    Public WithEvents Elevations As New CheckBox
    Public WithEvents Barracks As New CheckBox
    Public WithEvents Scales As New ComboBox
    Public WithEvents reportbutton As New Button
    Public WithEvents Exitbutton As New Button
    Private Label1 As New Label
    Private Label2 As New Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Label1.Text = "Interval" : Label1.SetBounds(4, 9, 90, 16)
        Intervals.SetBounds(100, 6, 154, 20)
        Elevations.Text = "Elevations" : Elevations.SetBounds(4, 32, 124, 20)
        Barracks.Text = "Brackets" : Barracks.SetBounds(130, 32, 124, 20)
        Label2.Text = "Scale" : Label2.SetBounds(4, 61, 90, 16)
        Scales.DropDownStyle = ComboBoxStyle.DropDownList : Scales.SetBounds(100, 58, 154, 21)
        reportbutton.Text = "Apply" : reportbutton.SetBounds(4, 86, 80, 24)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(174, 86, 80, 24)
        Controls.AddRange(New Control() {Label1, Intervals, Elevations, Barracks, Label2, Scales, reportbutton, Exitbutton})
        ClientSize = New Size(258, 116)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "EcontoursA"
        Text = "Earthworks Contours"
    End Sub
End Class
