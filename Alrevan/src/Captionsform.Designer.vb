<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Captionsform
    Inherits System.Windows.Forms.Form

    ''' <summary>The caption lines: title, two company lines, report producer, project name, three more.</summary>
    Public Lines() As TextBox = {New TextBox, New TextBox, New TextBox, New TextBox, New TextBox, New TextBox, New TextBox, New TextBox}
    Public WithEvents okbutton As New Button
    Public WithEvents cancelbutton As New Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim captions() As String = {"Title", "Company", "", "Report producer", "Project name", "", "", ""}
        For i As Integer = 0 To 7
            Dim l As New Label
            l.Text = captions(i) : l.SetBounds(4, 9 + i * 26, 110, 16)
            Lines(i).SetBounds(118, 6 + i * 26, 300, 20)
            Controls.AddRange(New Control() {l, Lines(i)})
        Next
        okbutton.Text = "OK" : okbutton.SetBounds(118, 218, 80, 24)
        cancelbutton.Text = "Cancel" : cancelbutton.SetBounds(338, 218, 80, 24)
        Controls.AddRange(New Control() {okbutton, cancelbutton})
        AcceptButton = okbutton : CancelButton = cancelbutton
        ClientSize = New Size(424, 248)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        ShowInTaskbar = False
        StartPosition = FormStartPosition.CenterParent
        Name = "Captionsform"
        Text = "Caption"
    End Sub
End Class
