Partial Friend Class Pipes_horizontalA
    Inherits System.Windows.Forms.Form

    ''' <summary>Enter in the cable manholes grid inserts an empty row, as in the manholes grid.</summary>
    Private Sub Cablemanholes_KeyPressEvent(ByVal sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles Cablemanholes.KeyPressEvent
        Dim KeyAscii As Short = e.keyAscii
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            If Cablemanholes.row = Cablemanholes.Rows - 1 Then
                Cablemanholes.AddItem("", 0)
                Cablemanholes.row = Cablemanholes.row + 1
            Else
                Cablemanholes.AddItem("", Cablemanholes.row)
            End If
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Clears the grid shown for the pipeline (cable route, cable manholes, their sizes or the
    ''' manholes) after confirmation: the header and one blank row remain.
    ''' </summary>
    Private Sub Clearallbutton_Click()
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        If MsgBox(MODULE11.convertstring("About to erase all table data. Do you want to continue?", p.lang), MsgBoxStyle.OkCancel, MODULE11.AppVerName) <> MsgBoxResult.Ok Then Exit Sub
        Dim g As SDFGrid.SDFlexGrid
        Select Case If(Combo2.Visible, Combo2.SelectedIndex, -1)
            Case 0 : g = GridRoad
            Case 1 : g = Cablemanholes
            Case 2 : g = ManholesGrid
            Case Else : g = listmanholes
        End Select
        g.Rows = 1
        g.Rows = 2
    End Sub

    ''' <summary>
    ''' The station on the pipeline of a point (x, y; Nothing: the point picked last): the nearest
    ''' point of the manholes' line, when it lies within dist. dist returns the station and sid the
    ''' segment (1 the first), or 0 when the line is farther than dist.
    ''' </summary>
    Private Sub OnPipeline(ByVal pipeName As String, ByVal x As Object, ByVal y As Object, ByRef dist As Single, ByRef sid As Short)
        Dim px As Double = If(x Is Nothing, PickPoint.PickedX, CDbl(x)), py As Double = If(y Is Nothing, PickPoint.PickedY, CDbl(y))
        Dim rs As DAO.Recordset = pipes.ManholeRows(pipes.pipesdb, pipes.GetpipesID(pipes.pipesdb, pipeName))
        Dim X1(), Y1() As Double, st() As Single, n As Short
        ReDim X1(rs.RecordCount), Y1(rs.RecordCount), st(rs.RecordCount)
        Do While Not rs.EOF
            n += 1
            X1(n) = pipes.Nz(rs.Fields("manholes_x").Value, 0) : Y1(n) = pipes.Nz(rs.Fields("manholes_y").Value, 0) : st(n) = pipes.Nz(rs.Fields("manholes_st").Value, 0)
            rs.MoveNext()
        Loop
        rs.Close()
        sid = 0
        Dim best As Double = dist
        For i As Integer = 1 To n - 1
            Dim dx As Double = X1(i + 1) - X1(i), dy As Double = Y1(i + 1) - Y1(i), l2 As Double = dx * dx + dy * dy
            Dim t As Double = If(l2 = 0, 0, Math.Max(0, Math.Min(1, ((px - X1(i)) * dx + (py - Y1(i)) * dy) / l2)))
            Dim d As Double = Math.Sqrt((X1(i) + t * dx - px) ^ 2 + (Y1(i) + t * dy - py) ^ 2)
            If d <= best Then best = d : sid = i : dist = st(i) + t * (st(i + 1) - st(i))
        Next
    End Sub

    ''' <summary>Shows a line through the points 1..n in the drawing (mode 0: in red).</summary>
    Private Sub showpolyline(ByVal X() As Double, ByVal Y() As Double, ByVal n As Short, ByVal mode As Short)
        Dim pts As New List(Of Double)
        For i As Integer = 1 To n
            pts.Add(X(i)) : pts.Add(Y(i))
        Next
        If pts.Count < 4 Then Exit Sub
        Dim pl As Object = MODULE11.acadapp.ActiveDocument.ModelSpace.AddLightWeightPolyline(pts.ToArray)
        If mode = 0 Then pl.Color = 1
        MODULE11.acadapp.ActiveDocument.Regen(0)
    End Sub

End Class
