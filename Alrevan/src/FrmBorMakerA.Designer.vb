<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBorMakerA
    Inherits System.Windows.Forms.Form

    Public WithEvents borlist As New ListBox
    Public WithEvents Addbutton As New Button
    Public WithEvents Deletebutton As New Button
    Public WithEvents reportbutton As New Button
    Public WithEvents Exitbutton As New Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        borlist.SelectionMode = SelectionMode.MultiExtended : borlist.SetBounds(4, 4, 250, 108)
        Addbutton.Text = "Add" : Addbutton.SetBounds(4, 118, 60, 24)
        Deletebutton.Text = "Delete" : Deletebutton.SetBounds(66, 118, 60, 24)
        reportbutton.Text = "Apply" : reportbutton.SetBounds(128, 118, 60, 24)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(194, 118, 60, 24)
        Controls.AddRange(New Control() {borlist, Addbutton, Deletebutton, reportbutton, Exitbutton})
        ClientSize = New Size(258, 148)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "FrmBorMakerA"
        Text = "Frames Maker"
    End Sub
End Class
