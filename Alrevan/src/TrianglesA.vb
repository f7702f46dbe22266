Option Strict Off
Option Explicit On

''' <summary>
''' Triangles Earthworks: the cut and fill of each triangle of the design surface (.dor/.dri)
''' against the topography under its corners (DLL3 on .cor/.tri), with dH added to the design,
''' inside the general earthworks border (.br1; none: everything). Each triangle's volumes come
''' from eworks.triangle1. Apply writes the report (project.erp) shown in the report window and
''' draws the triangles and their numbers on the TrianglesEW layer; Locate table draws the report
''' on TrianglesEWtable. Triangles with a corner outside the topography are listed apart.
''' </summary>
Partial Friend Class TrianglesA

    Private bx(), by() As Double, bn As Integer

    Private Sub TrianglesA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        bn = 0
        Dim f As Integer = FreeFile()
        Try
            FileOpen(f, project & ".br1", OpenMode.Input)
            Input(f, bn)
            ReDim bx(bn), by(bn)
            Dim name As String = ""
            For i As Integer = 1 To bn
                Input(f, bx(i)) : Input(f, by(i)) : Input(f, name)
            Next
        Catch ex As Exception
            bn = 0
        Finally
            FileClose(f)
        End Try
        If bn < 3 Then bn = 0
        Borderlabel.Text = convertstring("Border", p.lang) & ": " & If(bn = 0, convertstring("Extents", p.lang), CStr(bn))
    End Sub

    Private Function Row(ByVal num As String, ByVal pts As String, ByVal ParamArray v() As Double) As String
        Dim s As String = "|" & num.PadLeft(4) & " | " & Strings.Left(pts & Space(14), 14) & "|"
        For Each x As Double In v
            s &= makestring(x, False).PadLeft(9) & "|"
        Next
        Return s
    End Function

    Private Sub reportbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles reportbutton.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim x(), y() As Double, z() As Single, t1(), t2(), t3() As Integer, np, nt As Object
        ReadFromFiles(x, y, z, t1, t2, t3, project & ".dor", project & ".dri", np, nt)
        If nt = 0 Or Not IO.File.Exists(project & ".cor") Then
            MsgBox(convertstring("No report has been computed", p.lang), MsgBoxStyle.Information, AppVerName)
            Exit Sub
        End If
        Cursor.Current = Cursors.WaitCursor
        Dim topo As Integer = CreateDll3()
        LoadDataAndCreateCellsDll3(topo, project & ".cor", project & ".tri")
        Dim up As Double = PortVal(dH.Text)
        Dim lines As New List(Of String), outside As New List(Of String)
        Dim head As String = Row("#", convertstring("Points", p.lang)).TrimEnd("|"c) & "|  Area   | Area 3D | Cut area| Cut vol.|Fill area|Fill vol.|"
        lines.AddRange({"", "  " & convertstring("Triangles earthworks report", p.lang), "", head, ""})
        Dim sum(5) As Double, n As Integer
        Dim layer As Short = LayersName.Item("TrianglesEW")
        Dim ln As String = "LAYER" & Trim(Str(layer))
        Dim sc As Single = If(layersScaleIndex(layer) < 1, scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom), scale_c(layersScaleIndex(layer)))
        Dxftable(layer)
        FileClose(1)
        FileOpen(1, project & ".l" & Trim(Str(layer)), OpenMode.Append)
        For k As Integer = 1 To nt
            Dim v() As Integer = {t1(k), t2(k), t3(k)}
            Dim cx As Double = (x(v(0)) + x(v(1)) + x(v(2))) / 3, cy As Double = (y(v(0)) + y(v(1)) + y(v(2))) / 3
            If bn > 0 AndAlso Not Contours2.InsidePolygon(cx, cy, bx, by, bn) Then Continue For
            Dim zd(2), h(2) As Double, inside As Boolean = True
            For c As Integer = 0 To 2
                zd(c) = z(v(c)) / 100 + lh + up
                Dim zt As Single = GetHeightDll3(topo, x(v(c)), y(v(c)), 0, 0, 0)
                If zt = -99999.99F Then inside = False
                h(c) = zd(c) - (zt / 100 + lh)
            Next
            Dim area As Double = Math.Abs((x(v(1)) - x(v(0))) * (y(v(2)) - y(v(0))) - (x(v(2)) - x(v(0))) * (y(v(1)) - y(v(0)))) / 2
            n += 1
            Dim pts As String = v(0) & "," & v(1) & "," & v(2)
            If Not inside Then
                outside.Add(Row(CStr(n), pts, area).TrimEnd("|"c) & "| " & convertstring("Out of topography range", p.lang))
                Continue For
            End If
            Dim cut, fill, afill, acut, a3d As Double
            triangle1(area, x(v(0)), y(v(0)), zd(0), h(0), x(v(1)), y(v(1)), zd(1), h(1), x(v(2)), y(v(2)), zd(2), h(2), cut, fill, afill, acut, a3d)
            Dim r() As Double = {area, a3d, acut, cut, afill, fill}
            For c As Integer = 0 To 5
                sum(c) += r(c)
            Next
            lines.Add(Row(CStr(n), pts, r))
            For c As Integer = 0 To 2
                makeline(x(v(c)), y(v(c)), x(v((c + 1) Mod 3)), y(v((c + 1) Mod 3)), ln)
            Next
            makerotgridtext(cx, cy, sc * 0.004, 0, CStr(n), ln, 1, "ALREVANMAIN")
        Next
        DestroyDll3(topo)
        PrintLine(1, "0") : PrintLine(1, "ENDSEC") : PrintLine(1, "0") : PrintLine(1, "EOF")
        FileClose(1)
        lines.Add("")
        lines.Add(Row("", convertstring("Total", p.lang), sum))
        If outside.Count > 0 Then lines.Add("") : lines.AddRange(outside)
        lines.Add("")
        lines.Add("***")
        IO.File.WriteAllLines(project & ".erp", lines.ToArray())
        isLayerOn(layer) = 1 : cil(layer) = True
        ACADrefresh("")
        Cursor.Current = Cursors.Default
        If Not dosntload("greport") Then greport.Close()
        loader = Tri_report
        greport.Text = convertstring("Triangles earthworks report", p.lang)
        Compatibility.VB6.Support.ShowForm(greport, 0, Me)
    End Sub

    ''' <summary>The report of the last Apply as a table at a picked point.</summary>
    Private Sub Locate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Locate.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        If Not IO.File.Exists(project & ".erp") Then
            MsgBox(convertstring("No report has been computed", p.lang), MsgBoxStyle.Information, "Error message")
            Exit Sub
        End If
        Dim rows() As String = IO.File.ReadAllLines(project & ".erp")
        Dim layer As Short = LayersName.Item("TrianglesEW")
        Dim sc As Single = If(layersScaleIndex(layer) < 1, scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom), scale_c(layersScaleIndex(layer)))
        tabh = rows.Length * sc * 0.006
        tabw = (rows(Math.Min(3, rows.Length - 1)).Length + 4) * sc * 0.004
        If a14tablepick(tabX, tabY) Then ewgrid_dxftable(LayersName.Item("TrianglesEWtable"), rows.Length)
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Close()
    End Sub
End Class
