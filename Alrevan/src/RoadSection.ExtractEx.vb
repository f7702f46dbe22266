' Extracts road cross sections from CAD drawing entities and writes them into the road's database
' tables. ExtractEx prepares the typical-section grid and the parameters, and can let the user
' pick existing sections to redo, erasing their stored points. Then, for each typical row, it
' selects the drawing entities on each referenced layer through the IntelliCAD or AutoCAD
' selection API and caches the lines, arcs and circles per slot. ExtractMain turns the cache into
' right and left sections, which are matched by name against the earlier list to decide which rows
' to delete, append or update. Right-side points go to the STRUCTURE1 table and left-side points
' to BASIN1, each raised by the designed profile elevation from OnLong2. Module state such as
' Globalvalue, ROWS8, ROWS2, FFlag and the getparam record links the steps, and Option Compare
' Text makes every string comparison here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' The routine takes no arguments and works only through form controls, module-level variables
	''' and the database. Until the On Error Resume Next that follows the layout dialog, runtime
	''' errors jump to pppp11.
	''' </summary>
	Sub ExtractEx()
		Dim ee, hh, irec, k, L0, i, lcol As Object
		Dim az As String
		Dim CurRoad As Object
		Dim BricsSet, acaddb1 As Object
		Dim ST1, Ext1, StC As Short
		Dim ElevC As Single
		Dim Lines() As Rline
		Dim ECircles() As Ecircle
		Dim arc() As Rarc
		Dim RightNew(), LeftNew(), RightUpd(), LeftUpd() As Rsection
		Dim TypS(), Typ() As Rsection
		Dim Ntps, ndts As Short
		Dim NLPOINTS, NLines, NLCIR As Short
		Dim Flag44 As Boolean
		Dim enttemp As entitytemp
		Dim EntExc(,) As Entities
		Dim gg, tuhh, ND, indD, StartIdx As Short
		Dim Lhome(), StDel(), Rows8c() As Single
		Dim Rhome(), Names1(), NamesNew(), NamesKeep(), NamesUpd() As String
		Dim NDel, NNew, NUpd As Short
		Dim ss55, RR45, RsRoads, RsDes, rsRoad, RsTemp As DAO.Recordset
		Dim d, SqlSide, g, j, LAT, A2, LL, ss66, layer1, tuld22, LName, NameStation As Object
		Dim widthlayer, Indeximen, UU, Sep1, exist1, e1, sects, FileE1, ent, Name2 As Object
		Dim file As String
		Dim Temp, m1d, A1d, com As Object
		Dim SavedRoad As String
		Dim ZeroDone As Boolean
		Dim mm As String
		Dim ja, ic, ncl, NN, jjj, jj2, ia, ib, ia1, ia11, NLong As Short
		Dim gy As Double
		Dim cnt1 As Integer
		Dim tuoldcad As Integer
		Dim cline As Rcenterline
		Dim RsCl As Object
		Dim xcl(), ycl() As Double
		Dim rcl(), clotIn(), clotOut() As Single
		Dim LStat(), LElev(), LTT() As Single
		Dim SqlDitchR, SqlDitchL, SqlBerma, SqlNames, SqlLand, SqlBeside, SqlUtil As String
		Dim RoadLayout1 As RoadLayout_frm

		' flagex2 stays True for the whole run and is cleared only on the normal exit at the end;
		' every early Exit Sub leaves it True.
		flagex2 = True
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
		Dim UpdSect As Boolean = True
		On Error GoTo pppp11
		convertCivil.Sender1 = "roadsl"
		SavedRoad = Globalvalue

		' Makes sure grid row 1 exists, with 0 in column 1 and, when empty, the converted value of
		' dist2 in column 2, before writetoDB2 and UpdateDBTPSections run.
		With TypicalList
			If .Rows = 1 Then .Rows = 2
			.row = 1
			.col = 1
			If .Text = "" Then .Text = 0
			.col = 2
			If .Text = "" Then .Text = MyCsng(ConvertPoint((dist2.Text)))
		End With

		writetoDB2()

		UpdateDBTPSections()

		'Get Road Name
		If Flagex3 = True Then
			' With Flagex3 set, the road comes from myroad; otherwise RoadNames maps the combo
			' text to the road name used in the roadslist lookup below.
			mm = myroad
		Else
			mm = RoadNames((Roadselect1.Text))
		End If

		If Not Roadselect1.SelectedIndex = -1 Then
			com = Roadselect1.SelectedIndex
		End If
		Dim secList(80) As Short
		Dim Right(30) As Rsection
		Dim Left(30) As Rsection
		Dim jj As Short
		For jj = 0 To 30
			Right(jj).Initialize()
			Left(jj).Initialize()
		Next
		Dim m1() As Double
		Dim A1() As Double
		ReDim m1(2)
		ReDim A1(2)
		m1(0) = 0
		m1(1) = 0
		m1(2) = 0

		A1(0) = 0
		A1(1) = 0
		A1(2) = 0

		' m1d and A1d are copies of two zeroed three-element arrays, passed as the two corner
		' points of the AutoCAD selection call.
		m1d = CopyArray(m1)
		A1d = CopyArray(A1)

		' indexarray holds the filter group codes and indexarrayn the matching values for the CAD
		' selection; both are filled per layer below.
		Dim indexarray(4) As Short
		Dim indexarrayn(4) As Object
		enttemp.Initialize()
		'set variable to read general parameters
		Dim getparam As GeneralParameters.Parameters
		'read general parameters
		generalParam.readparameters(getparam)

		' DontGetTAll is stored as False and the parameters are read back, so getparam matches the
		' stored values; the flag is tested again near the end to decide whether ROADS.GeTAll
		' runs.
		getparam.DontGetTAll = False

		generalParam.writeparameters(getparam)

		generalParam.readparameters(getparam)

		'Save Current Road Name
		Temp = CurRoad

		' ExBy is 2 when Each1 is 0 and 0 otherwise; it is only passed on to ExtractMain.
		If Each1 = 0 Then
			ExBy = 2
		Else
			ExBy = 0
		End If
		Dim NCHI As Boolean
		NCHI = False
		'get typicals
		GetTypicals(TypS, Ntps, Typ, ndts)

		'Checklayers
		checklayers(TpStruc, Ntps, Flag44)
		' When checklayers sets Flag44 the routine returns before this method changes any table.
		If Flag44 Then Exit Sub

		db.Execute("update roadslist set ExtractLayer ='" & Trim(az) & "'   where road='" & Globalvalue & "' ")

		'find the sections
		Dim LONgDES As DAO.Recordset
		Dim LONgDESt As DAO.Recordset
		Dim str1 As String
		str1 = "LongDES"
		LONgDES = db.OpenRecordset("select distinct *  from " & str1 & " WHERE road='" & Globalvalue & "' ORDER BY INDEXPUT")
		' A missing designed vertical alignment only triggers a warning; extraction goes on, and
		' the profile is later padded with two zero-elevation points.
		If LONgDES.RecordCount = 0 Then
			MsgBox((convertstring("No designed Vertical Alignment", getparam.lang)), , (convertstring("Warning!", getparam.lang)))
		End If

		' Single quotes in the road name are doubled so the name can sit inside the SQL string
		' literal.
		LONgDESt = db.OpenRecordset("select * from roadslist WHERE roadname='" & Replace(Trim(mm), "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
		Dim ssl1 As String
		ssl1 = Trim(LONgDESt.Fields("Road").Value) & "names"
		' When the roadslist row is found, its first field becomes Globalvalue, the table-name
		' prefix used by every later query in this method.
		If LONgDESt.RecordCount > 0 Then
			Globalvalue = LONgDESt.Fields(0).Value
			file = Globalvalue
		End If
		'exists 1
		FileE1 = Trim(Globalvalue & "STRUCTURE1")

		db.Execute("delete * from  " & FileE1 & "  where st=Null ;")

		Dim same As String
		same = Globalvalue & "exist1"

		' StR, ST1 and StC become 1 when the exist1, BASIN1 and STRUCTURE1 tables of this road
		' hold rows, and Ext1 when the names table does; together they decide whether old sections
		' are offered for replacement.
		Dim RR44 As DAO.Recordset
		RR44 = db.OpenRecordset("SELECT * from  " & same & "  ")
		Dim StR As Short
		If Not RR44.RecordCount = 0 Then StR = 1
		'EXISTS
		FileE1 = Trim(Globalvalue & "BASIN1")
		RR44 = db.OpenRecordset("SELECT * from  " & FileE1 & " ")
		If Not RR44.RecordCount = 0 Then ST1 = 1
		FileE1 = Trim(Globalvalue & "STRUCTURE1")
		RR44 = db.OpenRecordset("SELECT * from  " & FileE1 & " ")
		If Not RR44.RecordCount = 0 Then StC = 1
		'sections
		FileE1 = Trim(Globalvalue) & "names"
		sects = db.CreateQueryDef("", "select distinct *  from " & FileE1 & "  ORDER BY INDEXPUT")

		RR44 = sects.OpenRecordset
		sects.Close()
		sects = Nothing
		' MoveLast followed by MoveFirst makes DAO count every record, so RecordCount below is the
		' full number of names rows.
		If Not RR44.EOF Then RR44.MoveLast() : RR44.MoveFirst()
		If Not RR44.RecordCount = 0 Then Ext1 = 1

		'sections
		If Ext1 > 0 And (StR > 0 Or ST1 > 0 Or StC > 0) Then
			' Runs only when names exist and at least one of the other three tables has data.
			' Otherwise the selection and deletion step is skipped, StartIdx stays 0, and Lhome
			' and Rhome are never assigned.
			SectionsList.Rows = 1
			For NN = 0 To RR44.RecordCount - 1
				' Records with a null field 1 get no grid row. For the others, field 1 goes to
				' column 1, field 0 to column 2, hide1 to column 0, fields 3 to 10 to columns 4 to
				' 11, and freeze and updatesect to columns 14 and 15.
				If Not IsDBNull(RR44.Fields(1).Value) Then
					SectionsList.Rows = SectionsList.Rows + 1

					SectionsList.col = 1
					SectionsList.row = SectionsList.Rows - 1
					SectionsList.Text = RR44.Fields(1).Value
					SectionsList.col = 2
					If Not IsDBNull(RR44.Fields(0).Value) Then
						SectionsList.Text = RR44.Fields(0).Value
					End If

					SectionsList.col = 0
					If Not IsDBNull(RR44.Fields("hide1").Value) Then
						SectionsList.Text = RR44.Fields("hide1").Value
					Else
						SectionsList.Text = ""
					End If

					For lcol = 4 To 11
						SectionsList.col = lcol
						If Not IsDBNull(RR44.Fields(lcol - 1).Value) Then
							SectionsList.Text = RR44.Fields(lcol - 1).Value
						End If
					Next
					SectionsList.col = 14
					If Not IsDBNull(RR44.Fields("freeze").Value) Then SectionsList.Text = RR44.Fields("freeze").Value

					SectionsList.col = 15
					If Not IsDBNull(RR44.Fields("updatesect").Value) Then SectionsList.Text = RR44.Fields("updatesect").Value

				End If
				RR44.MoveNext()
			Next
			SectionsList.col = 1
			SectionsList.row = 1
			RR44.Close()
			RR44 = Nothing
			' Name1 shows the text of row 1, column 1, the first name listed.
			Name1.Text = SectionsList.Text
			Dim RoadSend1 As New RoadSend
			RoadSend1.Text = ("Select sections to be changed")

			Cursor.Current = System.Windows.Forms.Cursors.Default
			RoadSend1.Text = ("Select sections to change")

			' RoadSend lets the user choose sections; when flagsendto is False the routine returns
			' before BASIN1 and STRUCTURE1 are cleared.
			RoadSend1.ShowDialog()
			If Not flagsendto Then
				Exit Sub
			End If

			' ROWS8, filled by the dialog, holds the chosen stations from index 1: ssI1 takes its
			' first entry and indD its last element.
			e1 = UBound(ROWS8)
			Dim ssI1 As Single
			ssI1 = ROWS8(1)
			indD = ROWS8(e1)
			Dim rs As DAO.Recordset
			' The names row whose st equals the first chosen station supplies StartIdx as its
			' INDEXPUT minus one, so renumbering later starts at that row's own index: INDEXPUT 5
			' gives StartIdx 4, and the first renumbered section gets 5. A full extraction
			' (flagexall) starts from 0.
			rs = db.OpenRecordset("select * from " & FileE1 & " WHERE st='" & ssI1 & "' ")

			If flagexall = False Then
				StartIdx = rs.Fields("INDEXPUT").Value
				StartIdx = StartIdx - 1
			Else
				StartIdx = 0
			End If
			Sender5 = "Extract"

			Cursor.Current = System.Windows.Forms.Cursors.Default
			RoadDia.Text = "Warning!"
			RoadDia.DiaCaption = "Old data exists. The operation will erase old sections!" & Chr(13) & "Press Ok to continue or Cancel to abort."
			RoadDia.ViewMode = FormViewMode.vmRoadDiaExtract
			RoadDia.ShowDialog()

			' RoadDia asks for confirmation; unless Rep2 is True the routine resets the cursor,
			' sets FFlag and returns.
			If Rep2 Then

				generalParam.readparameters(getparam)

				' Lhome and Rhome keep copies of ROWS8 and ROWS2 before ROWS8 is resized and
				' overwritten with the extracted stations.
				Lhome = CopyArray(ROWS8)
				Rhome = CopyArray(ROWS2)
				FileE1 = Trim(Globalvalue & "BASIN1")
				exist1 = Trim(Globalvalue & "STRUCTURE1")
				' A full extraction empties BASIN1 and STRUCTURE1; a partial one deletes only the
				' rows whose st matches a chosen station.
				If flagexall = True Then
					db.Execute("delete * from  " & FileE1 & " ")
					db.Execute("delete * from  " & exist1 & " ")
				Else

					Dim exist As String
					exist = "delete * from  " & FileE1 & " where "
					Dim SS3 As String
					SS3 = "delete * from  " & exist1 & " where "
					' ND starts at 0, so only the first test lacks the leading or: stations 20 and
					' 40 give where val(st)='20' or val(st)='40'.
					For jj = 1 To UBound(ROWS8)
						ND = ND + 1
						If ND = 1 Then
							Sep1 = ""
						Else
							Sep1 = " or"
						End If
						exist = exist & Sep1 & " val(st)=" & "'" & Val(CStr(ROWS8(jj))) & "' "
						SS3 = SS3 & Sep1 & " val(st)=" & "'" & Val(CStr(ROWS8(jj))) & "' "
					Next

					db.Execute((exist))
					db.Execute((SS3))

				End If
			Else
				Cursor.Current = System.Windows.Forms.Cursors.Default
				Me.Cursor = System.Windows.Forms.Cursors.Default
				FFlag = True
				Exit Sub
			End If
		End If

		Cursor.Current = System.Windows.Forms.Cursors.Default

		NLines = 0
		FFlag = True

		' The layout form is shown modally here; its okbutton_Click handler is called again at the
		' end if FFlag has been cleared by then.
		RoadLayout1 = New RoadLayout_frm
		RoadLayout1.ShowDialog()

		percent = 0
		ew.ProgressBar.Value = percent
		ew.ProgressBar.Visible = True
		ProgressBarRoadSections.Visible = True
		ProgressBarRoadSections.Value = percent

		UU = ((3 / (lc.Items.Count)) - 1)

		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		RestoreACADWindow()
		If Err.Number Then Err.Clear()
		Sleep(100)
		' From here on errors no longer reach pppp11: a failing statement is skipped and the next
		' one runs, including inside the CAD and database loops.
		On Error Resume Next

		Err.Clear()

		' Grid rows 1 to Rows-2 are processed as typical rows; enttemp and EntExc are sized 0 to
		' 80 by 0 to Rows-2 and are indexed by INDEXPUT-1 and by grid row.
		tuoldcad = TypicalList.Rows

		ReDim Preserve enttemp.enttemp(80, tuoldcad - 2)

		ReDim Preserve EntExc(80, tuoldcad - 2)

		FileE1 = Trim(Globalvalue & "TSTRUCTURE1")
		' The layer cache in nameoflayer slots 22 to 58 is cleared for each typical row, so every
		' typical row selects its layers from the drawing again.
		For ia = 1 To tuoldcad - 2
			For jjj = 23 To 59
				enttemp.nameoflayer(jjj - 1) = ""
			Next

			TypicalList.row = ia

			' Rows of TSTRUCTURE1 for this typical row are those whose trimmed st matches column
			' 11 of the grid row; if none match, the station in station2 is used instead.
			ss55 = db.OpenRecordset("select distinct *  from " & FileE1 & " WHERE trim(st)='" & Trim(TypicalList.TextMatrix(TypicalList.row, 11)) & "' ORDER BY INDEXPUT")
			If ss55.RecordCount = 0 Then
				ss55 = db.OpenRecordset("select distinct *  from " & FileE1 & " WHERE trim(st)='" & Trim(station2.Text) & "' ORDER BY INDEXPUT")
			End If
			' Forces a full RecordCount for the loop below.
			If Not ss55.EOF Then ss55.MoveLast() : ss55.MoveFirst()

			For ia11 = 0 To ss55.RecordCount - 1

				Indeximen = ss55.Fields("INDEXPUT").Value

				' A record is used only when field 1 or field 2 is nonzero, or field 3 equals 41,
				' and INDEXPUT is nonzero; a Layer of 0 also skips it. INDEXPUT minus one is the
				' slot that receives the layer's entities.
				If (MyCsng(ss55.Fields(1).Value) <> 0 Or MyCsng(ss55.Fields(2).Value) <> 0 Or ss55.Fields(3).Value = 41) And ss55.Fields("INDEXPUT").Value <> 0 Then

					If ss55.Fields("Layer").Value <> 0 Then
						widthlayer = ss55.Fields("Layer").Value

						' Looks for the layer among cached slots 22 to 58, ignoring case; a hit
						' sets gg to -1 and tuhh to that slot, and a miss leaves gg at 0.
						For jj2 = 23 To 59

							If enttemp.nameoflayer(jj2 - 1) = widthlayer Then
								gg = -1
								tuhh = jj2 - 1
								Exit For
							Else
								gg = 0
							End If

						Next
						' On a miss the drawing is queried. Group code -4 carries the grouping
						' operators and group code 8 the layer name, so the filter keeps entities
						' on layer widthlayer.
						If Not gg Then
							indexarray(0) = -4
							indexarrayn(0) = "<or"
							indexarray(1) = -4
							indexarrayn(1) = "<and"
							indexarray(2) = 8
							indexarrayn(2) = widthlayer
							indexarray(3) = -4
							indexarrayn(3) = "and>"
							indexarray(4) = -4
							indexarrayn(4) = "or>"

							RestoreACADWindow(10)
							On Error Resume Next

							Err.Clear()
							' new code for getline brice cad
							If BricscadVersion Then
								ACAD_GetActiveSelectionSet(BricsSet)
								' IntelliCAD's Select takes point objects for the corners; both
								' are created at the origin.
								LName = CType(IntelliCADApplication_definst.Library, IntelliCAD.IIcadLibrary).CreatePoint(0, 0, 0)
								NameStation = CType(IntelliCADApplication_definst.Library, IntelliCAD.IIcadLibrary).CreatePoint(0, 0, 0)

								BricsSet.Clear()
								BricsSet.Select(CShort(11), LName, NameStation, indexarray, indexarrayn)

							Else
								'old code for getline in the other versions
								ACAD_GetActiveSelectionSet(acaddb1)
								acaddb1.Clear()
								' Mode 5 is AutoCAD's select-all mode, so the zero corner points
								' do not narrow the set; only the layer filter does.
								acaddb1.Select(5, m1d, A1d, indexarray, indexarrayn)

								acaddb1 = acadapp.ActiveDocument.ActiveSelectionSet

							End If
							If (a14) Then
								RestoreACADWindow(10)
							End If
							If BricscadVersion Then
								NLines = 0
								NLPOINTS = 0
								' Lines gets one slot per selected entity, from index 1, which is
								' enough because each entity adds at most one line.
								ReDim Preserve Lines(BricsSet.count)
								UU = (15) / (BricsSet.count)
								tuld22 = BricsSet.count
								For i = 1 To tuld22
									' GetAsyncKeyState(27) below zero means Escape is held; the
									' routine hides the progress bars and returns, leaving any
									' deletions already done in place.
									If (GetAsyncKeyState(27) < 0) Then
										printstatus("<Cancel>")
										Cursor.Current = System.Windows.Forms.Cursors.Default
										ew.ProgressBar.Value = 100
										ProgressBarFinish()

										ProgressBarRoadSections.Value = 100
										ProgressBarRoadSections.Visible = False
										Exit Sub
									End If
									ent = BricsSet.Item(i)
									Name1.Text = ent.EntityName
									layer1 = ent.Layer
									ss66 = False

									' Only lightweight polylines, lines and arcs are stored in
									' this branch; the other listed types store nothing.
									Select Case LCase(Name1.Text)
										Case "lightweightpolyline"

											NLines = NLines + 1
											Lines(NLines).num = BricsSet.Item(i).coordinates.count
											Lines(NLines).closed = BricsSet.Item(i).closed
											ReDim Preserve Lines(NLines).points(Lines(NLines).num)
											ReDim Preserve Lines(NLines).Bulges(Lines(NLines).num)
											ja = 0

											' Vertex k, counted from 1, goes to points(k), and the
											' bulge read at index k-1 goes to Bulges(k-1), so
											' Bulges here starts at 0.
											For ic = 1 To BricsSet.Item(i).coordinates.count
												gy = BricsSet.Item(i).GetBulge(ja)
												Lines(NLines).Bulges(ja) = gy
												ja = ja + 1
												Lines(NLines).points(ja).X = BricsSet.Item(i).coordinates.Item(ic).X
												Lines(NLines).points(ja).Y = BricsSet.Item(i).coordinates.Item(ic).Y

											Next
										Case "3dpoly"

											LL = 5
											ss66 = True
										Case "line"
											L0 = L0 + 1
											Name2 = BricsSet.Item(i)
											' A line becomes a two-point Line record with the
											' start in points(1), the end in points(2), and Z kept
											' for both.
											NLines = NLines + 1
											Lines(NLines).num = 2
											ReDim Preserve Lines(NLines).points(2)
											Lines(NLines).points(1).X = BricsSet.Item(i).startpoint.X
											Lines(NLines).points(1).Y = BricsSet.Item(i).startpoint.Y
											Lines(NLines).points(1).z = MyCsng(BricsSet.Item(i).startpoint.z)
											Lines(NLines).points(2).X = BricsSet.Item(i).endpoint.X
											Lines(NLines).points(2).Y = BricsSet.Item(i).endpoint.Y
											Lines(NLines).points(2).z = MyCsng(BricsSet.Item(i).endpoint.z)
										Case "arc"
											' Arcs fill the arc array from index 1 with centre,
											' angles, radius, length and end points; NLPOINTS
											' counts arcs, not points.
											NLPOINTS = NLPOINTS + 1
											ReDim Preserve arc(NLPOINTS)
											BricsSet.Item(i).center
											arc(NLPOINTS).AngIn = BricsSet(i).StartAngle
											arc(NLPOINTS).AngOut = BricsSet(i).EndAngle
											arc(NLPOINTS).CenPoint.X = BricsSet.Item(i).center.X
											arc(NLPOINTS).CenPoint.Y = BricsSet.Item(i).center.Y
											arc(NLPOINTS).rad = BricsSet(i).radius
											arc(NLPOINTS).Length = BricsSet(i).Length
											arc(NLPOINTS).num = NLPOINTS
											ReDim Preserve arc(NLPOINTS).points(2)
											arc(NLPOINTS).points(1).X = BricsSet.Item(i).startpoint.X
											arc(NLPOINTS).points(1).Y = BricsSet.Item(i).startpoint.Y
											arc(NLPOINTS).points(2).X = BricsSet.Item(i).endpoint.X
											arc(NLPOINTS).points(2).Y = BricsSet.Item(i).endpoint.Y

										Case "point"
											LL = 4
											ss66 = True
										Case "circle"
											LL = 0
											ss66 = True
										Case "blockinsert"
											LL = 1
											ss66 = True
										Case "text"
											LL = 6
											ss66 = True

									End Select
								Next
								' In this branch lines and arcs are copied into the slot once
								' after the loop; nline and narcs tell how many entries are valid,
								' since the arrays can hold more slots.
								enttemp.enttemp(Indeximen - 1, ia).Lines = CopyArray(Lines)
								enttemp.enttemp(Indeximen - 1, ia).nline = NLines
								enttemp.enttemp(Indeximen - 1, ia).Earcs = CopyArray(arc)
								enttemp.enttemp(Indeximen - 1, ia).narcs = NLPOINTS
							Else
								NLines = 0
								NLPOINTS = 0
								NLCIR = 0
								ReDim Preserve Lines(acaddb1.count)
								' The AutoCAD set is indexed from 0. Each entity adds 15 divided
								' by the entity count to the progress bars, so one layer moves
								' them by 15.
								UU = (15) / acaddb1.count
								tuld22 = acaddb1.count - 1
								L0 = 0
								For ia1 = 0 To tuld22

									If (GetAsyncKeyState(27) < 0) Then
										printstatus("<Cancel>")
										Cursor.Current = System.Windows.Forms.Cursors.Default
										ew.ProgressBar.Value = 100
										ProgressBarFinish()

										ProgressBarRoadSections.Value = 100
										ProgressBarRoadSections.Visible = False
										Exit Sub
									End If
									percent = percent + (UU)
									ew.ProgressBar.Value = percent
									ProgressBarRoadSections.Value = percent
									' EntityName returns AutoCAD class names such as AcDbLine;
									' both sides are uppercased before they are compared.
									Select Case UCase(acaddb1(ia1).EntityName)
										Case UCase("acdbarc")
											NLPOINTS = NLPOINTS + 1
											ReDim Preserve arc(NLPOINTS)
											A2 = acaddb1.Item(ia1).center
											arc(NLPOINTS).AngIn = acaddb1(ia1).StartAngle
											arc(NLPOINTS).AngOut = acaddb1(ia1).EndAngle
											arc(NLPOINTS).CenPoint.X = A2(0)
											arc(NLPOINTS).CenPoint.Y = A2(1)
											arc(NLPOINTS).rad = acaddb1(ia1).radius
											arc(NLPOINTS).Length = acaddb1(ia1).ArcLength
											arc(NLPOINTS).num = NLPOINTS
											A2 = acaddb1.Item(ia1).startpoint
											ReDim Preserve arc(NLPOINTS).points(2)
											arc(NLPOINTS).points(1).X = A2(0)
											arc(NLPOINTS).points(1).Y = A2(1)
											A2 = acaddb1.Item(ia1).endpoint
											arc(NLPOINTS).points(2).X = A2(0)
											arc(NLPOINTS).points(2).Y = A2(1)
											' In this branch each kind is copied into the slot
											' right after an entity of that kind is read, so a
											' layer without arcs, circles or lines leaves that
											' part of the slot as it was.
											enttemp.enttemp(Indeximen - 1, ia).Earcs = CopyArray(arc)
											enttemp.enttemp(Indeximen - 1, ia).narcs = NLPOINTS
										Case UCase("acdbcircle")

											NLCIR = NLCIR + 1
											ReDim Preserve ECircles(NLCIR)
											' Circles keep only centre X, centre Y and radius,
											' indexed from 1 by NLCIR.
											A2 = acaddb1(ia1).center
											ECircles(NLCIR).xCenter = A2(0)
											ECircles(NLCIR).yCenter = A2(1)
											ECircles(NLCIR).radius = acaddb1(ia1).radius
											enttemp.enttemp(Indeximen - 1, ia).Circles = CopyArray(ECircles)

											enttemp.enttemp(Indeximen - 1, ia).Ncircle = NLCIR

										Case UCase("ACDBLINE")
											L0 = L0 + 1
											Name2 = acaddb1.Item(ia1)
											NLines = NLines + 1
											Lines(NLines).num = 2

											A2 = acaddb1.Item(ia1).startpoint
											Lines(NLines).closed = acaddb1(ia1).closed
											ReDim Lines(NLines).points(2)
											ReDim Lines(NLines).Bulges(2)
											Lines(NLines).points(1).X = A2(0)
											Lines(NLines).points(1).Y = A2(1)
											Lines(NLines).points(1).z = MyCsng(A2(2))
											A2 = acaddb1.Item(ia1).endpoint

											Lines(NLines).points(2).X = A2(0)
											Lines(NLines).points(2).Y = A2(1)
											Lines(NLines).points(2).z = MyCsng(A2(2))

											enttemp.enttemp(Indeximen - 1, ia).Lines = CopyArray(Lines)
											enttemp.enttemp(Indeximen - 1, ia).nline = NLines
										Case UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE")
											Name2 = acaddb1.Item(ia1)
											LAT = Name2.coordinates
											NLines = NLines + 1
											' These polylines return a flat X, Y, Z list, so the
											' vertex count is the list length divided by 3: nine
											' values (UBound 8) give 3 vertices. The bulge of
											' vertex k goes to Bulges(k), matching points(k).
											Lines(NLines).num = (UBound(LAT) + 1) / 3
											Lines(NLines).closed = acaddb1(ia1).closed
											ReDim Preserve Lines(NLines).points(Lines(NLines).num)
											ReDim Preserve Lines(NLines).Bulges(Lines(NLines).num)

											ja = 0
											For ic = 0 To UBound(LAT) Step 3
												gy = Name2.GetBulge(ja)
												Lines(NLines).Bulges(ja + 1) = gy
												ja = ja + 1
												Lines(NLines).points(ja).X = LAT(ic)
												Lines(NLines).points(ja).Y = LAT(ic + 1)
												Lines(NLines).points(ja).z = MyCsng(LAT(ic + 2))
											Next
											enttemp.enttemp(Indeximen - 1, ia).Lines = CopyArray(Lines)
											enttemp.enttemp(Indeximen - 1, ia).nline = NLines
										Case UCase("ACDBPOLYLINE")

											Name2 = acaddb1.Item(ia1)
											LAT = Name2.coordinates
											NLines = NLines + 1
											' Lightweight polylines return a flat X, Y list, so
											' the count is the length divided by 2: eight values
											' (UBound 7) give 4 vertices. Z is not set here.
											Lines(NLines).num = (UBound(LAT) + 1) / 2
											Lines(NLines).closed = acaddb1(ia1).closed
											ReDim Preserve Lines(NLines).points(Lines(NLines).num)
											ReDim Preserve Lines(NLines).Bulges(Lines(NLines).num)

											ja = 0
											For ic = 0 To UBound(LAT) Step 2
												gy = Name2.GetBulge(ja)
												Lines(NLines).Bulges(ja + 1) = gy
												ja = ja + 1
												Lines(NLines).points(ja).X = LAT(ic)
												Lines(NLines).points(ja).Y = LAT(ic + 1)
											Next
											enttemp.enttemp(Indeximen - 1, ia).Lines = CopyArray(Lines)
											enttemp.enttemp(Indeximen - 1, ia).nline = NLines
									End Select

								Next
							End If
							' Recording the layer in nameoflayer lets later records of this
							' typical row on the same layer take the cached branch instead of a
							' new selection.
							enttemp.enttemp(Indeximen - 1, ia).Layer = widthlayer
							enttemp.nameoflayer(Indeximen - 1) = widthlayer

						Else

							' Cache hit: the slot gets copies of the lines, arcs and circles
							' already read into slot tuhh, with no drawing query.
							enttemp.nameoflayer(Indeximen - 1) = widthlayer
							enttemp.enttemp(Indeximen - 1, ia).Layer = widthlayer
							enttemp.enttemp(Indeximen - 1, ia).Lines = CopyArray(enttemp.enttemp(tuhh, ia).Lines)
							enttemp.enttemp(Indeximen - 1, ia).nline = enttemp.enttemp(tuhh, ia).nline
							enttemp.enttemp(Indeximen - 1, ia).Earcs = CopyArray(enttemp.enttemp(tuhh, ia).Earcs)
							enttemp.enttemp(Indeximen - 1, ia).narcs = enttemp.enttemp(tuhh, ia).narcs
							enttemp.enttemp(Indeximen - 1, ia).Circles = CopyArray(enttemp.enttemp(tuhh, ia).Circles)
							enttemp.enttemp(Indeximen - 1, ia).Ncircle = enttemp.enttemp(tuhh, ia).Ncircle

						End If
					End If
				End If
				ss55.MoveNext()
			Next

		Next
		ss55.Close()
		ss55 = Nothing
		' EntExc, the array passed to ExtractMain, receives copies of slots 22 to 58 for each
		' typical row.
		For ib = 1 To tuoldcad - 2
			For ia = 23 To 59
				EntExc(ia - 1, ib).Layer = enttemp.enttemp(ia - 1, ib).Layer
				EntExc(ia - 1, ib).Lines = CopyArray(enttemp.enttemp(ia - 1, ib).Lines)
				EntExc(ia - 1, ib).nline = enttemp.enttemp(ia - 1, ib).nline
				EntExc(ia - 1, ib).Earcs = CopyArray(enttemp.enttemp(ia - 1, ib).Earcs)
				EntExc(ia - 1, ib).narcs = enttemp.enttemp(ia - 1, ib).narcs
				EntExc(ia - 1, ib).Circles = CopyArray(enttemp.enttemp(ia - 1, ib).Circles)
				EntExc(ia - 1, ib).Ncircle = enttemp.enttemp(ia - 1, ib).Ncircle
			Next
		Next
		Activate()
		k.SetFocus()
		Me.Refresh()
		k.Refresh()

		'centerline
		sects = db.CreateQueryDef("", "select distinct road,ip,x,y,radius,INDEXPUT,clot  from centerlines WHERE centerlines.road='" & Globalvalue & "' ORDER BY INDEXPUT")
		sects = db.CreateQueryDef("", "select distinct *  from centerlines WHERE centerlines.road='" & Globalvalue & "' ORDER BY INDEXPUT")
		RsCl = sects.OpenRecordset
		sects.Close()
		sects = Nothing
		' Centerline arrays are indexed by record position from 1, so a record with a null field 1
		' leaves a zero slot at its position while ncl counts only the records that have a value;
		' cline.num is the full record count.
		If RsCl.RecordCount > 0 Then
			ReDim cline.points(RsCl.RecordCount)
			ReDim cline.radius(RsCl.RecordCount)
			ReDim xcl(RsCl.RecordCount)
			ReDim ycl(RsCl.RecordCount)
			ReDim rcl(RsCl.RecordCount)
			ReDim clotIn(RsCl.RecordCount)
			ReDim clotOut(RsCl.RecordCount)
			ncl = 0
			cline.num = RsCl.RecordCount
			For NN = 0 To RsCl.RecordCount - 1
				If Not IsDBNull(RsCl.Fields(1).value) Then
					ncl = ncl + 1
					If Not IsDBNull(RsCl.fields("X").value) Then
						cline.points(NN + 1).X = ConvertPoint(RsCl.fields("X").value)
						xcl(NN + 1) = ConvertPoint(RsCl.fields("X").value)
					End If
					If Not IsDBNull(RsCl.fields("Y").value) Then
						cline.points(NN + 1).Y = ConvertPoint(RsCl.fields("Y").value)
						ycl(NN + 1) = ConvertPoint(RsCl.fields("Y").value)
					End If
					If Not IsDBNull(RsCl.fields("radius").value) Then
						cline.radius(NN + 1) = MyCsng(ConvertPoint(RsCl.fields("radius").value))
						rcl(NN + 1) = MyCsng(ConvertPoint(RsCl.fields("radius").value))
					End If
					If Not IsDBNull(RsCl.fields("clot").value) Then
						clotIn(NN + 1) = MyCsng(ConvertPoint(RsCl.fields("clot").value))
					End If
					If Not IsDBNull(RsCl.fields("ClotOut").value) Then
						clotOut(NN + 1) = MyCsng(ConvertPoint(RsCl.fields("ClotOut").value))
					End If
				End If
				RsCl.MoveNext()
			Next
		End If
		Activate()
		k.SetFocus()
		Me.Refresh()
		k.Refresh()

		' LENRO is passed to GetLength, and its text is read below as the end station of the
		' default profiles.
		GetLength(LENRO)
		RR44 = db.OpenRecordset("select * from LONGEXIST  WHERE road='" & Globalvalue & "' ", DAO.RecordsetTypeEnum.dbOpenDynaset)
		RR45 = db.OpenRecordset("select * from LONGDES WHERE road='" & Globalvalue & "' ", DAO.RecordsetTypeEnum.dbOpenDynaset)
		If RR44.RecordCount <> 0 Then
			RR44.MoveNext()
			RR44.MoveFirst()
		End If
		If RR45.RecordCount <> 0 Then
			RR45.MoveNext()
			RR45.MoveFirst()
		End If
		' With fewer than two profile rows, two rows are appended: station 0 and station LENRO,
		' both at elevation 0, with INDEXPUT 1 and 2. An end station of 1250 gives (0, 0) and
		' (1250, 0), so each profile ends up with at least two points.
		If Not RR44.RecordCount > 1 Then
			RR44.AddNew()
			RR44.Fields("Road").Value = Globalvalue
			RR44.Fields("INDEXPUT").Value = 1
			RR44.Fields("st").Value = 0
			RR44.Fields("Elevation").Value = 0
			RR44.Update()
			RR44.AddNew()
			RR44.Fields("Road").Value = Globalvalue
			RR44.Fields("INDEXPUT").Value = 2
			RR44.Fields("st").Value = MyCsng(ConvertPoint(LENRO.Text))
			RR44.Fields("Elevation").Value = 0
			RR44.Update()
		End If
		If Not RR45.RecordCount > 1 Then
			RR45.AddNew()
			RR45.Fields("Road").Value = Globalvalue
			RR45.Fields("INDEXPUT").Value = 1
			RR45.Fields("st").Value = 0
			RR45.Fields("Elevation").Value = 0
			RR45.Update()
			RR45.AddNew()
			RR45.Fields("Road").Value = Globalvalue
			RR45.Fields("INDEXPUT").Value = 2
			RR45.Fields("st").Value = MyCsng(ConvertPoint(LENRO.Text))
			RR45.Fields("Elevation").Value = 0
			RR45.Update()
		End If
		RR44.Close()
		RR44 = Nothing
		RR45.Close()
		RR45 = Nothing

		'designed vertical alignment
		cnt1 = 0
		' Fields are read by position below: 1 is ST, 2 ELEVATION and 3 tt, following the column
		' order of this query.
		sects = db.CreateQueryDef("", "select distinct road,ST,ELEVATION,tt,INDEXPUT  from LONgDES WHERE road='" & Globalvalue & "' ORDER BY INDEXPUT")
		RsDes = sects.OpenRecordset
		sects.Close()
		sects = Nothing
		If Not RsDes.EOF Then RsDes.MoveLast() : RsDes.MoveFirst()
		' Profile arrays are 1-based and NLong counts the points read. Fewer than two points sets
		' NLong to 0.
		ReDim LStat(RsDes.RecordCount)
		ReDim LElev(RsDes.RecordCount)
		ReDim LTT(RsDes.RecordCount)
		j = 1
		' j is raised only after a station is stored and another record follows; a null station on
		' the last record lowers j to undo that raise. Stations 0, 500, null take j to 1, 2, 3 and
		' back to 2.
		For irec = 1 To RsDes.RecordCount
			If Not IsDBNull(RsDes.Fields(1).Value) Then
				If Not IsDBNull(RsDes.Fields(1).Value) Then
					LStat(j) = MyCsng(ConvertPoint(RsDes.Fields(1).Value))
				End If
				If Not IsDBNull(RsDes.Fields(2).Value) Then
					LElev(j) = MyCsng(ConvertPoint(RsDes.Fields(2).Value))
				End If
				If Not IsDBNull(RsDes.Fields(3).Value) Then
					LTT(j) = MyCsng(ConvertPoint(RsDes.Fields(3).Value))
				End If
				RsDes.MoveNext()
				If RsDes.EOF Then Exit For
				j = j + 1
			Else
				RsDes.MoveNext()
				If RsDes.EOF Then j = j - 1 : Exit For
			End If
		Next
		NLong = j
		If Not NLong > 1 Then
			NLong = 0
		End If
		RsDes.Close()
		RsDes = Nothing

		L0 = 0
		' ExtractMain receives the cached entities, ExBy and flagexall; Right and Left are read
		' from index 1, and indD bounds every loop over them below.
		ExtractMain(EntExc, ExBy, Right, Left, indD, flagexall)
		ReDim ROWS8(indD)
		' Right, Names1, Rhome and Lhome all count the chosen sections from 1, as in a full
		' extraction. StartIdx only offsets the INDEXPUT renumbering below.
		For hh = 0 To indD
			' ROWS8 and Names1 are rebuilt from the extracted sections, index 0 included, so ROWS8
			' now holds the new stations rather than the chosen ones.
			ROWS8(hh) = Right(hh).Station
		Next
		ReDim Names1(indD)
		For hh = 0 To indD
			Names1(hh) = Right(hh).Name
		Next
		Rows8c = ROWS8.Clone()
		' arrangearraysnames compares the earlier stations and names (Lhome, Rhome) with Names1.
		' As used below, StDel and NDel list stations to delete, and NamesNew and NamesUpd choose
		' which sections arrangearrays1byname copies into RightNew/LeftNew and RightUpd/LeftUpd.
		arrangearraysnames(Rhome, Names1, NamesNew, NamesKeep, NamesUpd, NDel, NNew, NUpd, Lhome, StDel, 0)
		arrangearrays1byname(NamesNew, Right, RightNew, Left, LeftNew)
		arrangearrays1byname(NamesUpd, Right, RightUpd, Left, LeftUpd)

		'delete removed sections
		FileE1 = Trim(Globalvalue & "Berma")
		g = Trim(Globalvalue & "Names")
		' Each station-keyed table of the road gets the same delete: names, right and left
		' ditches, berma, side slope, land, beside and utilities rows whose val(st) is in the
		' deleted list.
		SqlDitchR = "delete * from  " & Trim(Globalvalue & "Ditchr1") & " where val(st) in ("
		SqlDitchL = "delete * from  " & Trim(Globalvalue & "Ditchl1") & " where val(st) in ("
		SqlBerma = "delete * from  " & FileE1 & " where val(st) in ("
		SqlSide = "delete * from  " & Trim(Globalvalue & "sideslope") & " where val(st) in ("
		SqlLand = "delete * from  " & Trim(Globalvalue & "Land") & " where val(st) in ("
		SqlBeside = "delete * from  " & Trim(Globalvalue & "beside") & " where val(st) in ("
		SqlUtil = "delete * from  " & Trim(Globalvalue & "Utilities") & " where val(st) in ("
		SqlNames = "delete * from  " & g & " where val(st) in ("
		If NDel > 0 Then
			For jj = 1 To NDel
				SqlNames = SqlNames & "'" & CStr(StDel(jj)) & "',"
				SqlDitchR = SqlDitchR & "'" & CStr(StDel(jj)) & "',"
				SqlDitchL = SqlDitchL & "'" & CStr(StDel(jj)) & "',"
				SqlBerma = SqlBerma & "'" & CStr(StDel(jj)) & "',"
				SqlSide = SqlSide & "'" & CStr(StDel(jj)) & "',"
				SqlLand = SqlLand & "'" & CStr(StDel(jj)) & "',"
				SqlBeside = SqlBeside & "'" & CStr(StDel(jj)) & "',"
				SqlUtil = SqlUtil & "'" & CStr(StDel(jj)) & "',"
			Next
			' The comma after the last station is dropped: stations 20 and 40 give "in ('20','40')".
			SqlNames = Mid(SqlNames, 1, Len(SqlNames) - 1) & ")"
			SqlDitchR = Mid(SqlDitchR, 1, Len(SqlDitchR) - 1) & ")"
			SqlDitchL = Mid(SqlDitchL, 1, Len(SqlDitchL) - 1) & ")"
			SqlBerma = Mid(SqlBerma, 1, Len(SqlBerma) - 1) & ")"
			SqlSide = Mid(SqlSide, 1, Len(SqlSide) - 1) & ")"
			SqlLand = Mid(SqlLand, 1, Len(SqlLand) - 1) & ")"
			SqlBeside = Mid(SqlBeside, 1, Len(SqlBeside) - 1) & ")"
			SqlUtil = Mid(SqlUtil, 1, Len(SqlUtil) - 1) & ")"
			db.Execute(SqlNames)
			db.Execute(SqlDitchR)
			db.Execute(SqlDitchL)
			db.Execute(SqlBerma)
			db.Execute(SqlSide)
			db.Execute(SqlLand)
			db.Execute(SqlBeside)
			db.Execute(SqlUtil)
		End If

		FileE1 = Trim(Globalvalue & "STRUCTURE1")
		db.Execute("delete * from  " & FileE1 & "  where st=Null ;")
		RR44 = db.OpenRecordset("SELECT * FROM " & FileE1 & "")
		' Names rows are appended per section only when NUpd is 0; with updates pending, existing
		' rows are changed by the update loop instead.
		If NUpd = 0 Then
			FileE1 = Trim(Globalvalue & "Names")
			RR45 = db.OpenRecordset("SELECT * FROM " & FileE1 & "")
		End If
		LONgDESt = db.OpenRecordset("select * from roadslist WHERE roadname='" & Replace(Trim(mm), "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
		LONgDESt.MoveNext()
		LONgDESt.MoveFirst()
		' Field 2 of the road's roadslist row is set to 1 before any points are written.
		LONgDESt.Edit()
		LONgDESt.Fields(2).Value = 1
		LONgDESt.Update()
		ZeroDone = False
		For ee = 1 To indD
			If (GetAsyncKeyState(27) < 0) Then
				printstatus("<Cancel>")
				Cursor.Current = System.Windows.Forms.Cursors.Default
				ew.ProgressBar.Value = 100
				ProgressBarFinish()
				ProgressBarRoadSections.Value = 100
				ProgressBarRoadSections.Visible = False
				Exit Sub
			End If
			' When names are appended (NUpd 0), ZeroDone lets only the first section at station 0
			' write a name row and points; later sections at 0 are skipped.
			If Not (Right(ee).Station = 0 And ZeroDone) Then
				If NUpd = 0 Then
					RR45.MoveLast()
					RR45.AddNew()
					RR45.Fields("st").Value = Right(ee).Station
					If Right(ee).Station = 0 Then
						ZeroDone = True
					End If
					RR45.Fields(1).Value = Right(ee).Name
					' STEP6 comes from DistCro, 20 when that is 0. With Format2 = 1 a section gets
					' * in hide1 unless its station is a multiple of STEP6 or equals dist2: with
					' 20, station 40 is shown and 45 hidden. Otherwise a dot in the name hides it.
					STEP6 = getparam.DistCro
					If STEP6 = 0 Then STEP6 = 20
					If getparam.Format2 = 1 Then
						If Not (Right(ee).Station / STEP6 = Fix(Right(ee).Station / STEP6)) And Not (Right(ee).Station = MyCsng(ConvertPoint(dist2.Text))) Then
							RR45.Fields("hide1").Value = "*"
						Else
							RR45.Fields("hide1").Value = ""
						End If
					Else
						If InStr(Right(ee).Name, ".") <> 0 Then
							RR45.Fields("hide1").Value = "*"
						Else
							RR45.Fields("hide1").Value = ""
						End If
					End If
					' INDEXPUT is set to StartIdx for now; the renumbering loop below overwrites
					' it, matching rows by name.
					RR45.Fields("INDEXPUT").Value = StartIdx
					' A side slope of -5000 marks no value and is stored as 0; the s-columns come
					' from Right, the d-columns from Left.
					If Not (Right(ee).SideSlope(1) = -5000) Then
						RR45.Fields("sslopelc").Value = Right(ee).SideSlope(1)
					Else
						RR45.Fields("sslopelc").Value = 0
					End If
					If Not (Right(ee).SideSlope(2) = -5000) Then
						RR45.Fields("sslopelf").Value = Right(ee).SideSlope(2)
					Else
						RR45.Fields("sslopelf").Value = 0
					End If
					If Not (Right(ee).SideSlope(3) = -5000) Then
						RR45.Fields("ssloperc").Value = Right(ee).SideSlope(3)
					Else
						RR45.Fields("ssloperc").Value = 0
					End If
					If Not (Right(ee).SideSlope(4) = -5000) Then
						RR45.Fields("ssloperf").Value = Right(ee).SideSlope(4)
					Else
						RR45.Fields("ssloperf").Value = 0
					End If
					If Not (Left(ee).SideSlope(1) = -5000) Then
						RR45.Fields("dslopelc").Value = Left(ee).SideSlope(1)
					Else
						RR45.Fields("dslopelc").Value = 0
					End If
					If Not (Left(ee).SideSlope(2) = -5000) Then
						RR45.Fields("dslopelf").Value = Left(ee).SideSlope(2)
					Else
						RR45.Fields("dslopelf").Value = 0
					End If
					If Not (Left(ee).SideSlope(3) = -5000) Then
						RR45.Fields("dsloperc").Value = Left(ee).SideSlope(3)
					Else
						RR45.Fields("dsloperc").Value = 0
					End If
					If Not (Left(ee).SideSlope(4) = -5000) Then
						RR45.Fields("dsloperf").Value = Left(ee).SideSlope(4)
					Else
						RR45.Fields("dsloperf").Value = 0
					End If
					RR45.Update()
				End If
				' OnLong2 sets ElevC from the profile arrays at this station. Each point is stored
				' at dH plus ElevC, so dH 0.3 on an ElevC of 102.5 stores 102.8.
				OnLong2(LStat, LElev, LTT, NLong, Right(ee).Station, ElevC, False)
				' Point slots 20 to 60 are written only when offset or dH is nonzero. An offset of
				' -5000 is stored as an empty string, and INDEXPUT is the slot plus one, so slot
				' 20 becomes 21.
				For L0 = 20 To 60
					If Not (Right(ee).offset(L0) = 0) Or Not (Right(ee).dH(L0) = 0) Then
						RR44.MoveLast()
						RR44.AddNew()
						RR44.Fields("Elevation").Value = Right(ee).dH(L0) + ElevC
						If Right(ee).offset(L0) = -5000 Then
							RR44.Fields("offset").Value = ""
						Else
							RR44.Fields("offset").Value = makestring(Right(ee).offset(L0), False)
						End If
						RR44.Fields("st").Value = Right(ee).Station
						If Right(ee).WALL(L0) <> "" Then
							RR44.Fields("wallblock").Value = Right(ee).WALL(L0)
						End If
						RR44.Fields("Cover").Value = Right(ee).Cover(L0)
						RR44.Fields("INDEXPUT").Value = L0 + 1
						RR44.Update()
					End If
				Next
			End If
		Next
		RR44.Close()
		RR44 = Nothing
		ProgressBarRoadSections.Value = 100
		ProgressBarRoadSections.Visible = False
		If NUpd = 0 Then
			RR45.Close()
			RR45 = Nothing
		End If
		' New sections are appended to names with the same hide and slope rules; their INDEXPUT is
		' set by the renumbering loop that follows.
		If NNew > 0 Then
			FileE1 = Trim(Globalvalue & "Names")
			RR45 = db.OpenRecordset("SELECT * FROM " & FileE1 & "")
			RR45.MoveLast()
			For ee = 1 To NNew
				RR45.MoveLast()
				RR45.AddNew()
				RR45.Fields("st").Value = RightNew(ee).Station
				If RightNew(ee).Station = 0 Then
					ZeroDone = True
				End If
				RR45.Fields(1).Value = RightNew(ee).Name
				STEP6 = getparam.DistCro
				If STEP6 = 0 Then STEP6 = 20
				If getparam.Format2 = 1 Then
					If Not (RightNew(ee).Station / STEP6 = Fix(RightNew(ee).Station / STEP6)) And Not (RightNew(ee).Station = MyCsng(ConvertPoint(dist2.Text))) Then
						RR45.Fields("hide1").Value = "*"
					Else
						RR45.Fields("hide1").Value = ""
					End If
				Else
					If InStr(RightNew(ee).Name, ".") <> 0 Then
						RR45.Fields("hide1").Value = "*"
					Else
						RR45.Fields("hide1").Value = ""
					End If
				End If
				If Not (RightNew(ee).SideSlope(1) = -5000) Then
					RR45.Fields("sslopelc").Value = RightNew(ee).SideSlope(1)
				Else
					RR45.Fields("sslopelc").Value = 0
				End If
				If Not (RightNew(ee).SideSlope(2) = -5000) Then
					RR45.Fields("sslopelf").Value = RightNew(ee).SideSlope(2)
				Else
					RR45.Fields("sslopelf").Value = 0
				End If
				If Not (RightNew(ee).SideSlope(3) = -5000) Then
					RR45.Fields("ssloperc").Value = RightNew(ee).SideSlope(3)
				Else
					RR45.Fields("ssloperc").Value = 0
				End If
				If Not (RightNew(ee).SideSlope(4) = -5000) Then
					RR45.Fields("ssloperf").Value = RightNew(ee).SideSlope(4)
				Else
					RR45.Fields("ssloperf").Value = 0
				End If
				If Not (LeftNew(ee).SideSlope(1) = -5000) Then
					RR45.Fields("dslopelc").Value = LeftNew(ee).SideSlope(1)
				Else
					RR45.Fields("dslopelc").Value = 0
				End If
				If Not (LeftNew(ee).SideSlope(2) = -5000) Then
					RR45.Fields("dslopelf").Value = LeftNew(ee).SideSlope(2)
				Else
					RR45.Fields("dslopelf").Value = 0
				End If
				If Not (LeftNew(ee).SideSlope(3) = -5000) Then
					RR45.Fields("dsloperc").Value = LeftNew(ee).SideSlope(3)
				Else
					RR45.Fields("dsloperc").Value = 0
				End If
				If Not (LeftNew(ee).SideSlope(4) = -5000) Then
					RR45.Fields("dsloperf").Value = LeftNew(ee).SideSlope(4)
				Else
					RR45.Fields("dsloperf").Value = 0
				End If
				RR45.Update()
			Next
			RR45.Close()
			RR45 = Nothing
		End If
		' Names rows are renumbered in extraction order and matched by name, with quotes doubled:
		' with StartIdx 4 and three sections they get INDEXPUT 5, 6 and 7, and st is set to the
		' new station.
		For jj = 1 To indD
			StartIdx = StartIdx + 1
			db.Execute("update " & Trim(Globalvalue & "Names") & "  set st ='" & Right(jj).Station & "',indexput = '" & StartIdx & "' where name='" & Replace(Right(jj).Name, "'", "''") & "'")
		Next
		' Updated sections overwrite only the slopes that have a value (not -5000), matched by
		' station, and get updatesect from UpdSect, which is True.
		For jj = 1 To NUpd
			If Not (RightUpd(jj).SideSlope(1) = -5000) Then
				db.Execute("update " & Trim(Globalvalue & "Names") & "  set sslopeLC ='" & RightUpd(jj).SideSlope(1) & "' where st='" & RightUpd(jj).Station & "'")
			End If
			If Not (RightUpd(jj).SideSlope(2) = -5000) Then
				db.Execute("update " & Trim(Globalvalue & "Names") & "  set sslopeLf ='" & RightUpd(jj).SideSlope(2) & "' where st='" & RightUpd(jj).Station & "'")
			End If
			If Not (RightUpd(jj).SideSlope(3) = -5000) Then
				db.Execute("update " & Trim(Globalvalue & "Names") & "  set ssloperc ='" & RightUpd(jj).SideSlope(3) & "' where st='" & RightUpd(jj).Station & "'")
			End If
			If Not (RightUpd(jj).SideSlope(4) = -5000) Then
				db.Execute("update " & Trim(Globalvalue & "Names") & "  set ssloperf ='" & RightUpd(jj).SideSlope(4) & "' where st='" & RightUpd(jj).Station & "'")
			End If
			If Not (LeftUpd(jj).SideSlope(1) = -5000) Then
				db.Execute("update " & Trim(Globalvalue & "Names") & "  set dslopelc ='" & LeftUpd(jj).SideSlope(1) & "' where st='" & LeftUpd(jj).Station & "'")
			End If
			If Not (LeftUpd(jj).SideSlope(2) = -5000) Then
				db.Execute("update " & Trim(Globalvalue & "Names") & "  set dslopelf ='" & LeftUpd(jj).SideSlope(2) & "' where st='" & LeftUpd(jj).Station & "'")
			End If
			If Not (LeftUpd(jj).SideSlope(3) = -5000) Then
				db.Execute("update " & Trim(Globalvalue & "Names") & "  set dsloperc ='" & LeftUpd(jj).SideSlope(3) & "' where st='" & LeftUpd(jj).Station & "'")
			End If
			If Not (LeftUpd(jj).SideSlope(4) = -5000) Then
				db.Execute("update " & Trim(Globalvalue & "Names") & "  set dsloperf ='" & LeftUpd(jj).SideSlope(4) & "' where st='" & LeftUpd(jj).Station & "'")
			End If
			db.Execute("update " & Globalvalue & "names set updatesect =" & UpdSect & " where st='" & LeftUpd(jj).Station & "'")
		Next

		' Left-side points go to BASIN1 under the same rules as the right side in STRUCTURE1,
		' calling OnLong2 again for each station; no ZeroDone check applies here.
		FileE1 = Trim(Globalvalue & "BASIN1")
		db.Execute("delete * from  " & FileE1 & "  where st=Null ;")
		RR44 = db.OpenRecordset("SELECT * FROM " & FileE1 & "")
		For ee = 1 To indD
			OnLong2(LStat, LElev, LTT, NLong, Left(ee).Station, ElevC, False)
			For L0 = 20 To 60
				If Not (Left(ee).offset(L0) = 0) Or Not (Left(ee).dH(L0) = 0) Then
					RR44.MoveLast()
					RR44.AddNew()
					RR44.Fields("Elevation").Value = Left(ee).dH(L0) + ElevC
					If Left(ee).offset(L0) = -5000 Then
						RR44.Fields("offset").Value = ""
					Else
						RR44.Fields("offset").Value = makestring(Left(ee).offset(L0), False)
					End If
					RR44.Fields("st").Value = Left(ee).Station
					If Left(ee).WALL(L0) <> "" Then
						RR44.Fields("wallblock").Value = Left(ee).WALL(L0)
					End If
					RR44.Fields("Cover").Value = Left(ee).Cover(L0)
					RR44.Fields("INDEXPUT").Value = L0 + 1
					RR44.Update()
				End If
			Next
		Next
		RR44.Close()
		RR44 = Nothing
		RR45.Close()
		RR45 = Nothing
		RsRoads = db.OpenRecordset("SELECT * FROM roadslist WHERE ROAD='" & Globalvalue & "'")
		' ROADS.GeTAll runs when DontGetTAll is 0, or when it is neither 0 nor 1 and exist1 was
		' empty (StR 0); a value of 1 always skips it.
		If (getparam.DontGetTAll = 0 Or StR = 0) And Not (getparam.DontGetTAll = 1) Then
			ROADS.GeTAll(EaCH2)
		End If
		If (GetAsyncKeyState(27) < 0) Then
			printstatus("<Cancel>")
			Cursor.Current = System.Windows.Forms.Cursors.Default
			ew.ProgressBar.Value = 100
			ProgressBarFinish()
			Exit Sub
		End If
		DikurrAllFast()
		' FFlag was set True before the layout dialog; if it is False now, Ext5 is set and the OK
		' handler of that same layout form instance runs.
		If Not FFlag Then
			Ext5 = True
			RoadLayout1.okbutton_Click(Nothing, New System.EventArgs())
		End If
		RsCl.Close()
		RsCl = Nothing
		RsTemp = Nothing
		generalParam.readparameters(getparam)
		Cursor.Current = System.Windows.Forms.Cursors.Default
		' Globalvalue goes back to the value it had on entry, unless that value was empty.
		If SavedRoad <> "" Then
			Globalvalue = SavedRoad
		End If
		' The road chosen in Roadselect1 is marked in roadslist, with field 2 set to 1 and dese
		' and closeto set to 0; DesOrE is also written back as 0.
		rsRoad = db.OpenRecordset("select * from roadslist WHERE roadname='" & Replace(Trim(RoadNames((Roadselect1.Text))), "'", "''") & "'")
		rsRoad.Edit()
		rsRoad.Fields(2).Value = 1
		rsRoad.Fields("dese").Value = 0
		rsRoad.Fields("closeto").Value = 0
		rsRoad.Update()
		getparam.DesOrE = 0
		generalParam.writeparameters(getparam)
		ew.ProgressBar.Value = 100
		ProgressBarFinish()
		Activate()
		k.SetFocus()
		FFlag = False
		flagex2 = False
		Exit Sub
' Reached only from errors raised before the On Error Resume Next switch. Error 55 (file already
' open) closes file numbers 1 and 2 and retries the same statement; any other error continues with
' the next one.
pppp11:
		d = 0
		If Err.Number = 55 Then
			FileClose(1)
			FileClose(2)
			Resume
		End If
		Resume Next
	End Sub

End Class
