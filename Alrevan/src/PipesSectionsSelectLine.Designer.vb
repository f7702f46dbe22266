<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PipesSectionsSelectLine
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend lblStatus As System.Windows.Forms.Label
    Friend WithEvents Selectbutton, Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        lblStatus = New Label With {.Location = New Point(12, 12), .AutoSize = True, .Text = "Pick the polyline of the design in the drawing."}
        Selectbutton = New Button With {.Location = New Point(12, 40), .Text = "Select"}
        Exitbutton = New Button With {.Location = New Point(100, 40), .Text = "Close"}
        Controls.AddRange(New Control() {lblStatus, Selectbutton, Exitbutton})
        ClientSize = New Size(280, 76)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "PipesSectionsSelectLine"
        ShowInTaskbar = False
        TopMost = True
        Text = " Select polyline"
    End Sub
End Class
