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

End Module
