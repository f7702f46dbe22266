Option Strict Off
Option Explicit On

''' <summary>
''' Entry of break line points in the lines panel's grid (row k = point k, a blank row last;
''' column 0 name, 1 radius, 2 the arc mark), drawing a line with its arcs, and the lines report.
''' </summary>
Module BreaklineEntry

    ''' <summary>Erases the point of the grid's current row (the last point when the blank row is current) and closes the gap in the arrays.</summary>
    Public Sub a14erasepoint_grid(ByVal grid As Object, ByRef xs() As Double, ByRef ys() As Double, ByRef hs() As Single, ByRef names() As String, ByRef rads() As Single)
        Dim count As Integer = grid.Rows - 2
        If count < 1 Then Exit Sub
        Dim k As Integer = grid.row
        If k < 1 Or k > count Then k = count
        For j As Integer = k To count - 1
            If xs IsNot Nothing AndAlso j + 1 <= UBound(xs) Then xs(j) = xs(j + 1) : ys(j) = ys(j + 1)
            If hs IsNot Nothing AndAlso j + 1 <= UBound(hs) Then hs(j) = hs(j + 1)
            If names IsNot Nothing AndAlso j + 1 <= UBound(names) Then names(j) = names(j + 1)
            If rads IsNot Nothing AndAlso j + 1 <= UBound(rads) Then rads(j) = rads(j + 1)
        Next
        grid.RemoveItem(k)
    End Sub

    ''' <summary>
    ''' Takes the points of a polyline selected in the drawing into the arrays (from 1) and, named
    ''' "&lt;Noname&gt;", into new grid rows before the blank row. varray receives the polyline's
    ''' coordinates and vpoint its last point. False when nothing is selected.
    ''' </summary>
    Public Function a14selectmodeGridBreak(ByVal grid As Object, ByRef xs() As Double, ByRef ys() As Double, ByRef hs() As Single, ByRef rads() As Single, ByVal closePoly As Boolean, ByRef lastx As Double, ByRef lasty As Double, ByVal flag As Boolean, ByRef varray As Object, ByRef vpoint As Object) As Boolean
        Try
            Dim ss As Object = ACAD_SelectionSet("BREAKSELECT")
            ss.SelectOnScreen()
            If ss.Count = 0 Then Return False
            Dim ent As Object = ss.Item(0)
            Dim c() As Double = CType(ent.Coordinates, Double())
            Dim stride As Integer = If(UCase(ent.ObjectName) = "ACDBPOLYLINE", 2, 3)
            Dim n As Integer = c.Length \ stride
            ReDim xs(n), ys(n), hs(n), rads(n)
            For j As Integer = 1 To n
                xs(j) = c(stride * (j - 1)) : ys(j) = c(stride * (j - 1) + 1)
                hs(j) = If(stride = 3, CSng(c(stride * (j - 1) + 2)), 0)
                grid.AddItem("<Noname>", grid.Rows - 1)
            Next
            lastx = xs(n) : lasty = ys(n)
            varray = c
            vpoint = New Double() {lastx, lasty, hs(n)}
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Draws the line through points 1..n in the drawing: straight pieces, and at a point marked
    ''' as an arc (radius -5000) the arc through it and its neighbours. Mode 1 topography, 2 design.
    ''' </summary>
    Public Sub showpolylinerad(ByVal xs() As Double, ByVal ys() As Double, ByVal rads() As Single, ByVal n As Integer, ByVal mode As Short)
        Try
            Dim space As Object = acadapp.ActiveDocument.ModelSpace
            Dim j As Integer = 1
            Do While j < n
                If j + 1 < n AndAlso rads(j + 1) = -5000 Then
                    Dim cx, cy, r As Double
                    Circle3Points(xs(j), ys(j), xs(j + 1), ys(j + 1), xs(j + 2), ys(j + 2), cx, cy, r)
                    If r > 0 Then
                        Dim a1 = Math.Atan2(ys(j) - cy, xs(j) - cx), a3 = Math.Atan2(ys(j + 2) - cy, xs(j + 2) - cx)
                        Dim ccw As Boolean = (xs(j + 1) - xs(j)) * (ys(j + 2) - ys(j)) - (ys(j + 1) - ys(j)) * (xs(j + 2) - xs(j)) > 0
                        Dim center() As Double = {cx, cy, 0}
                        space.AddArc(center, r, If(ccw, a1, a3), If(ccw, a3, a1))
                        j += 2
                        Continue Do
                    End If
                End If
                space.AddLine(New Double() {xs(j), ys(j), 0}, New Double() {xs(j + 1), ys(j + 1), 0})
                j += 1
            Loop
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The lines report: for each line its number, kind, point count and length, then each point
    ''' (name, east, north, height). Written to the project's report file.
    ''' </summary>
    Public Sub BreakLinesReport(ByVal lines() As breakline_type, ByVal count As Integer)
        If Dir(project & ".rptn") <> "" Then Kill(project & ".rptn")
        Dim rows As New List(Of String) From {"LINES", "+---------------------------------------------------------------------+"}
        For i As Integer = 1 To count
            With lines(i)
                Dim length As Double = 0
                For j As Integer = 2 To .numberofcoor
                    length += Math.Sqrt((.Coorx(j) - .Coorx(j - 1)) ^ 2 + (.Coory(j) - .Coory(j - 1)) ^ 2)
                Next
                rows.Add("Line " & .Main & If(.BreakLine = 1, "  (break line)", "") & "   points: " & .numberofcoor & "   length: " & makestring(length))
                rows.Add("|   REFERENCE   |     EAST     |    NORTH     |  ELEVATION  |")
                For j As Integer = 1 To .numberofcoor
                    rows.Add("| " & Left((.CoorName(j) & "") & Space(14), 14) & "| " & makeC(.Coorx(j)).PadLeft(12) & " | " & makeC(.Coory(j)).PadLeft(12) & " | " & makeC(.CoorH(j)).PadLeft(11) & " |")
                Next
                rows.Add("+---------------------------------------------------------------------+")
            End With
        Next
        For Each r As String In rows
            If Not geom.greportaddnew(r) Then Exit Sub
        Next
    End Sub


    Private Function LineTypeName(ByVal linetype As Short) As String
        Return If(linetype = 0, "DASHED", If(linetype = 2, "DOTTED", "CONTINUOUS"))
    End Function

    ''' <summary>
    ''' Writes points first to last of a line as a 3D polyline to the layer file open on channel
    ''' linelayer + 1 (layer LAYER&lt;layerNo&gt;; linetype 0 dashed, 1 solid, 2 dotted). Width
    ''' and num are not read: a 3D polyline has no width.
    ''' </summary>
    Public Sub makebreakline(ByVal linelayer As Short, ByVal layerNo As Short, ByVal width As Short, ByVal linetype As Short, ByVal last As Integer, ByVal xs() As Double, ByVal ys() As Double, ByVal hs() As Single, ByVal first As Integer, ByVal num As Integer)
        If last <= first Then Exit Sub
        Dim f As Integer = linelayer + 1, layer As String = "LAYER" & layerNo
        PrintLine(f, "0") : PrintLine(f, "POLYLINE") : PrintLine(f, "8") : PrintLine(f, layer)
        PrintLine(f, "6") : PrintLine(f, LineTypeName(linetype)) : PrintLine(f, "66") : PrintLine(f, "1") : PrintLine(f, "70") : PrintLine(f, "8")
        For j As Integer = first To last
            PrintLine(f, "0") : PrintLine(f, "VERTEX") : PrintLine(f, "8") : PrintLine(f, layer)
            PrintLine(f, "10") : PrintLine(f, DxfNum(xs(j))) : PrintLine(f, "20") : PrintLine(f, DxfNum(ys(j))) : PrintLine(f, "30") : PrintLine(f, DxfNum(hs(j)))
            PrintLine(f, "70") : PrintLine(f, "32")
        Next
        PrintLine(f, "0") : PrintLine(f, "SEQEND") : PrintLine(f, "8") : PrintLine(f, layer)
    End Sub

    ''' <summary>An ARC to channel linelayer + 1 and its centre, angles and radius kept for line lineIndex (kind 1 topography, 2 design).</summary>
    Private Sub WriteArc(ByVal linelayer As Short, ByVal layerNo As Short, ByVal cx As Double, ByVal cy As Double, ByVal r As Double, ByVal a1 As Double, ByVal a2 As Double, ByVal lineIndex As Integer, ByVal kind As Short)
        Dim f As Integer = linelayer + 1
        PrintLine(f, "0") : PrintLine(f, "ARC") : PrintLine(f, "8") : PrintLine(f, "LAYER" & layerNo)
        PrintLine(f, "10") : PrintLine(f, DxfNum(cx)) : PrintLine(f, "20") : PrintLine(f, DxfNum(cy)) : PrintLine(f, "30") : PrintLine(f, "0")
        PrintLine(f, "40") : PrintLine(f, DxfNum(r)) : PrintLine(f, "50") : PrintLine(f, DxfNum(a1 * 180 / Math.PI)) : PrintLine(f, "51") : PrintLine(f, DxfNum(a2 * 180 / Math.PI))
        Dim arcs() As pradius = If(kind = 1, tbcurradius, dbcurradius)
        If arcs Is Nothing OrElse lineIndex > UBound(arcs) Then Exit Sub
        With arcs(lineIndex)
            Dim n As Integer = If(.xCenter Is Nothing, 0, .xCenter.Length)
            ReDim Preserve .xCenter(n), .yCenter(n), .StartAng(n), .FinishAng(n), .Radius(n)
            .xCenter(n) = cx : .yCenter(n) = cy : .StartAng(n) = a1 : .FinishAng(n) = a2 : .Radius(n) = DxfNum(r)
        End With
    End Sub

    ''' <summary>The arc through points k + 1, k + 2 and k + 3 (1-based) of a line; a straight piece when they lie on one line.</summary>
    Public Sub makearc(ByVal linelayer As Short, ByVal layerNo As Short, ByVal n As Integer, ByVal xs() As Double, ByVal ys() As Double, ByVal hs() As Single, ByVal k As Integer, ByVal lineIndex As Integer, ByVal kind As Short)
        If k + 3 > n Then Exit Sub
        Dim cx, cy, r As Double
        Circle3Points(xs(k + 1), ys(k + 1), xs(k + 2), ys(k + 2), xs(k + 3), ys(k + 3), cx, cy, r)
        If r = 0 Then makebreakline(linelayer, layerNo, 0, 1, k + 3, xs, ys, hs, k + 1, n) : Exit Sub
        Dim a1 = Math.Atan2(ys(k + 1) - cy, xs(k + 1) - cx), a3 = Math.Atan2(ys(k + 3) - cy, xs(k + 3) - cx)
        Dim ccw As Boolean = (xs(k + 2) - xs(k + 1)) * (ys(k + 3) - ys(k + 1)) - (ys(k + 2) - ys(k + 1)) * (xs(k + 3) - xs(k + 1)) > 0
        WriteArc(linelayer, layerNo, cx, cy, r, If(ccw, a1, a3), If(ccw, a3, a1), lineIndex, kind)
    End Sub

    ''' <summary>
    ''' The arc of radius r from point k + 1 to point k + 2 (1-based): its centre on the left of
    ''' the chord for a positive r (turning left), on the right for a negative one; a straight
    ''' piece when r is shorter than half the chord.
    ''' </summary>
    Public Sub makearc2point(ByVal linelayer As Short, ByVal layerNo As Short, ByVal n As Integer, ByVal xs() As Double, ByVal ys() As Double, ByVal hs() As Single, ByVal r As Single, ByVal k As Integer, ByVal lineIndex As Integer, ByVal kind As Short)
        If k + 2 > n Then Exit Sub
        Dim x1 = xs(k + 1), y1 = ys(k + 1), x2 = xs(k + 2), y2 = ys(k + 2)
        Dim c As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
        If c = 0 Or Math.Abs(r) < c / 2 Then makebreakline(linelayer, layerNo, 0, 1, k + 2, xs, ys, hs, k + 1, n) : Exit Sub
        Dim d As Double = Math.Sqrt(r * r - c * c / 4) * Math.Sign(r)
        Dim cx = (x1 + x2) / 2 - d * (y2 - y1) / c, cy = (y1 + y2) / 2 + d * (x2 - x1) / c
        Dim a1 = Math.Atan2(y1 - cy, x1 - cx), a2 = Math.Atan2(y2 - cy, x2 - cx)
        WriteArc(linelayer, layerNo, cx, cy, Math.Abs(r), If(r > 0, a1, a2), If(r > 0, a2, a1), lineIndex, kind)
    End Sub

End Module
