<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditFiltA
    Inherits System.Windows.Forms.Form

    Public WithEvents LayesList As New ListBox
    ''' <summary>The entity types, in the order the filtering reads them.</summary>
    Public WithEvents type1 As New ListBox
    Public WithEvents Op1 As New RadioButton
    Public WithEvents Op2 As New RadioButton
    Public WithEvents Brk As New CheckBox
    Public WithEvents Allbutton As New Button
    Public WithEvents Windowbutton As New Button
    Public WithEvents Optionsbutton As New Button
    Public WithEvents Exitbutton As New Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        LayesList.SelectionMode = SelectionMode.MultiExtended : LayesList.Sorted = True : LayesList.SetBounds(4, 4, 250, 108)
        type1.SelectionMode = SelectionMode.MultiSimple : type1.SetBounds(4, 116, 250, 98)
        type1.Items.AddRange(New Object() {"Circle", "Block", "Line", "LWPolyline", "Point", "Polyline", "Text"})
        Op1.Text = "Topography" : Op1.SetBounds(4, 218, 100, 20) : Op1.Checked = True
        Op2.Text = "Design" : Op2.SetBounds(110, 218, 100, 20)
        Brk.Text = "Break lines" : Brk.SetBounds(4, 240, 250, 20)
        Allbutton.Text = "Filter" : Allbutton.SetBounds(4, 264, 60, 24)
        Windowbutton.Text = "Window" : Windowbutton.SetBounds(66, 264, 60, 24)
        Optionsbutton.Text = "Options" : Optionsbutton.SetBounds(128, 264, 60, 24)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(194, 264, 60, 24)
        Controls.AddRange(New Control() {LayesList, type1, Op1, Op2, Brk, Allbutton, Windowbutton, Optionsbutton, Exitbutton})
        ClientSize = New Size(258, 294)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "EditFiltA"
        Text = "Filtering"
    End Sub
End Class
