<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EwplanesA
    Inherits System.Windows.Forms.Form

    Public WithEvents planeslist As New ListBox
    ''' <summary>The table's columns: cut volume, fill volume, cut area, fill area, area, perimeter.</summary>
    Public table() As CheckBox = {New CheckBox, New CheckBox, New CheckBox, New CheckBox, New CheckBox, New CheckBox}
    Public WithEvents Scales As New ComboBox
    Public WithEvents dH As New TextBox
    Public WithEvents Captionbox As New TextBox
    Public WithEvents reportbutton As New Button
    Public WithEvents Exitbutton As New Button
    Private Label1 As New Label
    Private Label2 As New Label
    Private Label3 As New Label

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        planeslist.SelectionMode = SelectionMode.MultiExtended : planeslist.SetBounds(4, 4, 250, 108)
        Dim captions() As String = {"Cut volume", "Fill volume", "Cut area", "Fill area", "Area", "Perimeter"}
        For j As Integer = 0 To 5
            table(j).Text = captions(j)
            table(j).SetBounds(4 + (j Mod 2) * 126, 118 + (j \ 2) * 22, 124, 20)
            Controls.Add(table(j))
        Next
        Label1.Text = "Scale" : Label1.SetBounds(4, 189, 90, 16)
        Scales.DropDownStyle = ComboBoxStyle.DropDownList : Scales.SetBounds(100, 186, 154, 21)
        Label2.Text = "dH" : Label2.SetBounds(4, 215, 90, 16)
        dH.SetBounds(100, 212, 154, 20)
        Label3.Text = "Caption" : Label3.SetBounds(4, 241, 90, 16)
        Captionbox.SetBounds(100, 238, 154, 20)
        reportbutton.Text = "Apply" : reportbutton.SetBounds(4, 266, 80, 24)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(174, 266, 80, 24)
        Controls.AddRange(New Control() {planeslist, Label1, Scales, Label2, dH, Label3, Captionbox, reportbutton, Exitbutton})
        ClientSize = New Size(258, 296)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "EwplanesA"
    End Sub
End Class
