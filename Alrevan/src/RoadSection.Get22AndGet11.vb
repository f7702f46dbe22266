' Part of the RoadSection form: it rebuilds the ground points of the current cross-section from a
' triangulated surface and loads them into the grid of the selected layer, and it handles the
' ditch and closure checkboxes. Get22 and Get11 follow the same order. Each confirms the
' overwrite, flags the section as changed, loads the road alignment and reads the triangulation
' files named after project. Each then takes the station from column 2 of the SectionsList row
' given by CurrentRow, fills the grid chosen by LeftT and finishes with Fillnums. Get22 samples
' the ground through RoadSect.SectGround from the .dor/.dri files. Get11 cuts the .cor/.tri
' surface between the section's end points with TopoSect and may take the centre level from the
' "longexist" longitudinal profile. The checkbox handlers write their state into SectionsList
' columns 12, 13 and 15 or into the ChangeLDitch/ChangeRDitch flags, and a right click opens
' RoadSend or SendForAll.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rebuilds the current section's ground points through RoadSect.SectGround and writes them
	''' into the grid of the selected layer. It returns without any change when a ditch layer is
	''' selected or the user cancels the warning.
	''' </summary>
	Sub Get22()
		Dim projec As String
		Dim lay As String
		Dim lay1, Table As String
		Dim dindex As Object

		' The bounds 0..80 give 81 points, matching the 81 data rows that each target grid is
		' resized to below.
		Dim x(80) As Single
		Dim Y(80) As Single
		Dim indexput(80) As Single
		Dim Xavg, Yavg As Single
		Dim poz As Short
		Dim dominx() As Single
		Dim domax() As Single
		Dim dominy() As Single
		Dim domay() As Single
		Dim miny() As Single
		Dim maxy() As Single
		Dim maxx() As Single
		Dim minx() As Single
		Dim LongIndex As Short

		Dim xindex() As Double
		Dim yindex() As Double
		Dim xroad() As Single
		Dim yroad() As Single
		Dim indexroad() As Single

		Dim GLine As String
		Dim dor, dri As String

		Dim prs As DAO.Recordset
		Dim wn, center As Short
		Dim v11() As String
		Dim InText As String

		Dim DORX() As Double
		Dim DORY() As Double
		Dim DORLEVEL() As Single

		Dim indnums() As Integer
		Dim INDROAD() As Integer
		Dim indtri() As Integer

		Dim ypois, xpois As Double

		Dim distan As Single
		Dim CommandLine As String
		Dim CurrentField As String


		Dim POINtNET(,) As Single
		Dim i, j As Integer
		Dim LeftS, RightS As Single
		Dim printlist As Single
		Dim PointStartS As Single


		Dim DitchType As Short

		Dim s As String


		Dim intversion As Short
		Dim xm, ym As Single
		Dim HDet, lastll, lastrr As Double
		Dim RSIDE As Single

		Dim xl As Single
		Dim params3 As GeneralParameters.Parameters
		Dim WhLID As Short = 0
		On Error GoTo Err_

		GlobalParams.generalParam.readparameters(params3)


		' Doubling single quotes keeps a road name that contains an apostrophe inside the SQL
		' string literal. center stays 0 when the field is null.
		prs = ROADS.db.OpenRecordset("select *  from roadslist where road='" & Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)

		If IsDBNull(prs.Fields("center").Value) = False Then center = CShort(prs.Fields("center").Value)
		prs.Close()


		' Any entry other than the first means an inserted layer. WhLID = 1 then routes the points
		' into the *Insert grids and stores them with PutSectLayers; otherwise WhichTable supplies
		' the layer name.
		If cmbInsertLayersL.SelectedIndex <> 0 And cmbInsertLayersL.SelectedIndex <> -1 Then
			lay = VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)
			WhLID = 1
		Else
			Call WhichTable(Table, lay, dindex)
		End If

		' Ditch layers are never regenerated here. The test ignores case both through UCase and
		' through Option Compare Text.
		If UCase(lay) = UCase("Right ditch") Or UCase(lay) = UCase("left ditch") Then
			Exit Sub
		End If

		' Style 1 shows OK and Cancel, and only Cancel aborts.
		Dim answer22 As Object = MsgBox(convertstring("About to erase", params3.lang) & "  " & lay & " " & convertstring("data", params3.lang), 1, convertstring("Warning", params3.lang))

		If answer22 = MsgBoxResult.Cancel Then
			Exit Sub
		End If

		' The section is flagged as changed before anything is rebuilt: the global flag, the
		' database update field and column 15 of the sections list.
		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, Globalvalue, ROADS.db)

		SectionsList.set_TextMatrix(SectionsList.row, 15, True)

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		' Loads the road's alignment (index points and road points), which SectGround needs to
		' place the section.
		Call ROADS.GEtRoadData(v11, xindex, yindex, xroad, yroad, indexroad, poz, Globalvalue, False, "")

		projec = project & ".g"
		dor = project & ".dor"
		dri = project & ".dri"

		' Each array gets a one-element allocation, so it is not Nothing when passed by reference
		' to ReadFromFiles.
		ReDim INDROAD(1)
		ReDim indnums(1)
		ReDim indtri(1)


		Call ReadFromFiles(DORX, DORY, DORLEVEL, INDROAD, indnums, indtri, dor, dri, 0, 0)

		LeftS = MODULE11.MyCsng(ConvertPoint(Left5.Text))
		RightS = MODULE11.MyCsng(ConvertPoint(Right5.Text))

		' Column 2 of the current row holds the section's station. An empty cell jumps to Err_,
		' which then only restores the cursor because Err.Number is still 0.
		SectionsList.row = MODULE11.MyCsng(CurrentRow.Text)
		SectionsList.col = 2

		If SectionsList.Text = "" Then GoTo Err_

		PointStartS = MODULE11.MyCsng(ConvertPoint(SectionsList.Text))

		' The x and Y arrays produced here are what Throw5 and FillGround write to the grid. LeftS
		' and RightS bound the section on each side of PointStartS.
		Call RoadSect.SectGround(DORX, DORY, DORLEVEL, INDROAD, indnums, indtri, project, xindex, yindex, xroad, yroad, indexroad, poz, minx, maxx, LongIndex, center, PointStartS, LeftS, RightS, x, Y, projec, dor, dri, "")

		' Each branch clears the grid down to its header row, sizes it to 81 data rows, scrolls to
		' row 38, then runs Throw5 and FillGround. The non-insert branches finish with that
		' layer's own Update routine.
		Select Case LeftT.SelectedIndex
			Case 0 'Existing
				If WhLID = 1 Then
					' Setting rows to 1 first drops every old data row, so the resize that follows
					' yields 81 empty rows.
					ExistInsert.rows = 1
					ExistInsert.rows = 1 + 81
					ExistInsert.TopRow = 38
					Call Throw5(x, Y, minx, maxx, LongIndex, PointStartS, indexput)
					Call FillGround(ExistInsert, x, Y)
					Call PutSectLayers(Globalvalue, ExistInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 0)
				Else
					Exist.rows = 1
					Exist.rows = 1 + 81
					Exist.TopRow = 38
					Call Throw5(x, Y, minx, maxx, LongIndex, PointStartS, indexput)
					Call FillGround(Exist, x, Y)
					Call UpdateExist()
				End If
			Case 1 ' Design
				If WhLID = 1 Then
					DesInsert.rows = 1
					DesInsert.rows = 1 + 81
					DesInsert.TopRow = 38
					Call Throw5(x, Y, minx, maxx, LongIndex, PointStartS, indexput)
					Call FillGround(DesInsert, x, Y)
					' For inserted design and structure layers the rows are saved with
					' PutSectLayers and then read back into the same grid with GetSectLayers.
					Call PutSectLayers(Globalvalue, DesInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 1)
					Call GetSectLayers(Globalvalue, DesInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 1)
				Else
					Basin.rows = 1
					Basin.rows = 1 + 81
					Basin.TopRow = 38
					Call Throw5(x, Y, minx, maxx, LongIndex, PointStartS, indexput)
					Call FillGround(Basin, x, Y)
					Call UpdateBasin()
				End If
			Case 2 'Structure_Renamed
				If WhLID = 1 Then
					StructInsert.rows = 1
					StructInsert.rows = 1 + 81
					StructInsert.TopRow = 38
					Call Throw5(x, Y, minx, maxx, LongIndex, PointStartS, indexput)
					Call FillGround(StructInsert, x, Y)
					Call PutSectLayers(Globalvalue, StructInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 2)
					Call GetSectLayers(Globalvalue, StructInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 2)
				Else
					Structure_Renamed.rows = 1
					Structure_Renamed.rows = 1 + 81
					Structure_Renamed.TopRow = 38
					Call Throw5(x, Y, minx, maxx, LongIndex, PointStartS, indexput)
					Call FillGround(Structure_Renamed, x, Y)
					Call UpdateStructure()
				End If
			' Pavement has no insert variant and no update call here.
			Case 3
				Pavement.rows = 1
				Pavement.rows = 1 + 81
				Pavement.TopRow = 38
				Call Throw5(x, Y, minx, maxx, LongIndex, PointStartS, indexput)
				Call FillGround(Pavement, x, Y)
		End Select
		' Fillnums runs only after a grid has been filled without error.
		Call Fillnums()

' Normal completion also falls through to this label, so the wait cursor is reset on every path
' that set it. A message appears only when an error was raised.
Err_: 
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		If Err.Number <> 0 Then MsgBox(Err.Description)

	End Sub

	''' <summary>
	''' Same flow as Get22, but the ground is sampled by TopoSect along the line between the
	''' section's left and right end points, and the centre level can come from the existing
	''' longitudinal profile.
	''' </summary>
	Sub Get11()
		Dim projec As String
		Dim oriz As String
		Dim lay As String
		Dim Table As String
		Dim dindex As Object

		Dim x() As Single
		Dim Y() As Single
		Dim indexput() As Single
		Dim Xavg, Yavg As Single
		Dim poz As Short
		Dim dominx() As Single
		Dim domax() As Single
		Dim dominy() As Single
		Dim domay() As Single
		Dim miny() As Single
		Dim maxy() As Single

		Dim xindex() As Double
		Dim yindex() As Double
		Dim DglobalLEFT() As Single
		Dim DglobalRIGHT() As Single
		Dim indglobalLOG As Short

		Dim GLine As String
		Dim dor, dri As String

		Dim prs As DAO.Recordset
		Dim wn, center As Short
		Dim v11() As String
		Dim InText As String

		Dim DORX() As Double
		Dim DORY() As Double
		Dim DORLEVEL() As Single

		Dim indnums() As Integer
		Dim INDROAD() As Integer
		Dim indtri() As Integer

		Dim ypois, xpois As Double
		Dim xRight, yRight As Double

		Dim distan As Single
		Dim CommandLine As String
		Dim CurrentField As String

		Dim POINtNET(,) As Single
		Dim i, j As Integer
		Dim stationL, stationR As Single
		Dim printlist As Single
		Dim PointStartS As Single

		Dim DitchType As Short

		Dim i1 As Integer
		Dim DBM As DAO.Recordset
		Dim WhL, WhR As Short

		Dim x22 As Single
		Dim Y22 As Single
		Dim x33 As Single
		Dim Y33 As Single
		Dim ang As Single

		Dim prj1, triangles, cor1, corout As String
		Dim i5 As Integer
		Dim reader5 As Short

		Dim xngr(), zngr() As Single
		Dim dexists() As Integer
		Dim dfilled() As Integer
		Dim dblock() As Integer

		Dim m, m1 As Integer

		Dim DGNOUT As String

		Dim DORLEVELsaved() As Single

		Dim SSXX() As Single, SSYY() As Single, SSLEVEL() As Single

		Dim i34 As Integer
		Dim SSLEVEL2() As Single
		Dim PointSER(80) As Single
		Dim StartXY As Single
		Dim SSfill() As Short
		Dim DeltaH As Single
		Dim aa34 As Short
		Dim WriteFlag As Short
		Dim LongL() As Single
		Dim LongR() As Single
		Dim Kindex() As Single
		Dim tempstr As String


		Dim ssskm() As Single

		Dim intversion As Short


		Dim Internally As Boolean
		Dim xm, ym As Single

		Dim HDet, lastll, lastrr As Double

		Dim RSIDE As Single
		Dim xl As Single
		Dim tablepazarr() As Double
		Dim tablepazarl() As Double
		Dim Prs2 As DAO.Recordset

		Dim alfaE As Object


		Dim BSTART As Single

		Dim BEND As Single
		Dim ekxolia As Short
		Dim DelT As Single
		Dim Slonga As Single
		Dim a24 As Single

		Dim varregelSK As Single
		Dim l2, l3 As Double
		Dim DORLEVEL1 As Single

		Dim params3 As GeneralParameters.Parameters
		Dim MinimumIntervalOffset, temp_num, sinfi, cosfi As Single
		Dim outparameter As Single
		Dim xx1, yy1, xx2, yy2 As Single
		Dim LastNum As Single
		Dim prss As DAO.Recordset
		Dim center1 As Short
		Dim prpr As DAO.Recordset
		Dim WhLID As Short
		Dim OtherGrid As Object

		On Error GoTo Err_

		GlobalParams.generalParam.readparameters(params3)

		' A zero interval in the parameters falls back to 0.4, the spacing handed to TopoSect.
		MinimumIntervalOffset = params3.MinIntervalOffset
		If MinimumIntervalOffset = 0 Then MinimumIntervalOffset = 0.4

		prss = ROADS.db.OpenRecordset("select *  from roadslist where road='" & Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)

		If IsDBNull(prss.Fields("center").Value) = False Then center1 = CShort(prss.Fields("center").Value)
		prss.Close()


		WhLID = 0
		If cmbInsertLayersL.SelectedIndex <> 0 And cmbInsertLayersL.SelectedIndex <> -1 Then
			lay = VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)
			WhLID = 1
		Else
			Call WhichTable(Table, lay, dindex)
		End If
		If UCase(lay) = UCase("Right ditch") Or UCase(lay) = UCase("left ditch") Then Exit Sub


		Dim answer As Object = MsgBox(convertstring("About to erase", params3.lang) & "  " & lay & " " & convertstring("data", params3.lang), 1, convertstring("Warning", params3.lang))

		If answer = MsgBoxResult.Cancel Then
			Exit Sub
		End If


		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, Globalvalue, ROADS.db)

		SectionsList.set_TextMatrix(SectionsList.row, 15, True)


		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor


		' Here the road points land in x, Y and indexput, which the centre-line calls below reuse
		' as alignment inputs.
		Call ROADS.GEtRoadData(v11, xindex, yindex, x, Y, indexput, poz, Globalvalue, False, "")

		GLine = project & ".g"
		oriz = project & ".cor"
		dor = project & ".tri"

		ReDim INDROAD(1)
		ReDim indnums(1)
		ReDim indtri(1)

		' The .cor and .tri files are read here, where Get22 reads .dor and .dri.
		Call ReadFromFiles(DORX, DORY, DORLEVEL, INDROAD, indnums, indtri, oriz, dor, 0, 0)

		' Loads the "longexist" profile. indglobalLOG = 0 is treated below as no profile being
		' available.
		Call ROADS.GetLong2(DglobalLEFT, DglobalRIGHT, indglobalLOG, "longexist", "")

		stationL = MODULE11.MyCsng(Left5.Text)
		stationR = MODULE11.MyCsng(Right5.Text)

		SectionsList.row = MODULE11.MyCsng(CurrentRow.Text)
		SectionsList.col = 2

		If SectionsList.Text = "" Then GoTo Err_
		PointStartS = MODULE11.MyCsng(ConvertPoint(SectionsList.Text))

		' Upper bounds of the vertex and index arrays, passed to TopoSect.
		j = UBound(DORX, 1)
		i = UBound(INDROAD, 1)
		' With topography by layer, LeftRightXYbyLayer supplies the end points, and its xl and
		' RSIDE replace the typed widths. A zero coordinate on one side falls back to the
		' centre-line point at that side's typed width. Widths are negated for OnCenterLine: Left5
		' = 12 passes -12.
		If GetTopoByLayer(Globalvalue) = True Then
			Call RoadSect.LeftRightXYbyLayer(xindex, yindex, x, Y, indexput, poz, PointStartS, ypois, xpois, xRight, yRight, Globalvalue, xl, RSIDE)
			If ypois = 0 Or xpois = 0 Then
				Call RoadCenterLine.OnCenterLine(xindex, yindex, x, Y, indexput, poz, PointStartS, -stationL, ypois, xpois, distan)
			Else
				stationL = -xl
			End If
			If xRight = 0 Or yRight = 0 Then
				Call RoadCenterLine.OnCenterLine(xindex, yindex, x, Y, indexput, poz, PointStartS, -stationR, xRight, yRight, distan)
			Else
				stationR = RSIDE
			End If
		Else

			Call RoadCenterLine.OnCenterLine(xindex, yindex, x, Y, indexput, poz, PointStartS, -stationL, ypois, xpois, distan)
			Call RoadCenterLine.OnCenterLine(xindex, yindex, x, Y, indexput, poz, PointStartS, -stationR, xRight, yRight, distan)
		End If

		' Takes the direction between the left and right end points. Its sine and cosine go to
		' TopoSect together with both points and widths.
		alfaE = geom.alfa(ypois, xpois, xRight, yRight)

		sinfi = Math.Sin(alfaE)
		cosfi = Math.Cos(alfaE)

		Call TopoSect(DORX, DORY, DORLEVEL, INDROAD, indnums, indtri, j, i, ypois, xpois, xRight, yRight, stationL, stationR, MinimumIntervalOffset, sinfi, cosfi, xngr, zngr, reader5)

		' A nonzero reader5 from TopoSect ends the routine before any grid is touched.
		If reader5 <> 0 Then Exit Sub

		' When the road's center flag is set, index 40 (the middle of 0..80) receives a centre
		' level. With no profile, Level3 reads it from the triangulation at offset 0; otherwise
		' OnLong reads it from the profile at the section's station.
		If center1 <> 0 Then
			If indglobalLOG = 0 Then

				Call RoadCenterLine.OnCenterLine(xindex, yindex, x, Y, indexput, poz, PointStartS, 0.0#, ypois, xpois, distan)
				zngr(40) = RoadLongt.Level3(ypois, xpois, DORX, DORY, DORLEVEL, INDROAD, indnums, indtri, 0)
			Else
				Call RoadLongt.OnLong(DglobalLEFT, DglobalRIGHT, indglobalLOG, PointStartS, zngr(40))

			End If

		End If


		' Same grid filling as Get22, except that Throw5 receives the longitudinal profile and
		' writes into PointSER.
		Select Case LeftT.SelectedIndex
			Case 0 'Existing
				If WhLID = 1 Then
					ExistInsert.rows = 1
					ExistInsert.rows = 1 + 81
					ExistInsert.TopRow = 38
					Call Throw5(xngr, zngr, DglobalLEFT, DglobalRIGHT, indglobalLOG, PointStartS, PointSER)

					Call FillGround(ExistInsert, xngr, zngr)
					Call PutSectLayers(Globalvalue, ExistInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 0)
				Else
					Exist.rows = 1
					Exist.rows = 1 + 81
					Exist.TopRow = 38
					Call Throw5(xngr, zngr, DglobalLEFT, DglobalRIGHT, indglobalLOG, PointStartS, PointSER)

					Call FillGround(Exist, xngr, zngr)
					Call UpdateExist()

				End If
			Case 1 ' Design
				If WhLID = 1 Then
					DesInsert.rows = 1
					DesInsert.rows = 1 + 81
					DesInsert.TopRow = 38
					Call Throw5(xngr, zngr, DglobalLEFT, DglobalRIGHT, indglobalLOG, PointStartS, PointSER)
					Call FillGround(DesInsert, xngr, zngr)
					Call PutSectLayers(Globalvalue, DesInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 1)
					Call GetSectLayers(Globalvalue, DesInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 1)

				Else
					Basin.rows = 1
					Basin.rows = 1 + 81
					Basin.TopRow = 38
					Call Throw5(xngr, zngr, DglobalLEFT, DglobalRIGHT, indglobalLOG, PointStartS, PointSER)
					Call FillGround(Basin, xngr, zngr)
					Call UpdateBasin()
				End If
			Case 2 'Structure_Renamed
				If WhLID = 1 Then
					StructInsert.rows = 1
					StructInsert.rows = 1 + 81
					StructInsert.TopRow = 38
					Call Throw5(xngr, zngr, DglobalLEFT, DglobalRIGHT, indglobalLOG, PointStartS, PointSER)
					Call FillGround(StructInsert, xngr, zngr)
					Call PutSectLayers(Globalvalue, StructInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 2)
					Call GetSectLayers(Globalvalue, StructInsert, station2.Text, CStr(VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex)), 2)

				Else
					Structure_Renamed.rows = 1
					Structure_Renamed.rows = 1 + 81
					Structure_Renamed.TopRow = 38
					Call Throw5(xngr, zngr, DglobalLEFT, DglobalRIGHT, indglobalLOG, PointStartS, PointSER)
					Call FillGround(Structure_Renamed, xngr, zngr)
					Call UpdateStructure()
				End If
			Case 4
				OtherGrid.rows = 1
				OtherGrid.rows = 1 + 81
				OtherGrid.TopRow = 38
		End Select

		Call Fillnums()
' Success also falls through to this label, so the cursor is reset here, and a message appears
' only after an error.
Err_: 

		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		If Err.Number <> 0 Then MsgBox(Err.Description)

		Exit Sub


	End Sub
	''' <summary>
	''' Flags the section as changed in the same three places as Get22, then raises ChangeLDitch.
	''' </summary>
	Private Sub ChbFl_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChbFl.CheckStateChanged
		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, Globalvalue, ROADS.db)

		SectionsList.set_TextMatrix(SectionsList.row, 15, True)

		If 1 = 1 Then
			ChangeLDitch = True
		End If
	End Sub
	''' <summary>
	''' A right click hands this checkbox to SendForAll.
	''' </summary>
	Private Sub ChbFl_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ChbFl.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			SendForAll(ChbFl)
		End If

	End Sub
	''' <summary>
	''' Same as the left-ditch handler, but raises ChangeRDitch.
	''' </summary>
	Private Sub ChbFr_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChbFr.CheckStateChanged
		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, Globalvalue, ROADS.db)

		SectionsList.set_TextMatrix(SectionsList.row, 15, True)

		If 1 = 1 Then
			ChangeRDitch = True
		End If


	End Sub
	Private Sub ChbFr_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ChbFr.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
			SendForAll(ChbFr)
		End If
	End Sub
	''' <summary>
	''' Mirrors the checkbox state into column 13 of the current row. Any error is re-raised to the
	''' caller with the same number.
	''' </summary>
	Private Sub ClosureR_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ClosureR.CheckStateChanged
		On Error GoTo ERR_

		SectionsList.set_TextMatrix(SectionsList.row, 13, ClosureR.CheckState)

		Exit Sub
ERR_:
		Err.Raise(Err.Number)

	End Sub
	Private Sub ClosureR_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ClosureR.MouseDown
		' Dividing by &H100000 turns MouseButtons into the VB6 button code: Left &H100000 gives 1
		' and Right &H200000 gives 2. Dividing by &H10000 likewise turns Shift, Ctrl and Alt into
		' 1, 2 and 4.
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim prs9 As DAO.Recordset
		On Error GoTo ERR_
		' On a right click RoadSend opens only if the road's names table has rows. colL and Tab1
		' are set first, and the dialog is shown modally (style 1) with this form as owner.
		If Button = 2 Then
			prs9 = ROADS.db.OpenRecordset("select * from [" & Globalvalue & "names] order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
			If prs9.RecordCount > 0 Then
				colL = "ClosureR"
				Tab1 = Globalvalue & "names"
				RoadSend.Close()
				VB6.ShowForm(RoadSend, 1, Me)
			Else
				MsgBox("There are no cross sections in current road!", 0 + 0, AppVerName)
			End If
			prs9.Close()
		End If
		Exit Sub
ERR_:
		Err.Raise(Err.Number)
	End Sub
	''' <summary>
	''' Mirrors the checkbox state into column 12 of the current row, re-raising any error to the
	''' caller.
	''' </summary>
	Private Sub Closure_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Closure.CheckStateChanged
		On Error GoTo ERR_

		SectionsList.set_TextMatrix(SectionsList.row, 12, Closure.CheckState)

		Exit Sub
ERR_:
		Err.Raise(Err.Number)

	End Sub
	''' <summary>
	''' Same as ClosureR_MouseDown, except that colL is set to "Closure".
	''' </summary>
	Private Sub Closure_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Closure.MouseDown
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

		Dim prs9 As DAO.Recordset
		On Error GoTo ERR_
		If Button = 2 Then
			prs9 = ROADS.db.OpenRecordset("select * from [" & Globalvalue & "names] order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
			If prs9.RecordCount > 0 Then
				colL = "Closure"
				Tab1 = Globalvalue & "names"
				RoadSend.Close()
				VB6.ShowForm(RoadSend, 1, Me)
			Else
				MsgBox("There are no cross sections in current road!", 0 + 0, AppVerName)
			End If
			prs9.Close()
		End If
		Exit Sub
ERR_:
		Err.Raise(Err.Number)
	End Sub

End Class
