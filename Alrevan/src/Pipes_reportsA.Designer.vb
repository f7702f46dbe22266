<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Pipes_reportsA
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend cmbReport As System.Windows.Forms.ComboBox
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend listPipes As System.Windows.Forms.CheckedListBox
    Friend txtDepths, txtReport As System.Windows.Forms.TextBox
    Friend WithEvents Reportbutton, Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        cmbReport = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(8, 8), .Width = 200}
        cmbReport.Items.AddRange(New Object() {"Manholes data", "Quantities", "Pipes length"})
        cmbType = New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(8, 36), .Width = 200}
        listPipes = New CheckedListBox With {.Location = New Point(8, 64), .Size = New Size(200, 120), .CheckOnClick = True}
        Dim l1 As New Label With {.Location = New Point(8, 192), .AutoSize = True, .Text = "Depths (m, ; between):"}
        txtDepths = New TextBox With {.Location = New Point(8, 210), .Width = 200, .Text = "1.5;2;2.5;3;4"}
        Reportbutton = New Button With {.Location = New Point(8, 238), .Width = 96, .Text = "Report"}
        Exitbutton = New Button With {.Location = New Point(112, 238), .Width = 96, .Text = "Exit"}
        txtReport = New TextBox With {.Location = New Point(8, 270), .Size = New Size(300, 300), .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Font = New Font("Courier New", 8)}
        Controls.AddRange(New Control() {cmbReport, cmbType, listPipes, l1, txtDepths, Reportbutton, Exitbutton, txtReport})
        ClientSize = New Size(316, 580)
        FormBorderStyle = FormBorderStyle.None
        Name = "Pipes_reportsA"
        ShowInTaskbar = False
        Text = "Reports"
    End Sub
End Class
