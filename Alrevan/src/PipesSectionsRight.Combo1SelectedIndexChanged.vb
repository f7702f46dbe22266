' Responds to a choice in Combo1 by loading the chosen pipe from the project database and
' rebuilding the pipe-section view around it. It reads the pipe's type, falling back to the
' general parameters, then shows and configures the grid on PipesSectionsBottom that suits that
' type: manholes for sewer, water and other types, design stations for air packs, and cables for
' type 3. On every selection after the first it saves ground and manhole details and empties the
' grids before refilling them. It then loads both ground lines to set the station range and fill
' listtopo, fills the manhole grid plus the design or cable grid, updates valves where computed
' valves are on, and redraws through DrawpipeCad and fill_water_ground. State is shared through
' module-level values such as pipesdb, pipesname, flagcombo, CurPipeType, RangeFrom, RangeTo and
' hfactor.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class PipesSectionsRight
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Runs on every change of the selected index, including changes made from code. The
	''' refresh-and-clear block runs only when flagcombo is already 1, and each run of this Sub sets
	''' flagcombo to 1.
	''' </summary>
	Private Sub Combo1_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles Combo1.SelectedIndexChanged
		Dim c As DAO.Recordset
		Dim j As Short
		Dim d As DAO.QueryDef
		Dim pipeQuery As DAO.QueryDef
		' e and f are Object, so CreateQueryDef and OpenRecordset called on them are late-bound,
		' which Option Strict Off permits.
		Dim e, f As Object
		Dim g, h, i As DAO.Recordset
		Dim a As Integer
		Dim manholesUpdated As Short
		Dim rightToolVisible As Boolean
		Dim eXs As Single
		Dim drop As Single
		Dim tmp As String
		' j1, j2 and j4 are Short, so a loop over more than 32767 rows would overflow. Overflow is
		' error 6, which the handler at LE1 does not resume, so the Sub would end there.
		Dim j1, j2, j4 As Short
		Dim lastst As Single
		Dim skipcol As Single
		Dim flag_tmp As Short
		Dim sizebox As Double
		Dim valvesMan() As Valve
		Dim valvescount As Short
		Dim readonly_pr As Boolean
		Dim Xout1 As String
		Dim Yout1 As String
		Dim x1out As String
		Dim y1out As String
		Dim height_pipes As Short
		Dim pipes_distance As Short
		Dim pipes_type As String
		Dim System As Integer
		Dim Rectan As Boolean
		Dim tmpa, tmpb As Single
		Dim xline() As Single
		Dim yline() As Single
		Dim xline2() As Single
		Dim yline2() As Single
		Dim Npointsinc, Npointsinc2 As Short
		Dim db10 As DAO.Recordset
		Dim len2 As Short
		Dim materialsdb As MaterialData
		Dim materialsnum As Short
		Dim a1 As GeneralParameters.Parameters
		Dim param As New GeneralParameters.Parameters
		Dim materialsList As New List(Of String)

		' Resets any pending error so that the Err.Number test at LE1 sees only an error raised
		' inside this handler.
		Err.Clear()

		On Error GoTo LE1
		' a1 supplies the fallback pipe type (Piptype), plus pipesCompupeAirValve,
		' PipesManualValves, lang and MetricSystem, which pick branches further down.
		GlobalParams.generalParam.readparameters(a1)

		' Dir returns an empty string when no file matches, so without a .pip file for the current
		' project nothing is loaded or redrawn.
		If Dir(project & ".pip") = "" Then GoTo LE

		PipesSectionsBottom.ScaleChange = True

		a = GetSystemMetrics(16)

		With PipesSectionsBottom
			' Converts the grid width from pixels to twips as pixels / DPI * 1440. For example,
			' 960 px at 96 DPI gives 14400 twips. The manhole column widths below are fractions of
			' this value.
			listmanholesColsWidth = (.listmanholes.Width / .listmanholes.DeviceDpi * 1440)

			' Rectan, filled by this call, decides below how sizebox is taken for each manhole
			' row.
			GetDatproject(pipesdb, Xout1, Yout1, x1out, y1out, Rectan, pipes_distance, height_pipes, pipes_type, False, 0)

			' The selected name is bound as a parameter rather than joined into the SQL text, so a
			' quote in a pipe name does not change the statement.
			pipeQuery = pipesdb.CreateQueryDef("", "PARAMETERS [pipeName] Text ( 255 ); select * from pipes_list where pipes_name = [pipeName]")
			pipeQuery.Parameters("pipeName").Value = VB6.GetItemString(Combo1, Combo1.SelectedIndex)
			db10 = pipeQuery.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
			' With no matching row, or a null pipes_type, the type comes from a1.Piptype.
			' readonly_pr turns True only when pipes_profile is exactly "Rect."; it then selects
			' the "Diam." header instead of "P.diam.".
			If db10.RecordCount > 0 Then
				If Not IsDBNull(db10.Fields("pipes_type").Value) Then
					CurPipeType = db10.Fields("pipes_type").Value
				Else
					CurPipeType = a1.Piptype
				End If
				If Not IsDBNull(db10.Fields("pipes_profile").Value) Then
					If db10.Fields("pipes_profile").Value = "Rect." Then readonly_pr = True
				End If
			Else
				CurPipeType = a1.Piptype
			End If
			db10.Close()

			CurPipeType_lbl.Text = CurPipeType

			labeltype.text = type_pipes(CurPipeType)

			' Sets a common baseline first: all five right-toolbar items visible and the
			' manual-valves box hidden. Each type branch then enables or disables items on top of
			' this.
			.Toolbar_Vertical_Right.Items(0).Visible = True
			.Toolbar_Vertical_Right.Items(1).Visible = True
			.Toolbar_Vertical_Right.Items(2).Visible = True
			.Toolbar_Vertical_Right.Items(3).Visible = True
			.Toolbar_Vertical_Right.Items(4).Visible = True
			Valvesmanual.Visible = False
			' "Change" is removed before it might be added again for air packs, so repeated
			' selections never stack a second fourth item. The box height also returns to 615
			' twips.
			If Modebox.Items.Count = 4 Then
				Modebox.Items.RemoveAt(3)
				Modebox.Height = VB6.TwipsToPixelsY(615)
			End If
			' Type codes handled here: 2 air packs, 3 cables, 1 sewer, and everything else, which
			' includes 0 (water, per the later comment).
			If CurPipeType = 2 Then  'air packs
				' With computed air valves on, the manual-valves checkbox takes its state from the
				' parameters, and the extra "Change" mode needs the taller 810-twip box.
				If a1.pipesCompupeAirValve = 1 Then
					Valvesmanual.Visible = True
					Valvesmanual.CheckState = a1.PipesManualValves
					Modebox.Items.Add("Change")
					Modebox.Height = VB6.TwipsToPixelsY(810)
				End If
				.Toolbar_Vertical_Right.Items(3).ToolTipText = "Delete station"
				.Toolbar_Vertical_Right.Items(4).ToolTipText = "Delete all table"

				.Toolbar_Vertical_Right.Items(3).Enabled = True
				.Toolbar_Vertical_Right.Items(4).Enabled = True

				.listdesign.FormatString = ""

				DesignTableTitle(a1.pipesCompupeAirValve, a1.lang, a1.MetricSystem, A14)
				.listmanholes.Visible = False
				.listcables.Visible = False
				.listdesign.Visible = True
				.Label1.text = "Design"
				.listmanholes.Visible = False

				.Toolbar_Vertical_Right.Items(0).Enabled = False
				.Toolbar_Vertical_Right.Items(1).Enabled = False
				.Toolbar_Vertical_Right.Items(2).Enabled = True
				skipcol = 330
				lastst = 1000


				Tool_VerticalLeft.Items(2).Visible = False
				Tool_VerticalLeft.Items(1).Visible = True

				labeltype.Width = VB6.TwipsToPixelsX(1200)

				.Label1.Width = VB6.TwipsToPixelsX(700)
				Frame1.Left = 87
				Frame1.Width = 80

				Tool_VerticalLeft.Items(0).Visible = True
				Tool_VerticalLeft.Items(1).Visible = True


			ElseIf CurPipeType = 3 Then  'cables
				.listmanholes.Visible = False
				.listdesign.Visible = False
				.listcables.Visible = True
				.Label1.text = " Design"


				' Columns 9 to 12 still receive x, y, height and coordinate values when the cables
				' are loaded below. A zero width only hides them.
				.listcables.ColWidth(9) = 0
				.listcables.ColWidth(10) = 0
				.listcables.ColWidth(11) = 0
				.listcables.ColWidth(12) = 0

				.Toolbar_Vertical_Right.Items(0).Enabled = False
				.Toolbar_Vertical_Right.Items(1).Enabled = False
				.Toolbar_Vertical_Right.Items(2).Enabled = True

				skipcol = 330
				lastst = -200


				Tool_VerticalLeft.Items(2).Visible = False
				Tool_VerticalLeft.Items(1).Visible = False
				Tool_VerticalLeft.Items(6).Visible = False

				labeltype.Width = VB6.TwipsToPixelsX(620)

				.Label1.Width = VB6.TwipsToPixelsX(730)


				Frame1.Left = 48
				Frame1.Width = 119

				.listcables.Width = 700

			ElseIf CurPipeType = 1 Then  'sewer
				' The two header strings differ only in column 8. Both define the 23 columns 0 to
				' 22 that the manhole loading below writes into.
				If readonly_pr = True Then
					.listmanholes.FormatString = "<   |<Man.  |<St.            |<Distance  |<IL Lt.      |<Drop      |<Depth      |<Slope (%)   |<Diam.      |<Wall thick      |<Receptor IL  |<Manhole IL  |<Material   |<Size        |<Pop[Cm]   |<Ground    |<Gr. Sl.(%)           |<x      |y         |ip |coor |height|shape"
				Else
					.listmanholes.FormatString = "<   |<Man.  |<St.            |<Distance  |<IL Lt.      |<Drop      |<Depth      |<Slope (%)   |<P.diam.    |<Wall thick      |<Receptor IL  |<Manhole IL  |<Material   |<Size        |<Pop[Cm]   |<Ground    |<Gr. Sl.(%)           |<x      |y         |ip |coor |height|shape"
				End If
				.Toolbar_Vertical_Right.Items(3).ToolTipText = "Delete one  manhole"
				.Toolbar_Vertical_Right.Items(4).ToolTipText = "Delete all manholes"

				.Toolbar_Vertical_Right.Items(0).Enabled = True
				.Toolbar_Vertical_Right.Items(1).Enabled = True
				.Toolbar_Vertical_Right.Items(2).Enabled = False
				.Toolbar_Vertical_Right.Items(3).Enabled = True
				.Toolbar_Vertical_Right.Items(4).Enabled = True

				Tool_VerticalLeft.Items(2).Visible = True

				.Label1.text = "Manhole's details"
				.Label1.Width = VB6.TwipsToPixelsX(1680)

				.listmanholes.Visible = True
				.listdesign.Visible = False
				.listcables.Visible = False
				labeltype.Width = VB6.TwipsToPixelsX(820)
				Frame1.Left = 62
				Frame1.Width = 105
				' Widths are fractions of the converted grid width. At 14400 twips, column 0 gets
				' 288 and each of columns 7 to 14 gets 1008.
				.listmanholes.ColWidth(0) = listmanholesColsWidth * 0.02
				.listmanholes.ColWidth(1) = listmanholesColsWidth * 0.05
				.listmanholes.ColWidth(2) = listmanholesColsWidth * 0.06
				.listmanholes.ColWidth(3) = listmanholesColsWidth * 0.06
				.listmanholes.ColWidth(4) = listmanholesColsWidth * 0.06
				.listmanholes.ColWidth(5) = listmanholesColsWidth * 0.05
				.listmanholes.ColWidth(6) = listmanholesColsWidth * 0.06
				.listmanholes.ColWidth(7) = listmanholesColsWidth * 0.07
				.listmanholes.ColWidth(8) = listmanholesColsWidth * 0.07
				.listmanholes.ColWidth(9) = listmanholesColsWidth * 0.07
				.listmanholes.ColWidth(10) = listmanholesColsWidth * 0.07
				.listmanholes.ColWidth(11) = listmanholesColsWidth * 0.07
				.listmanholes.ColWidth(12) = listmanholesColsWidth * 0.07
				.listmanholes.ColWidth(13) = listmanholesColsWidth * 0.07
				.listmanholes.ColWidth(14) = listmanholesColsWidth * 0.07
				.listmanholes.ColWidth(15) = listmanholesColsWidth * 0.08
				.listmanholes.ColWidth(16) = listmanholesColsWidth * 0.08
				Tool_VerticalLeft.Items(6).Visible = False

				Tool_VerticalLeft.Items(0).Visible = True
				Tool_VerticalLeft.Items(1).Visible = True


			Else  'other medias
				.label1.Text = "Manhole's details"
				.Label1.Width = VB6.TwipsToPixelsX(1680)

				.Toolbar_Vertical_Right.Items(3).ToolTipText = "Delete one  manhole"
				.Toolbar_Vertical_Right.Items(4).ToolTipText = "Delete all manholes"

				.Toolbar_Vertical_Right.Items(0).Enabled = True
				.Toolbar_Vertical_Right.Items(1).Enabled = True
				.Toolbar_Vertical_Right.Items(2).Enabled = False
				.Toolbar_Vertical_Right.Items(3).Enabled = True
				.Toolbar_Vertical_Right.Items(4).Enabled = True

				.listdesign.Visible = False

				.listmanholes.Visible = True
				.listcables.Visible = False
				Tool_VerticalLeft.Items(2).Visible = True
				Tool_VerticalLeft.Items(6).Visible = False

				' Here only column 0 gets a fixed 250 twips. Type 0 receives its full width set
				' after the header is rebuilt further down.
				.listmanholes.ColWidth(0) = 250
				Tool_VerticalLeft.Items(0).Visible = True
				Tool_VerticalLeft.Items(1).Visible = True
			End If

			' pipesname is reassigned only after this block, so UpdateGround and
			' UpdatemanholesDetails get the name of the pipe that was shown before this change.
			' They run before its grid rows are discarded.
			If flagcombo = 1 Then
				UpdateGround(pipesdb, pipesname, .combo_topo.SelectedIndex, True)
				manholesUpdated = UpdatemanholesDetails(pipesdb, pipesname, True)
				' The loop bound is evaluated once, and each pass removes index 2, so header row 0
				' and row 1 survive. With Rows = 6, four removals leave Rows = 2. Row 1 is then
				' blanked cell by cell.
				For j4 = 2 To .listmanholes.Rows - 1
					.listmanholes.RemoveItem(2)
				Next j4
				.listmanholes.TextMatrix(1, 0) = ""
				.listmanholes.TextMatrix(1, 1) = ""
				.listmanholes.TextMatrix(1, 2) = ""
				.listmanholes.TextMatrix(1, 3) = ""
				.listmanholes.TextMatrix(1, 4) = ""
				.listmanholes.TextMatrix(1, 5) = ""
				.listmanholes.TextMatrix(1, 6) = ""
				.listmanholes.TextMatrix(1, 7) = ""
				.listmanholes.TextMatrix(1, 8) = ""
				.listmanholes.TextMatrix(1, 9) = ""
				.listmanholes.TextMatrix(1, 10) = ""
				.listmanholes.TextMatrix(1, 11) = ""
				.listmanholes.TextMatrix(1, 12) = ""
				.listmanholes.TextMatrix(1, 13) = ""
				.listmanholes.TextMatrix(1, 14) = ""
				.listmanholes.TextMatrix(1, 15) = ""
				.listmanholes.TextMatrix(1, 16) = ""
				.listmanholes.TextMatrix(1, 17) = ""
				.listmanholes.TextMatrix(1, 18) = ""
				.listmanholes.TextMatrix(1, 19) = ""
				.listmanholes.TextMatrix(1, 20) = ""
				.listmanholes.TextMatrix(1, 21) = ""
				.listmanholes.TextMatrix(1, 22) = ""
				' CurPipeType already holds the new selection's type, so the design grid and the
				' cable grid are emptied only when the new pipe uses them.
				If CurPipeType = 2 Then
					For j4 = 2 To .listdesign.Rows - 1
						.listdesign.RemoveItem(2)
					Next j4
					.listdesign.TextMatrix(1, 1) = ""
					.listdesign.TextMatrix(1, 2) = ""
					.listdesign.TextMatrix(1, 3) = ""
					.listdesign.TextMatrix(1, 4) = ""
					.listdesign.TextMatrix(1, 5) = ""
					.listdesign.TextMatrix(1, 6) = ""
					.listdesign.TextMatrix(1, 7) = ""
					.listdesign.TextMatrix(1, 8) = ""
					.listdesign.TextMatrix(1, 9) = ""
					.listdesign.TextMatrix(1, 10) = ""
					.listdesign.TextMatrix(1, 11) = ""
					.listdesign.TextMatrix(1, 12) = ""
					.listdesign.TextMatrix(1, 13) = ""
					.listdesign.TextMatrix(1, 14) = ""
					.listdesign.TextMatrix(1, 15) = ""
					.listdesign.TextMatrix(1, 16) = ""
					.listdesign.TextMatrix(1, 17) = ""
				End If
				If CurPipeType = 3 Then
					For j4 = 2 To .listcables.Rows - 1
						.listcables.RemoveItem(2)
					Next j4
					.listcables.TextMatrix(1, 1) = ""
					.listcables.TextMatrix(1, 2) = ""
					.listcables.TextMatrix(1, 3) = ""
					.listcables.TextMatrix(1, 4) = ""
					.listcables.TextMatrix(1, 5) = ""
					.listcables.TextMatrix(1, 6) = ""
					.listcables.TextMatrix(1, 7) = ""
					.listcables.TextMatrix(1, 8) = ""
					.listcables.TextMatrix(1, 9) = ""
					.listcables.TextMatrix(1, 10) = ""
					.listcables.TextMatrix(1, 11) = ""
					.listcables.TextMatrix(1, 12) = ""
					.listcables.TextMatrix(1, 13) = ""
					.listcables.TextMatrix(1, 14) = ""
					.listcables.TextMatrix(1, 15) = ""
				End If

				For j4 = 2 To .listtopo.Rows - 1
					.listtopo.RemoveItem(2)
				Next j4
				.listtopo.TextMatrix(1, 0) = ""
				.listtopo.TextMatrix(1, 1) = ""
				.listtopo.TextMatrix(1, 2) = ""

			End If


			flagcombo = 1

			Modebox.SelectedIndex = 0

			pipesname = Combo1.Text
			' System is the pipe's numeric id. It is joined directly into every later query and
			' passed to the drawing and valve routines.
			System = GetpipesID(pipesdb, pipesname, False)

			' Option1 and Option2 are always set opposite to each other from the stored smoothing
			' mode.
			Option2.Checked = GetSmoothMode(System)
			Option1.Checked = Not Option2.Checked

			' The final argument picks which ground line is read: 1 fills xline/yline/Npointsinc,
			' and 0 fills xline2/yline2/Npointsinc2. combo_topo index 0 later shows the second
			' set, and index 1 the first.
			GetdatGround(pipesdb, System, Npointsinc, xline, yline, 1)
			GetdatGround(pipesdb, System, Npointsinc2, xline2, yline2, 0)

			GlobalParams.generalParam.readparameters(param)

			' If either line has points, find_range takes both lines and returns the start in tmpa
			' and the end in tmpb. Every branch here resets the vertical factor to 10.
			If Npointsinc <> 0 Or Npointsinc2 <> 0 Then

				find_range(xline2, yline2, Npointsinc2, xline, yline, Npointsinc, tmpa, tmpb)

				RangeFrom = tmpa
				RangeTo = makestring(tmpb, False)

				From1.Text = RangeFrom
				To1.Text = RangeTo
				Dist.Text = RangeTo
				Fact.Text = "10"
				hfactor = 10
				ToolTip1.SetToolTip(To1, "Total range =  " & RangeTo)

			Else
				' With no ground points but computed air valves on, the design stations and
				' elevations are loaded into xline2/yline2 only to derive the range. They are
				' cleared at the end of this branch, so the topo grid and the point checks treat
				' the second line as empty.
				If param.pipesCompupeAirValve = 1 Then
					GetDesignStAndElevation(pipesdb, System, xline2, yline2, Npointsinc2)
					find_range(xline2, yline2, Npointsinc2, xline, yline, Npointsinc, tmpa, tmpb)
					RangeFrom = tmpa
					RangeTo = makestring(tmpb, False)
					From1.Text = RangeFrom
					' If the design table has no stations either, the end and distance boxes are
					' left blank instead of showing a computed end.
					If Npointsinc2 <> 0 Then
						To1.Text = RangeTo
						Dist.Text = RangeTo
					Else
						To1.Text = ""
						Dist.Text = ""
					End If

					Fact.Text = "10"
					hfactor = 10
					ToolTip1.SetToolTip(To1, "Total range =  " & RangeTo)
					xline2 = Nothing
					yline2 = Nothing
					Npointsinc2 = 0
				Else
					To1.Text = ""
					Dist.Text = ""
					ToolTip1.SetToolTip(To1, "")
					Fact.Text = "10"
					hfactor = 10
				End If
			End If

			' RangeFrom and RangeTo are not declared in this Sub. When the last branch above runs
			' they are not reassigned, so whatever values they held before are copied here.
			LeftRange = RangeFrom
			RightRange = RangeTo

			' Each point fills one listtopo row: station in column 0, distance in column 1,
			' elevation in column 2. A point whose elevation equals -5000 leaves its station and
			' elevation blank, and no distance is computed for it.
			If .combo_topo.SelectedIndex = 0 And Npointsinc2 > 0 Then
				For j2 = 1 To Npointsinc2
					If .listtopo.Rows - 1 < j2 Then .listtopo.AddItem("", 0)
					If yline2(j2) = -5000 Then
						.listtopo.TextMatrix(j2, 0) = ""
						.listtopo.TextMatrix(j2, 2) = ""
					Else
						.listtopo.TextMatrix(j2, 0) = makestring(xline2(j2), False)
						.listtopo.TextMatrix(j2, 2) = makeC(yline2(j2))
					End If
					If .listtopo.TextMatrix(j2, 0) <> "" And IsNumeric(.listtopo.TextMatrix(j2, 0)) Then
						' The distance is measured back to the previous station, or to the one two
						' rows up when the previous row is blank. For stations 0, 25, (blank), 60,
						' row 2 gets 25 and row 4 gets 60 - 25 = 35.
						If .listtopo.TextMatrix(j2 - 1, 0) <> "" Then
							If .listtopo.TextMatrix(j2 - 1, 0) <> "" And IsNumeric(.listtopo.TextMatrix(j2 - 1, 0)) Then

								.listtopo.TextMatrix(j2, 1) = makestring(CSng(.listtopo.TextMatrix(j2, 0)) - CSng(.listtopo.TextMatrix(j2 - 1, 0)), False)

							End If
						Else
							If .listtopo.TextMatrix(j2 - 1, 0) = "" Then
								If .listtopo.TextMatrix(j2 - 2, 0) <> "" And IsNumeric(.listtopo.TextMatrix(j2 - 2, 0)) Then
									.listtopo.TextMatrix(j2, 1) = makestring(CSng(.listtopo.TextMatrix(j2, 0)) - CSng(.listtopo.TextMatrix(j2 - 2, 0)), False)
								End If
							End If
						End If
					End If
				Next j2
			' Same fill as above, but from the first ground line when combo_topo index 1 is
			' selected.
			ElseIf .combo_topo.SelectedIndex = 1 And Npointsinc > 0 Then
				For j2 = 1 To Npointsinc
					If .listtopo.Rows - 1 < j2 Then .listtopo.AddItem("", 0)
					If yline(j2) = -5000 Then
						.listtopo.TextMatrix(j2, 0) = ""
						.listtopo.TextMatrix(j2, 2) = ""
					Else
						.listtopo.TextMatrix(j2, 0) = makestring(xline(j2), False)
						.listtopo.TextMatrix(j2, 2) = makeC(yline(j2))
					End If
					If .listtopo.TextMatrix(j2, 0) <> "" And IsNumeric(.listtopo.TextMatrix(j2, 0)) Then
						If .listtopo.TextMatrix(j2 - 1, 0) <> "" Then

							If .listtopo.TextMatrix(j2 - 1, 0) <> "" And IsNumeric(.listtopo.TextMatrix(j2 - 1, 0)) Then
								.listtopo.TextMatrix(j2, 1) = makestring(CSng(.listtopo.TextMatrix(j2, 0)) - CSng(.listtopo.TextMatrix(j2 - 1, 0)), False)
							End If
						Else
							If .listtopo.TextMatrix(j2 - 1, 0) = "" Then
								If .listtopo.TextMatrix(j2 - 2, 0) <> "" And IsNumeric(.listtopo.TextMatrix(j2 - 2, 0)) Then
									.listtopo.TextMatrix(j2, 1) = makestring(CSng(.listtopo.TextMatrix(j2, 0)) - CSng(.listtopo.TextMatrix(j2 - 2, 0)), False)
								End If
							End If
						End If
					End If
				Next j2
			End If

			' Water and sewer get a cleared grid and a fresh header. For water, columns 10 and 11
			' (Receptor IL and Manhole IL) get zero width, so they are hidden.
			If CurPipeType = 1 Or CurPipeType = 0 Then 'sewer or water
				.listmanholes.Clear()
				If readonly_pr = True Then
					.listmanholes.FormatString = "<   |<Man. |<St.             |<Distance  |<IL Lt.      |<Drop      |<Depth      |<Sl. (%)   |<Diam.      |<Wall thick      |<Receptor IL  |<Manhole IL  |<Material   |<Size        |<Pop[Cm]   |<Ground    |<Gr. Sl.(%)           |<x      |y         |ip |coor |height|shape"
				Else
					.listmanholes.FormatString = "<   |<Man. |<St.             |<Distance  |<IL Lt.      |<Drop      |<Depth      |<Sl. (%)   |<P.diam.    |<Wall thick      |<Receptor IL  |<Manhole IL  |<Material   |<Size        |<Pop[Cm]   |<Ground    |<Gr. Sl.(%)           |<x      |y         |ip |coor |height|shape"
				End If
				If CurPipeType = 0 Then
					.listmanholes.ColWidth(0) = listmanholesColsWidth * 0.02
					.listmanholes.ColWidth(1) = listmanholesColsWidth * 0.06
					.listmanholes.ColWidth(2) = listmanholesColsWidth * 0.06
					.listmanholes.ColWidth(3) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(4) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(5) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(6) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(7) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(8) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(9) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(10) = 0
					.listmanholes.ColWidth(11) = 0
					.listmanholes.ColWidth(12) = listmanholesColsWidth * 0.08
					.listmanholes.ColWidth(13) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(14) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(15) = listmanholesColsWidth * 0.07
					.listmanholes.ColWidth(16) = listmanholesColsWidth * 0.08
				End If

			End If

			' After a For loop, j2 is one past the last point. For 5 points j2 is 6, and a grid
			' with 6 rows (header plus 5) gets one more empty row for entry.
			If .listtopo.Rows = j2 Then .listtopo.AddItem("", 0)
			' The material names are read once. Entries 1 to materialsnum are then copied into
			' each manhole row's combo list.
			GetDataMaterials(pipesdb, materialsdb, materialsnum, 1)

			' Sorting by station ascending is what makes the distance column below the gap to the
			' previous manhole.
			f = pipesdb.CreateQueryDef("", "select * from manholes where pipes_id= " & System & " order by manholes_st asc")
			i = f.OpenRecordset

			' With no manholes nothing is added, not even the trailing blank entry row that
			' follows a filled list.
			If i.RecordCount = 0 Then

			Else
				If i.RecordCount > 0 Then
					' A DAO recordset's RecordCount reflects only the records visited so far.
					' MoveLast forces the full count, and MoveFirst returns to the start before
					' the loop.
					i.MoveLast()
					j1 = i.RecordCount

					i.MoveFirst()

					flag_tmp = 1
					For j4 = 1 To j1
						If .listmanholes.Rows < j4 + 1 Then .listmanholes.AddItem("", 0)

						If Not IsDBNull(i.Fields("manholes_name").Value) Then .listmanholes.TextMatrix(j4, 1) = i.Fields("manholes_name").Value


						If Not IsDBNull(i.Fields("manholes_st").Value) Then .listmanholes.TextMatrix(j4, 2) = makestring(CDbl(i.Fields("manholes_st").Value), False)
						' The distance is this row's station minus the previous row's station,
						' both read back from the grid through PortVal. Stations 0 and 42.5 give
						' 42.5 on row 2.
						If Not IsDBNull(i.Fields("manholes_st").Value) Then .listmanholes.TextMatrix(j4, 3) = makestring(PortVal(.listmanholes.TextMatrix(j4, 2)) - PortVal(.listmanholes.TextMatrix(j4 - 1, 2)), False)
						If Not IsDBNull(i.Fields("il_lt").Value) Then .listmanholes.TextMatrix(j4, 4) = makeC(i.Fields("il_lt").Value.ToString)
						If Not IsDBNull(i.Fields("il_rt").Value) Then .listmanholes.TextMatrix(j4, 5) = makeC(i.Fields("il_rt").Value.ToString)

						If Not IsDBNull(i.Fields("slope").Value) Then .listmanholes.TextMatrix(j4, 7) = makestring(CDbl(i.Fields("slope").Value), False)
						tmp = .listmanholes.TextMatrix(1, 4)
						' A textual profile_size takes precedence over the numeric diameter in
						' column 8.
						If Not IsDBNull(i.Fields("profile_size").Value) Then
							.listmanholes.TextMatrix(j4, 8) = i.Fields("profile_size").Value
						Else
							If Not IsDBNull(i.Fields("diameter").Value) Then .listmanholes.TextMatrix(j4, 8) = makestring(CDbl(i.Fields("diameter").Value), False)
						End If
						If Not IsDBNull(i.Fields("wall_thick").Value) Then .listmanholes.TextMatrix(j4, 9) = makestring(CDbl(i.Fields("wall_thick").Value), False) 'wall_thick
						If Not IsDBNull(i.Fields("receptor").Value) Then .listmanholes.TextMatrix(j4, 10) = makestring(CDbl(i.Fields("receptor").Value), False) 'receptor
						If Not IsDBNull(i.Fields("manhole_il").Value) Then .listmanholes.TextMatrix(j4, 11) = i.Fields("manhole_il").Value 'manhole il

						If Not IsDBNull(i.Fields("manholes_material").Value) Then .listmanholes.TextMatrix(j4, 12) = i.Fields("manholes_material").Value

						' Each row's material cell gets its own combo list, rebuilt from the same
						' names.
						materialsList.Clear()
						.listmanholes.SetComboList(12, j4, True)
						For len2 = 1 To materialsnum
							materialsList.Add(materialsdb.materialName(len2))
						Next
						.listmanholes.ComboAddItem(12, materialsList)

						' The column 13 header is switched on every row that has a size, so the
						' last such row decides between "M.diam" and "M.size".
						If Not IsDBNull(i.Fields("size").Value) Then
							.listmanholes.TextMatrix(j4, 13) = i.Fields("size").Value
							If IsNumeric(.listmanholes.TextMatrix(j4, 13)) Then
								.listmanholes.TextMatrix(0, 13) = "M.diam"
							Else
								.listmanholes.TextMatrix(0, 13) = "M.size"
							End If
						End If
						If Not IsDBNull(i.Fields("pop").Value) Then .listmanholes.TextMatrix(j4, 14) = makeC(i.Fields("pop").Value)
						If Not IsDBNull(i.Fields("ground").Value) Then .listmanholes.TextMatrix(j4, 15) = makestring(CDbl(i.Fields("ground").Value), False)

						If Not IsDBNull(i.Fields("manholes_x").Value) Then .listmanholes.TextMatrix(j4, 17) = i.Fields("manholes_x").Value
						If Not IsDBNull(i.Fields("manholes_y").Value) Then .listmanholes.TextMatrix(j4, 18) = i.Fields("manholes_y").Value
						If Not IsDBNull(i.Fields("ip").Value) Then .listmanholes.TextMatrix(j4, 19) = i.Fields("ip").Value
						If Not IsDBNull(i.Fields("manholes_coor").Value) Then .listmanholes.TextMatrix(j4, 20) = i.Fields("manholes_coor").Value
						If Not IsDBNull(i.Fields("height").Value) Then .listmanholes.TextMatrix(j4, 21) = i.Fields("height").Value
						If Not IsDBNull(i.Fields("shape").Value) Then .listmanholes.TextMatrix(j4, 22) = i.Fields("shape").Value
						If Not IsDBNull(i.Fields("manholes_st").Value) Then eXs = i.Fields("manholes_st").Value

						If Rectan = True Then
							If PortVal(.listmanholes.TextMatrix(j4, 5)) = 0 Then
								sizebox = PortVal(.listmanholes.TextMatrix(j4, 7)) / 100
							Else
								sizebox = PortVal(.listmanholes.TextMatrix(j4, 5))
							End If
						Else
							sizebox = PortVal(.listmanholes.TextMatrix(j4, 5))
						End If

						' Depth in column 6 is ground (column 15) minus the left invert level
						' (column 4), written only when both are numeric. Ground 105.30 and IL
						' 103.10 give 2.20, formatted by makeC.
						If .listmanholes.TextMatrix(j4, 4) <> "" And IsNumeric(.listmanholes.TextMatrix(j4, 4)) And .listmanholes.TextMatrix(j4, 15) <> "" And IsNumeric(.listmanholes.TextMatrix(j4, 15)) Then
							.listmanholes.TextMatrix(j4, 6) = makeC(CSng(.listmanholes.TextMatrix(j4, 15)) - CSng(.listmanholes.TextMatrix(j4, 4)))
						End If
						i.MoveNext()
					Next j4
				End If
				' Appends a blank row, with the same material combo, after the last manhole so a
				' new one can be typed in.
				.listmanholes.AddItem("", 0)
				materialsList.Clear()
				.listmanholes.SetComboList(12, .listmanholes.Rows - 1, True)
				For len2 = 1 To materialsnum
					materialsList.Add(materialsdb.materialName(len2))
				Next
				.listmanholes.ComboAddItem(12, materialsList)
			End If

			i.Close()
			flag_tmp = 2

			d = pipesdb.CreateQueryDef("", "select pipes_elevation from pipes_list where pipes_id = " & System)
			c = d.OpenRecordset

			c.MoveFirst()

			'insert design elements to list
			If CurPipeType = 2 Then
				' Design rows are ordered by station. Column 2 is the gap to the previous station,
				' and column 4 holds the absolute value of dh.
				e = pipesdb.CreateQueryDef("", "select * from design where pipes_id=" & System & " order by station asc")
				h = e.OpenRecordset
				If h.RecordCount = 0 Then

				Else
					h.MoveLast()
					h.MoveFirst()

					For j4 = 1 To h.RecordCount
						If .listdesign.Rows <= j4 Then .listdesign.AddItem("", 0)

						If Not IsDBNull(h.Fields("station").Value) Then .listdesign.TextMatrix(j4, 1) = makestring(CDbl(h.Fields("station").Value), False)
						If Not IsDBNull(h.Fields("station").Value) Then .listdesign.TextMatrix(j4, 2) = makestring(CSng(.listdesign.TextMatrix(j4, 1)) - PortVal(.listdesign.TextMatrix(j4 - 1, 1)), False)
						If Not IsDBNull(h.Fields("elevation").Value) Then .listdesign.TextMatrix(j4, 3) = (makeC(h.Fields("elevation").Value))
						If Not IsDBNull(h.Fields("dh").Value) Then .listdesign.TextMatrix(j4, 4) = CStr(Math.Abs(CDbl(makeC(h.Fields("dh").Value))))
						If Not IsDBNull(h.Fields("slope").Value) Then .listdesign.TextMatrix(j4, 5) = makestring(CDbl(h.Fields("slope").Value), False)
						If Not IsDBNull(h.Fields("diam").Value) Then .listdesign.TextMatrix(j4, 6) = makestring(CDbl(h.Fields("diam").Value), False)
						' Material and device names go through convertstring with the language
						' setting before display.
						If Not IsDBNull(h.Fields("matName").Value) Then .listdesign.TextMatrix(j4, 7) = convertstring(h.Fields("matName").Value, a1.lang)
						If Not IsDBNull(h.Fields("devName").Value) Then .listdesign.TextMatrix(j4, 9) = convertstring(h.Fields("devName").Value, a1.lang)
						If Not IsDBNull(h.Fields("wallThick").Value) Then .listdesign.TextMatrix(j4, 8) = makestring(CDbl(h.Fields("wallThick").Value), False)
						If Not IsDBNull(h.Fields("flowRate").Value) Then .listdesign.TextMatrix(j4, 10) = h.Fields("flowRate").Value
						If Not IsDBNull(h.Fields("Valve1").Value) Then .listdesign.TextMatrix(j4, 13) = h.Fields("Valve1").Value
						If Not IsDBNull(h.Fields("valve2").Value) Then .listdesign.TextMatrix(j4, 14) = h.Fields("valve2").Value
						' Size and compdevice are shown only on rows that also have a Valve1
						' value.
						If Not IsDBNull(h.Fields("size").Value) Then
							If Not IsDBNull(h.Fields("Valve1").Value) Then .listdesign.TextMatrix(j4, 15) = h.Fields("size").Value
						End If
						If Not IsDBNull(h.Fields("CoSize").Value) Then .listdesign.TextMatrix(j4, 16) = h.Fields("CoSize").Value
						If Not IsDBNull(h.Fields("compdevice").Value) Then
							If Not IsDBNull(h.Fields("Valve1").Value) Then .listdesign.TextMatrix(j4, 17) = h.Fields("compdevice").Value
						End If
						h.MoveNext()
					Next j4

					.listdesign.AddItem("", 0)
				End If
				h.Close()
			End If

			c.Close()


			'insert cables in cables list
			If CurPipeType = 3 Then
				' This query has no ORDER BY, so rows appear in recordset order. The distance uses
				' a running previous station that starts at 0, so stations 0, 30, 75 give 0, 30,
				' 45.
				e = pipesdb.CreateQueryDef("", "select * from cables where pipes_id=" & System)
				g = e.OpenRecordset
				If g.RecordCount = 0 Then
				Else
					g.MoveLast()
					g.MoveFirst()
					eXs = 0
					For j4 = 1 To g.RecordCount
						If .listcables.Rows <= j4 Then .listcables.AddItem("", 0)
						If Not IsDBNull(g.Fields("manholes").Value) Then .listcables.TextMatrix(j4, 1) = g.Fields("manholes").Value
						' A row with a null station leaves the running station unchanged, so the
						' next row's distance spans the gap.
						If Not IsDBNull(g.Fields("station").Value) Then
							.listcables.TextMatrix(j4, 2) = makestring(CDbl(g.Fields("station").Value), False)
							drop = g.Fields("station").Value - eXs
							eXs = g.Fields("station").Value
							.listcables.TextMatrix(j4, 3) = makestring(drop, False)
						End If
						If Not IsDBNull(g.Fields("elevation").Value) Then .listcables.TextMatrix(j4, 4) = makestring(CDbl(g.Fields("elevation").Value), False)
						If Not IsDBNull(g.Fields("depth").Value) Then .listcables.TextMatrix(j4, 5) = makestring(CDbl(g.Fields("depth").Value), False)
						If Not IsDBNull(g.Fields("ground").Value) Then .listcables.TextMatrix(j4, 6) = makestring(CDbl(g.Fields("ground").Value), False)
						If Not IsDBNull(g.Fields("number").Value) Then .listcables.TextMatrix(j4, 7) = g.Fields("number").Value
						If Not IsDBNull(g.Fields("diameter").Value) Then .listcables.TextMatrix(j4, 8) = g.Fields("diameter").Value
						If Not IsDBNull(g.Fields("manholes_x").Value) Then .listcables.TextMatrix(j4, 9) = makestring(CDbl(g.Fields("manholes_x").Value), False)
						If Not IsDBNull(g.Fields("manholes_y").Value) Then .listcables.TextMatrix(j4, 10) = makestring(CDbl(g.Fields("manholes_y").Value), False)
						If Not IsDBNull(g.Fields("height").Value) Then .listcables.TextMatrix(j4, 11) = makestring(CDbl(g.Fields("height").Value), False)
						If Not IsDBNull(g.Fields("manholes_coor").Value) Then .listcables.TextMatrix(j4, 12) = g.Fields("manholes_coor").Value
						If Not IsDBNull(g.Fields("type").Value) Then .listcables.TextMatrix(j4, 13) = g.Fields("type").Value
						If Not IsDBNull(g.Fields("length").Value) Then .listcables.TextMatrix(j4, 14) = g.Fields("length").Value
						If Not IsDBNull(g.Fields("width").Value) Then .listcables.TextMatrix(j4, 15) = g.Fields("width").Value
						g.MoveNext()
					Next j4
					.listcables.AddItem("", 0)
				End If
				g.Close()
			End If

			For j4 = j4 + 1 To .listmanholes.Rows - 1
				If .listmanholes.TextMatrix(j4, 1) = "" Then

				Else
					j = 2
					Exit For
				End If
			Next j4

			label_lastx.Text = "0"
			label_lasty.Text = "0"

			' Unlike the earlier call, this one runs after pipesname was set, so it works on the
			' newly selected pipe.
			UpdateGround(pipesdb, pipesname, .combo_topo.SelectedIndex, True)

			' Every path through this block calls DrawpipeCad exactly once. Valves are rebuilt
			' from the design list and written to the database before drawing, so the drawing
			' reads the updated valves.
			If (Npointsinc > 1 Or Npointsinc2 > 1) And RangeTo <> 0 Then

				If CurPipeType = 2 And param.pipesCompupeAirValve = 1 Then
					ValvesFromListDesign(valvesMan, valvescount, True)
					UpdateValvesInDB(valvesMan, valvescount, System, True)
				End If
				DrawpipeCad(CurPipeType, System)
				If CurPipeType = 2 Then
					' The design list's valve columns are refreshed from the database only when
					' valves are not placed manually.
					If a1.PipesManualValves = 0 Then
						PipesSectionsBottom.UpdateValvesInDesignList(System)
					End If
				End If
			Else

				' Unlike the branch above, this condition does not test CurPipeType. It is reached
				' when neither ground line has more than one point or the range end is zero.
				If param.pipesCompupeAirValve = 1 And RangeTo <> 0 Then
					ValvesFromListDesign(valvesMan, valvescount, True)
					UpdateValvesInDB(valvesMan, valvescount, System, True)
					DrawpipeCad(CurPipeType, System)
					If a1.PipesManualValves = 0 Then
						PipesSectionsBottom.UpdateValvesInDesignList(System)
					End If
				Else
					DrawpipeCad(CurPipeType, System)
				End If

			End If

			' Runs after the drawing, once for every selection that gets this far.
			fill_water_ground(pipesdb, True)

			rightToolVisible = .Toolbar_Vertical_Right.Items(3).Visible
		End With
		PipeName_lbl.Text = pipesname

LE:
		Exit Sub
LE1:
		' Error 13 is a type mismatch, such as CSng on non-numeric cell text. It resumes at the
		' next statement so one bad value does not stop the fill. Any other error leaves the
		' handler, and the rest of the Sub is skipped.
		If Err.Number = 13 Then
			Resume Next
		End If
	End Sub


End Class
