Option Strict Off
Option Explicit On

''' <summary>
''' Reservoirs (border and levels kept in .rsv): the capacity of a reservoir, bounded by a selected polyline, at each liquid level
''' from From level to To level every Step: the volume between the level and the surface below
''' it (the design where there is one, else the topography: the second levels of the earthworks
''' grid .g), the water surface area and their ratio, the average depth. Apply writes the report
''' (project.erp) shown in the report window; Locate table draws it on Reservoir_Table.
''' </summary>
Partial Friend Class CapaA

    Private bx(), by() As Double, bn As Short

    ''' <summary>The border and the levels of the last session, kept in the project's .rsv (from, to, step, count, then x, y a point).</summary>
    Private Sub CapaA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Modebox.SelectedIndex = 0
        If Not IO.File.Exists(project & ".rsv") Then Exit Sub
        Dim v() As String = IO.File.ReadAllLines(project & ".rsv")
        If v.Length < 4 OrElse v.Length < 4 + 2 * Val(v(3)) Then Exit Sub
        Fromlevel.Text = v(0) : Tolevel.Text = v(1) : Steplevel.Text = v(2) : bn = Val(v(3))
        ReDim bx(bn), by(bn)
        For i As Integer = 1 To bn
            bx(i) = Val(v(2 + 2 * i)) : by(i) = Val(v(3 + 2 * i))
            Coorlist.Items.Add(makestring(bx(i), False) & "    " & makestring(by(i), False))
        Next
    End Sub

    Private Sub CapaA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim v As New List(Of String) From {Fromlevel.Text, Tolevel.Text, Steplevel.Text, CStr(bn)}
        For i As Integer = 1 To bn
            v.Add(makestring(bx(i), True)) : v.Add(makestring(by(i), True))
        Next
        IO.File.WriteAllLines(project & ".rsv", v.ToArray())
    End Sub

    Private Sub Modebox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Modebox.SelectedIndexChanged
        If Modebox.SelectedIndex <> 1 Then Exit Sub
        Dim x(10), y(10) As Double, h(10) As Single
        Dim code() As Short = {-4, 0, 0, -4}
        Dim value() As Object = {"<or", "LWPOLYLINE", "POLYLINE", "or>"}
        RestoreACADWindow(100)
        AcadCommands.AcadCommnadsMode.CommandSelectMode(AcadCommands.ParentControlType.generalReservoir, x, y, h, lastx, lasty, True, code, value)
    End Sub

    ''' <summary>The vertices of the selected polyline as the reservoir's border.</summary>
    Sub UpdateSelectMode(ByVal pselection As Object, ByVal closepoly As Boolean)
        Try
            Dim h() As Single
            AcadCommands.UpdateSelectModeGeneric(pselection, closepoly, bx, by, h, bn)
            Coorlist.Items.Clear()
            For i As Integer = 1 To bn
                Coorlist.Items.Add(makestring(bx(i), False) & "    " & makestring(by(i), False))
            Next
        Catch ex As Exception
            bn = 0
        End Try
        Modebox.SelectedIndex = 0
    End Sub

    Private Sub reportbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles reportbutton.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim lv1 As Double = PortVal(Fromlevel.Text), lv2 As Double = PortVal(Tolevel.Text), st As Double = PortVal(Steplevel.Text)
        If bn < 3 Or Nx = 0 Or ny = 0 Or st <= 0 Or lv2 < lv1 Or (lv2 - lv1) / st > 1000 Or Not IO.File.Exists(project & ".g") Then
            MsgBox(convertstring("No report has been computed", p.lang), MsgBoxStyle.Information, AppVerName)
            Exit Sub
        End If
        ' The levels of the grid nodes inside the border.
        Dim yes(,) As Short = Nothing, i1, j1, i2, j2 As Short, lev() As Single = Nothing
        rangeR(bx, by, lev, bn, yes, i1, j1, i2, j2)
        Dim levels As New List(Of Double), rec As two_longs
        Dim f As Integer = FreeFile()
        FileOpen(f, project & ".g", OpenMode.Random, , , 8)
        For j As Integer = j1 To j2
            For i As Integer = i1 To i2
                If yes(i, j) <> 1 Then Continue For
                FileGet(f, rec, j * (Nx + 1) + i + 1)
                If rec.first_number > -25100 Then levels.Add(rec.second_number / 100 + lh)
            Next
        Next
        FileClose(f)
        Dim dash As String = New String("-"c, 73)
        Dim lines As New List(Of String) From {"", "| " & convertstring("Capacity report", p.lang), dash,
            "|   | Liquid level    |   Capacity    | Surface area  |  Ave. height    ", dash}
        Dim n As Integer = 0
        For k As Integer = 0 To CInt(Math.Floor((lv2 - lv1) / st + 0.000001))
            Dim level As Double = lv1 + k * st, cap As Double = 0, cnt As Integer = 0
            For Each v As Double In levels
                If v < level Then cap += (level - v) * di * dj : cnt += 1
            Next
            Dim area As Double = cnt * di * dj
            n += 1
            lines.Add("|" & CStr(n).PadLeft(3) & "|" & makestring(level, False).PadLeft(16) & " |" & makestring(cap, False).PadLeft(14) & " |" &
                makestring(area, False).PadLeft(14) & " |" & makestring(If(area > 0, cap / area, 0), False).PadLeft(16) & " |")
        Next
        lines.Add(dash)
        IO.File.WriteAllLines(project & ".erp", lines.ToArray())
        If Not dosntload("greport") Then greport.Close()
        loader = Rsv_report
        greport.Text = convertstring("Capacity report", p.lang)
        Compatibility.VB6.Support.ShowForm(greport, 0, Me)
    End Sub

    ''' <summary>The report of the last Apply as a table at a picked point.</summary>
    Private Sub Locate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Locate.Click
        If Not IO.File.Exists(project & ".erp") Then Exit Sub
        Dim layer As Short = LayersName.Item("Reservoir_Table")
        Dim sc As Single = If(layersScaleIndex(layer) < 1, scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom), scale_c(layersScaleIndex(layer)))
        tabh = IO.File.ReadAllLines(project & ".erp").Length * sc * 0.006
        tabw = 77 * sc * 0.004
        If a14tablepick(tabX, tabY) Then reservoir_dxftable(layer)
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Close()
    End Sub
End Class
