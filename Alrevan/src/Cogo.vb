Option Strict Off
Option Explicit On

''' <summary>
''' Coordinate geometry of the Geometry menu, in survey terms: an azimuth is measured from north
''' (+Y) clockwise, a horizontal angle clockwise from the backsight, an offset is positive to the
''' right. Angles are typed and shown in the unit of the settings (angleunits: 1 degrees, 0 grads);
''' inside, they are radians.
''' </summary>
Module Cogo

    Public Function ToRad(ByVal Value As Double, ByVal Units As Short) As Double
        Return Value * Math.PI / If(Units = 1, 180, 200)
    End Function

    Public Function FromRad(ByVal Radians As Double, ByVal Units As Short) As Double
        Return Radians * If(Units = 1, 180, 200) / Math.PI
    End Function

    ''' <summary>
    ''' An angle typed in the settings' unit. In degrees it may also be given as "d,m,s" or with the
    ''' degree, minute and second marks, as Mdistomat.Degrees_Grads reads them.
    ''' </summary>
    Public Function AngleIn(ByVal Text As String) As Double
        Text = Trim(Text)
        If Text = "" Then Throw New FormatException("no angle")
        If angleunits = 1 AndAlso (InStr(Text, ",") > 0 Or InStr(Text, ChrW(176)) > 0 Or InStr(Text, "'") > 0) Then
            Text = Replace(Replace(Replace(Text, ChrW(176), ","), "'", ","), """", ",")
            Return ToRad(Val(geom.Beta(1, Text)), 1)
        End If
        If Not IsNumeric(Text.Replace(",", ".")) AndAlso Not IsNumeric(Text) Then Throw New FormatException(Text)
        Return ToRad(Text.ToDouble(), angleunits)
    End Function

    ''' <summary>An angle (radians) as text in the settings' unit, four decimals.</summary>
    Public Function AngleOut(ByVal Radians As Double) As String
        Return makeC4(FromRad(Radians, angleunits))
    End Function

    ''' <summary>The angle brought into 0 to 2π.</summary>
    Public Function Norm(ByVal A As Double) As Double
        A = A Mod (2 * Math.PI)
        If A < 0 Then A += 2 * Math.PI
        Return A
    End Function

    ''' <summary>Azimuth (radians, from north clockwise) of the line from 1 to 2.</summary>
    Public Function Azimuth(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        Return Norm(Math.Atan2(x2 - x1, y2 - y1))
    End Function

    ''' <summary>The point at distance D from (X, Y) along azimuth Az (radians).</summary>
    Public Sub Polar(ByVal X As Double, ByVal Y As Double, ByVal Az As Double, ByVal D As Double, ByRef PX As Double, ByRef PY As Double)
        PX = X + D * Math.Sin(Az)
        PY = Y + D * Math.Cos(Az)
    End Sub

    ''' <summary>The point D along azimuth Az from (X, Y), then Offset square to the right.</summary>
    Public Sub DistOffset(ByVal X As Double, ByVal Y As Double, ByVal Az As Double, ByVal D As Double, ByVal Offset As Double, ByRef PX As Double, ByRef PY As Double)
        Polar(X, Y, Az, D, PX, PY)
        Polar(PX, PY, Az + Math.PI / 2, Offset, PX, PY)
    End Sub

    ''' <summary>The point Dist from (X, Y) at azimuth Az given in Units (1 degrees, 0 grads).</summary>
    Public Sub PointByAz(ByRef Flag As Object, ByVal Units As Short, ByVal X As Double, ByVal Y As Double, ByVal Az As Double, ByVal Dist As Double, ByRef TX As Double, ByRef TY As Double)
        Polar(X, Y, ToRad(Az, Units), Dist, TX, TY)
    End Sub

    ''' <summary>
    ''' Distance and azimuth from 1 to 2; the azimuth in Units (1 degrees, 0 grads), as text with
    ''' four decimals when AsText.
    ''' </summary>
    Public Sub DistanceAz(ByRef Flag As Object, ByVal Units As Short, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef Dist As Object, ByRef Az As Object, Optional ByVal AsText As Boolean = False)
        Dist = geom.dist(x1, y1, x2, y2)
        Dim a As Double = FromRad(Azimuth(x1, y1, x2, y2), Units)
        If AsText Then Az = makeC4(a) Else Az = a
    End Sub

    ''' <summary>
    ''' The crossing points of circle 1 (centre x1, y1, radius r1) and circle 2: 0, 1 or 2 of them;
    ''' point a lies to the right of the line from centre 1 to centre 2, point b to its left.
    ''' </summary>
    Public Function CircleCircle(ByVal x1 As Double, ByVal y1 As Double, ByVal r1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal r2 As Double, ByRef xa As Double, ByRef ya As Double, ByRef xb As Double, ByRef yb As Double) As Integer
        Dim d As Double = geom.dist(x1, y1, x2, y2), eps As Double = 0.000001 * (1 + d)
        If d = 0 OrElse d > r1 + r2 + eps OrElse d < Math.Abs(r1 - r2) - eps Then Return 0
        Dim a As Double = (r1 * r1 - r2 * r2 + d * d) / (2 * d)
        Dim h As Double = Math.Sqrt(Math.Max(r1 * r1 - a * a, 0))
        Dim mx As Double = x1 + a * (x2 - x1) / d, my As Double = y1 + a * (y2 - y1) / d
        xa = mx + h * (y2 - y1) / d : ya = my - h * (x2 - x1) / d
        xb = mx - h * (y2 - y1) / d : yb = my + h * (x2 - x1) / d
        Return If(h < eps, 1, 2)
    End Function

    ''' <summary>
    ''' The crossing points of the line through (X, Y) at azimuth Az with the circle (CX, CY, R):
    ''' 0, 1 or 2; point a lies farther along the azimuth than point b.
    ''' </summary>
    Public Function LineCircle(ByVal X As Double, ByVal Y As Double, ByVal Az As Double, ByVal CX As Double, ByVal CY As Double, ByVal R As Double, ByRef xa As Double, ByRef ya As Double, ByRef xb As Double, ByRef yb As Double) As Integer
        Dim b As Double = Math.Sin(Az) * (X - CX) + Math.Cos(Az) * (Y - CY)
        Dim disc As Double = b * b - ((X - CX) ^ 2 + (Y - CY) ^ 2 - R * R)
        If disc < -0.000001 * (1 + R * R) Then Return 0
        disc = Math.Sqrt(Math.Max(disc, 0))
        Polar(X, Y, Az, -b + disc, xa, ya)
        Polar(X, Y, Az, -b - disc, xb, yb)
        Return If(disc = 0, 1, 2)
    End Function

    ''' <summary>
    ''' Centre (CX, CY) and radius R of the circle through three points; all three are 0 when the
    ''' points lie on one line.
    ''' </summary>
    Public Sub Circle3Points(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByRef CX As Double, ByRef CY As Double, ByRef R As Double)
        Dim d As Double = 2 * (x1 * (y2 - y3) + x2 * (y3 - y1) + x3 * (y1 - y2))
        CX = 0 : CY = 0 : R = 0
        If Math.Abs(d) < 0.000000001 Then Exit Sub
        Dim s1 As Double = x1 * x1 + y1 * y1, s2 As Double = x2 * x2 + y2 * y2, s3 As Double = x3 * x3 + y3 * y3
        CX = (s1 * (y2 - y3) + s2 * (y3 - y1) + s3 * (y1 - y2)) / d
        CY = (s1 * (x3 - x2) + s2 * (x1 - x3) + s3 * (x2 - x1)) / d
        R = geom.dist(CX, CY, x1, y1)
    End Sub

    ''' <summary>
    ''' Resection: the station that sees A to B under the clockwise angle Alpha and B to C under
    ''' Beta (radians). It is the second crossing, after B, of the two circles that carry those
    ''' angles. False when the station cannot be fixed (the four points on one circle).
    ''' </summary>
    Public Function Resection(ByVal xa As Double, ByVal ya As Double, ByVal xb As Double, ByVal yb As Double, ByVal xc As Double, ByVal yc As Double, ByVal Alpha As Double, ByVal Beta As Double, ByRef PX As Double, ByRef PY As Double) As Boolean
        If Math.Abs(Math.Sin(Alpha)) < 0.000000001 Or Math.Abs(Math.Sin(Beta)) < 0.000000001 Then Return False
        ' The centre of the circle seeing A to B under Alpha lies off the chord's middle, to the
        ' right of A to B, by half the chord times cot(Alpha).
        Dim k1 As Double = 0.5 / Math.Tan(Alpha), k2 As Double = 0.5 / Math.Tan(Beta)
        Dim o1x As Double = (xa + xb) / 2 + (yb - ya) * k1, o1y As Double = (ya + yb) / 2 - (xb - xa) * k1
        Dim o2x As Double = (xb + xc) / 2 + (yc - yb) * k2, o2y As Double = (yb + yc) / 2 - (xc - xb) * k2
        If geom.dist(o1x, o1y, o2x, o2y) < 0.000001 Then Return False
        Dim fx, fy As Double
        geom.PointOffset(o1x, o1y, o2x, o2y, xb, yb, fx, fy)
        PX = 2 * fx - xb : PY = 2 * fy - yb
        Return geom.dist(PX, PY, xb, yb) > 0.000001
    End Function

    ''' <summary>
    ''' Locate: asks the CAD for a point and takes the nearest project point (topography list, else
    ''' design list). P receives its x, y and height, Name its name. False when nothing was found
    ''' or the user ended the prompt.
    ''' </summary>
    Public Function a14locatepoint(ByRef P() As Double, ByRef Name As String, ByVal Prompt As String) As Boolean
        Try
            Dim pick As Object = acadapp.ActiveDocument.Utility.GetPoint(, Prompt)
            Dim pn(2) As Double, found As Object = Nothing, row As Integer
            For Each design As Boolean In New Boolean() {False, True}
                pn(0) = pick(0) : pn(1) = pick(1)
                If FindPointInPontsList(pn, found, Name, design, row) Then
                    ReDim P(2)
                    P(0) = pn(0) : P(1) = pn(1) : P(2) = pn(2)
                    Return True
                End If
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function

End Module
