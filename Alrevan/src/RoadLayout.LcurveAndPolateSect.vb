Option Strict Off
Option Explicit On

Partial Public Module RoadLayout

    ''' <summary>
    ''' The length (2T) of the vertical curve at the PVI (s2, e2), between the grades from (s1, e1)
    ''' and to (s3, e3), whose parabola passes through the point (x, y); 0 when no curve does.
    ''' With A the change of grade and D the height of (x, y) over the grade line on its side at
    ''' u = x - s2: A L^2 - (4 A |u| + 8 D) L + 4 A u^2 = 0, L at least 2 |u|.
    ''' </summary>
    Public Function Lcurve(ByVal s1 As Object, ByVal e1 As Object, ByVal s2 As Object, ByVal e2 As Object, ByVal s3 As Object, ByVal e3 As Object, ByVal x As Double, ByVal y As Double) As Double
        Try
            Dim g1 As Double = (CDbl(e2) - CDbl(e1)) / (CDbl(s2) - CDbl(s1)), g2 As Double = (CDbl(e3) - CDbl(e2)) / (CDbl(s3) - CDbl(s2))
            Dim A As Double = g2 - g1, u As Double = x - CDbl(s2)
            If A = 0 Then Return 0
            Dim D As Double = y - CDbl(e2) - If(u < 0, g1, g2) * u
            Dim b As Double = 4 * A * Math.Abs(u) + 8 * D
            Dim disc As Double = b * b - 16 * A * A * u * u
            If disc < 0 Then Return 0
            For Each L As Double In {(b + Math.Sqrt(disc)) / (2 * A), (b - Math.Sqrt(disc)) / (2 * A)}
                If L > 0 And L >= 2 * Math.Abs(u) - 0.000001 Then Return L
            Next
        Catch
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' A section between two stations: at station s from the section at s1 (offsets x1, levels y1,
    ''' slopes sl1) and the one at s2 (x2, y2, sl2), slot by slot in proportion to the distance (a slot
    ''' that only one of them has is taken from it) into ox, oy and the slopes sl.
    ''' </summary>
    Public Sub polateSectD(ByVal s1 As Single, ByRef x1() As Single, ByRef y1() As Single, ByRef sl1() As Single, ByVal s2 As Single, ByRef x2() As Single, ByRef y2() As Single, ByRef sl2() As Single,
                           ByVal s As Single, ByRef ox() As Single, ByRef oy() As Single, ByRef sl() As Single,
                           Optional ByRef a1 As Object = Nothing, Optional ByRef a2 As Object = Nothing, Optional ByRef a3 As Object = Nothing, Optional ByRef a4 As Object = Nothing, Optional ByRef a5 As Object = Nothing, Optional ByRef a6 As Object = Nothing)
        Dim t As Double = If(s2 = s1, 0, (s - s1) / (s2 - s1))
        For i As Integer = 0 To Math.Min(UBound(ox), Math.Min(UBound(x1), UBound(x2)))
            Dim e1 As Boolean = x1(i) = 0 And y1(i) = 0, e2 As Boolean = x2(i) = 0 And y2(i) = 0
            If e1 And e2 Then
                ox(i) = 0 : oy(i) = 0
            ElseIf e1 Then
                ox(i) = x2(i) : oy(i) = y2(i)
            ElseIf e2 Then
                ox(i) = x1(i) : oy(i) = y1(i)
            Else
                ox(i) = x1(i) + t * (x2(i) - x1(i)) : oy(i) = y1(i) + t * (y2(i) - y1(i))
            End If
        Next
        For i As Integer = 0 To Math.Min(UBound(sl), Math.Min(UBound(sl1), UBound(sl2)))
            sl(i) = sl1(i) + t * (sl2(i) - sl1(i))
        Next
    End Sub
End Module
