<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class MessageForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents messagelbl As System.Windows.Forms.Label
    Public WithEvents txtHeightFactor As System.Windows.Forms.TextBox
    Public WithEvents optionsPanel As System.Windows.Forms.FlowLayoutPanel
    Public WithEvents opt1, opt2, opt3, opt4 As System.Windows.Forms.RadioButton
    Public WithEvents cmdYes, cmdNo, cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        messagelbl = New Label With {.Location = New Point(12, 12), .Size = New Size(420, 70)}
        txtHeightFactor = New TextBox With {.Visible = False}
        opt1 = New RadioButton With {.AutoSize = True}
        opt2 = New RadioButton With {.AutoSize = True}
        opt3 = New RadioButton With {.AutoSize = True}
        opt4 = New RadioButton With {.AutoSize = True}
        optionsPanel = New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown, .Location = New Point(12, 86), .Size = New Size(420, 100)}
        optionsPanel.Controls.AddRange(New Control() {opt1, opt2, opt3, opt4, txtHeightFactor})
        cmdYes = New Button With {.Location = New Point(156, 192), .Text = "Yes"}
        cmdNo = New Button With {.Location = New Point(246, 192), .Text = "No"}
        cmdCancel = New Button With {.Location = New Point(336, 192), .Text = "Cancel"}
        Controls.AddRange(New Control() {messagelbl, optionsPanel, cmdYes, cmdNo, cmdCancel})
        ClientSize = New Size(444, 226)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "MessageForm"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
