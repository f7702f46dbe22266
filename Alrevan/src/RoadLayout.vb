Option Strict Off
Option Explicit On

''' <summary>
''' The road section records read from the per-road tables (land, beside, variable and edge
''' slopes), and the small DXF writers that the drawing code uses on the open file number 3:
''' polylines (Qstart / vertex / qend), lines, texts and dimensions.
''' </summary>
Partial Public Module RoadLayout

    ''' <summary>The land development of a section (table &lt;road&gt;Land): parcel names and levels left and right.</summary>
    Public Structure Develop
        Dim Lparcel As String
        Dim LdelopH1 As String
        Dim LdelopH2 As String
        Dim Rparcel As String
        Dim RdelopH1 As String
        Dim RdelopH2 As String
    End Structure

    ''' <summary>The beside areas of a section (table &lt;road&gt;Beside), 1 to 4: cut left, fill left, cut right, fill right.</summary>
    Public Structure Beside
        Dim Bdist() As String
        Dim Bwidth() As String
        Dim Bheight() As String
        Dim Bslope() As String
        Sub Initialize()
            ReDim Bdist(4) : ReDim Bwidth(4) : ReDim Bheight(4) : ReDim Bslope(4)
        End Sub
    End Structure

    ''' <summary>Variable side slopes of a station, up to 5 steps of height with their slopes left and right.</summary>
    Public Structure VarSlopes
        Dim st As Single
        Dim height1() As String
        Dim Lslope1() As String
        Dim Lslope2() As String
        Dim Rslope1() As String
        Dim Rslope2() As String
        Sub Initialize()
            ReDim height1(5) : ReDim Lslope1(5) : ReDim Lslope2(5) : ReDim Rslope1(5) : ReDim Rslope2(5)
        End Sub
    End Structure

    ''' <summary>The edge slopes of a station (table &lt;road&gt;Edgeslopes), 1 to 4 as in Beside.</summary>
    Public Structure ChangeSlope
        Dim height() As String
        Dim Slope() As String
        Dim terrace() As String
        Sub Initialize()
            ReDim height(4) : ReDim Slope(4) : ReDim terrace(4)
        End Sub
    End Structure

    Public GLOBALSlope2 As ChangeSlope

    ''' <summary>The point (X, Y) at (lx, ly) in the frame at (x0, y0) turned by ang (radians).</summary>
    Public Sub trans2a(ByVal x0 As Double, ByVal y0 As Double, ByVal lx As Double, ByVal ly As Double, ByVal ang As Double, ByRef X As Object, ByRef Y As Object)
        X = x0 + lx * Math.Cos(ang) - ly * Math.Sin(ang)
        Y = y0 + lx * Math.Sin(ang) + ly * Math.Cos(ang)
    End Sub

    ''' <summary>The value at x on the straight through (x1, y1) and (x2, y2); y1 when x1 = x2.</summary>
    Public Function inter(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x As Double) As Double
        If x2 = x1 Then Return y1
        Return y1 + (x - x1) * (y2 - y1) / (x2 - x1)
    End Function

    ''' <summary>A number as text with a period and no spaces.</summary>
    Public Function ns1(ByVal v As Object) As String
        Return Trim(Str(v))
    End Function

    Private Sub P(ByVal ParamArray v() As Object)
        For Each o As Object In v
            PrintLine(3, If(TypeOf o Is String, CStr(o), RoadCenterLine.Fmt(CDbl(o))))
        Next
    End Sub

    ''' <summary>Starts a polyline (closed for flag 1); vertex adds its points and qend ends it.</summary>
    Public Sub Qstart(ByRef l As String, Optional ByVal flag As Short = 0)
        P("0", "POLYLINE", "8", l, "66", "1", "10", 0.0, "20", 0.0, "30", 0.0, "70", CStr(flag))
    End Sub

    ''' <summary>Starts a polyline of the given width.</summary>
    Public Sub Qstart2(ByRef l As String, ByVal width As Double, Optional ByVal z As Double = 0, Optional ByVal a As Object = 0, Optional ByVal b As Object = 0)
        P("0", "POLYLINE", "8", l, "66", "1", "10", 0.0, "20", 0.0, "30", z, "40", width, "41", width, "70", "0")
    End Sub

    Public Sub vertex(ByRef l As String, ByVal x As Double, ByVal y As Double, Optional ByVal z As Double = 0, Optional ByVal bulge As Double = 0)
        P("0", "VERTEX", "8", l, "10", x, "20", y, "30", z)
        If bulge <> 0 Then P("42", bulge)
    End Sub

    ''' <summary>A vertex whose segment to the next one is an arc of the given bulge.</summary>
    Public Sub vertexb(ByRef l As String, ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal bulge As Double)
        P("0", "VERTEX", "8", l, "10", x, "20", y, "30", z, "42", bulge)
    End Sub

    Public Sub qend(ByRef l As String, Optional ByVal flag As Object = 0)
        P("0", "SEQEND", "8", l)
    End Sub

    ''' <summary>A LINE from 1 to 2 at level z; a color other than 0 is written.</summary>
    Public Sub kav1(ByRef l As String, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, Optional ByVal z As Double = 0, Optional ByVal color As Double = 0)
        P("0", "LINE", "8", l)
        If color <> 0 Then P("62", CStr(CInt(color)))
        P("10", x1, "20", y1, "30", z, "11", x2, "21", y2, "31", z)
    End Sub

    ''' <summary>
    ''' Starts a TEXT of height h turned rot degrees at (x, y, z); it ends with group 1, so the
    ''' caller prints the text itself next.
    ''' </summary>
    Public Sub Text(ByRef l As String, ByVal x As Double, ByVal y As Double, ByVal h As Double, ByVal rot As Double, Optional ByVal z As Double = 0, Optional ByVal a As Object = 0, Optional ByVal style As String = "")
        P("0", "TEXT", "8", l, "10", x, "20", y, "30", z, "40", h, "50", rot)
        If style <> "" Then P("7", style)
        P("1")
    End Sub

    ''' <summary>A dimension along y from x1 to x2: the line, two ticks and the length above it, sized by sca.</summary>
    Public Sub Dimension(ByRef l As String, ByVal x1 As Double, ByVal x2 As Double, ByVal y As Double, ByVal sca As Double)
        Dim t As Double = sca / 500
        kav1(l, x1, y, x2, y)
        kav1(l, x1 - t, y - t, x1 + t, y + t)
        kav1(l, x2 - t, y - t, x2 + t, y + t)
        Text(l, (x1 + x2) / 2 - 2 * t, y + t, 1.5 * t, 0)
        PrintLine(3, Format(Math.Abs(x2 - x1), "0.00"))
    End Sub

End Module
