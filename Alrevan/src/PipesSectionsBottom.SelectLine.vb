' Reads the line and polyline entities on the "VerEdit" layer of the active drawing and writes
' their vertices into one of the form's profile grids, copying the same points into the caller's
' dx/dy arrays. The pipe type picks the grid. For type 2, each vertex also gets a station spacing,
' an elevation and a value worked out from the ground profile that GetdatGround loads for the
' pipe. Lightweight polylines are merged into the existing rows by station, and rows are inserted
' so that stations stay in ascending order. Once all entities are read, flagChange is set, and
' GetDropAndRadiusFromDBforExistStations runs on the grid for the pipe.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class PipesSectionsBottom
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Returns True only when at least one ACDBLINE, 2D/3D polyline or lightweight polyline was
	''' read; otherwise it keeps the default False. dx, dy and nry are reset first and end up sized
	''' to the grid's row count, with each point stored at the same index as its grid row.
	''' </summary>
	Public Function SelectLine(ByRef dx() As Single, ByRef dy() As Single, ByRef nry As Short, ByRef Temp As Object, ByRef flagChange As Boolean, ByRef typepipe As Short, ByRef PipeId As Integer) As Boolean
		On Error GoTo L1

		Erase dx
		Erase dy
		nry = 0

		Dim auxsset As Object

		Dim vidx, vval As Short
		Dim aux As Object
		Dim idx As Short
		Dim jjaux As Short

		Dim CurrentStyle As Double
		Dim ibulge As Short

		Dim dTemp As String
		Dim Temp1 As Object
		Dim LongEdit As Object

		Dim vxThrow As Single
		Dim rfparam As GeneralParameters.Parameters

		Dim saux As String
		Dim avalue(4) As Object
		Dim idxarr(4) As Short
		Dim vidxarr() As Double
		Dim ivnt As Short
		Dim vdx(2) As Object
		Dim vdy(2) As Double
		Dim start, end_Renamed As Object

		Dim LongFirstpoint As Single
		Dim idxStartRange As Short
		Dim yyStartRange As Double

		Dim idxGround As Short
		Dim arrayx() As Single
		Dim arrayy() As Single

		Dim gRow As Short

		Dim azLong As Single

		Dim newRow As Short

		generalParam.readparameters(rfparam)
		' The ground arrays feed OnLong, and arrayx(idxGround) later serves as the station limit
		' for lightweight polyline vertices.
		GetdatGround(pipesdb, PipeId, idxGround, arrayx, arrayy, 0)

		Select Case typepipe
			Case 0, 1
				LongEdit = listmanholes
			Case 2
				LongEdit = listdesign

			Case 3

		End Select

		Dim edge As Single = 1

		vdx(0) = 0
		vdx(1) = 0
		vdx(2) = 0
		vdy(0) = 0
		vdy(1) = 0
		vdy(2) = 0

		start = VB6.CopyArray(vdx)
		end_Renamed = VB6.CopyArray(vdy)

		' The filter pairs DXF group codes with values: -4 opens and closes the or/and groups, and
		' code 8 is the layer name, so only entities on layer VerEdit match. Select mode 5 takes
		' every matching entity in the drawing, so the all-zero start and end points mark no
		' window.
		saux = "VerEdit"
		idxarr(0) = -4
		avalue(0) = "<or"
		idxarr(1) = -4
		avalue(1) = "<and"
		idxarr(2) = 8
		avalue(2) = saux
		idxarr(3) = -4
		avalue(3) = "and>"
		idxarr(4) = -4
		avalue(4) = "or>"

		RestoreACADWindow(10)

		' From here on, a failing statement is skipped instead of jumping to L1, so its target
		' keeps its previous value and execution continues.
		On Error Resume Next
		Err.Clear()

		auxsset = ROADS.Doc1.ActiveSelectionSet
		' If the active selection set can't be obtained, the function exits returning False.
		If Err.Number Then
			auxsset = Nothing
			Exit Function
		End If

		auxsset.Clear()

		auxsset.Select(5, start, end_Renamed, idxarr, avalue)

		auxsset = ROADS.Doc1.ActiveSelectionSet

		vxThrow = ROADS.Gmin * edge

		If typepipe = 2 Then
			If LongEdit.rows = 1 Then
				LongEdit.rows = 2
			End If
			LongEdit.row = 1
		End If

		ivnt = 1

		If AcadVersion Then

			' vval is preset to -1 so that a failing count read leaves it at -1 and the function
			' returns False.
			vval = -1
			vval = auxsset.count - 1

			If vval >= 0 Then
				If typepipe = 2 Then
					' The design grid has its old values in columns 4 to 13 cleared only when it
					' has more than two rows.
					If LongEdit.rows > 2 Then
						For vidx = 1 To LongEdit.rows - 1
							LongEdit.TextMatrix(vidx, 4) = ""
							LongEdit.TextMatrix(vidx, 5) = ""
							LongEdit.TextMatrix(vidx, 6) = ""
							LongEdit.TextMatrix(vidx, 7) = ""
							LongEdit.TextMatrix(vidx, 8) = ""
							LongEdit.TextMatrix(vidx, 9) = ""
							LongEdit.TextMatrix(vidx, 10) = ""
							LongEdit.TextMatrix(vidx, 11) = ""
							LongEdit.TextMatrix(vidx, 12) = ""
							LongEdit.TextMatrix(vidx, 13) = ""
						Next 'vidx
					End If
				Else
					For vidx = 1 To LongEdit.rows - 1
						LongEdit.TextMatrix(vidx, 4) = ""
						LongEdit.TextMatrix(vidx, 5) = ""
						LongEdit.TextMatrix(vidx, 6) = ""
						LongEdit.TextMatrix(vidx, 7) = ""
						LongEdit.TextMatrix(vidx, 8) = ""
						LongEdit.TextMatrix(vidx, 9) = ""
						LongEdit.TextMatrix(vidx, 10) = ""
						LongEdit.TextMatrix(vidx, 11) = ""
						LongEdit.TextMatrix(vidx, 12) = ""
						LongEdit.TextMatrix(vidx, 13) = ""
					Next 'vidx
				End If
			Else
				Return False
			End If

			ivnt = 1
			For idx = 0 To vval

				Select Case UCase(auxsset(idx).EntityName)
					Case UCase("ACDBLINE")

						SelectLine = True

						aux = auxsset.Item(idx)
						Temp1 = auxsset.Item(idx).startpoint

						Call AddRow3(ivnt, LongEdit)

						' Y is shifted by Gmin times edge and then divided by edge; edge is 1, so
						' a start point (5, 2) with Gmin 100 gives column 2 = 102.
						LongEdit.TextMatrix(ivnt, 1) = makeNum(CDbl(Temp1(0)))

						vxThrow = ROADS.Gmin * edge

						LongEdit.TextMatrix(ivnt, 2) = makeNum((makeNum(CDbl(Temp1(1))) + vxThrow) / edge)

						' dx and dy grow with the grid so that index ivnt always exists, and nry
						' mirrors the grid's row count.
						ReDim Preserve dx(LongEdit.rows)
						ReDim Preserve dy(LongEdit.rows)
						nry = LongEdit.rows
						dx(ivnt) = makeNum(CDbl(Temp1(0)))
						dy(ivnt) = makeNum((makeNum(CDbl(Temp1(1))) + vxThrow) / edge)

						LongEdit.row = LongEdit.row + 1
						ivnt = LongEdit.row

						With LongEdit
							Call AddRow3(.row, LongEdit)
						End With

						Temp1 = auxsset.Item(idx).endpoint

						Call AddRow3(ivnt, LongEdit)
						' Unless GlobalGas is 1, column 5 of the end-point row holds the entity's
						' index in the selection set.
						If GlobalGas <> 1 Then
							LongEdit.TextMatrix(ivnt, 5) = idx
						End If

						LongEdit.TextMatrix(ivnt, 1) = makeNum(CDbl(Temp1(0)))
						LongEdit.TextMatrix(ivnt, 2) = makeNum((makeNum(CDbl(Temp1(1))) + vxThrow) / edge)

						ReDim Preserve dx(LongEdit.rows)
						ReDim Preserve dy(LongEdit.rows)
						nry = LongEdit.rows
						dx(ivnt) = makeNum(CDbl(Temp1(0)))
						dy(ivnt) = makeNum((makeNum(CDbl(Temp1(1))) + vxThrow) / edge)

						LongEdit.row = LongEdit.row + 1
						ivnt = LongEdit.row

						With LongEdit
							Call AddRow3(.row, LongEdit)
						End With
						ivnt = LongEdit.row

					Case UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE")

						SelectLine = True

						aux = auxsset.Item(idx)
						Temp = aux.coordinates
						' vidxarr holds one bulge per vertex, starting at index 1; a coordinates
						' array of 9 values (3 vertices) gives it an upper bound of 4.
						ReDim vidxarr((UBound(Temp) + 1) / 3 + 1)

						ibulge = 0
						idxStartRange = 1
						For jjaux = 0 To UBound(Temp) Step 3
							CurrentStyle = aux.GetBulge(ibulge)
							vidxarr(ibulge + 1) = CurrentStyle

							ibulge = ibulge + 1

							Select Case typepipe
								Case 0, 1
									' For manhole grids, each vertex's station and scaled
									' elevation go to FindStationRow, and idxStartRange carries
									' over between vertices of the same polyline.
									yyStartRange = makeNum(CDbl(Temp(jjaux + 1)) / hfactor + vxThrow)

									FindStationRow(Temp(jjaux), idxStartRange, yyStartRange, RangeTo)

								Case 2

									' Negative stations are written as 0.00.
									If makeNum(CDbl(Temp(jjaux))) < 0 Then
										LongEdit.TextMatrix(ivnt, 1) = "0.00"
									Else
										LongEdit.TextMatrix(ivnt, 1) = makeNum(CDbl(Temp(jjaux)))
									End If
									azLong = LongEdit.TextMatrix(ivnt, 1)
									' Elevation is y / hfactor + Gmin; y 30 with hfactor 10 and
									' Gmin 100 gives 103.
									LongEdit.TextMatrix(ivnt, 3) = makeNum(CDbl(Temp(jjaux + 1)) / hfactor + vxThrow)

									If ivnt > 1 Then
										' Column 2 is the station distance from the previous row,
										' e.g. a station of 25 after 10 gives 15.
										LongEdit.TextMatrix(ivnt, 2) = makestring(PortVal(LongEdit.TextMatrix(ivnt, 1)) - PortVal(LongEdit.TextMatrix(ivnt - 1, 1)), False)
									End If

									' OnLong fills LongFirstpoint from the ground arrays at
									' station azLong, and column 4 is that value minus this row's
									' elevation.
									OnLong(arrayx, arrayy, idxGround, azLong, LongFirstpoint)

									LongEdit.TextMatrix(ivnt, 4) = makeC(LongFirstpoint - LongEdit.TextMatrix(ivnt, 3))

									LongEdit.row = ivnt + 1
									LongEdit.Col = 4
									LongEdit.Col = 5

								Case 3

							End Select

							vxThrow = ROADS.Gmin * edge

							ReDim Preserve dx(LongEdit.rows)
							ReDim Preserve dy(LongEdit.rows)
							nry = LongEdit.rows

							dx(ivnt) = makeNum(CDbl(Temp(jjaux)))
							dy(ivnt) = makeNum(CDbl(Temp(jjaux + 1)) / hfactor + vxThrow)

							ivnt = LongEdit.row

							' Each 2D/3D vertex appends a grid row, so the grid grows by one row
							' per vertex.
							LongEdit.rows = LongEdit.rows + 1

							ivnt = LongEdit.row
						Next 'jjaux
					Case UCase("ACDBPOLYLINE")
						SelectLine = True

						aux = auxsset.Item(idx)
						Temp = aux.coordinates

						idxStartRange = 1
						For jjaux = 0 To UBound(Temp) Step 2
							Select Case typepipe
								Case 0, 1
									yyStartRange = makeNum(CDbl(Temp(jjaux + 1)) / hfactor + vxThrow)

									FindStationRow(Temp(jjaux), idxStartRange, yyStartRange, RangeTo)

								Case 2
									If makeNum(CDbl(Temp(jjaux))) < 0 Then
										LongEdit.TextMatrix(ivnt, 1) = "0.00"
									Else

										' A vertex beyond the ground limit arrayx(idxGround) is
										' clamped to it. It is written to a row counted back from
										' the end, less the rows inserted so far (newRow).
										If makeNum(CDbl(Temp(jjaux))) > arrayx(idxGround) Then
											ivnt = LongEdit.rows - 2 - newRow
											LongEdit.TextMatrix(ivnt, 1) = makeNum(arrayx(idxGround))
										Else
											dTemp = makeNum(CDbl(Temp(jjaux)))
											' The scan from ivnt finds the first row whose station
											' is at least the vertex's: an equal station is
											' overwritten and a greater one gets a new row
											' inserted before it. With stations 0, 10, 20 in rows
											' 1-3, a vertex at 15 inserts row 3 holding 15 and
											' pushes 20 to row 4.
											For gRow = ivnt To LongEdit.rows - 1
												If CSng(dTemp) <= CSng(LongEdit.TextMatrix(gRow, 1)) Then    'buscar mayores o iguales
													If CSng(dTemp) = CSng(LongEdit.TextMatrix(gRow, 1)) Then
														LongEdit.TextMatrix(gRow, 1) = makeNum(CDbl(Temp(jjaux)))
													Else
														LongEdit.row = gRow - 1
														LongEdit.AddItem("", gRow)
														newRow += 1

														LongEdit.TextMatrix(gRow, 1) = makeNum(CDbl(Temp(jjaux)))
													End If

													ivnt = gRow
													Exit For
												End If
											Next
											' No row has an equal or greater station: the vertex goes on a new last row.
											If gRow = LongEdit.rows Then
												LongEdit.rows = LongEdit.rows + 1
												LongEdit.TextMatrix(gRow, 1) = makeNum(CDbl(Temp(jjaux)))
												ivnt = gRow
											End If
										End If
									End If

									azLong = LongEdit.TextMatrix(ivnt, 1)
									LongEdit.TextMatrix(ivnt, 3) = makeNum(CDbl(Temp(jjaux + 1)) / hfactor + vxThrow)

									If ivnt > 1 Then
										LongEdit.TextMatrix(ivnt, 2) = makestring(PortVal(LongEdit.TextMatrix(ivnt, 1)) - PortVal(LongEdit.TextMatrix(ivnt - 1, 1)), False)
									End If

									OnLong(arrayx, arrayy, idxGround, azLong, LongFirstpoint)

									LongEdit.TextMatrix(ivnt, 4) = makeC(LongFirstpoint - LongEdit.TextMatrix(ivnt, 3))

									LongEdit.row = ivnt

									LongEdit.Col = 4
									LongEdit.Col = 6

								Case 3

							End Select

							vxThrow = ROADS.Gmin * edge

							ReDim Preserve dx(LongEdit.rows)
							ReDim Preserve dy(LongEdit.rows)
							nry = LongEdit.rows
							dx(ivnt) = makeNum(CDbl(Temp(jjaux)))
							dy(ivnt) = makeNum(CDbl(Temp(jjaux + 1)) / hfactor + vxThrow)

							ivnt = LongEdit.row

							' After each vertex the grid gains a row and the current row advances,
							' so ivnt points past the vertex just written.
							LongEdit.rows = LongEdit.rows + 1

							LongEdit.row = LongEdit.row + 1

							ivnt = LongEdit.row

						Next 'jjaux
				End Select

			Next 'idx

			' Reached only when the selection held at least one entity.
			flagChange = True
		End If

		' Runs whenever the selection set was reached, even when AcadVersion is false.
		GetDropAndRadiusFromDBforExistStations(LongEdit, PipeId)

		Exit Function

L1:
		Err()

	End Function
End Class
