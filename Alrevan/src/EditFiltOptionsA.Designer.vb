<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditFiltOptionsA
    Inherits System.Windows.Forms.Form

    Public WithEvents chkNames As New CheckBox
    Public WithEvents optNameType1 As New RadioButton
    Public WithEvents optNameType2 As New RadioButton
    Public WithEvents lstNames As New ComboBox
    Public WithEvents txtRadius As New TextBox
    Public WithEvents chkPlaneName As New CheckBox
    Public WithEvents lstPlaneName As New ComboBox
    Public WithEvents chkHeights As New CheckBox
    Public WithEvents Htype1 As New RadioButton
    Public WithEvents Htype2 As New RadioButton
    Public WithEvents lstHeights As New ComboBox
    Public WithEvents txtZreadius As New TextBox
    Public WithEvents chk_ReducePolyPoints As New CheckBox
    Public WithEvents txtPolyMinDistance As New TextBox
    Public WithEvents okbutton As New Button
    Public WithEvents Exitbutton As New Button
    Private NamesGroup As New Panel
    Private HeightsGroup As New Panel

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>A caption and a box on one row.</summary>
    Private Sub Row(ByVal Caption As String, ByVal Top As Integer, ByVal c As Control)
        Dim l As New Label
        l.Text = Caption : l.SetBounds(20, Top + 3, 96, 16)
        c.SetBounds(120, Top, 134, 20)
        Controls.AddRange(New Control() {l, c})
    End Sub

    Private Sub InitializeComponent()
        chkNames.Text = "Points names" : chkNames.SetBounds(4, 4, 250, 20)
        optNameType1.Text = "Names layer" : optNameType1.SetBounds(0, 0, 120, 20) : optNameType1.Checked = True
        optNameType2.Text = "Block layer" : optNameType2.SetBounds(122, 0, 120, 20)
        NamesGroup.Controls.AddRange(New Control() {optNameType1, optNameType2}) : NamesGroup.SetBounds(16, 26, 240, 22)
        Row("Layer", 50, lstNames)
        Row("Scan radius", 74, txtRadius)
        chkPlaneName.Text = "Planes names" : chkPlaneName.SetBounds(4, 100, 250, 20)
        Row("Layer", 122, lstPlaneName)
        chkHeights.Text = "Points heights" : chkHeights.SetBounds(4, 148, 250, 20)
        Htype1.Text = "Heights layer" : Htype1.SetBounds(0, 0, 120, 20) : Htype1.Checked = True
        Htype2.Text = "Block layer" : Htype2.SetBounds(122, 0, 120, 20)
        HeightsGroup.Controls.AddRange(New Control() {Htype1, Htype2}) : HeightsGroup.SetBounds(16, 170, 240, 22)
        Row("Layer", 194, lstHeights)
        Row("Scan radius", 218, txtZreadius)
        chk_ReducePolyPoints.Text = "Reduce polyline points" : chk_ReducePolyPoints.SetBounds(4, 244, 250, 20)
        Row("Min. distance", 266, txtPolyMinDistance)
        okbutton.Text = "OK" : okbutton.SetBounds(4, 294, 80, 24)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(174, 294, 80, 24)
        Controls.AddRange(New Control() {chkNames, NamesGroup, chkPlaneName, chkHeights, HeightsGroup, chk_ReducePolyPoints, okbutton, Exitbutton})
        ClientSize = New Size(258, 324)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "EditFiltOptionsA"
        Text = "Filtering options"
    End Sub
End Class
