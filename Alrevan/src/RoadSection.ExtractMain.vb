Option Strict Off
Option Explicit On

Partial Friend Class RoadSection

	''' <summary>The typical sections of TypicalList (rows 1..Rows-2): TypS by start station (column 1), Typ by end (column 2), named by column 11; Ntps and ndts their count.</summary>
	Sub GetTypicals(ByRef TypS() As Rsection, ByRef Ntps As Short, ByRef Typ() As Rsection, ByRef ndts As Short)
		Ntps = 0
		ReDim TypS(Math.Max(0, TypicalList.Rows - 2)) : ReDim Typ(UBound(TypS))
		For r As Integer = 1 To TypicalList.Rows - 2
			Ntps += 1
			TypS(Ntps).Initialize() : Typ(Ntps).Initialize()
			TypS(Ntps).Name = TypicalList.get_TextMatrix(r, 11) : Typ(Ntps).Name = TypS(Ntps).Name
			TypS(Ntps).Station = MyCsng(ConvertPoint(TypicalList.get_TextMatrix(r, 1)))
			Typ(Ntps).Station = MyCsng(ConvertPoint(TypicalList.get_TextMatrix(r, 2)))
		Next
		ndts = Ntps
	End Sub

	''' <summary>
	''' Builds the sections chosen in RoadSend (ROWS8 stations, ROWS2 names, 1-based) from the plan
	''' entities of their typical's layers (Ent(slot, typical row)): each slot's offset is where the
	''' section's normal first meets that layer on its side (slots above 40 right, in Right; below
	''' 40 left, in Left). indD returns the sections' count.
	''' </summary>
	Sub ExtractMain(ByRef Ent(,) As Entities, ByVal ExBy As Short, ByRef Right() As Rsection, ByRef Left() As Rsection, ByRef indD As Short, ByVal all As Boolean)
		Dim ip() As String = Nothing, X() As Double = Nothing, Y() As Double = Nothing, clo() As Single = Nothing, r() As Single = Nothing, clo2() As Single = Nothing, nIP As Short
		If Not GEtRoadData(ip, X, Y, clo, r, clo2, nIP, Globalvalue) Then Exit Sub
		Dim n As Integer = UBound(ROWS8)
		If UBound(Right) < n Then
			Dim o As Integer = UBound(Right)
			ReDim Preserve Right(n) : ReDim Preserve Left(n)
			For k As Integer = o + 1 To n : Right(k).Initialize() : Left(k).Initialize() : Next
		End If
		For k As Integer = 1 To n
			Dim st As Single = ROWS8(k)
			Right(k).Station = st : Left(k).Station = st : Right(k).Name = ROWS2(k) : Left(k).Name = ROWS2(k)
			Dim cx, cy, lx, ly, tot As Object
			RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, st, 0, cx, cy, tot)
			RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, st, 1, lx, ly, tot)
			Dim dx As Double = cx - lx, dy As Double = cy - ly ' unit normal to the right
			Dim tp As Integer = 1
			For t As Integer = 1 To UBound(Ent, 2)
				If st >= MyCsng(ConvertPoint(TypicalList.get_TextMatrix(t, 1))) And st <= MyCsng(ConvertPoint(TypicalList.get_TextMatrix(t, 2))) Then tp = t : Exit For
			Next
			If UBound(Ent, 2) < 1 Then Exit For
			For s As Integer = 22 To 58
				If s = 40 Then Continue For
				Dim best As Double = Double.MaxValue, sg As Integer = If(s > 40, 1, -1)
				With Ent(s, tp)
					For i As Integer = 1 To .nline
						With .Lines(i)
							For j As Integer = 1 To .num - 1
								CutSeg(cx, cy, dx, dy, sg, .points(j), .points(j + 1), best)
							Next
							If .closed And .num > 2 Then CutSeg(cx, cy, dx, dy, sg, .points(.num), .points(1), best)
						End With
					Next
					For i As Integer = 1 To .narcs
						CutCircle(cx, cy, dx, dy, sg, .Earcs(i).CenPoint.X, .Earcs(i).CenPoint.Y, .Earcs(i).rad, .Earcs(i).AngIn, .Earcs(i).AngOut, best)
					Next
					For i As Integer = 1 To .Ncircle
						CutCircle(cx, cy, dx, dy, sg, .Circles(i).xCenter, .Circles(i).yCenter, .Circles(i).radius, 0, 2 * Math.PI, best)
					Next
				End With
				If best < Double.MaxValue Then
					If sg > 0 Then Right(k).offset(s) = best Else Left(k).offset(s) = -best
				End If
			Next
		Next
		indD = n
	End Sub

	Private Sub CutSeg(ByVal cx As Double, ByVal cy As Double, ByVal dx As Double, ByVal dy As Double, ByVal sg As Integer, ByVal p As Rpoint, ByVal q As Rpoint, ByRef best As Double)
		Dim ex As Double = q.X - p.X, ey As Double = q.Y - p.Y, den As Double = dx * ey - dy * ex
		If den = 0 Then Exit Sub
		Dim t As Double = ((p.X - cx) * ey - (p.Y - cy) * ex) / den, u As Double = ((p.X - cx) * dy - (p.Y - cy) * dx) / den
		If u >= 0 And u <= 1 And t * sg > 0 And Math.Abs(t) < best Then best = Math.Abs(t)
	End Sub

	Private Sub CutCircle(ByVal cx As Double, ByVal cy As Double, ByVal dx As Double, ByVal dy As Double, ByVal sg As Integer, ByVal ox As Double, ByVal oy As Double, ByVal rad As Double, ByVal a1 As Double, ByVal a2 As Double, ByRef best As Double)
		Dim b As Double = dx * (cx - ox) + dy * (cy - oy), c As Double = (cx - ox) ^ 2 + (cy - oy) ^ 2 - rad ^ 2, D As Double = b * b - c
		If D < 0 Then Exit Sub
		For Each t As Double In {-b - Math.Sqrt(D), -b + Math.Sqrt(D)}
			Dim a As Double = Math.Atan2(cy + t * dy - oy, cx + t * dx - ox) - a1
			Do While a < 0 : a += 2 * Math.PI : Loop
			Dim sw As Double = a2 - a1
			Do While sw < 0 : sw += 2 * Math.PI : Loop
			If (a <= sw Or sw = 0) And t * sg > 0 And Math.Abs(t) < best Then best = Math.Abs(t)
		Next
	End Sub
End Class
