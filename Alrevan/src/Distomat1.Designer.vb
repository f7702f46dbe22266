<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Distomat1
    Inherits System.Windows.Forms.Form

    Public Line1 As New Label
    Public Line2 As New Label
    Public Line3 As New Label
    Public Grid As New SDFGrid.SDFlexGrid
    Public WithEvents Loadbutton As New Button
    Public WithEvents Freezebutton As New Button
    Public WithEvents okbutton As New Button
    Public WithEvents addbutton As New Button
    Public WithEvents exitbutton As New Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim guide As New Font("Courier New", 8)
        For Each l As Label In New Label() {Line1, Line2, Line3}
            l.Font = guide : l.AutoSize = False
        Next
        Line1.Name = "Line1" : Line1.SetBounds(4, 4, 640, 14)
        Line2.Name = "Line2" : Line2.SetBounds(4, 18, 640, 14)
        Line3.Name = "Line3" : Line3.SetBounds(4, 32, 640, 14)
        Grid.Name = "Grid" : Grid.SetBounds(4, 50, 640, 330)
        Loadbutton.Text = "Load" : Loadbutton.SetBounds(4, 388, 80, 24)
        Freezebutton.Text = "Freeze" : Freezebutton.SetBounds(90, 388, 80, 24)
        okbutton.Text = "Compute" : okbutton.SetBounds(176, 388, 80, 24)
        addbutton.Text = "Add points" : addbutton.SetBounds(262, 388, 80, 24)
        exitbutton.Text = "Close" : exitbutton.SetBounds(564, 388, 80, 24)
        Controls.AddRange(New Control() {Line1, Line2, Line3, Grid, Loadbutton, Freezebutton, okbutton, addbutton, exitbutton})
        ClientSize = New Size(648, 418)
        Name = "Distomat1"
        Text = "Distomats Data"
    End Sub
End Class
