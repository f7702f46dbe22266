' Adds cross-section stations where reference edge lines begin or end near the road centerline,
' and draws chart elements for a section profile. AddStationsByReferenceEdges projects both
' endpoints of each line onto the centerline. Each endpoint within the side limits adds a station
' and fills it from topography and by interpolation. Write21 writes value and position labels,
' draws the scaled values as polylines split at wide gaps, and adds a chain of dimensions. Its
' label text goes to file number 3, which must be open beforehand.
Option Strict Off
Option Explicit On

Partial Module ROADS
	
	
	Public Sub AddStationsByReferenceEdges(ByRef Lines() As RoadEXTRAC.Rline, ByRef lnum As Short, ByRef Road As String, ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clo2() As Single, ByRef nIP As Short, ByRef LeftD As Single, ByRef RightD As Single)
		
		Dim clos, ofs As Single
		Dim i, segment As Short
		On Error GoTo er

		If lnum = 0 Then Exit Sub
		For i = 1 To lnum
            ' Projects the line's first point onto the centerline, giving its chainage in clos and
            ' its signed offset in ofs.
            RoadCenterLine.Oncenterline2A(X, Y, clo, r, clo2, nIP, Lines(i).points(1).X, Lines(i).points(1).Y, clos, ofs, segment, 0, 0)
            clos = System.Math.Round(clos, 2)
			
			' A negative offset is checked against LeftD and any other against RightD. For
			' example, with LeftD = -15 an offset of -10 adds a station and -20 does not.
			If ofs < 0 Then
				If ofs > LeftD Then
					CenterA.Addst1(clos, True, False, "", False)
					Walls.GetTopoInAddedSec(clos, Road)
                    Walls.InterpolateSection(clos, Road)
                End If
            Else
                If ofs < RightD Then
                    CenterA.Addst1(clos, True, False, "", False)
                    Walls.GetTopoInAddedSec(clos, Road)
                    Walls.InterpolateSection(clos, Road)
                End If
            End If
            ' Same test for the line's last point, points(num).
            RoadCenterLine.Oncenterline2A(X, Y, clo, r, clo2, nIP, Lines(i).points(Lines(i).num).X, Lines(i).points(Lines(i).num).Y, clos, ofs, segment, 0, 0)
            clos = System.Math.Round(clos, 2)

            If ofs < 0 Then
                If ofs > LeftD Then
                    CenterA.Addst1(clos, True, False, "", False)
                    Walls.GetTopoInAddedSec(clos, Road)
                    Walls.InterpolateSection(clos, Road)
                End If
            Else
                If ofs < RightD Then
                    CenterA.Addst1(clos, True, False, "", False)
                    Walls.GetTopoInAddedSec(clos, Road)
                    Walls.InterpolateSection(clos, Road)
                End If
            End If
        Next
        Exit Sub
' Any error ends the loop quietly, and stations added before it stay.
er:
		Err.Clear()
		
	End Sub
	
	Public Sub Write21(ByRef l As String, ByRef l2 As String, ByRef xg() As Single, ByRef g() As Single, ByRef num As Short, ByRef y1 As Double, ByRef y2 As Double, ByRef factor As Single, ByRef bas As Single, ByVal d As Single, ByRef leftx As Single, ByRef writetxt As Boolean, Optional ByRef Y As Double = 0, Optional ByRef sca As Single = 0)
		
		
		'===writes the elements for chart
		'd is user defined margin in chart
		On Error GoTo er4
		Dim xar As Double
		Dim i, z, cnt As Short
		Dim cont As Boolean
		Dim v As Object
		Dim VS2 As String
		Dim prx As Single
		
		' A start far to the left lets the first label pass the spacing test.
		prx = -1000
		
		
		If writetxt Then
			For i = 1 To num
				' Full labels are written only once x has moved more than d past the last one.
				' With d = 5 and the last label at 10, a point at 13 is skipped.
				If xg(i) - prx > d Then
					xar = (xg(i))
					RoadSect.TextS(l, xar, y1, d, 90)
					PrintLine(3, makestring(g(i), False))
					RoadSect.TextS(l, xar, y2, d, 90)
					PrintLine(3, makestring(xg(i) + leftx, False))
					prx = xar
				Else
					' At a crowded point with a positive scale, only the value label is written,
					' shifted right by d, and only when the value jumps by more than 0.3.
					If sca > 0 And Math.Abs(g(i) - g(i - 1)) > 0.3 Then
						xar = CDbl(xg(i) + d)
						RoadSect.TextS(l, xar, y1, d, 90)
						PrintLine(3, makestring(g(i), False))
						
					End If
				End If
			Next 
		End If
		
		cnt = 1
trd: 
		RoadLayout.Qstart(l2, 0)
		For z = cnt To num
			v = (g(z) * factor - bas)
			
			If z > (cnt) And z < num Then
				'this condition cheks whether there are parts with 'no property' (left of dimension start and right of dimension end ,extreme left and right cases)
				If xg(z) - xg(z - 1) > 30 And (Not writetxt) Then
					cont = True
				End If
			End If
			
            If Not cont Then
                RoadLayout.vertex(l2, xg(z), v, 0, 0)
            Else
                RoadLayout.qend(l2, 0)
                cnt = z
                cont = False
                GoTo trd
            End If

        Next 
        RoadLayout.qend(l2, 0)
        If sca > 0 Then
            xar = xg(1)
            ' Dimensions link successive points more than d apart, and the last one always ends at
            ' xg(num).
            For z = 2 To num - 1
                If xg(z) - xar > d Then
                    VS2 = "dimensions"
                    RoadLayout.Dimension(VS2, xar, (xg(z)), Y, sca)
                    xar = (xg(z))
                End If
            Next
            VS2 = "dimensions"
            RoadLayout.Dimension(VS2, xar, (xg(num)), Y, sca)
        End If
		
		Exit Sub
er4: 
		' Errors end drawing quietly.
		v = 0
	End Sub
End Module
