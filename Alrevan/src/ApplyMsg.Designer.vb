<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ApplyMsg
    Inherits System.Windows.Forms.Form

    Public WithEvents messagelbl As System.Windows.Forms.Label
    Public WithEvents cmdVertical, cmdAll, cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        messagelbl = New Label With {.Location = New Point(12, 12), .Size = New Size(400, 40), .Text = "Apply the changes to the vertical alignment only, or to the vertical alignment and all the cross sections?"}
        cmdVertical = New Button With {.Location = New Point(12, 60), .Size = New Size(130, 25), .Text = "Vertical alignment", .Tag = 1}
        cmdAll = New Button With {.Location = New Point(148, 60), .Size = New Size(130, 25), .Text = "Update all", .Tag = 2}
        cmdCancel = New Button With {.Location = New Point(284, 60), .Size = New Size(128, 25), .Text = "Cancel", .Tag = 0}
        Controls.AddRange(New Control() {messagelbl, cmdVertical, cmdAll, cmdCancel})
        CancelButton = cmdCancel
        ClientSize = New Size(424, 97)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "ApplyMsg"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = "Apply"
    End Sub
End Class
