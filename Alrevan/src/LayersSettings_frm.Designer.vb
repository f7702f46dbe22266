<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class LayersSettings_frm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmbLayersGroup As System.Windows.Forms.ComboBox
    Friend WithEvents LayersList As SDFGrid.SDFlexGrid
    Friend WithEvents okbutton, exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        cmbLayersGroup = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 12), .Width = 250}
        cmbLayersGroup.Items.AddRange(New Object() {"Drawing layers", "Pipelines section layers"})
        LayersList = New SDFGrid.SDFlexGrid With {.Location = New Point(12, 42), .Size = New Size(520, 400), .Cols = 4, .FixedRows = 1, .FixedCols = 1, .AddRow = False,
            .FormatString = "<Layer                    |<CAD layer                |<Scale no.  |<On (1/0)  "}
        okbutton = New Button With {.Location = New Point(350, 452), .Text = "OK"}
        exitbutton = New Button With {.Location = New Point(440, 452), .Text = "Cancel"}
        Controls.AddRange(New Control() {cmbLayersGroup, LayersList, okbutton, exitbutton})
        ClientSize = New Size(544, 488)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "LayersSettings_frm"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = " Layers control"
    End Sub
End Class
