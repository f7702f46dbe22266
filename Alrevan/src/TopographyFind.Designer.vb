<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TopographyFind
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents findwhat As System.Windows.Forms.ComboBox
    Public WithEvents HeightMode As System.Windows.Forms.ComboBox
    Public WithEvents Findstring As System.Windows.Forms.TextBox
    Public WithEvents FindNext As System.Windows.Forms.Button
    Public WithEvents FindAll As System.Windows.Forms.Button
    Public WithEvents exitbutton As System.Windows.Forms.Button
    Public WithEvents lookin As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.findwhat = New System.Windows.Forms.ComboBox() : Me.HeightMode = New System.Windows.Forms.ComboBox()
        Me.Findstring = New System.Windows.Forms.TextBox() : Me.FindNext = New System.Windows.Forms.Button()
        Me.FindAll = New System.Windows.Forms.Button() : Me.exitbutton = New System.Windows.Forms.Button()
        Me.lookin = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        Me.findwhat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.findwhat.Items.AddRange(New Object() {"Name", "Height", "Code"})
        Me.findwhat.Location = New System.Drawing.Point(8, 8) : Me.findwhat.Size = New System.Drawing.Size(100, 21)
        Me.HeightMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.HeightMode.Items.AddRange(New Object() {"Equal", "At least", "At most"})
        Me.HeightMode.Location = New System.Drawing.Point(116, 8) : Me.HeightMode.Size = New System.Drawing.Size(100, 21)
        Me.Findstring.Location = New System.Drawing.Point(8, 36) : Me.Findstring.Size = New System.Drawing.Size(208, 20)
        Me.FindNext.Location = New System.Drawing.Point(8, 62) : Me.FindNext.Size = New System.Drawing.Size(66, 26) : Me.FindNext.Text = "Find next"
        Me.FindAll.Location = New System.Drawing.Point(79, 62) : Me.FindAll.Size = New System.Drawing.Size(66, 26) : Me.FindAll.Text = "Find all"
        Me.exitbutton.Location = New System.Drawing.Point(150, 62) : Me.exitbutton.Size = New System.Drawing.Size(66, 26) : Me.exitbutton.Text = "Close"
        Me.lookin.Location = New System.Drawing.Point(8, 92) : Me.lookin.Size = New System.Drawing.Size(100, 16) : Me.lookin.Visible = False
        Me.AcceptButton = Me.FindNext
        Me.ClientSize = New System.Drawing.Size(224, 96)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.findwhat, Me.HeightMode, Me.Findstring, Me.FindNext, Me.FindAll, Me.exitbutton, Me.lookin})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False : Me.MinimizeBox = False
        Me.Name = "Findform"
        Me.Text = "Find"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
