<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PipesDivisionDlg
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend chkEveryIp, chkEveryDistance, chkAdd As System.Windows.Forms.CheckBox
    Friend txtDistance As System.Windows.Forms.TextBox
    Friend WithEvents okbutton, Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        chkEveryIp = New CheckBox With {.Location = New Point(16, 12), .AutoSize = True, .Text = "At every point of the line", .Checked = True}
        chkEveryDistance = New CheckBox With {.Location = New Point(16, 38), .AutoSize = True, .Text = "Every (m):"}
        txtDistance = New TextBox With {.Location = New Point(120, 36), .Width = 70}
        chkAdd = New CheckBox With {.Location = New Point(16, 64), .AutoSize = True, .Text = "Add to the existing design points"}
        okbutton = New Button With {.Location = New Point(16, 96), .Text = "OK"}
        Exitbutton = New Button With {.Location = New Point(104, 96), .Text = "Cancel"}
        Controls.AddRange(New Control() {chkEveryIp, chkEveryDistance, txtDistance, chkAdd, okbutton, Exitbutton})
        AcceptButton = okbutton
        CancelButton = Exitbutton
        ClientSize = New Size(240, 132)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "PipesDivisionDlg"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
