Option Strict Off
Option Explicit On

''' <summary>
''' Delaunay triangulation of survey points (Bowyer-Watson, points inserted one by one into a
''' large enclosing triangle). Break lines are kept as triangle edges by splitting each line
''' at its midpoint while another point lies inside the circle on it as diameter: such a piece
''' is always an edge of the Delaunay triangulation.
''' </summary>
Module Triangulation

    Private tv As New List(Of Integer)    ' 3 vertices a triangle, counter-clockwise
    Private tn As New List(Of Integer)    ' neighbour across edge k (vertex k to vertex k+1), -1 none
    Private dead As New List(Of Boolean)
    Private vx, vy As List(Of Double)

    Private Function Orient(ByVal a As Integer, ByVal b As Integer, ByVal p As Integer) As Double
        Return (vx(b) - vx(a)) * (vy(p) - vy(a)) - (vy(b) - vy(a)) * (vx(p) - vx(a))
    End Function

    ''' <summary>Positive when p lies inside the circle through the counter-clockwise a, b, c.</summary>
    Private Function InCircle(ByVal t As Integer, ByVal p As Integer) As Double
        Dim ax = vx(tv(3 * t)) - vx(p), ay = vy(tv(3 * t)) - vy(p)
        Dim bx = vx(tv(3 * t + 1)) - vx(p), by = vy(tv(3 * t + 1)) - vy(p)
        Dim cx = vx(tv(3 * t + 2)) - vx(p), cy = vy(tv(3 * t + 2)) - vy(p)
        Return (ax * ax + ay * ay) * (bx * cy - cx * by) - (bx * bx + by * by) * (ax * cy - cx * ay) + (cx * cx + cy * cy) * (ax * by - bx * ay)
    End Function

    Private Function AddTriangle(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer) As Integer
        tv.Add(a) : tv.Add(b) : tv.Add(c)
        tn.Add(-1) : tn.Add(-1) : tn.Add(-1)
        dead.Add(False)
        Return dead.Count - 1
    End Function

    Private Function Locate(ByVal start As Integer, ByVal p As Integer) As Integer
        Dim t As Integer = start, steps As Integer = 0
        Do
            Dim moved As Boolean = False
            For k As Integer = 0 To 2
                If Orient(tv(3 * t + k), tv(3 * t + (k + 1) Mod 3), p) < 0 And tn(3 * t + k) >= 0 Then
                    t = tn(3 * t + k) : moved = True : Exit For
                End If
            Next
            If Not moved Then Return t
            steps += 1
            If steps > dead.Count Then Exit Do
        Loop
        ' The walk went round in circles: the triangle is looked for one by one.
        For t = 0 To dead.Count - 1
            If Not dead(t) AndAlso Orient(tv(3 * t), tv(3 * t + 1), p) >= 0 AndAlso Orient(tv(3 * t + 1), tv(3 * t + 2), p) >= 0 AndAlso Orient(tv(3 * t + 2), tv(3 * t), p) >= 0 Then Return t
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Triangles of the points (x(i), y(i)), i = 0 to n - 1, as counter-clockwise triples of
    ''' point numbers (0-based). A point that repeats an earlier one is left out.
    ''' </summary>
    Public Function Delaunay(ByVal x() As Double, ByVal y() As Double, ByVal n As Integer) As List(Of Integer)
        Dim result As New List(Of Integer)
        If n < 3 Then Return result
        Dim minx = x(0), maxx = x(0), miny = y(0), maxy = y(0)
        For i As Integer = 1 To n - 1
            minx = Math.Min(minx, x(i)) : maxx = Math.Max(maxx, x(i))
            miny = Math.Min(miny, y(i)) : maxy = Math.Max(maxy, y(i))
        Next
        ' Coordinates are taken from the middle of the area, which keeps the arithmetic exact
        ' enough for survey coordinates in the hundreds of thousands.
        Dim cx = (minx + maxx) / 2, cy = (miny + maxy) / 2, m = Math.Max(Math.Max(maxx - minx, maxy - miny), 1)
        vx = New List(Of Double) : vy = New List(Of Double)
        For i As Integer = 0 To n - 1
            vx.Add(x(i) - cx) : vy.Add(y(i) - cy)
        Next
        vx.Add(-100 * m) : vy.Add(-100 * m)
        vx.Add(100 * m) : vy.Add(-100 * m)
        vx.Add(0) : vy.Add(100 * m)
        tv.Clear() : tn.Clear() : dead.Clear()
        AddTriangle(n, n + 1, n + 2)
        ' Points go in row by row of a coarse grid, snaking, so each walk starts near its point.
        Dim order = Enumerable.Range(0, n).OrderBy(Function(i) Int((y(i) - miny) / m * 32)).ThenBy(Function(i) If(Int((y(i) - miny) / m * 32) Mod 2 = 0, x(i), -x(i))).ToList()
        Dim last As Integer = 0
        Dim bad As New HashSet(Of Integer), stack As New Stack(Of Integer)
        Dim startOf As New Dictionary(Of Integer, Integer), endOf As New Dictionary(Of Integer, Integer)
        For Each p As Integer In order
            If dead(last) Then last = dead.Count - 1
            Dim t As Integer = Locate(last, p)
            If t < 0 Then Continue For
            Dim dup As Boolean = False
            For k As Integer = 0 To 2
                If Math.Abs(vx(tv(3 * t + k)) - vx(p)) < 0.000001 And Math.Abs(vy(tv(3 * t + k)) - vy(p)) < 0.000001 Then dup = True
            Next
            If dup Then Continue For
            ' The cavity: every triangle whose circumcircle holds the point, reached from t.
            bad.Clear() : bad.Add(t) : stack.Push(t)
            Do While stack.Count > 0
                Dim b As Integer = stack.Pop()
                For k As Integer = 0 To 2
                    Dim nb As Integer = tn(3 * b + k)
                    If nb >= 0 AndAlso Not bad.Contains(nb) AndAlso InCircle(nb, p) > 0 Then bad.Add(nb) : stack.Push(nb)
                Next
            Loop
            startOf.Clear() : endOf.Clear()
            For Each b As Integer In bad
                For k As Integer = 0 To 2
                    Dim nb As Integer = tn(3 * b + k)
                    If nb >= 0 AndAlso bad.Contains(nb) Then Continue For
                    Dim a As Integer = tv(3 * b + k), c As Integer = tv(3 * b + (k + 1) Mod 3)
                    Dim nt As Integer = AddTriangle(a, c, p)
                    tn(3 * nt) = nb
                    If nb >= 0 Then
                        For j As Integer = 0 To 2
                            If tn(3 * nb + j) = b Then tn(3 * nb + j) = nt
                        Next
                    End If
                    startOf(a) = nt : endOf(c) = nt
                    last = nt
                Next
                dead(b) = True
            Next
            For Each a As Integer In startOf.Keys
                Dim nt As Integer = startOf(a)
                tn(3 * nt + 1) = startOf(tv(3 * nt + 1))
                tn(3 * nt + 2) = endOf(a)
            Next
        Next
        For t As Integer = 0 To dead.Count - 1
            If Not dead(t) AndAlso tv(3 * t) < n AndAlso tv(3 * t + 1) < n AndAlso tv(3 * t + 2) < n Then
                result.Add(tv(3 * t)) : result.Add(tv(3 * t + 1)) : result.Add(tv(3 * t + 2))
            End If
        Next
        tv.Clear() : tn.Clear() : dead.Clear()
        Return result
    End Function

    ''' <summary>
    ''' Splits the break line pieces (pairs of point numbers in seg) at their midpoints, adding
    ''' the midpoints with heights on the straight line, until no other point lies inside the
    ''' circle on a piece as diameter. A piece is halved at most eight times.
    ''' </summary>
    Public Sub SplitBreakLines(ByVal x As List(Of Double), ByVal y As List(Of Double), ByVal z As List(Of Double), ByVal seg As List(Of Integer))
        Dim depth As New List(Of Integer)
        For i As Integer = 0 To seg.Count \ 2 - 1
            depth.Add(0)
        Next
        Dim splitAny As Boolean
        Do
            splitAny = False
            Dim s As Integer = 0
            Do While s < depth.Count
                Dim a As Integer = seg(2 * s), b As Integer = seg(2 * s + 1)
                Dim split As Boolean = False
                If depth(s) < 8 Then
                    For p As Integer = 0 To x.Count - 1
                        If p <> a And p <> b AndAlso (x(p) - x(a)) * (x(p) - x(b)) + (y(p) - y(a)) * (y(p) - y(b)) < 0 Then split = True : Exit For
                    Next
                End If
                If split Then
                    x.Add((x(a) + x(b)) / 2) : y.Add((y(a) + y(b)) / 2) : z.Add((z(a) + z(b)) / 2)
                    seg(2 * s + 1) = x.Count - 1
                    seg.Add(x.Count - 1) : seg.Add(b)
                    depth(s) += 1 : depth.Add(depth(s))
                    splitAny = True
                Else
                    s += 1
                End If
            Loop
        Loop While splitAny
    End Sub

End Module
