Option Strict Off
Option Explicit On

''' <summary>
''' 3D view of the topography or design surface: the view picture (a plain stand-in, no
''' renderer) shows the surface's triangles over the drawing area.
''' </summary>
Friend Class D3viewA

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub View_Click(ByVal sender As Object, ByVal e As EventArgs) Handles View.Click
        Dim layer As Short = LayersName(If(Design.Checked, "Designtriangles", "Topotriangles"))
        Dim file As String = project & ".l" & Trim(Str(layer))
        If Dir(file) = "" Then
            Dim p As GeneralParameters.Parameters
            generalParam.readparameters(p)
            MsgBox(convertstring("No topography has been computed", p.lang), MsgBoxStyle.Information)
            Exit Sub
        End If
        d3viewpic.Show()
        d3viewpic.ShowSurface(file)
        ew.CommandBarsMain_ResizeEvent(Nothing, New EventArgs())
    End Sub

    Private Sub D3viewA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If Not dosntload("d3viewpic") Then d3viewpic.Close()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close_Pane()
        Close()
    End Sub

End Class
