<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Wallinit
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend txtFrom, txtTo, txtInterval, txtHeight, txtDepth As System.Windows.Forms.TextBox
    Friend WithEvents okbutton, Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim t() As String = {"From station", "To station", "Interval", "Top above ground", "Base below ground"}
        Dim b(4) As TextBox
        For i As Integer = 0 To 4
            Controls.Add(New Label With {.Location = New Point(12, 15 + 28 * i), .AutoSize = True, .Text = t(i)})
            b(i) = New TextBox With {.Location = New Point(140, 12 + 28 * i), .Width = 80}
            Controls.Add(b(i))
        Next
        txtFrom = b(0) : txtTo = b(1) : txtInterval = b(2) : txtHeight = b(3) : txtDepth = b(4)
        okbutton = New Button With {.Location = New Point(60, 158), .Text = "OK"}
        Exitbutton = New Button With {.Location = New Point(146, 158), .Text = "Cancel"}
        Controls.AddRange(New Control() {okbutton, Exitbutton})
        ClientSize = New Size(236, 192)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "Wallinit"
        Text = " Wall init"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
