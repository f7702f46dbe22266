Option Strict Off
Option Explicit On

Partial Module RoadSect

    ''' <summary>
    ''' The road's lines in plan, one per section slot 0 to 80 (Lines(k + 1) is slot k, left to right,
    ''' 41 the centre line), each through that slot's point at every section where the slot is used, Z
    ''' its elevation: mode 2 the structure points, otherwise the design points. Only lines of 2 points
    ''' or more are kept, left to right (the callers take Lines(1) and Lines(num) as the road's edges).
    ''' Failed is True when reading fails.
    ''' </summary>
    Public Sub RampSLines(ByVal Road As String, ByVal mode As Short, ByRef Lines() As RoadEXTRAC.Rline, ByRef num As Short, ByRef Failed As Boolean)
        Dim ip() As String, X() As Double, Y() As Double, clo() As Single, r() As Single, clout() As Single, nIP As Short
        Dim FS() As Double, TS() As Double, rad() As Double, CT() As Short, lT() As Single, cx() As Double, cy() As Double
        Dim nam() As String, st() As Single, ns As Short, j, k As Short
        Dim xh(80), h(80) As Single, cov(80) As Short, fl As Short, lay As Short = If(mode = 2, 0S, 1S)
        Dim ang, px, py, qx, qy As Object
        On Error GoTo er
        num = 0 : Failed = False
        ReDim Lines(81)
        GEtRoadData(ip, X, Y, clo, r, clout, nIP, Road, False, "")
        CenterLine2(X, Y, clo, r, clout, FS, TS, rad, CT, nIP, lT, cx, cy, 0)
        SectArray(Road, nam, st, ns, True)
        For k = 1 To 81
            ReDim Lines(k).points(ns) : ReDim Lines(k).Bulges(ns)
        Next
        For j = 1 To ns
            GetSect(lay, st(j), xh, h, Road, cov, fl)
            If fl <> 1 Then Continue For
            OnCenter2(X, Y, clo, r, clout, FS, TS, CT, nIP, cx, cy, lT, st(j), ang, px, py)
            For k = 0 To 80
                If xh(k) = 0 And h(k) = 0 Then Continue For
                trans2a(px, py, 0, -xh(k), ang, qx, qy)
                With Lines(k + 1)
                    .num += 1S
                    .points(.num).X = qx : .points(.num).Y = qy : .points(.num).Z = h(k)
                End With
            Next
        Next
        num = 0
        For k = 1 To 81
            If Lines(k).num > 1 Then num += 1S : Lines(num) = Lines(k)
        Next
        Exit Sub
er:
        Failed = True
        num = 0
    End Sub
End Module
