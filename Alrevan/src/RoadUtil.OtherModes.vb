Option Strict Off
Option Explicit On

''' <summary>
''' The section and profile modes of the road utilities window, all on the lines of the layer
''' chosen in LayerList: "roadutil" takes the road's sections' limits from the layer (roadslist
''' Bylayer, Layer); "attachlines" attaches every section's design (or structure) edge to the
''' layer's lines; "attachditch" attaches the left or right ditch to them; "roadverutil" adds to
''' the profile's utilities the layer's lines that cross the centre line.
''' </summary>
Partial Friend Class RoadUtil
    Inherits System.Windows.Forms.Form

    Private SideList As ComboBox

    Private Sub OtherModeLoad(ByVal mode As String)
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Text = convertstring(Select1(mode, "Get references by layers", "Attach Lines to Roads", "Attach ditch to line", "Utilities crossing the road"), p.lang)
        On Error Resume Next
        For Each l As Object In acadapp.ActiveDocument.Layers
            LayerList.Items.Add(l.Name)
        Next
        If LayerList.Items.Count > 0 Then LayerList.SelectedIndex = 0
        If mode = "attachditch" Or mode = "attachlines" Then
            SideList = New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(8, 40), .Size = New Size(56, 24)}
            If mode = "attachditch" Then SideList.Items.AddRange({"Left", "Right"}) Else SideList.Items.AddRange({"Design", "Structure"})
            SideList.SelectedIndex = 0
            Controls.Add(SideList)
        End If
    End Sub

    Private Shared Function Select1(ByVal mode As String, ByVal a As String, ByVal b As String, ByVal c As String, ByVal d As String) As String
        Return If(mode = "attachlines", b, If(mode = "attachditch", c, If(mode = "roadverutil", d, a)))
    End Function

    Private Sub OtherModeOk(ByVal mode As String)
        If LayerList.Text = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim lines() As RoadEXTRAC.Rline = RoadSect.LayerLines(LayerList.Text)
            Select Case mode
                Case "roadutil"
                    Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pL Text, pR Text; update roadslist set Bylayer=1, Layer=[pL] where road=[pR]")
                    q.Parameters(0).Value = LayerList.Text : q.Parameters(1).Value = Globalvalue : q.Execute()
                Case "attachditch"
                    Dim n As Short = UBound(lines)
                    AttachDitchtoLine(Globalvalue, lines, n, CShort(SideList.SelectedIndex + 1), False)
                Case "attachlines"
                    AttachLines(lines, CShort(SideList.SelectedIndex))
                Case "roadverutil"
                    UtilitiesCrossing(lines)
            End Select
        Catch
        End Try
        Cursor.Current = Cursors.Default
        Close()
    End Sub

    ''' <summary>Each section's design (w 0) or structure (1) edges attached to the lines they cross (dikurAttach2), and the sections marked for update.</summary>
    Private Shared Sub AttachLines(ByVal lines() As RoadEXTRAC.Rline, ByVal w As Short)
        Dim nm() As String, st() As Single, n As Short
        SectArray(Globalvalue, nm, st, n, False)
        For i As Integer = 1 To n
            Dim xh(80), h(80) As Single, fl, fr As Short
            For k As Integer = 1 To UBound(lines)
                dikurAttach2(st(i), xh, h, 0, lines(k), fl, fr, 0, 0, w)
            Next
        Next
        db.Execute("update [" & Globalvalue & "names] set updatesect=True")
    End Sub

    ''' <summary>The layer's lines crossing the centre line added to the profile's utilities (station, layer name, level when the line has one).</summary>
    Private Sub UtilitiesCrossing(ByVal lines() As RoadEXTRAC.Rline)
        Dim ip() As String, X(), Y() As Double, c1(), r(), c2() As Single, n As Short
        If Not GEtRoadData(ip, X, Y, c1, r, c2, n, Globalvalue, False, "") Or n < 2 Then Exit Sub
        Dim u() As RoadLongt.Cross_Remark, k As Short
        RoadLongt.GetLongUtilScreen(u, k)
        For Each l As RoadEXTRAC.Rline In lines.Skip(1)
            For j As Integer = 1 To l.num - 1
                Dim ox, oy, tot, s, o, ins As Object
                Dim d As Double = 0
                Do While d <= 1000000
                    RoadCenterLine.OnCenterLine(X, Y, c1, r, c2, n, d, 0, ox, oy, tot)
                    Dim ox2, oy2 As Object
                    RoadCenterLine.OnCenterLine(X, Y, c1, r, c2, n, Math.Min(d + 1, tot), 0, ox2, oy2, tot)
                    Dim ix, iy As Object
                    If RoadCenterLine.LineSegment(ox, oy, ox2, oy2, l.points(j).X, l.points(j).Y, l.points(j + 1).X, l.points(j + 1).Y, ix, iy) Then
                        k += 1
                        ReDim Preserve u(k)
                        u(k).st = makestring(d + Math.Sqrt((ix - ox) ^ 2 + (iy - oy) ^ 2), False)
                        u(k).Name = LayerList.Text
                        u(k).elev = If(l.points(j).Z <> 0, makeC(l.points(j).Z), "")
                    End If
                    If d + 1 >= tot Then Exit Do
                    d += 1
                Loop
            Next
        Next
        RoadLongt.SortLongUtil(u, k)
        RoadLongt.PutLongUtilScreen(u, k)
        RoadLongt.PutLongUtilities(Globalvalue, u, k)
    End Sub
End Class
