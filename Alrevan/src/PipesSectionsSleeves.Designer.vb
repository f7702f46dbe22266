<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PipesSectionsSleeves
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents listSleeves As SDFGrid.SDFlexGrid
    Friend WithEvents okbutton, Exitbutton, Deletebutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        listSleeves = New SDFGrid.SDFlexGrid With {.Location = New Point(12, 12), .Size = New Size(460, 220), .Cols = 5, .Rows = 2, .FixedRows = 1, .FixedCols = 0,
            .FormatString = "<From st.   |<To st.     |<Diameter   |<Wall thick. |<Material        "}
        Deletebutton = New Button With {.Location = New Point(12, 242), .Text = "Delete row"}
        okbutton = New Button With {.Location = New Point(310, 242), .Text = "OK"}
        Exitbutton = New Button With {.Location = New Point(396, 242), .Text = "Cancel"}
        Controls.AddRange(New Control() {listSleeves, Deletebutton, okbutton, Exitbutton})
        ClientSize = New Size(484, 278)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "PipesSectionsSleeves"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
