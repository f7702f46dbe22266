''' <summary>
''' Grid helpers for polygon regions: Range fills grid cells by the even-odd rule, and trueifoutside
''' tests a point by counting ray crossings.
''' </summary>
Module Fixedborders
    '示意图 布尔值的函数
    Public Sub Range(ByRef X() As Double, ByRef Y() As Double, ByRef num As Short, ByRef nrange As Byte(,))
        On Error GoTo 2

        Ymin = Y(1)

        Dim i As Short
        For i = 2 To num
            If Y(i) < Ymin Then
                Ymin = Y(i)
            End If
        Next

        ' The lowest vertex Y is scaled to a grid row and rounded down, so every column fill
        ' starts at or below the polygon.
        Ymin = (Ymin - ly) / dj
        Ymin = Int(Ymin)

        ' ReDim without Preserve drops earlier contents, so each call starts from a fresh grid.
        ReDim nrange(Nx + 10, ny + 10)

        Dim xi As Double, yi As Double, xii As Double
        Dim j As Double, yii As Double


        xi = (X(1) - lx) / di
        xii = (X(2) - lx) / di

        ' The first column is the one at or just past the start point in the direction of travel:
        ' xi=2.3 gives 3 going right and 2 going left.
        If xi < xii Then
            j = Int(xi + 0.999)
        Else
            j = Int(xi)
        End If

        Dim k As Double

        Dim po As Object

        Dim balance As Short

        Dim seg As Object

        For seg = 1 To num - 1
            xi = (X(seg) - lx) / di
            yi = (Y(seg) - ly) / dj
            xii = (X(seg + 1) - lx) / di
            yii = (Y(seg + 1) - ly) / dj

            ' A segment spanning less than one column is skipped, and j is left unchanged.
            If Math.Abs(xii - xi) < 1 Then GoTo 1

            ' After a column loop, j is one past the segment's end. When the direction reverses,
            ' stepping back one lands on the last column inside the span: a segment from 2.3 to
            ' 5.7 leaves j=6, so a left-going segment after it starts at 5.
            If xi > xii Then
                If balance = 1 Then
                    j = j - 1
                End If
                balance = -1
            Else
                If balance = -1 Then
                    j = j + 1
                End If
                balance = 1
            End If

            Dim a As Single '斜率

            a = (yii - yi) / (xii - xi)

            ' In each column under an edge, the cells from Ymin up to the edge are toggled, so a
            ' cell ends at 1 only when an odd number of edges pass above it.
            For j = j To xii Step balance
                po = yi + (j - xi) * a
                For k = Ymin To po
                    nrange(j, k) = no(nrange(j, k))
                Next
            Next

1:      Next
        Exit Sub

2:      If Err.Number = 9 Then
            If j < 0 Or k < 0 Then
                Resume Next
            End If
        End If
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub

    Public Function no(ByRef num As Byte) As Byte
        If num = 0 Then
            no = 1
        Else
            no = 0
        End If
    End Function

    Public Function Trueifintersect(ByRef balance As Boolean, x1 As Single, y1 As Single, x2 As Single, y2 As Single, x3 As Single, y3 As Single, x4 As Single, y4 As Single) As Boolean
        Dim po As Object, x As Single, y As Single
        LineLine(po, x1, y1, x2, y2, x3, y3, x4, y4, x, y)

        Dim minx12 As Double, maxx12 As Double, miny12 As Double, maxy12 As Double
        ' These bounds are the overlap of the two segments' bounding boxes, so the point from
        ' LineLine counts only when it lies within both.
        minx12 = Math.Max(Math.Min(x1, x2), Math.Min(x3, x4))
        maxx12 = Math.Min(Math.Max(x1, x2), Math.Max(x3, x4))
        miny12 = Math.Max(Math.Min(y1, y2), Math.Min(y3, y4))
        maxy12 = Math.Min(Math.Max(y1, y2), Math.Max(y3, y4))

        ' An intersection at an endpoint is counted only when the edge rises above the ray, so a
        ' ray through a vertex counts once where the boundary crosses it, and zero or two times at
        ' a local top or bottom.
        If (x = x1 And y = y1) Or (x = x2 And y = y2) Or (x = x3 And y = y3) Or (x = x4 And y = y4) Then
            If x >= minx12 And x <= maxx12 And y >= miny12 And y <= maxy12 Then
                '为真的情况
                If Math.Max(y3, y4) > y Then
                    Trueifintersect = True
                End If
            End If
        Else
            If x >= minx12 And x <= maxx12 And y >= miny12 And y <= maxy12 Then
                '为真的情况
                Trueifintersect = True
            End If
        End If
    End Function


    Public Function trueifoutside(ByRef xe() As Double, ByRef ye() As Double, ByRef ponum As Short, ByVal poX As Double, ByVal poY As Double) As Boolean
        ' On any runtime error the function jumps to its end and returns False.
        On Error GoTo 1

        Dim balance As Boolean
        Dim intersect As Single = 0 '统计与任意一条线段是否相交
        Dim i As Short
        For i = 1 To ponum - 1
            If poX = xe(i) And poY = ye(i) Then Exit Function '如果为顶点返回值为最初值False
            If Trueifintersect(balance, poX, poY, poX + 1000000000, poY, xe(i), ye(i), xe(i + 1), ye(i + 1)) Then
                intersect = intersect + 1
            End If
        Next
        ' An even count means outside: 3 crossings gives 1.5 against 1, so False, and 0 crossings
        ' gives True.
        If intersect / 2 = Int(intersect / 2) Then
            trueifoutside = True
        End If

        Exit Function
1:
    End Function
End Module
