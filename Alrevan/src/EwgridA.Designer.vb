<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EwgridA
    Inherits System.Windows.Forms.Form

    Public WithEvents BFX As New TextBox
    Public WithEvents BFY As New TextBox
    Public WithEvents BSX As New TextBox
    Public WithEvents BSY As New TextBox
    Public WithEvents ECX As New TextBox
    Public WithEvents ECY As New TextBox
    Public WithEvents Xsteps As New TextBox
    Public WithEvents Ysteps As New TextBox
    Public WithEvents stcut As New TextBox
    Public WithEvents stfill As New TextBox
    Public WithEvents NewSys As New CheckBox
    Public WithEvents Modebox As New ListBox
    Public WithEvents reportbutton As New Button
    Public WithEvents Locate As New Button
    Public WithEvents Exitbutton As New Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>A caption and the two boxes of a row.</summary>
    Private Sub Row(ByVal Caption As String, ByVal Top As Integer, ByVal a As TextBox, ByVal aName As String, ByVal b As TextBox, ByVal bName As String)
        Dim l As New Label
        l.Text = Caption : l.SetBounds(4, Top + 3, 96, 16)
        a.Name = aName : a.SetBounds(102, Top, 74, 20)
        b.Name = bName : b.SetBounds(180, Top, 74, 20)
        Controls.AddRange(New Control() {l, a, b})
    End Sub

    Private Sub InitializeComponent()
        Row("Base first X/Y", 6, BFX, "BFX", BFY, "BFY")
        Row("Base second X/Y", 30, BSX, "BSX", BSY, "BSY")
        Row("Width point X/Y", 54, ECX, "ECX", ECY, "ECY")
        Row("Grid steps X/Y", 84, Xsteps, "Xsteps", Ysteps, "Ysteps")
        Row("Step cut/fill", 108, stcut, "stcut", stfill, "stfill")
        NewSys.Name = "NewSys" : NewSys.Text = "Use accurate system" : NewSys.SetBounds(4, 134, 250, 20)
        Modebox.Name = "Modebox" : Modebox.Items.AddRange(New Object() {"", "Select polyline"}) : Modebox.SetBounds(4, 158, 250, 34)
        reportbutton.Text = "Apply" : reportbutton.SetBounds(4, 198, 80, 24)
        Locate.Text = "Locate table" : Locate.SetBounds(88, 198, 86, 24)
        Exitbutton.Text = "Exit" : Exitbutton.SetBounds(178, 198, 76, 24)
        Controls.AddRange(New Control() {NewSys, Modebox, reportbutton, Locate, Exitbutton})
        ClientSize = New Size(258, 228)
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        Name = "EwgridA"
        Text = "Earthworks Grid"
    End Sub
End Class
