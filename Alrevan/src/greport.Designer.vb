<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class greport
    Inherits System.Windows.Forms.Form

    Public WithEvents Listnew As New ListBox
    Public WithEvents ToolReport As New ToolStrip
    Private Saveas As New ToolStripButton
    Private Copy As New ToolStripButton

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Saveas.Name = "Saveas" : Saveas.Text = "Save as..."
        Copy.Name = "Copy" : Copy.Text = "Copy" : Copy.Visible = False
        ToolReport.Items.AddRange(New ToolStripItem() {Saveas, Copy})
        Listnew.Font = New Font("Courier New", 9)
        Listnew.HorizontalScrollbar = True
        Listnew.SelectionMode = SelectionMode.MultiExtended
        Listnew.Dock = DockStyle.Fill
        Controls.AddRange(New Control() {Listnew, ToolReport})
        ClientSize = New Size(640, 480)
        ShowInTaskbar = False
        Name = "greport"
        Text = "Report"
    End Sub
End Class
