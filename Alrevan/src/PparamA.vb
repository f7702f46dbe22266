Option Strict Off
Option Explicit On

''' <summary>
''' Project Parameters: the project's file and the earthworks grid its surfaces were built on
''' (the .par header: cell sizes, origin, base level, nodes), with the point counts.
''' </summary>
Partial Friend Class PparamA

    Private Sub PparamA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim items(,) As Object = {{"Project", trueproject}, {"Grid cell X", di}, {"Grid cell Y", dj}, {"Grid origin X", lx}, {"Grid origin Y", ly},
            {"Base level", lh}, {"Grid nodes X", Nx + 1}, {"Grid nodes Y", ny + 1},
            {"Topo. points", If(Tpontslist Is Nothing, 0, Tpontslist.Where(Function(k) k.name <> "").Count())}, {"Design points", If(Dpontslist Is Nothing, 0, Dpontslist.Where(Function(k) k.name <> "").Count())}}
        Values.Items.Clear()
        For i As Integer = 0 To items.GetUpperBound(0)
            Values.Items.Add(Strings.Left(convertstring(items(i, 0), p.lang) & Space(15), 15) & " " & CStr(items(i, 1)))
        Next
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Close()
    End Sub
End Class
