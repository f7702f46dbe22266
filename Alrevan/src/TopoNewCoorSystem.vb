Option Strict Off
Option Explicit On

''' <summary>
''' New coordinates system: the topography points are moved by the shift (dx, dy) of a
''' coordinate system chosen from the project's CoordSystem table.
''' </summary>
Friend Class TopoNewCoorSystem

    Private Names() As String
    Private dx(), dy() As Double
    Private nums As Short

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub TopoNewCoorSystem_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        TopographySurface.GetCoordSystems(Names, dx, dy, nums)
        For n As Integer = 1 To nums
            SysList.Items.Add(Names(n))
        Next
        If nums > 0 Then SysList.Enabled = True : SysList.SelectedIndex = 0
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        If nums > 0 And SysList.SelectedIndex >= 0 Then TopographySurface.ConvertToNewCoordSystem(dx(SysList.SelectedIndex + 1), dy(SysList.SelectedIndex + 1))
        Close()
    End Sub

    Private Sub Cancelbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancelbutton.Click
        Close()
    End Sub

End Class
