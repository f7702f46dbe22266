<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PipesDXF
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend listPipes As System.Windows.Forms.CheckedListBox
    Friend txtLength, txtHeight, txtFile As System.Windows.Forms.TextBox
    Friend WithEvents okbutton, Exitbutton, Browsebutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        listPipes = New CheckedListBox With {.Location = New Point(12, 12), .Size = New Size(260, 150), .CheckOnClick = True}
        Dim l1 As New Label With {.Location = New Point(12, 172), .AutoSize = True, .Text = "Length scale 1:"}
        txtLength = New TextBox With {.Location = New Point(110, 169), .Width = 70}
        Dim l2 As New Label With {.Location = New Point(12, 198), .AutoSize = True, .Text = "Height scale 1:"}
        txtHeight = New TextBox With {.Location = New Point(110, 195), .Width = 70}
        txtFile = New TextBox With {.Location = New Point(12, 224), .Width = 230}
        Browsebutton = New Button With {.Location = New Point(246, 223), .Width = 26, .Text = "..."}
        okbutton = New Button With {.Location = New Point(110, 256), .Text = "OK"}
        Exitbutton = New Button With {.Location = New Point(196, 256), .Text = "Cancel"}
        Controls.AddRange(New Control() {listPipes, l1, txtLength, l2, txtHeight, txtFile, Browsebutton, okbutton, Exitbutton})
        ClientSize = New Size(284, 292)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "PipesDXF"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
