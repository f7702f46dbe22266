<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PipesWich
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer


    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend optGround, optDesignLevel, optSection As System.Windows.Forms.RadioButton
    Friend WithEvents okbutton, Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        optGround = New RadioButton With {.Location = New Point(16, 12), .AutoSize = True, .Text = "Ground level", .Checked = True}
        optDesignLevel = New RadioButton With {.Location = New Point(16, 38), .AutoSize = True, .Text = "Design level"}
        optSection = New RadioButton With {.Location = New Point(16, 64), .AutoSize = True, .Text = "Design section"}
        okbutton = New Button With {.Location = New Point(16, 96), .Text = "OK"}
        Exitbutton = New Button With {.Location = New Point(104, 96), .Text = "Cancel"}
        Controls.AddRange(New Control() {optGround, optDesignLevel, optSection, okbutton, Exitbutton})
        AcceptButton = okbutton
        CancelButton = Exitbutton
        ClientSize = New Size(196, 132)
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        Name = "PipesWich"
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterScreen
        Text = " Section table"
    End Sub
End Class
