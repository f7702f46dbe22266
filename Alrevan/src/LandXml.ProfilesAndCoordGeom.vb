' Exports road data to LandXML by reading cross sections and longitudinal profiles from DAO tables
' into 1-based arrays, then building Profile and CoordGeom elements on a late-bound XML document.
' readfromvertical fills the arrays and counts that CreateProfiles consumes, and RadiusCalc turns
' each design curve length into a radius from the grades on either side. CreateCoordGeom walks the
' horizontal intersection points and hands each element to CreateLine, CreateSpiral or
' CreateCurve, which share one running tangent-point index. Most routines re-raise any error to
' the caller with its original number.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Module LandXml
	''' <summary>
	''' Loads every row of the per-road table at station stA into sects, with elevations in Elev and
	''' offsets in offs, and returns False when the station has no rows.
	''' </summary>
	Function readfromcross(ByRef RoadId As String, ByRef TablName As String, ByRef stA As Single, ByRef sects As CROSS, ByRef layer As String) As Boolean
		On Error GoTo TRATT

		Dim rsInt As DAO.Recordset

		' The table name is built as RoadId followed by TablName, so the same query serves every
		' section table of a road.
		If TablName = "sectLayers" Then
			rsInt = db.OpenRecordset("select distinct * from " & RoadId & TablName & " where st='" & stA & "' and nameL='" & Replace(layer, "'", "''") & "' ORDER BY INDEXPUT")
		ElseIf TablName = "structure1" Or TablName = "basin1" Then
			If selexp.format_Renamed = 1 Then
				' With format 1, structure and basin rows are limited to INDEXPUT 23 through 59.
				rsInt = db.OpenRecordset("select distinct * from " & RoadId & TablName & " where st='" & stA & "' and indexput>22 and indexput<60 ORDER BY INDEXPUT")
			Else
				rsInt = db.OpenRecordset(" select distinct * from " & RoadId & TablName & " where st='" & stA & "' ORDER BY INDEXPUT")
			End If
		Else
			rsInt = db.OpenRecordset(" select distinct * from " & RoadId & TablName & " where st='" & stA & "' ORDER BY INDEXPUT")
		End If

		' A DAO recordset reports its full RecordCount only after moving to the last row, so this
		' must run before the count is used.
		If Not rsInt.EOF Then rsInt.MoveLast()
		If rsInt.RecordCount > 0 Then
			sects.st = stA
			' ReDim to RecordCount gives slots 0..n; the loop fills 1..n and leaves slot 0 unused.
			ReDim sects.Elev(rsInt.RecordCount)
			ReDim sects.offs(rsInt.RecordCount)
			rsInt.MoveFirst()
			' The layer name is read once from the first row, since the query already filters on a
			' single layer.
			If TablName = "sectLayers" Then
				sects.layer = rsInt.Fields(" NameL").Value
			End If
			Dim ii As Short


			For ii = 1 To rsInt.RecordCount
				' Layer tables store elevation in a differently named column from the other
				' section tables.
				If TablName = "sectLayers" Then
                    sects.Elev(ii) = rsInt.Fields(" Elev").Value
				Else
                    sects.Elev(ii) = rsInt.Fields(" Elevation").Value
				End If
                sects.offs(ii) = rsInt.Fields(" offset").Value
                rsInt.MoveNext()
			Next ii
		Else
			readfromcross = False
			Exit Function
		End If
		readfromcross = True

		Exit Function
TRATT:
		' Re-raises with the same number so the caller's handler decides what to do.
		Err.Raise(Err.Number)
		Resume
	End Function

	''' <summary>
	''' Reads the design profile from Longdes and the existing ground profile from Longexist into
	''' 1-based arrays, setting numdes and numex to their row counts.
	''' </summary>
	Function readfromvertical(ByRef exelev As Double() , ByRef exst As Double() , ByRef deselev As Double() , ByRef desst As Double() , ByRef desclo As Double() , ByRef Road As String, ByRef numex As Short, ByRef numdes As Short) As Boolean
		On Error GoTo TRATT

		Dim rsP As DAO.Recordset
		Dim rsM As DAO.Recordset
		Dim ii As Object
		rsP = db.OpenRecordset(" select distinct * from Longdes where road='" & Replace(Road, "'", "''") & "' ORDER BY INDEXPUT")
		If Not rsP.EOF Then rsP.MoveLast()
		With rsP
			If .RecordCount > 0 Then
				ReDim deselev(rsP.RecordCount)
				ReDim desst(rsP.RecordCount)
				ReDim desclo(rsP.RecordCount)
				rsP.MoveFirst()
				For ii = 1 To rsP.RecordCount
                    deselev(ii) = rsP.Fields(" Elevation").Value
                    desst(ii) = rsP.Fields(" st").Value
                    ' A null TT leaves the slot at 0, which CreateProfiles then writes as a plain
                    ' PVI rather than a curve.
                    If Not IsDBNull(rsP.Fields("TT").Value) Then
                        desclo(ii) = rsP.Fields("TT").Value
                    End If
                    rsP.MoveNext()
				Next ii

				readfromvertical = True
				numdes = CShort(rsP.RecordCount)

			Else
				readfromvertical = False

			End If
		End With

		rsP.Close()
        ' The existing-ground query always runs, even when no design rows were found.
        rsM = db.OpenRecordset(" select distinct * from Longexist where road='" & Replace(Road, "'", "''") & "' ORDER BY INDEXPUT")
		If Not rsM.EOF Then rsM.MoveLast()
		With rsM
			If .RecordCount > 0 Then
				ReDim exelev(rsM.RecordCount)
				ReDim exst(rsM.RecordCount)
				rsM.MoveFirst()
				For ii = 1 To rsM.RecordCount
                    exelev(ii) = rsM.Fields(" Elevation").Value
                    exst(ii) = rsM.Fields(" st").Value
                    rsM.MoveNext()
				Next ii

				' The return value is overwritten here, so it reflects only the existing-ground
				' query; a road with existing rows but no design rows still returns True.
				readfromvertical = True
				numex = CShort(rsM.RecordCount)
				rsM.Close()
			Else
				readfromvertical = False
				rsM.Close()
				Exit Function
			End If
		End With

		Exit Function
TRATT:
		Err.Raise(Err.Number)
	End Function


	''' <summary>
	''' Appends a Profile element with an Existing ProfAlign of PVI points and a Design ProfAlign in
	''' which each point with a curve length becomes a CircCurve.
	''' </summary>
	Sub CreateProfiles(ByRef docElement As Object, ByRef doc As Object, ByRef RoadName As String, ByRef exelev As Double() , ByRef exst As Double() , ByRef deselev As Double() , ByRef desst As Double() , ByRef desclo As Double() , ByRef numex As Short, ByRef numdes As Short)
		On Error GoTo TRATT

		Dim ii As Object
		Dim sizeTG As String
		Dim newNode, oNewElement1, newNode2, newNode3, newNode5 As Object
		Dim rad As Double

		GetRoadName(RoadName, sizeTG)


		newNode2 = doc.createElement(" Profile")
        newNode = docElement.appendChild(newNode2)
		newNode.setAttribute(" name", sizeTG)
		If numex > 0 Then

			newNode5 = doc.createElement(" ProfAlign")
			oNewElement1 = newNode.appendChild(newNode5)
			oNewElement1.setAttribute(" name", " Existing")

			For ii = 1 To numex
				newNode3 = doc.createElement(" PVI")

				newNode2 = oNewElement1.appendChild(newNode3)
                ' Str writes a period as the decimal mark whatever the locale, and Trim removes
                ' the leading space Str gives non-negative numbers, so the text reads like "120.5
                ' 34.2".
                newNode2.Text = Trim(Str(exst(ii))) & " " & Trim(Str(exelev(ii)))

			Next ii
		End If
		If numdes > 0 Then
			newNode5 = doc.createElement(" ProfAlign")
			oNewElement1 = newNode.appendChild(newNode5)
			oNewElement1.setAttribute(" name", " Design")

			For ii = 1 To numdes

				If desclo(ii) = 0 Then
					'P.I.
					newNode3 = doc.createElement(" PVI")
					newNode2 = oNewElement1.appendChild(newNode3)

					newNode2.Text = Trim(Str(desst(ii))) & " " & Trim(Str(deselev(ii)))
				Else
					newNode3 = doc.createElement(" CircCurve")
					newNode2 = oNewElement1.appendChild(newNode3)

                    rad = 0
                    ' rad is reset first because RadiusCalc leaves it unchanged when the grades on
                    ' both sides are equal.
                    RadiusCalc(desst, deselev, desclo(ii), ii, rad)
                    newNode2.setAttribute(" length", Trim(Str(desclo(ii))))
                    newNode2.setAttribute(" radius", Trim(Str(rad)))

					newNode2.Text = Trim(Str(desst(ii))) & " " & Trim(Str(deselev(ii)))

				End If
			Next ii
		End If

		Exit Sub
TRATT:
		Err.Raise(Err.Number)
	End Sub
	''' <summary>
	''' Derives a vertical curve radius as curve length divided by the change in grade at point IND.
	''' Example: stations 0, 100, 200 with elevations 10, 12, 11 give grades 0.02 and -0.01, a
	''' change of 0.03, so TG 60 yields radius 2000. IND must have neighbours at IND-1 and IND+1 in
	''' the arrays.
	''' </summary>
	Sub RadiusCalc(ByRef st As Double() , ByRef Elev As Double() , ByRef TG As Double, ByVal IND As Short, ByRef Radius As Double)
		On Error GoTo TRATT

		Dim slope1 As Double
		Dim slope2 As Double
		' A zero-length leg would divide by zero, so its slope is left at 0.
		If st(IND) - st(IND - 1) = 0 Then
		Else
			slope1 = (Elev(IND) - Elev(IND - 1)) / (st(IND) - st(IND - 1))
		End If
		If st(IND + 1) - st(IND) = 0 Then
		Else
			slope2 = (Elev(IND + 1) - Elev(IND)) / (st(IND + 1) - st(IND))
		End If
		' Equal grades mean no curvature, and Radius keeps the value the caller passed in.
		If slope2 - slope1 = 0 Then
		Else
			Radius = TG / Math.Abs(slope2 - slope1)
		End If

		Exit Sub
TRATT:
		Err.Raise(Err.Number)
	End Sub
	''' <summary>
	''' Builds the horizontal alignment: for each interior intersection point it emits a tangent
	''' line, then an optional entry spiral, arc and exit spiral.
	''' </summary>
	Sub CreateCoordGeom(ByRef docElement As Object, ByRef doc As Object, ByRef cloIn As Single() , ByRef cloOut As Single() , ByRef Radius As Single() , ByRef Staline As Single() , ByRef tgy As Double() , ByRef tgx As Double() , ByRef Rotation As Short() , ByRef cenx As Double() , ByRef ceny As Double() , ByRef numTG As Short, ByRef numip As Short, ByRef ipY As Double() , ByRef ipX As Double() )
		On Error GoTo TRATT

		Dim newNode, oNewElement1 As Object
		Dim indTG As Short
		Dim ii As Object
		newNode = doc.createElement("CoordGeom")
		oNewElement1 = docElement.appendChild(newNode)

		indTG = 1
        ' indTG advances by 4 per point whether or not each optional element is written. With
        ' indTG at 1, the line runs from 1 to 2, the entry spiral uses 2, the curve runs from 3 to
        ' 4, the exit spiral uses 4, and the next line starts at 5.
        For ii = 2 To numip - 1
            CreateLine(oNewElement1, doc, indTG, Staline, tgy, tgx)
            indTG = indTG + 1
            If cloIn(ii) <> 0 Then
                CreateSpiral(oNewElement1, doc, indTG, ii, True, cloIn, cloOut, Radius, Staline, Rotation, tgy, tgx)
            End If
            indTG = indTG + 1
            If Radius(ii) <> 0 Then
                CreateCurve(oNewElement1, doc, indTG, ii, Staline, Rotation, Radius, tgy, tgx, cenx, ceny, ipY, ipX)
            End If
            indTG = indTG + 1
            If cloOut(ii) <> 0 Then
                CreateSpiral(oNewElement1, doc, indTG, ii, False, cloIn, cloOut, Radius, Staline, Rotation, tgy, tgx)
            End If
            indTG = indTG + 1
        Next ii

        ' The final tangent runs from point numTG-1 to numTG, after the last interior intersection
        ' point.
        CreateLine(oNewElement1, doc, numTG - 1, Staline, tgy, tgx)
        Exit Sub
TRATT:
        Dim num
        num = 0
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' Writes one Line whose start and end are tangent points indTG and indTG+1, with its start
    ''' station taken from Staline at the same index.
    ''' </summary>
    Sub CreateLine(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short, ByRef Staline As Single() , ByRef tgy As Double() , ByRef tgx As Double() )

        On Error GoTo TRATT
        Dim newNode, oNewElement1 As Object

        Dim ii As Object
        newNode = doc.createElement("Line")
        oNewElement1 = docElement.appendChild(newNode)
        oNewElement1.setAttribute("staStart", Staline(indTG))

        CreateStart(oNewElement1, doc, indTG, tgy, tgx)
        CreateEnd(oNewElement1, doc, indTG + 1, tgy, tgx)

        Exit Sub
TRATT:
        Dim num
        num = 0
        Err.Raise(Err.Number)
    End Sub


	''' <summary>
	''' Writes one arc: indTG indexes the tangent points and station, while indIP indexes the
	''' rotation, radius, centre and intersection point.
	''' </summary>
	Sub CreateCurve(ByRef docElement As Object, ByRef doc As Object, ByVal indTG As Short, ByVal indIP As Short, ByRef Staline As Single() , ByRef Rotation As Short() , ByRef Radius As Single() , ByRef tgy As Double() , ByRef tgx As Double() , ByRef cenx As Double() , ByRef ceny As Double() , ByRef ipY As Double() , ByRef ipX As Double() )

		On Error GoTo TRATT
		Dim newNode, newNode1 As Object
		Dim sizeTG As String

		Dim ii As Object
		newNode1 = doc.createElement("Curve")
		newNode = docElement.appendChild(newNode1)
		newNode.setAttribute("staStart", Staline(indTG))

		' A positive Rotation means counter-clockwise and a negative one clockwise.
		If Rotation(indIP) > 0 Then
			sizeTG = "ccw"
		ElseIf Rotation(indIP) < 0 Then
			sizeTG = "cw"
		End If

		newNode.setAttribute("rot", sizeTG)

		newNode.setAttribute("crvType", "arc")
		newNode.setAttribute("radius", Radius(indIP))

		' The children are appended in the order Start, Center, End, PI.
		CreateStart(newNode, doc, indTG, tgy, tgx)
		CreateCenter(newNode, doc, indIP, cenx, ceny)
		CreateEnd(newNode, doc, indTG + 1, tgy, tgx)
		CreatePI(newNode, doc, indIP, ipY, ipX)

		Exit Sub
' Unlike most routines here, this handler does not re-raise, so the caller goes on with whatever
' part of the curve was already appended.
TRATT:
		Dim num
		num = 0
	End Sub
	''' <summary>
	''' Although the parameter is named indTG, CreateCurve passes the intersection-point index here.
	''' </summary>
	Sub CreatePI(ByRef docElement As Object, ByRef doc As Object, ByRef indTG As Short, ByRef ipY As Double() , ByRef ipX As Double() )

		On Error GoTo TRATT
		Dim newNode, oNewElement1 As Object

		newNode = doc.createElement("PI")
		oNewElement1 = docElement.appendChild(newNode)
		Dim sizeTG As String


        ' The point is written as Y then X, separated by a space.
        sizeTG = Trim(Str(ipY(indTG))) & " " & Trim(Str(ipX(indTG)))

		oNewElement1.Text = sizeTG

		Exit Sub
TRATT:
		Dim num
		num = 0

	End Sub
End Module
