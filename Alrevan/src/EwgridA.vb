Option Strict Off
Option Explicit On

''' <summary>
''' Earthworks Grid: a grid of Xsteps by Ysteps cells on the rectangle that the base line (base
''' first to base second point) and the width point span. Apply draws it with the topography and
''' design levels, their differences and each cell's cut and fill (earthworkgrid.CreateGridDxf),
''' and with volumes on, the report (grid_report) in the report window. Locate table draws the
''' report as a table. Select polyline takes the grid's three points from a drawn polyline.
''' </summary>
Partial Friend Class EwgridA

    Private Sub EwgridA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Xsteps.Text = p.ewgrx
        Ysteps.Text = p.ewgry
        Modebox.SelectedIndex = 0
    End Sub

    Private Sub EwgridA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        p.ewgrx = PortVal(Xsteps.Text)
        p.ewgry = PortVal(Ysteps.Text)
        generalParam.writeparameters(p)
    End Sub

    Private Sub reportbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles reportbutton.Click
        Modebox.SelectedIndex = 0
        Dim noborder As bordertype
        CreateGridDxf(0, noborder)
    End Sub

    ''' <summary>The grid report of the last Apply (project.erp) as a table at a picked point.</summary>
    Private Sub Locate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Locate.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        If Not IO.File.Exists(project & ".erp") Then
            MsgBox(convertstring("No report has been computed", p.lang), MsgBoxStyle.Information, "Error message")
            Exit Sub
        End If
        Dim rows As Integer = IO.File.ReadAllLines(project & ".erp").Length
        Dim sc As Single
        If layersScaleIndex(LayersName.Item("GridEW")) < 1 Then
            sc = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
        Else
            sc = scale_c(layersScaleIndex(LayersName.Item("GridEW")))
        End If
        tabh = rows * 0.006 * sc
        tabw = 77 * 0.004 * sc
        If a14tablepick(tabX, tabY) Then GridDxf(LayersName.Item("EWtable"))
    End Sub

    Private Sub Modebox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Modebox.SelectedIndexChanged
        If Modebox.SelectedIndex <> 1 Then Exit Sub
        Dim x(10), y(10) As Double, h(10) As Single
        Dim code() As Short = {-4, 0, 0, -4}
        Dim value() As Object = {"<or", "LWPOLYLINE", "POLYLINE", "or>"}
        RestoreACADWindow(100)
        AcadCommands.AcadCommnadsMode.CommandSelectMode(AcadCommands.ParentControlType.earthworksGrid, x, y, h, lastx, lasty, False, code, value)
    End Sub

    ''' <summary>The first three vertices of the selected polyline: base first, base second, width point.</summary>
    Sub UpdateSelectMode(ByVal pselection As Object, ByVal closepoly As Boolean)
        Dim x(), y() As Double, h() As Single, n As Short
        Try
            AcadCommands.UpdateSelectModeGeneric(pselection, closepoly, x, y, h, n)
            If n >= 3 Then
                BFX.Text = makestring(x(1), False) : BFY.Text = makestring(y(1), False)
                BSX.Text = makestring(x(2), False) : BSY.Text = makestring(y(2), False)
                ECX.Text = makestring(x(3), False) : ECY.Text = makestring(y(3), False)
            End If
        Catch ex As Exception
        End Try
        Modebox.SelectedIndex = 0
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Close()
    End Sub
End Class
