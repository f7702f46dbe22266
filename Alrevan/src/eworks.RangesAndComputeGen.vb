Option Strict Off
Option Explicit On

Partial Module eworks

    ''' <summary>Text height of the grid earthworks table (GridDxf).</summary>
    Dim dxfhight As Single

    ''' <summary>
    ''' The earthworks grid nodes inside the polygon X(1..num), Y(1..num) in drawing coordinates:
    ''' yes(i, j) = 1, the array sized to the whole grid, and i1..i2, j1..j2 the nodes of the
    ''' polygon's extent that lie on the grid. The polygon may repeat its first point at the end.
    ''' Levels is not read.
    ''' </summary>
    Public Sub rangeR(ByRef X() As Double, ByRef Y() As Double, ByRef Levels() As Single, ByVal num As Short, ByRef yes(,) As Short, ByRef i1 As Short, ByRef j1 As Short, ByRef i2 As Short, ByRef j2 As Short)
        Dim gx(num), gy(num) As Double
        For k As Integer = 1 To num
            gx(k) = (X(k) - lx) / di
            gy(k) = (Y(k) - ly) / dj
        Next
        Dim ins(,) As Boolean = Nothing
        Dim xa, ya, xb, yb As Double
        rangeP(gx, gy, num, xa, ya, xb, yb, ins, 1)
        ReDim yes(UBound(ins, 1), UBound(ins, 2))
        For j As Integer = 0 To UBound(ins, 2)
            For i As Integer = 0 To UBound(ins, 1)
                If ins(i, j) Then yes(i, j) = 1
            Next
        Next
        i1 = Math.Max(0, xa) : j1 = Math.Max(0, ya)
        i2 = Math.Min(Nx, xb) : j2 = Math.Min(ny, yb)
    End Sub

    ''' <summary>
    ''' The grid nodes (i, j) inside the polygon X(1..num), Y(1..num) given in grid units:
    ''' yes(i, j) True. xa, ya, xb, yb receive the whole nodes around the polygon's extent. yes is
    ''' sized to the polygon's extent, or to at least the whole grid when WholeGrid is 1.
    ''' </summary>
    Public Sub rangeP(ByRef X() As Double, ByRef Y() As Double, ByVal num As Short, ByRef xa As Double, ByRef ya As Double, ByRef xb As Double, ByRef yb As Double, ByRef yes(,) As Boolean, ByVal WholeGrid As Short)
        xa = 0 : ya = 0 : xb = -1 : yb = -1
        If num > 0 Then xa = Double.MaxValue : ya = Double.MaxValue : xb = Double.MinValue : yb = Double.MinValue
        For k As Integer = 1 To num
            xa = Math.Min(xa, X(k)) : ya = Math.Min(ya, Y(k))
            xb = Math.Max(xb, X(k)) : yb = Math.Max(yb, Y(k))
        Next
        xa = Math.Floor(xa) : ya = Math.Floor(ya) : xb = Math.Ceiling(xb) : yb = Math.Ceiling(yb)
        Dim ni As Integer = Math.Max(0, xb), nj As Integer = Math.Max(0, yb)
        If WholeGrid = 1 Then ni = Math.Max(ni, Nx) : nj = Math.Max(nj, ny)
        ReDim yes(ni, nj)
        For j As Integer = Math.Max(0, ya) To nj
            For i As Integer = Math.Max(0, xa) To ni
                yes(i, j) = Contours2.InsidePolygon(i, j, X, Y, num)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Area and perimeter of the polygon X(1..num), Y(1..num) (the first point may repeat at the
    ''' end). The other arguments are not read.
    ''' </summary>
    Public Sub compute_gen(ByVal num As Short, ByRef X() As Double, ByRef Y() As Double, ByRef H() As Single, ByRef Area As Double, ByRef Perimeter As Double, ByRef Heights() As Double, ByRef cont As Object, ByRef Free As Object, ByRef v1 As Object, ByVal k As Short, ByVal lines As Short)
        Dim s As Double = 0
        Perimeter = 0
        For i As Integer = 1 To num
            Dim n As Integer = If(i = num, 1, i + 1)
            s += X(i) * Y(n) - X(n) * Y(i)
            Perimeter += geom.dist(X(i), Y(i), X(n), Y(n))
        Next
        Area = Math.Abs(s) / 2
    End Sub
End Module
