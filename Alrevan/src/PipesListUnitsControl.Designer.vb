<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PipesListUnitsControl
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend listUnits As SDFGrid.SDFlexGrid
    Friend WithEvents okbutton, Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        listUnits = New SDFGrid.SDFlexGrid With {.Location = New Point(12, 12), .Size = New Size(360, 300), .Cols = 3, .Rows = 2, .FixedRows = 1, .FixedCols = 0,
            .FormatString = "<Pipeline type   |<Size             |<Unit       "}
        okbutton = New Button With {.Location = New Point(210, 322), .Text = "OK"}
        Exitbutton = New Button With {.Location = New Point(296, 322), .Text = "Cancel"}
        Controls.AddRange(New Control() {listUnits, okbutton, Exitbutton})
        ClientSize = New Size(384, 358)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "PipesListUnitsControl"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = " Units control"
    End Sub
End Class
