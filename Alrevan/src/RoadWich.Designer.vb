<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class RoadWich
    Inherits System.Windows.Forms.Form
    Private components As System.ComponentModel.IContainer
    Public WithEvents Which As System.Windows.Forms.ComboBox
    Public WithEvents WhichInter As System.Windows.Forms.ComboBox
    Public WithEvents WhichRamps As System.Windows.Forms.ComboBox
    Public WithEvents Longs As System.Windows.Forms.ComboBox
    Public WithEvents WhichLong As System.Windows.Forms.ComboBox
    Public WithEvents WhichWall2 As System.Windows.Forms.ComboBox
    Public WithEvents cmbWallScan As System.Windows.Forms.ComboBox
    Public WithEvents okbutton As System.Windows.Forms.Button
    Public WithEvents Exitbutton As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Which = Cmb("Which") : Me.WhichInter = Cmb("WhichInter") : Me.WhichRamps = Cmb("WhichRamps")
        Me.Longs = Cmb("Longs") : Me.WhichLong = Cmb("WhichLong") : Me.WhichWall2 = Cmb("WhichWall2") : Me.cmbWallScan = Cmb("cmbWallScan")
        Me.okbutton = New System.Windows.Forms.Button() With {.Name = "okbutton", .Text = "OK", .Location = New System.Drawing.Point(30, 44), .Size = New System.Drawing.Size(80, 26)}
        Me.Exitbutton = New System.Windows.Forms.Button() With {.Name = "Exitbutton", .Text = "Cancel", .Location = New System.Drawing.Point(130, 44), .Size = New System.Drawing.Size(80, 26)}
        Me.Controls.Add(Me.okbutton)
        Me.Controls.Add(Me.Exitbutton)
        Me.AcceptButton = Me.okbutton
        Me.CancelButton = Me.Exitbutton
        Me.ClientSize = New System.Drawing.Size(240, 80)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Name = "RoadWich"
        Me.Text = "Select table"
        Me.ResumeLayout(False)
    End Sub

    Private Function Cmb(ByVal n As String) As System.Windows.Forms.ComboBox
        Cmb = New System.Windows.Forms.ComboBox() With {.Name = n, .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New System.Drawing.Point(10, 10), .Size = New System.Drawing.Size(220, 21)}
        Me.Controls.Add(Cmb)
    End Function
End Class
