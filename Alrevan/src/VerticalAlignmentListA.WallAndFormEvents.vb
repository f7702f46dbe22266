' Handles the events of a form that shows either road vertical alignment or wall vertical
' alignment, chosen by vmViewMode. Load opens the project's .rod database, creating it when the
' file is absent, and shows the panels for the active mode. Apply-wall reloads the wall and ground
' data from the Longtdu grids and draws the wall with LongWall or LongWallA. It then writes the
' drawing scale back into the general parameters and saves the wall. Closing in road mode writes
' the form's fields to the road's roadslist row and to the parameters, then closes the database.
' Most option handlers follow one pattern: readparameters, change one field, then writeparameters.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class VerticalAlignmentListA
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rebuilds the selected wall's vertical profile. It resolves the wall's road, refreshes the
	''' wall data from the grids, fetches the point arrays, draws with the routine that
	''' ParametersG.FormatWall selects, and stores the resulting scale. The progress bar starts at
	''' 1, gains 5 after the grid refresh, and is stepped to 100 at the end.
	''' </summary>
	Private Sub btnApplyWall_Click(eventSender As Object, eventArgs As EventArgs) Handles btnApplyWall.Click
		Dim i As Object
		On Error GoTo LoadErr
		ew.ProgressBar.Visible = True
		ew.ProgressBar.Value = 1
		Dim ParametersG As GeneralParameters.Parameters
		' Get the parameters
		generalParam.readparameters(ParametersG)

		' The wall polyline is read from the drawing before UpdateWallParams, so the parameters
		' reflect the drawing's current geometry.
		If AcadVersion Then
			GetWallPolyLine()
		End If

		UpdateWallParams()

		Dim F As Object
		Dim myfont As String
		Dim rodName As String
		Dim myDat As String
		Dim iStep As Short
		Dim a1(3, 2) As Single
		Dim WallName As String
		Dim RoadWalls As Walls.WallsOfRoad
		Dim ExGround(,) As String 'Excvated Ground points
		Dim ExLeft() As Single 'Excvated Left points
		Dim ExRight() As Single 'Excvated right points
		Dim slope() As Single 'slope
		Dim fix_level() As Single 'fixed level
		Dim BasinMiX() As Single 'Basin mininmum of Y's
		Dim BasinMaX() As Single
		Dim BasinMiY() As Single
		Dim BasinMaY() As Single
		Dim wallTG() As Single 'Total Major Ground points
		Dim wallMaX() As Single
		Dim wallMiX() As Single
		Dim wallMaY() As Single
		Dim wallMiY() As Single
		Dim WallTypeX() As Single ' value of left & right wall boundaries
		Dim walltd() As Double
		Dim wallList() As String
		Dim sngleftW() As Single
		Dim WallBasinGroup() As Double
		Dim nroPointsWallBasin As Short
		Dim blIsDataExist As Boolean
		Dim blIsBasinExist As Boolean
		Dim blIsDataChanged As Boolean
		Dim blIsElevationsChanged As Boolean
		Dim ss() As String
		Dim kk As Object
		Dim iIndexGlobal As Short
		Dim nVrD As Short
		Dim nVrG As Short
		Dim nVrE As Short
		Dim iRoadsNumberY As Short
		Dim sngYfix As Single

		' The parentheses make ROADS.Globalvalue an expression, so the call receives a copy and
		' cannot reassign the global.
		GetRoadWall((ROADS.Globalvalue), RoadWalls)
		WallName = cmbWallSelect.Text

		' The lookup by wall name yields the road name and the wall key in myfont. SpecialValue
		' then keys every later wall call, and the global road switches to the wall's own road.
		GetWallGlobal(WallName, rodName, myfont, myDat, iIndexGlobal, 0)
		SpecialValue = myfont
		ROADS.Globalvalue = rodName

		Call GetExistGL()

		Fillnum10(Longtdu.sdflexWallData)

		ew.ProgressBar.Value += 5

		UpdateWall()
		GetWan(nwallB, SpecialValue)
		' Called again after UpdateWall and GetWan so that RoadWalls matches the road just set
		' from the wall.
		GetRoadWall((ROADS.Globalvalue), RoadWalls)

		Cursor.Current = System.Windows.Forms.Cursors.Default

		' Each ReDim gives indices 0 to 4, which are five elements.
		ReDim ExLeft(4)
		ReDim ExRight(4)
		ReDim fix_level(4)
		ReDim BasinMiY(4)
		ReDim BasinMaY(4)
		ReDim wallMaX(4)
		ReDim wallList(4)


		' The grids' Change flags are captured first, so InitSdflexGrids receives the edit state
		' as it stood before initialisation.
		blIsDataExist = Longtdu.sdflexExist.Change
		blIsBasinExist = Longtdu.sdflexBasin.Change
		blIsDataChanged = Longtdu.sdflexWallData.Change
		blIsElevationsChanged = Longtdu.sdflexElevations.Change

		Longtdu.InitSdflexGrids(blIsDataExist, blIsBasinExist, blIsDataChanged, blIsElevationsChanged)

		Longtdu.GetLocData(ExGround, nVrE, wallTG, wallMiX, nVrD, wallMiY, wallMaY, nVrG, BasinMiX, BasinMaX, iRoadsNumberY)

		' The ground point count is kept here for the FillWdata decision after drawing.
		nroPointsWallBasin = nVrE
		' sngYfix ends as the largest of three values. For example, 10, 12 and 11 give 12.
		sngYfix = wallTG(nVrD)
		If wallMiY(nVrG) > sngYfix Then sngYfix = wallMiY(nVrG)
		If BasinMiX(iRoadsNumberY) > sngYfix Then sngYfix = BasinMiX(iRoadsNumberY)
		GEtWallData(ss, walltd, WallBasinGroup, WallTypeX, sngleftW, slope, iStep, SpecialValue)
		WallName = GetRoadIDByWallID(SpecialValue)
		' A step below 2 is raised to 2, so 0 or 1 becomes 2.
		If iStep < 2 Then iStep = 2

		' Format 0 draws with LongWall and hides toolbar item 4. Format 1 draws with LongWallA and
		' shows that item. Any other value draws nothing.
		Select Case ParametersG.FormatWall
			Case 0

				toolbarWallVert.Items(4).Visible = False
				Call LongWall(strDisplayedWall, walltd, WallBasinGroup, WallTypeX, sngleftW, iStep, slope, sngLeft, sngRight, _
			ExGround, nVrE, wallTG, wallMiX, nVrD, wallMiY, wallMaY, nVrG, BasinMiX, BasinMaX, iRoadsNumberY, _
			sngVertLength, sngVertHeight, iDxfType, 0, kk)
				' Cross sections are refreshed only when a road is set and the flag was raised.
				' Clearing the flag means one request yields one refresh.
				If Len(ROADS.Globalvalue) > 0 And UpdateCrossSectionFromWall Then
					Dim wallsA() As String
					wallsA = VB6.CopyArray(GetWallsDisplayNames())
					UpdateWallCross(wallsA, WallName)
					UpdateCrossSectionFromWall = False
				End If
			Case 1
				toolbarWallVert.Items(4).Visible = True
				' With fewer than two wall minimum points, copies of the basin arrays and their
				' count stand in, so LongWallA still gets usable bounds.
				If nVrG < 2 Then
					wallMiY = VB6.CopyArray(BasinMiX)
					wallMaY = VB6.CopyArray(BasinMaX)
					nVrG = iRoadsNumberY
				End If


				Dim WallBasinPrefix As String
				Dim WallFirstTurnNum As Short
				WallBasinPrefix = GetWallPrefix(SpecialValue)
				WallFirstTurnNum = GetWallFirstTurnNum(SpecialValue)
				' A non-empty prefix is passed only when a first turn number of 0 or more also
				' exists. Both remaining branches pass an empty prefix, the last one with the
				' negative turn number unchanged.
				If Len(WallBasinPrefix) > 0 And WallFirstTurnNum > -1 Then
					Call LongWallA(strDisplayedWall, walltd, WallBasinGroup, sngleftW, iStep, sngLeft, sngRight, _
				BasinMiX, BasinMaX, iRoadsNumberY, wallMiY, wallMaY, nVrG, wallTG, wallMiX, nVrD, ExGround, nVrE, sngVertLength, sngVertHeight, iDxfType, 0, 0, WallFirstTurnNum, WallBasinPrefix)
				Else
					If WallFirstTurnNum > -1 Then
						Call LongWallA(strDisplayedWall, walltd, WallBasinGroup, sngleftW, iStep, sngLeft, sngRight, _
					BasinMiX, BasinMaX, iRoadsNumberY, wallMiY, wallMaY, nVrG, wallTG, wallMiX, nVrD, ExGround, nVrE, sngVertLength, sngVertHeight, iDxfType, 0, 0, WallFirstTurnNum, "")
					Else
						Call LongWallA(strDisplayedWall, walltd, WallBasinGroup, sngleftW, iStep, sngLeft, sngRight, _
					BasinMiX, BasinMaX, iRoadsNumberY, wallMiY, wallMaY, nVrG, wallTG, wallMiX, nVrD, ExGround, nVrE, sngVertLength, sngVertHeight, iDxfType, 0, 0, WallFirstTurnNum, "")
					End If
				End If

		End Select

		SetYMinimum(False)

		' The vertical scale values are stored in the parameters and then written out, so the next
		' apply or session starts from them.
		ParametersG.WallVerticalHeight = sngVertHeight
		ParametersG.WallVerticalLength = sngVertLength


		generalParam.writeparameters(ParametersG)
		SaveWa(wallDAT, nwallA, nwallB)

		' FillWdata repopulates the wall data grid from the ground points only when there is at
		' most one basin point.
		If Not nroPointsWallBasin > 1 Then
			FillWdata(ExGround, nVrE, Longtdu.sdflexWallData)
		End If
		ShowWall()
		' Animates the remaining progress. From 40, the loop runs 60 steps of 10 ms each, about
		' 0.6 s.
		If ew.ProgressBar.Value <> 100 Then
			For i = 1 To 100 - ew.ProgressBar.Value
				ew.ProgressBar.Value += 1
				Sleep(10)
			Next i
		End If

		ProgressBarFinish()


		Exit Sub
' A failing step stops the apply, and its error is shown.
LoadErr:
		' Resets the cursor and progress bar before the message, so the form is not left showing
		' work in progress.
		F = 0
		Cursor.Current = System.Windows.Forms.Cursors.Default
		ProgressBarFinish()
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
		Exit Sub
	End Sub
	''' <summary>
	''' Saves pending grid edits through UpdateWall, refreshes cross sections when requested, and in
	''' the AutoCAD build erases the profile and closes the drawing. It then closes this form and
	''' the wall and road forms that dosntload reports as loaded.
	''' </summary>
	Private Sub btnCloseWall_Click(eventSender As Object, eventArgs As EventArgs) Handles btnCloseWall.Click
		Dim ParametersG As GeneralParameters.Parameters
		VerticalAlignmentPic.UnloadNow = True
		If Longtdu.sdflexElevations.Change Or Longtdu.sdflexWallData.Change _
			Or Longtdu.sdflexExist.Change Or Longtdu.sdflexBasin.Change Then
			MyChange = True
		End If
		generalParam.readparameters(ParametersG)
		If MyChange Then UpdateWall()
		If Len(ROADS.Globalvalue) > 0 And UpdateCrossSectionFromWall Then
			Dim wallsA() As String
			wallsA = VB6.CopyArray(GetWallsDisplayNames())
			UpdateWallCross(wallsA, ROADS.Globalvalue)
		End If
		ew.ProgressBar.Value = 100
		Sleep(50)
		ProgressBarFinish()

		If AcadVersion Then
			RestoreACADWindow(10)
			'Get rid of the LLine on drawing
			EraseFromDrawing(True, False, False)
			' If closing the drawing fails, CloseErr2 restores the AutoCAD window and resumes at
			' CloseErr1, so the forms still close.
			On Error GoTo CloseErr2
			Doc1.Close()
		End If

CloseErr1:
		Cursor.Current = System.Windows.Forms.Cursors.Default
		Me.Close()
		If Not dosntload("Wallinit") Then Wallinit.Close()
		If Not dosntload("RoadsL") Then RoadLayout_frm.Close()

		Exit Sub
CloseErr2:

		RestoreACADWindow(10)

		Resume CloseErr1
	End Sub

	Private Sub btnCloseWall_Enter(eventSender As Object, eventArgs As EventArgs) Handles btnCloseWall.Enter

	End Sub

	''' <summary>
	''' When checked, this sets the smooth field of the current road's roadslist row: 1 when Acc is
	''' unchecked and 0 when it is checked.
	''' </summary>
	Private Sub BySec_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles BySec.CheckedChanged
		If eventSender.Checked Then


			Dim Roadsbys As DAO.Recordset

			' With Resume Next, a step that fails, such as Edit when no row matches, is skipped
			' and the rest still run.
			On Error Resume Next
			Dim qdRoad As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pRoad Text; select  * from roadslist WHERE road=[pRoad]")
			' If() turns a Nothing road name into an empty string before it binds to the query
			' parameter.
			qdRoad.Parameters("pRoad").Value = If(ROADS.Globalvalue, "")
			Roadsbys = qdRoad.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
			Roadsbys.Edit()
			Select Case Acc.Checked
				Case False
					Roadsbys.Fields("smooth").Value = 1
				Case True
					Roadsbys.Fields("smooth").Value = 0
			End Select

			Roadsbys.Update()
			Roadsbys.Close()
			Roadsbys = Nothing



		End If
	End Sub


	''' <summary>
	''' In the AutoCAD build, FlagChange3 is set to 1 by any key whose code is 37 or more, because
	''' the last clause of the test covers the other ranges.
	''' </summary>
	Private Sub Fact_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Fact.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If (KeyAscii >= 45 And KeyAscii <= 57) Or (KeyAscii >= 65 And KeyAscii <= 95) Or (KeyAscii >= 97 And KeyAscii <= 122) Or (KeyAscii >= 37) Then
			If AcadVersion Then
				FlagChange3 = 1
			End If
		End If

		' Handled is set only for a character of code 0. Every other key passes through unchanged.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If

	End Sub

	''' <summary>
	''' Moves focus to the close button of the active mode: exitbutton for roads, btnCloseWall for
	''' walls.
	''' </summary>
	Private Sub longtduListA_GotFocus(eventSender As Object, eventArgs As EventArgs) Handles Me.GotFocus

		Select Case vmViewMode
			Case FormViewMode.vmRoadsVertical
				exitbutton.Focus()
			Case FormViewMode.vmWallsVertical
				btnCloseWall.Focus()

		End Select

	End Sub

	Private Sub longtduListA_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

		Dim ParametersG As GeneralParameters.Parameters
		Dim FirstTimeLoaded As Boolean
		generalParam.readparameters(ParametersG)

		' AutoSize is turned off while ImageScalingSize changes and back on afterwards, so each
		' toolbar refits to the new image size.
		toolbarWallVert.AutoSize = False
		ToolAlt.AutoSize = False
		Toolbar1.AutoSize = False


		' Now you can resize the toolbars to the size you want

		toolbarWallVert.ImageScalingSize = imageScalingSize
		ToolAlt.ImageScalingSize = imageScalingSize
		Toolbar1.ImageScalingSize = imageScalingSize

		toolbarWallVert.AutoSize = True
		ToolAlt.AutoSize = True
		Toolbar1.AutoSize = True

		toolbarWallVert.Renderer = New ToolStripOverride
		ToolAlt.Renderer = New ToolStripOverride
		Toolbar1.Renderer = New ToolStripOverride

		If AcadVersion Then
			' Dismisses any window titled "Proxy Information" by posting WM_CLOSE to it.
			Dim CoercionWin As Integer = FindWindow(Nothing, "Proxy Information")
			PostMessage(CoercionWin, WM_CLOSE, 0, 0)
		End If


		' A missing .rod file triggers creation of both the road and the wall databases.
		' FirstTimeLoaded then lets roads mode insert a default road once.
		If Len(Dir(project & ".rod")) = 0 Then
			CreateROADB()
			CreateWallDB()

			FirstTimeLoaded = True
		End If
		' Any earlier handles are dropped and the database is reopened in workspace 0. DbOpen
		' records that it is open.
		ws = Nothing
		db = Nothing
		ws = DAODBEngine_definst.Workspaces(0)
		db = ws.OpenDatabase(project & ".rod")
		DbOpen = True

		ExitFromVerAlig = False
		If vmViewMode = FormViewMode.vmRoadsVertical And FirstTimeLoaded Then
			DefaultRoad(db, Me)
			FirstTimeLoaded = False
		End If

		Select Case vmViewMode
			Case FormViewMode.vmRoadsVertical
				SetRoadsVisible(True)
				frWallsList.Visible = False
				FrAlt.Visible = True
				LoadRoadsView()
			Case FormViewMode.vmWallsVertical
				SetRoadsVisible(False)
				frWallsList.Visible = True
				FrAlt.Visible = False
				Panel1.Visible = False
				Panel2.Visible = False
				LoadWallVertFrame()
		End Select


	End Sub


	Private Sub longtduListA_MouseMove(eventSender As Object, eventArgs As MouseEventArgs) Handles Me.MouseMove
		' These convert to the older VB mouse conventions. MouseButtons.Left (&H100000) gives 1
		' and Right gives 2. Shift, Control and Alt (&H10000, &H20000, &H40000) give 1, 2 and 4.
		Dim Button As Short = eventArgs.Button \ &H100000
		Dim Shift As Short = Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		If Not Fl Then Fl = 5
	End Sub

	''' <summary>
	''' Runs in roads mode only. It saves the offsets, the ditches and the road's roadslist row,
	''' closes the database and workspace, saves the AutoCAD drawing, and writes the check states
	''' and scales to the parameters.
	''' </summary>
	Private Sub longtduListA_FormClosing(eventSender As Object, eventArgs As FormClosingEventArgs) Handles Me.FormClosing
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim UnloadMode As CloseReason = eventArgs.CloseReason
		Dim i As Short
		Dim bParams As GeneralParameters.Parameters

		' With UnloadErr resuming next, a failing statement, such as CSng on non-numeric text, is
		' skipped and the close continues.
		On Error GoTo UnloadErr
		If vmViewMode = FormViewMode.vmRoadsVertical Then
			RD1 = ""
			Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			If Dir(project & ".rod") <> "" Then
				UpdateLongeTud(i)
				UpdateGas()
				OffsetL = CSng(Lef1.Text)
				OffsetR = CSng(Ret1.Text)
				PutLong(lgRR, gRR, numRR, "LongOffsetR", OffsetR)
				PutLong(lgLL, gLL, numLL, "LongOffsetL", OffsetL)
				' Ditches are recomputed from the vertical alignment only when either side
				' changed, and both flags are then cleared.
				If ChangeRDitchInVer Or ChangeLDitchInVer Then
					VerticalAlignment.DichesFromVer("0")
					ChangeRDitchInVer = False
					ChangeLDitchInVer = False
				End If
				Dim Roads1 As DAO.Recordset
				Dim qdRoad As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pRoad Text; select  * from roadslist WHERE road=[pRoad]")
				qdRoad.Parameters("pRoad").Value = If(ROADS.Globalvalue, "")
				Roads1 = qdRoad.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)

				Roads1.Edit()
				Roads1.Fields("DisR").Value = CSng(RightE.Text)
				Roads1.Fields("DisL").Value = CSng(LeftE.Text)

				' MinSaved is written only while the datum box is checked, so an unchecked box
				' keeps the stored minimum.
				If UlockDatum.CheckState = CheckState.Checked Then
					Roads1.Fields("MinSaved").Value = Min5
				End If

				Roads1.Fields("SchVer").Value = CSng(Height5.Text)
				Roads1.Fields("ScaVer").Value = CSng(Long1.Text)

				Roads1.Update()
				Roads1.Close()
				Roads1 = Nothing
				db.Close()
				db = Nothing
				DbOpen = False
				FLAG1 = False
				ws.Close()
				ws = Nothing
			End If


			generalParam.readparameters(bParams)

			If AcadVersion Then
				Doc1.Saveas(AppPath & "\" & roadVerticalFileName)
				Doc1.Close()
			End If

			bParams.Check1 = Check1.CheckState
			bParams.Check2 = Check2.CheckState
			bParams.CurrentRoad1 = ROADS.CurrentRoad
			bParams.currentroadname = ROADS.currentroadname
			bParams.Left55 = CSng(Lef1.Text)
			bParams.Right55 = CSng(Ret1.Text)
			bParams.Ld = IncludeDL.CheckState
			bParams.rd = IncludeDR.CheckState
			bParams.UncheckDatumParam = UlockDatum.CheckState
			bParams.HeightVerParam = CSng(Height5.Text)
			bParams.LongVerParam = CSng(Long1.Text)
			generalParam.writeparameters(bParams)

			Me.Refresh()
			Cursor.Current = System.Windows.Forms.Cursors.Default


		End If
		Exit Sub
UnloadErr:
		Resume Next

		Cursor.Current = System.Windows.Forms.Cursors.Default
		eventArgs.Cancel = Cancel

	End Sub

	Private Sub longtduListA_Resize(eventSender As Object, eventArgs As EventArgs) Handles Me.Resize
		Dim iwidth As Single
		iwidth = VB6.PixelsToTwipsX(Me.Width)
		On Error GoTo MainSizeErr

		' In walls mode the wall list frame spans the form's full width from the left edge.
		If vmViewMode = FormViewMode.vmWallsVertical Then
			frWallsList.Left = 0
			frWallsList.Width = Me.Width
		End If

		Exit Sub
MainSizeErr:
		Resume Next

	End Sub

	''' <summary>
	''' Restores the main command bars. Bars 1 and 2 show, bar 3 hides, and bar 4 shows when both
	''' a14 and RoadVer hold. In walls mode, bar 5 hides and the temporary wall.dxf is deleted.
	''' Resume Next lets each later step run even if one fails.
	''' </summary>
	Private Sub longtduListA_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed

		On Error GoTo UnloadErrA

		Fl = 0
		ew.CommandBarsMain(1).Visible = True
		ew.CommandBarsMain(2).Visible = True
		ew.CommandBarsMain(3).Visible = False

		If a14 And RoadVer Then ew.CommandBarsMain(4).Visible = True
		'Unload Longtdu and VerticalAlignmentPic as well'
		Longtdu.Close()
		If Not dosntload("LongtduPic") Then VerticalAlignmentPic.Close()

		Close_Pane()

		If vmViewMode = FormViewMode.vmWallsVertical Then
			ew.CommandBarsMain(5).Visible = False

			If Len(Dir(AppPath & "\wall.dxf")) > 0 Then Kill(AppPath & "\wall.dxf")

			'Release it for later again
			UpdateCrossSectionFromWall = False
		End If
		Exit Sub
UnloadErrA:
		Resume Next

	End Sub
	Private Sub From1_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles From1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Then

		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Enter in From1 moves focus to To1. KeyData divided by &amp;H10000 maps the Shift, Control
	''' and Alt modifiers to 1, 2 and 4.
	''' </summary>
	Private Sub From1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles From1.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = 13 Then To1.Focus()
	End Sub

	Private Sub Gas3d_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Gas3d.CheckedChanged
		' Acts only for the button being checked, so the paired GasVert unchecking does not write
		' a second value. Here GasTypeBend is stored as False.
		If eventSender.Checked Then
			Dim ParametersG As GeneralParameters.Parameters
			generalParam.readparameters(ParametersG)
			If Gas3d.Checked Then
				ParametersG.GasTypeBend = False
			Else
				ParametersG.GasTypeBend = True
			End If
			generalParam.writeparameters(ParametersG)
		End If
	End Sub

	Private Sub GasVert_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles GasVert.CheckedChanged

		' Mirrors Gas3d: checking this button stores GasTypeBend as True.
		If eventSender.Checked Then
			Dim ParametersG As GeneralParameters.Parameters
			generalParam.readparameters(ParametersG)
			If GasVert.Checked Then
				ParametersG.GasTypeBend = True
			Else
				ParametersG.GasTypeBend = False
			End If
			generalParam.writeparameters(ParametersG)

		End If

	End Sub

	Private Sub Height5_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles Height5.TextChanged
		ScaleChange = True
	End Sub

	Private Sub Height5_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Height5.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		' And binds tighter than Or. A key code from 46 through 64, which includes '.', '/' and
		' the digits, sets ScaleChange.
		If KeyAscii > 45 And KeyAscii < 65 Or KeyAscii < 90 And KeyAscii > 106 Then ScaleChange = True

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub IncludeDL_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles IncludeDL.CheckStateChanged
		Dim ParametersG As GeneralParameters.Parameters
		' Get the parameters
		generalParam.readparameters(ParametersG)

		' Stores the check state itself, not a Boolean.
		ParametersG.Ld = IncludeDL.CheckState
		' Put the parameters
		generalParam.writeparameters(ParametersG)

	End Sub

	Private Sub IncludeDR_CheckStateChanged(eventSender As Object, eventArgs As EventArgs) Handles IncludeDR.CheckStateChanged
		Dim ParametersG As GeneralParameters.Parameters
		' Get the parameters
		generalParam.readparameters(ParametersG)

		ParametersG.rd = IncludeDR.CheckState
		' Put the parameters
		generalParam.writeparameters(ParametersG)


	End Sub

	Private Sub Lef1_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Lef1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		On Error GoTo offerr

		' KeyPress fires before the character is inserted, so OffsetL is parsed from the text as
		' it was before this key. Backspace and codes of 37 or more also reset numLL to 0.
		Select Case KeyAscii
			Case 8
				numLL = 0
				OffsetL = CSng(Lef1.Text)


			Case 45 To 57, 65 To 95, 97 To 122, Is >= 37
				OffsetL = CSng(Lef1.Text)
				numLL = 0

		End Select

		GoTo Fine

' Error 13 is the type mismatch that CSng raises on empty or non-numeric text, and execution
' resumes at the next statement. Any other error falls through to Fine.
offerr:
		If Err.Number = 13 Then Resume Next
Fine:

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If

	End Sub


	''' <summary>
	''' KeyUp fires after the edit, so OffsetL here reflects the text including the key. Error 13
	''' resumes next, and any other error ends the handler.
	''' </summary>
	Private Sub Lef1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles Lef1.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		On Error GoTo offerrA

		Select Case KeyCode
			Case 8
				numLL = 0
				OffsetL = CSng(Lef1.Text)

			Case 45 To 57, 65 To 95, 97 To 122, Is >= 37


				OffsetL = CSng(Lef1.Text)
				numLL = 0
			Case Else
				Exit Sub
		End Select
		Exit Sub
offerrA:
		If Err.Number = 13 Then Resume Next

	End Sub

	Private Sub Long1_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles Long1.TextChanged
		ScaleChange = True
	End Sub
	Private Sub Long1_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Long1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)


		' Same test as Height5: a key code from 46 through 64 marks the scale as changed.
		If KeyAscii > 45 And KeyAscii < 65 Or KeyAscii < 90 And KeyAscii > 106 Then ScaleChange = True

		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
End Class
