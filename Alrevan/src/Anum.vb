Option Strict Off
Option Explicit On

''' <summary>
''' Auto numbers: the points of the coordinates pane (sender "Topo" or "Design"), all or the
''' selected lines only, are renamed First number, First number + Step, ... in list order.
''' </summary>
Friend Class Anum

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Anum_Load(ByVal eventSender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SelectedOnly.Checked = surfaceFrm IsNot Nothing AndAlso surfaceFrm.BlockMode = 1
    End Sub

    Private Sub OK_Click(ByVal eventSender As Object, ByVal e As EventArgs) Handles OK.Click
        Dim points = If(sender.Text = "Design", Dpontslist, Tpontslist)
        Dim number As Double = Val(FromNumber.Text), stp As Double = If(Val(StepNumber.Text) = 0, 1, Val(StepNumber.Text))
        For i As Integer = 0 To points.Count - 1
            If SelectedOnly.Checked AndAlso Not surfaceFrm.isRowItemSelected(i) Then Continue For
            CoorFindFromList(points(i))
            If findx = -5000.555 Or findY = -5000.555 Then Continue For
            surfaceFrm.UpdatePointsListAndCoorList(i, CStr(number), findx, findY, If(findh = -5000, -999, findh), gCOD)
            number += stp
        Next
        cil(LayersName(If(sender.Text = "Design", "Designpointsnames", "Topopointsnames"))) = True
        Close()
    End Sub

    Private Sub Cancel_Click(ByVal eventSender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

End Class
