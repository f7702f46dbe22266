<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class RoadScale
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend txtLength, txtHeight, txtFile As System.Windows.Forms.TextBox
    Friend WithEvents okbutton, Exitbutton, Browsebutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim l1 As New Label With {.Location = New Point(12, 15), .AutoSize = True, .Text = "Length 1:"}
        txtLength = New TextBox With {.Location = New Point(90, 12), .Width = 80}
        Dim l2 As New Label With {.Location = New Point(12, 43), .AutoSize = True, .Text = "Height 1:"}
        txtHeight = New TextBox With {.Location = New Point(90, 40), .Width = 80}
        txtFile = New TextBox With {.Location = New Point(12, 70), .Width = 230}
        Browsebutton = New Button With {.Location = New Point(246, 69), .Width = 26, .Text = "..."}
        okbutton = New Button With {.Location = New Point(110, 102), .Text = "OK"}
        Exitbutton = New Button With {.Location = New Point(196, 102), .Text = "Cancel"}
        Controls.AddRange(New Control() {l1, txtLength, l2, txtHeight, txtFile, Browsebutton, okbutton, Exitbutton})
        ClientSize = New Size(284, 136)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "RoadScale"
        Text = " Scale"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
