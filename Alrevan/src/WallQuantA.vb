Option Strict Off
Option Explicit On

''' <summary>
''' The Walls-Quantities pane: for each typical range of the chosen wall (&lt;wall&gt;WALLnames),
''' its length, mean height (walldata top - base), face area (the height summed along the wall)
''' and concrete: the section of the typical (fill zone, or cut zone when the fill zone has no
''' footing) summed along the wall - footing b x c and the stem on it, a wide at the top and
''' widening down by its batters S1:1 and S2:1 over the height above the footing - with the
''' totals in the last row.
''' </summary>
Partial Friend Class WallQuantA
    Inherits System.Windows.Forms.Form
    Private Loading As Boolean

    Private Sub WallQuantA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        Loading = True
        ROADS.RodOpen()
        CreateWallDB()
        For Each n As String In GetWallsDisplayNames()
            If n <> "" Then Wallselect.Items.Add(n)
        Next
        Loading = False
        If Wallselect.Items.Count > 0 Then Wallselect.SelectedIndex = IIf(CurrentWall >= 0 And CurrentWall < Wallselect.Items.Count, CurrentWall, 0)
        Exit Sub
L0:
        Loading = False
        Err.Clear()
    End Sub

    Private Sub Wallselect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Wallselect.SelectedIndexChanged
        Dim rd, id, tp, ix, v As Object
        If Loading Or Wallselect.SelectedIndex < 0 Then Exit Sub
        GetWallGlobal(Wallselect.Text, rd, id, tp, ix, v)
        SpecialValue = id
        CurrentWall = Wallselect.SelectedIndex
        Compute()
    End Sub

    ''' <summary>The concrete section of a wall h high (footing and stem).</summary>
    Private Function SectionArea(ByVal h As Double, ByVal a As Double, ByVal b As Double, ByVal c As Double, ByVal s1 As Double, ByVal s2 As Double) As Double
        Dim hs As Double = Math.Max(0, h - c)
        Return b * c + hs * (2 * a + If(s1 > 0, hs / s1, 0) + If(s2 > 0, hs / s2, 0)) / 2
    End Function

    ''' <summary>Fills the grid with the quantities of the current wall.</summary>
    Public Sub Compute()
        Dim tl, ta, tv As Double
        QuantGrid.Rows = 1
        Try
            Dim pts As New List(Of Double)
            Dim qd As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pWall Text; select st from walldata where road=[pWall]")
            qd.Parameters("pWall").Value = SpecialValue
            Dim rs As DAO.Recordset = qd.OpenRecordset()
            Do While Not rs.EOF
                If IsNumeric(rs.Fields(0).Value & "") Then pts.Add(PortVal(rs.Fields(0).Value & ""))
                rs.MoveNext()
            Loop
            If Not FindDbTable(SpecialValue & "WALLnames", "") Then Exit Try
            rs = db.OpenRecordset("select * from " & SpecialValue & "WALLnames order by indexput")
            Do While Not rs.EOF
                Dim s1 As Double = PortVal(rs.Fields("st").Value & ""), s2 As Double = PortVal(rs.Fields("st2").Value & "")
                Dim id As String = rs.Fields("secindex").Value & ""
                rs.MoveNext()
                If s2 <= s1 Then Continue Do
                Dim a(4), b(4), c(4), d(4), e(4), h(4), m(4), p(4) As String, g1(4), g2(4), g3(4) As Single
                GetWall3(a, b, c, d, e, g1, g2, g3, h, m, p, id)
                Dim z As Integer = If(Val(b(1) & "") > 0, 1, 2)
                Dim brk As New List(Of Double) From {s1, s2}
                For Each s As Double In pts
                    If s > s1 And s < s2 Then brk.Add(s)
                Next
                brk.Sort()
                Dim area, vol As Double
                For k As Integer = 0 To brk.Count - 2
                    Dim x0 As Double = brk(k), x1 As Double = brk(k + 1)
                    Dim h0 As Double = WallHeightAt(SpecialValue, x0), h1 As Double = WallHeightAt(SpecialValue, x1), hm As Double = (h0 + h1) / 2
                    area += (h0 + h1) / 2 * (x1 - x0)
                    vol += (x1 - x0) / 6 * (SectionArea(h0, Val(a(z) & ""), Val(b(z) & ""), Val(c(z) & ""), g1(z), g2(z)) + 4 * SectionArea(hm, Val(a(z) & ""), Val(b(z) & ""), Val(c(z) & ""), g1(z), g2(z)) + SectionArea(h1, Val(a(z) & ""), Val(b(z) & ""), Val(c(z) & ""), g1(z), g2(z)))
                Next
                QuantGrid.AddItem(id & vbTab & makestring(s1, False) & vbTab & makestring(s2, False) & vbTab & makestring(s2 - s1, False) & vbTab & makestring(area / (s2 - s1), False) & vbTab & makestring(area, False) & vbTab & makestring(vol, False))
                tl += s2 - s1 : ta += area : tv += vol
            Loop
        Catch
        End Try
        QuantGrid.AddItem("Total" & vbTab & vbTab & vbTab & makestring(tl, False) & vbTab & vbTab & makestring(ta, False) & vbTab & makestring(tv, False))
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class
