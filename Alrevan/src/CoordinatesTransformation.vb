Option Strict Off
Option Explicit On

''' <summary>Moving points to a new coordinate system by two points known in both.</summary>
Module CoordinatesTransformation

    ''' <summary>
    ''' The change from the old line (x1, y1)-(x2, y2) to the new line (x3, y3)-(x4, y4): rotation
    ''' dAz (degrees, new bearing minus old, 0 to 360), length difference dDs (new minus old) and
    ''' scale dtr (new length / old length), as text.
    ''' </summary>
    Public Sub DeltaAzStr(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, ByRef dAz As String, ByRef dDs As String, ByRef dtr As String)
        Dim a As Double = (Math.Atan2(y4 - y3, x4 - x3) - Math.Atan2(y2 - y1, x2 - x1)) * 180 / Math.PI
        If a < 0 Then a += 360
        Dim d1 As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2), d2 As Double = Math.Sqrt((x4 - x3) ^ 2 + (y4 - y3) ^ 2)
        dAz = makeC4(a)
        dDs = makeC(d2 - d1)
        dtr = If(d1 > 0, (d2 / d1).ToString("0.000000", Globalization.CultureInfo.InvariantCulture), "")
    End Sub

    ''' <summary>
    ''' The point (x, y) moved by the similarity (rotation, scale, shift) that takes old point 1
    ''' (ox1, oy1) to new point 1 (nx1, ny1) and old point 2 to new point 2. False, and the point
    ''' unchanged, when the two old points coincide.
    ''' </summary>
    Public Function Transformation(ByVal nx1 As Double, ByVal ny1 As Double, ByVal ox1 As Double, ByVal oy1 As Double, ByVal nx2 As Double, ByVal ny2 As Double, ByVal ox2 As Double, ByVal oy2 As Double, ByVal x As Double, ByVal y As Double, ByRef xnew As Double, ByRef ynew As Double) As Boolean
        Dim ux As Double = ox2 - ox1, uy As Double = oy2 - oy1, l2 As Double = ux * ux + uy * uy
        xnew = x : ynew = y
        If l2 = 0 Then Return False
        Dim vx As Double = nx2 - nx1, vy As Double = ny2 - ny1
        ' new = n1 + (a + i b) (old - o1), with a + i b = v / u.
        Dim a As Double = (vx * ux + vy * uy) / l2, b As Double = (vy * ux - vx * uy) / l2
        xnew = nx1 + a * (x - ox1) - b * (y - oy1)
        ynew = ny1 + b * (x - ox1) + a * (y - oy1)
        Return True
    End Function

    ''' <summary>
    ''' Report of a transformation: the two points in the old and in the new system and the
    ''' rotation, length difference and scale, shown in the report window.
    ''' </summary>
    Public Sub CoordinatesTransformationReport(ByVal p1Old As Epoint, ByVal p2Old As Epoint, ByVal p1New As Epoint, ByVal p2New As Epoint, ByVal dAz As String, ByVal dDs As String, ByVal dtr As String)
        If Dir(project & ".rptn") <> "" Then Kill(project & ".rptn")
        Dim rows As New List(Of String) From {"COORDINATES TRANSFORMATION", "+---------------------------------------------------------------------+",
            "|   POINT       |     EAST     |    NORTH     |  SYSTEM                |"}
        For Each p As Epoint In {p1Old, p2Old, p1New, p2New}
            rows.Add("| " & Left(p.Name & Space(14), 14) & "| " & makeC(p.X).PadLeft(12) & " | " & makeC(p.Y).PadLeft(12) & " | " & If(rows.Count < 5, "old", "new").PadRight(22) & " |")
        Next
        rows.Add("+---------------------------------------------------------------------+")
        rows.Add("Rotation: " & dAz & "   Length difference: " & dDs & "   Scale: " & dtr)
        For Each r As String In rows
            If Not geom.greportaddnew(r) Then Exit Sub
        Next
        loader = TopoCoordinates_Report
        Compatibility.VB6.Support.ShowForm(greport, 0)
    End Sub

End Module
