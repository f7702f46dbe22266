' Builds a polyline of vertex points from an ordered list of line, spiral and curve elements,
' filling ipX and ipY with coordinates, Radius with the curve radius at a vertex, and cloIn and
' clout with spiral lengths. Elements are visited from index 1 in order, and the five output
' arrays are always resized together so they share one upper bound. After each element numip is
' set to that bound, so each branch treats numip as the index of the last vertex written so far.
' Any runtime error jumps to RadErr.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module LandXml


	Public Sub makeIPs(ByRef Elements() As Geomelements, ByRef ipX() As Double, ByRef ipY() As Double, ByRef cloIn() As Double, ByRef clout() As Double, ByRef Radius() As Double, ByRef numip As Short)
		On Error GoTo bye

		' Output starts with slot 1 as the first vertex; slot 0 is kept by Preserve but never
		' written here.
		numip = 1
		ReDim Preserve ipX(numip)
		ReDim Preserve ipY(numip)
		ReDim Preserve cloIn(numip)
		ReDim Preserve clout(numip)
		ReDim Preserve Radius(numip)

		Dim i As Object
		Dim alfap As Object
		Dim istart As Object
		Dim istart2 As Object
		Dim ipxT As Object
		Dim ipyT As Object
		Dim ipxP1 As Double
		Dim ipyP1 As Double
		Dim ipxP2 As Double
		Dim ipyP2 As Double
		Dim x As Double
		Dim y As Double

		' Elements(0) is never read; the loop relies on element 1 being the start of the
		' alignment.
		For i = 1 To UBound(Elements)
			If Elements(i).Name = "line" Then
				' The first line writes two vertices at once, its start in slot 1 and its end in
				' slot 2.
				If i = 1 Then
					ReDim Preserve ipX(numip + 1)
					ReDim Preserve ipY(numip + 1)
					ReDim Preserve cloIn(numip + 1)
					ReDim Preserve clout(numip + 1)
					ReDim Preserve Radius(numip + 1)
					ipX(numip) = Elements(i).xs
					ipY(numip) = Elements(i).ys
					ipX(UBound(ipX)) = Elements(i).xe
					ipY(UBound(ipY)) = Elements(i).ye
				Else
					' Ends are compared as Single, so tiny Double differences still count as
					' connected: 100.000001 and 100.0000012 both round to 100.0. A connected line
					' adds its end as a new vertex; an unconnected one only overwrites the last
					' vertex.
					If CSng(Elements(i - 1).xe) = CSng(Elements(i).xs) And CSng(Elements(i - 1).ye) = CSng(Elements(i).ys) Then
						ReDim Preserve ipX(numip + 1)
						ReDim Preserve ipY(numip + 1)
						ReDim Preserve cloIn(numip + 1)
						ReDim Preserve clout(numip + 1)
						ReDim Preserve Radius(numip + 1)
						ipX(UBound(ipX)) = Elements(i).xe
						ipY(UBound(ipY)) = Elements(i).ye
					Else
						ipX(UBound(ipX)) = Elements(i).xe
						ipY(UBound(ipY)) = Elements(i).ye
					End If
				End If
			ElseIf Elements(i).Name = "spiral" Then
				' A spiral adds no vertex. One followed by a curve is stored as cloIn on the
				' current vertex, otherwise as clout. AndAlso keeps the last element from reading
				' past the array.
				If i < UBound(Elements) AndAlso Elements(i + 1).Name = "curve" Then
					cloIn(numip) = Elements(i).Length
				Else
					clout(numip) = Elements(i).Length
				End If
			ElseIf Elements(i).Name = "curve" Then

				Dim ys As Double
				Dim xs As Double
				Dim istar As Short
				Dim z As Single
				' A curve whose ipX and ipY are both zero is treated as having no point yet, and
				' one is worked out from its neighbours.
				If Elements(i).ipX = 0 And Elements(i).ipY = 0 Then
					If i = 1 And Elements(i + 1).Name = "line" Then
						alfap = geom.alfa(Elements(i).xCenter, Elements(i).yCenter, Elements(i).xs, Elements(i).ys)

						xs = Elements(i).xs
						ys = Elements(i).ys
						Dim r2 As Double = 5
						Dim tau As Double = 0
						' 1.570796326795 is pi/2, so the angle is turned a quarter turn before the
						' call.
						Dim alfa As Double = alfap - 1.570796326795
						RoadLayout.trans2a(xs, ys, r2, tau, alfa, ipxT, ipyT)

						' istart2 goes through a Short and is written back, so its value carries
						' over to later calls within this run.
						istar = istart2
						z = 0
						RoadEXTRAC.LineLine3(istar, Elements(i).xs, Elements(i).ys, ipxT, ipyT, Elements(i + 1).xe, Elements(i + 1).ye, Elements(i).xe, Elements(i).ye, x, y, z)
						istart2 = istar
						' The values left in x and y replace the last vertex. A new vertex then
						' takes the following line's end, and both slots get the curve radius.
						ipX(UBound(ipX)) = x
						ipY(UBound(ipY)) = y
						Radius(UBound(Radius)) = Elements(i).Radius

						ReDim Preserve ipX(numip + 1)
						ReDim Preserve ipY(numip + 1)
						ReDim Preserve cloIn(numip + 1)
						ReDim Preserve clout(numip + 1)
						ReDim Preserve Radius(numip + 1)

						ipX(UBound(ipX)) = Elements(i + 1).xe
						ipY(UBound(ipY)) = Elements(i + 1).ye
						Radius(UBound(Radius)) = Elements(i).Radius

					ElseIf Elements(i - 1).Name = "line" And Elements(i + 1).Name = "line" Then
						geom.LineLine(istart, Elements(i - 1).xs, Elements(i - 1).ys, Elements(i - 1).xe, Elements(i - 1).ye, Elements(i + 1).xe, Elements(i + 1).ye, Elements(i + 1).xs, Elements(i + 1).ys, Elements(i).ipX, Elements(i).ipY)
						' The curve's ipX and ipY still both being zero after LineLine means no
						' point was produced, so two points from parallels are used instead: the
						' first replaces the last vertex and the second is appended.
						If Elements(i).ipX = 0 And Elements(i).ipY = 0 Then
							geom.parallels(istart, Elements(i).xs, Elements(i).ys, Elements(i).xe, Elements(i).ye, Elements(i).Radius, ipxP1, ipyP1, ipxP2, ipyP2)
							ipX(UBound(ipX)) = ipxP1
							ipY(UBound(ipY)) = ipyP1
							Radius(UBound(Radius)) = Elements(i).Radius

							ReDim Preserve ipX(numip + 1)
							ReDim Preserve ipY(numip + 1)
							ReDim Preserve cloIn(numip + 1)
							ReDim Preserve clout(numip + 1)
							ReDim Preserve Radius(numip + 1)

							ipX(UBound(ipX)) = ipxP2
							ipY(UBound(ipY)) = ipyP2
							Radius(UBound(Radius)) = Elements(i).Radius
						End If
					ElseIf Elements(i - 1).Name = "curve" And Elements(i + 1).Name = "curve" Then
						' Each of the four neighbour coordinates must be nonzero, otherwise the
						' curve keeps its zero point and adds no vertex below.
						If Not Elements(i - 1).ipX = 0 And Not Elements(i - 1).ipY = 0 And Not Elements(i + 1).ipX = 0 And Not Elements(i + 1).ipY = 0 Then
							istar = istart
							z = 0
							RoadEXTRAC.LineLine3(istar, Elements(i).xs, Elements(i).ys, Elements(i - 1).ipX, Elements(i - 1).ipY, Elements(i).xe, Elements(i).ye, Elements(i + 1).ipX, Elements(i + 1).ipY, Elements(i).ipX, Elements(i).ipY, z)
							istart = istar
						End If
					End If
				End If


				' A point counts as present only when both coordinates are nonzero.
				If Not Elements(i).ipX = 0 And Not Elements(i).ipY = 0 Then
					' With numip = 1 this fills slots 1 to 3 with the curve start, its point with
					' radius, and the following line's start position taken from the curve end.
					If i = 1 Then
						If Elements(i + 1).Name = "line" Then
							ReDim Preserve ipX(numip + 2)
							ReDim Preserve ipY(numip + 2)
							ReDim Preserve cloIn(numip + 2)
							ReDim Preserve clout(numip + 2)
							ReDim Preserve Radius(numip + 2)

							ipX(numip) = Elements(i).xs
							ipY(numip) = Elements(i).ys
							ipX(numip + 1) = Elements(i).ipX
							ipY(numip + 1) = Elements(i).ipY
							Radius(numip + 1) = Elements(i).Radius
							ipX(numip + 2) = Elements(i).xe
							ipY(numip + 2) = Elements(i).ye
						Else
							'curve
							ReDim Preserve ipX(numip + 1)
							ReDim Preserve ipY(numip + 1)
							ReDim Preserve cloIn(numip + 1)
							ReDim Preserve clout(numip + 1)
							ReDim Preserve Radius(numip + 1)


							ipX(numip) = Elements(i).xs
							ipY(numip) = Elements(i).ys
							ipX(numip + 1) = Elements(i).ipX
							ipY(numip + 1) = Elements(i).ipY
							Radius(numip + 1) = Elements(i).Radius
						End If
					ElseIf i = UBound(Elements) Then
						'last pline
						ReDim Preserve ipX(numip + 2)
						ReDim Preserve ipY(numip + 2)
						ReDim Preserve cloIn(numip + 2)
						ReDim Preserve clout(numip + 2)
						ReDim Preserve Radius(numip + 2)

						ipX(UBound(ipX) - 1) = Elements(i).ipX
						ipY(UBound(ipY) - 1) = Elements(i).ipY
						Radius(UBound(Radius) - 1) = Elements(i).Radius

						ipX(UBound(ipX)) = Elements(i).xe
						ipY(UBound(ipY)) = Elements(i).ye
					ElseIf i > 1 Then
						'middle
						If Elements(i).xs = ipX(numip) And Elements(i).ys = ipY(numip) Or Elements(i - 1).Name = "spiral" Then
							If i > 2 And i + 2 <= UBound(Elements) Then
								If Elements(i - 2).Name = "line" And Elements(i + 2).Name = "line" And Elements(i + 1).Name <> "curve" Then
									istar = istart
									z = 0
									' Both targets use UBound(ipX), which is valid because all
									' five arrays share the same bound.
									RoadEXTRAC.LineLine3(istar, Elements(i - 2).xs, Elements(i - 2).ys, Elements(i - 2).xe, Elements(i - 2).ye, Elements(i + 2).xe, Elements(i + 2).ye, Elements(i + 2).xs, Elements(i + 2).ys, ipX(UBound(ipX)), ipY(UBound(ipX)), z)
									istart = istar
									Radius(UBound(Radius)) = Elements(i).Radius
								Else
									ipX(UBound(ipX)) = Elements(i).ipX
									ipY(UBound(ipY)) = Elements(i).ipY
									Radius(UBound(Radius)) = Elements(i).Radius
								End If
							Else
								ipX(UBound(ipX)) = Elements(i).ipX
								ipY(UBound(ipY)) = Elements(i).ipY
								Radius(UBound(Radius)) = Elements(i).Radius
							End If
						ElseIf CSng(Elements(i).ipX) <> CSng(ipX(UBound(ipX))) Or CSng(Elements(i).ipY) <> CSng(ipY(UBound(ipY))) Then
							ReDim Preserve ipX(numip + 1)
							ReDim Preserve ipY(numip + 1)
							ReDim Preserve cloIn(numip + 1)
							ReDim Preserve clout(numip + 1)
							ReDim Preserve Radius(numip + 1)

							ipX(UBound(ipX)) = Elements(i).ipX
							ipY(UBound(ipY)) = Elements(i).ipY
							Radius(UBound(Radius)) = Elements(i).Radius
						End If
					ElseIf CSng(Elements(i).ipX) <> CSng(ipX(UBound(ipX))) And CSng(Elements(i).ipY) <> CSng(ipY(UBound(ipY))) Then
						ReDim Preserve ipX(numip + 1)
						ReDim Preserve ipY(numip + 1)
						ReDim Preserve cloIn(numip + 1)
						ReDim Preserve clout(numip + 1)
						ReDim Preserve Radius(numip + 1)

						ipX(UBound(ipX)) = Elements(i).ipX
						ipY(UBound(ipY)) = Elements(i).ipY
						Radius(UBound(Radius)) = Elements(i).Radius
					End If
				End If


			End If
			' numip is a Short, so more than 32767 vertices raises an overflow error that goes to
			' the handler.
			numip = UBound(ipX)
		Next i

		Exit Sub
' The handler leaves the arrays holding whatever was written before the error.
bye:
		RadErr()
	End Sub

End Module
