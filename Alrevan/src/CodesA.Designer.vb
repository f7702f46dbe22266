<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CodesA
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public WithEvents CodesList As System.Windows.Forms.ListView
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Code As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Block As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Layer As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents FileN As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Color As System.Windows.Forms.TextBox
    Public WithEvents SetCode As System.Windows.Forms.Button
    Public WithEvents EraseCode As System.Windows.Forms.Button
    Public WithEvents Save As System.Windows.Forms.Button
    Public WithEvents btnClose As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.CodesList = New System.Windows.Forms.ListView()
        Me.Label1 = New System.Windows.Forms.Label() : Me.Code = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label() : Me.Block = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label() : Me.Layer = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label() : Me.FileN = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label() : Me.Color = New System.Windows.Forms.TextBox()
        Me.SetCode = New System.Windows.Forms.Button() : Me.EraseCode = New System.Windows.Forms.Button()
        Me.Save = New System.Windows.Forms.Button() : Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.CodesList.Location = New System.Drawing.Point(8, 8) : Me.CodesList.Size = New System.Drawing.Size(200, 180)
        Me.CodesList.View = System.Windows.Forms.View.Details : Me.CodesList.FullRowSelect = True : Me.CodesList.MultiSelect = False : Me.CodesList.HideSelection = False
        Me.CodesList.Columns.Add("Code", 50) : Me.CodesList.Columns.Add("Block", 60) : Me.CodesList.Columns.Add("Layer", 60) : Me.CodesList.Columns.Add("File", 60) : Me.CodesList.Columns.Add("Color", 40)
        Me.Label1.Location = New System.Drawing.Point(8, 197) : Me.Label1.Size = New System.Drawing.Size(60, 16) : Me.Label1.Text = "Code"
        Me.Code.Location = New System.Drawing.Point(70, 194) : Me.Code.Size = New System.Drawing.Size(138, 20) : Me.Code.MaxLength = 12
        Me.Label2.Location = New System.Drawing.Point(8, 221) : Me.Label2.Size = New System.Drawing.Size(60, 16) : Me.Label2.Text = "Block"
        Me.Block.Location = New System.Drawing.Point(70, 218) : Me.Block.Size = New System.Drawing.Size(138, 20) : Me.Block.MaxLength = 20
        Me.Label3.Location = New System.Drawing.Point(8, 245) : Me.Label3.Size = New System.Drawing.Size(60, 16) : Me.Label3.Text = "Layer"
        Me.Layer.Location = New System.Drawing.Point(70, 242) : Me.Layer.Size = New System.Drawing.Size(138, 20) : Me.Layer.MaxLength = 20
        Me.Label4.Location = New System.Drawing.Point(8, 269) : Me.Label4.Size = New System.Drawing.Size(60, 16) : Me.Label4.Text = "File"
        Me.FileN.Location = New System.Drawing.Point(70, 266) : Me.FileN.Size = New System.Drawing.Size(138, 20) : Me.FileN.MaxLength = 40
        Me.Label5.Location = New System.Drawing.Point(8, 293) : Me.Label5.Size = New System.Drawing.Size(60, 16) : Me.Label5.Text = "Color"
        Me.Color.Location = New System.Drawing.Point(70, 290) : Me.Color.Size = New System.Drawing.Size(138, 20)
        Me.SetCode.Location = New System.Drawing.Point(8, 318) : Me.SetCode.Size = New System.Drawing.Size(96, 26) : Me.SetCode.Text = "Set code"
        Me.EraseCode.Location = New System.Drawing.Point(112, 318) : Me.EraseCode.Size = New System.Drawing.Size(96, 26) : Me.EraseCode.Text = "Erase code"
        Me.Save.Location = New System.Drawing.Point(8, 350) : Me.Save.Size = New System.Drawing.Size(96, 26) : Me.Save.Text = "Save"
        Me.btnClose.Location = New System.Drawing.Point(112, 350) : Me.btnClose.Size = New System.Drawing.Size(96, 26) : Me.btnClose.Text = "Close"
        Me.ClientSize = New System.Drawing.Size(216, 384)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.CodesList, Me.Label1, Me.Code, Me.Label2, Me.Block, Me.Label3, Me.Layer, Me.Label4, Me.FileN, Me.Label5, Me.Color, Me.SetCode, Me.EraseCode, Me.Save, Me.btnClose})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "CodesA"
        Me.ShowInTaskbar = False
        Me.Text = "Codes"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
