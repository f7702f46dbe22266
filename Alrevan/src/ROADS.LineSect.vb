Option Strict Off
Option Explicit On

Partial Module ROADS
    ''' <summary>
    ''' The profile of the triangulated surface (points xt, yt with raw levels Zt in hundredths;
    ''' triangles t1..t3) along the line from (xs, ys) to (xe, ye): where the line crosses the
    ''' triangles' edges, the distance from the start in chain and the raw level in elev, 1..len0 in
    ''' order along the line. The four trailing flags of the callers change nothing here.
    ''' </summary>
    Public Sub LineSect(ByRef xt() As Double, ByRef yt() As Double, ByRef Zt() As Single, ByRef t1() As Integer, ByRef t2() As Integer, ByRef t3() As Integer,
                        ByVal xs As Double, ByVal ys As Double, ByVal xe As Double, ByVal ye As Double, ByRef chain() As Single, ByRef elev() As Single, ByRef len0 As Short,
                        Optional ByVal f1 As Short = 0, Optional ByVal f2 As Short = 0, Optional ByVal f3 As Short = 0, Optional ByVal f4 As Short = 0)
        Dim pts As New SortedDictionary(Of Double, Single)
        If t1 IsNot Nothing Then
            For i As Integer = 1 To UBound(t1)
                Dim v() As Integer = {t1(i), t2(i), t3(i), t1(i)}
                For k As Integer = 0 To 2
                    Dim a As Integer = v(k), b As Integer = v(k + 1)
                    If a < 1 Or b < 1 Or a > UBound(xt) Or b > UBound(xt) Then Continue For
                    Dim ix, iy As Object
                    If RoadCenterLine.LineSegment(xs, ys, xe, ye, xt(a), yt(a), xt(b), yt(b), ix, iy) Then
                        Dim e As Double = Math.Sqrt((xt(b) - xt(a)) ^ 2 + (yt(b) - yt(a)) ^ 2)
                        Dim f As Double = If(e = 0, 0, Math.Sqrt((ix - xt(a)) ^ 2 + (iy - yt(a)) ^ 2) / e)
                        pts(Math.Round(Math.Sqrt((ix - xs) ^ 2 + (iy - ys) ^ 2), 4)) = CSng(Zt(a) + f * (Zt(b) - Zt(a)))
                    End If
                Next
            Next
        End If
        len0 = pts.Count
        ReDim chain(len0)
        ReDim elev(len0)
        Dim n As Integer = 0
        For Each kv As KeyValuePair(Of Double, Single) In pts
            n += 1
            chain(n) = CSng(kv.Key) : elev(n) = kv.Value
        Next
    End Sub
End Module
