' Reloads the vertical-alignment form whenever another road is picked in Roadselect. It reads that
' road's settings from the roadslist table and fills the alternatives list and the superelevation
' selectors. It then loads the existing-ground and design profile rows into the ObT and obd grids
' and rebuilds the longitudinal view. Results pass through module-level state such as Globalvalue,
' GlobalGas, Min5 and the offsets, and the settings record is saved back through writeparameters.
' Errors before the smoothing lookup jump to a handler that resumes at the next statement, and
' after that point errors are ignored, so a failing step never stops the routine.
Option Compare Text
Option Strict Off
Option Explicit On

Imports AxXtremeSuiteControls
Imports AxXtremeDockingPane
Imports XtremeSuiteControls
Imports XtremeCommandBars
Imports XtremeDockingPane
Imports SDFGrid
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Math
Partial Friend Class VerticalAlignmentListA
	Inherits System.Windows.Forms.Form
	
	Sub Roadselect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect.SelectedIndexChanged
		
		' A failed query or missing field goes to errHandler, which sets Gasnum to 0 and resumes
		' at the statement after the failure, so only that statement is skipped.
		On Error GoTo errHandler
		
		' While VertFlagLoad is set, selection changes made during loading are ignored.
		If VertFlagLoad Then
			Exit Sub
		End If
		
		Dim T2, number As Object
		Dim crossroad() As RoadLongt.Cross_Remark
		Dim LongtRecord As Object
		Dim gas As Object
		Dim lasti As Object
		Dim lasts As Object
		Dim point As Object
		Dim Parameters As GeneralParameters.Parameters
		Dim shortname As Short
		Dim DPtoplvar As String
		Dim DPdeslvar As String
		Dim Gas1, i, v1 As Object
		Dim dess1() As Single
		Dim dess2() As Single
		Dim ZQ() As String
		Dim visu, Dis1 As Object
		Dim table, tablerecordset As Object
		Dim RsTemp As DAO.Recordset
		Dim I1 As Object
		Dim Gasnum As Object
		Dim cv As Object
		
		' The edge station and elevation arrays and their counts are emptied so that edge points
		' from the previous road do not carry over.
		If Estationl IsNot Nothing Then Array.Clear(Estationl, 0, Estationl.Length)
		If Estationr IsNot Nothing Then Array.Clear(Estationr, 0, Estationr.Length)
		If Eelevl IsNot Nothing Then Array.Clear(Eelevl, 0, Eelevl.Length)
		If Eelevr IsNot Nothing Then Array.Clear(Eelevr, 0, Eelevr.Length)
		
		Enuml = 0
		Enumr = 0
		
		i = 1
		
		If FormLoadFlag = False Then
			UpdateLongRoad()
		End If
		
		If AcadVersion = False Then
			VerticalAlignmentPic.Pic.Clear()
			FrAlt.Visible = False
		Else
			FrAlt.Visible = True
		End If
		
		CreateDitch()
		
		' Redraw stays off while the grids are refilled and is turned back on for Design near the
		' end; the Topo header gets "ST" in column 1 and "Elev" in column 2.
		Longtdu.Topo.Redraw = False
		Longtdu.Design.Redraw = False
		
		Longtdu.Topo.Clear()
		Longtdu.Topo.col = 1
		Longtdu.Topo.row = 0
		Longtdu.Topo.Text = "ST"
		
		Longtdu.Topo.col = 2
		Longtdu.Topo.Text = "Elev"
		Longtdu.Design.Clear()
		
		AddTosmooth()
		
		GlobalParams.generalParam.readparameters(Parameters)
		
		IncludeDL.CheckState = Parameters.LD
		IncludeDR.CheckState = Parameters.rd
		
		' A road is handled as gas when its name starts with "GAS" in any case and GasVer is on;
		' RT2 is then forced to 1 and saved.
		If UCase(VB.Left(RoadNames(RoadsVAList.Roadselect.Text), 3)) = "GAS" And GasVer = True Then
			Include1.Visible = False
			GlobalGas = 1
			GasFrame.Visible = True
			SuperElev.Visible = False
			FrAlt.Visible = False
			Parameters.RT2 = 1
			Call GlobalParams.generalParam.writeparameters(Parameters)
		Else
			Include1.Visible = True
			GasFrame.Visible = False
			SuperElev.Visible = True
			FrAlt.Visible = True
			GlobalGas = 0
		End If
		
		' Single quotes in the road name are doubled so that the name stays one SQL string
		' literal.
		T2 = db.OpenRecordset("select distinct * from roadslist WHERE roadname='" & Replace(Trim(RoadNames(RoadsVAList.Roadselect.Text)), "'", "''") & "'")
		
		If GlobalGas = 1 Then
			Toolbar1.Items.Item(4).Visible = True
			Toolbar1.Items.Item(6).Visible = False
		Else
			Toolbar1.Items.Item(4).Visible = False
			Toolbar1.Items.Item(6).Visible = True
		End If
		
		If IsDbNull(T2.fields("gasstartindex").value) = False Then
			Longtdu.Gasstart = T2.fields("gasstartindex").value
		End If
		
		' Field 0 of the roadslist row becomes Globalvalue, the road key used in the WHERE clauses
		' and table names below.
		If (T2.RecordCount > 0) And (Globalvalue <> T2.Fields(0).value) Then
			Globalvalue = T2.Fields(0).Value
		End If
		
		GetLongUtilities(Globalvalue, crossroad, shortname)
		
		PutLongUtilScreen(crossroad, shortname)
		
		' A non-null MinSaved becomes Min5; when it is null, UncheckDatumParam is set to 1 and
		' Min5 to 0.
		If IsDbNull(T2.fields("MinSaved").value) = False And IsDbNull(T2.fields("MinSaved").value) = False Then
			Min5 = T2.fields("MinSaved").value
		Else
			If IsDbNull(T2.fields("MinSaved").value) = False Then
				Parameters.UncheckDatumParam = 0
			Else
				Parameters.UncheckDatumParam = 1
			End If
			Min5 = 0
		End If
		
		RoadsVAList.UlockDatum.CheckState = Parameters.UncheckDatumParam
		RoadsVAList.txtMinDatum.Text = Min5
		
		If IsDbNull(T2.fields("SchVer").value) = False Then
			Height5.Text = T2.fields("SchVer").value
		End If
		
		If IsDbNull(T2.fields("ScaVer").value) = False Then
			Long1.Text = T2.fields("ScaVer").value
		End If
		
		If (T2.RecordCount > 0) Then
			Globalvalue = T2.Fields(0).Value
		End If
		
		T2 = Nothing
		
		' The first character of Globalvalue is dropped, so "R12" gives "Noname_Ver12.dwg".
		roadVerticalFileName = "Noname_Ver" & VB.Mid(Globalvalue, 2) & ".dwg"
		'if alternative exist then add it to the list
		If Sel3.SelectedIndex <> 0 Then Sel3.SelectedIndex = 0
		' The first four Sel3 entries are fixed; extra entries are removed from the end backwards
		' so the remaining indices stay valid, then this road's alternatives are appended.
		If (Sel3.Items.Count > 4) Then
			For number = Sel3.Items.Count - 1 To 4 Step - 1
				Sel3.Items.RemoveAt(number)
			Next number
		End If
		If FindDbTable(Globalvalue & "VerticalAlternatives", "") Then
			Dim RsTemp3 As DAO.Recordset
			RsTemp3 = db.OpenRecordset("Select distinct namea from " & Globalvalue & "VerticalAlternatives", DAO.RecordsetTypeEnum.dbOpenDynaset)
			If RsTemp3.RecordCount > 0 Then
				For number = 1 To RsTemp3.RecordCount
					Sel3.Items.Add(RsTemp3.Fields("nameA").Value)
					templist.Items.Add(RsTemp3.Fields("nameA").Value)
					RsTemp3.MoveNext()
				Next number
			End If
			RsTemp3.Close()
			RsTemp3 = Nothing
		End If
		
		Dim mysuper As Boolean
		Dim minimumL, minimumR As Short
		Call GetSuperValue(Globalvalue, mysuper, minimumL, minimumR)
		If mysuper = True Then
			SuperElev.CheckState = 1
			' Stored minimums from 1 to 18 map to list indices 0 to 17; other values leave the
			' current selection unchanged.
			If minimumL > 0 And minimumL < 19 Then
				LeftSl.SelectedIndex = minimumL - 1
			End If
			If minimumR > 0 And minimumR < 19 Then
				RightSl.SelectedIndex = minimumR - 1
			End If
		Else
			SuperElev.CheckState = 0
		End If
		
		' Index 0, 1 or 2 selects the centre, right or left pair of profile tables; any other
		' index leaves the table names empty.
		Select Case Sel3.SelectedIndex
			
			Case 0
				DPtoplvar = "LONGEXIST"
				DPdeslvar = "LongDES"
			Case 1
				DPtoplvar = "LONGEXISTR"
				DPdeslvar = "LongDESR"
			Case 2
				DPtoplvar = "LONGEXISTL"
				DPdeslvar = "LongDESL"
			Case Else
				
		End Select
		
		OffsetL = 0
		OffsetR = 0
		
		GetLong(lgLL, gLL, numLL, "LongOffsetL", OffsetL)
		GetLong(lgRR, gRR, numRR, "LongOffsetR", OffsetR)
		
		Lef1.Text = OffsetL
		Ret1.Text = OffsetR
		
		' Rows come in INDEXPUT order. In each existing-ground row, field 1 fills column 1 and
		' also To1 and Dist1, so the last non-null row sets the total range.
		table = db.CreateQueryDef("", "Select distinct *  from " & DPtoplvar & " WHERE road='" & Replace(Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
		tablerecordset = db.CreateQueryDef("", "select distinct *  from " & DPdeslvar & " WHERE road='" & Replace(Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
		
		LongtRecord = table.OpenRecordset()
		table.Close()
		table = Nothing
		
		T2 = tablerecordset.OpenRecordset()
		tablerecordset.Close()
		tablerecordset = Nothing
		
		ObT.rows = 1
		
		If LongtRecord.RecordCount > 0 Then
			
			'get the utilitis
			For I1 = 0 To LongtRecord.RecordCount - 1
				
				If IsDbNull(LongtRecord.Fields(1).value) = False Then
					ObT.rows = ObT.rows + 1
					ObT.Col = 1
					ObT.row = ObT.rows - 1
					ObT.Text = LongtRecord.Fields(1).value
					RoadsVAList.ToolTip1.SetToolTip(RoadsVAList.To1, "Total range =  " & ObT.Text)
					RoadsVAList.To1.Text = ObT.Text
					Dist1.Text = ObT.Text
					ObT.Col = 2
					If IsDbNull(LongtRecord.fields(2).value) = False Then
						ObT.Text = LongtRecord.fields(2).value
					End If
				End If
				LongtRecord.MoveNext()
			Next I1
		End If
		
		' The grid always keeps at least one data row, plus a blank last row for entry when the
		' last first-column cell is filled.
		If ObT.rows = 1 Then
			ObT.rows = 2
		End If
		
		ObT.row = ObT.rows - 1
		ObT.Col = 1
		
		If ObT.Text <> "" Then
			ObT.AddItem("")
		End If
		
		ObT.Col = 1
		
		' The design arrays are 1-based with index 0 unused: dess1 holds field 1, dess2 field 2,
		' and ZQ field 3 (read only for the centre profile).
		obd.rows = 1
		If T2.RecordCount > 0 Then
			Dis1 = T2.RecordCount
			ReDim dess1(Dis1)
			ReDim dess2(Dis1)
			ReDim ZQ(Dis1)
			For i = 0 To T2.RecordCount - 1
				If IsDbNull(T2.Fields(1).value) = False Then dess1(i + 1) = T2.Fields(1).value
				If IsDbNull(T2.Fields(2).value) = False Then dess2(i + 1) = T2.Fields(2).value
				If Sel3.SelectedIndex = 0 Then
					If IsDbNull(T2.Fields(3).value) = False Then
						ZQ(i + 1) = T2.Fields(3).value
					End If
				End If
				T2.MoveNext()
			Next i
			' For each interior point, the grade into it (Gas1) and the grade out of it (visu) are
			' computed, and ZQ is divided by their absolute difference. For example, points
			' (0,100), (100,102) and (200,101) give grades 0.02 and -0.01, so a ZQ of 60 becomes
			' 2000. A zero station step keeps the previous grade.
			If (Parameters.RT2 = 1 And GlobalGas = 0) Then
				
				For I1 = 2 To T2.RecordCount - 1
					lasti = dess2(I1 - 1)
					lasts = dess1(I1 - 1)
					point = dess2(I1)
					gas = dess1(I1)
					If gas - lasts <> 0 Then
						Gas1 = (point - lasti) / (gas - lasts)
					End If
					lasti = dess2(I1)
					lasts = dess1(I1)
					point = dess2(I1 + 1)
					gas = dess1(I1 + 1)
					If gas - lasts <> 0 Then
						visu = (point - lasti) / (gas - lasts)
					End If
					If visu - Gas1 <> v1 Then
						ZQ(I1) = (CSng(ZQ(I1)) / Abs(visu - Gas1))
					End If
				Next I1
			End If
			
			' The recordset is rewound to fill obd. Column 4 gets ZQ, raw for gas roads and
			' through makestring otherwise, and gas roads also get diam, Types and wallthick in
			' columns 5 to 7.
			T2.MoveFirst()
			
			For I1 = 0 To T2.RecordCount - 1
				If IsDbNull(T2.Fields(1).value) = False Then
					obd.rows = obd.rows + 1
					obd.Col = 1
					obd.row = obd.rows - 1
					obd.Text = T2.Fields(1).value
					obd.Col = 2
					If IsDbNull(T2.Fields(2).value) = False Then
						obd.Text = T2.Fields(2).value
					End If
					If Sel3.SelectedIndex = 0 Then
						If IsDbNull(T2.Fields(3).value) = False Then
							obd.Col = 4
							If GlobalGas = 1 Then
								obd.Text = ZQ(I1 + 1)
							Else
								obd.Text = makestring(ZQ(I1 + 1), False)
							End If
						End If
					End If
					
					If GlobalGas = 1 Then
						If Sel3.SelectedIndex = 0 Then
							If IsDbNull(T2.fields("diam").value) = False Then
								obd.Col = 5
								obd.Text = T2.fields("diam").value
							End If
						End If
						If Sel3.SelectedIndex = 0 Then
							If IsDbNull(T2.fields("Types").value) = False Then
								obd.Col = 6
								obd.Text = T2.fields("Types").value
							End If
						End If
						If Sel3.SelectedIndex = 0 Then
							If IsDbNull(T2.fields("wallthick").value) = False Then
								obd.Col = 7
								obd.Text = T2.fields("wallthick").value
							End If
						End If
					End If
					
				End If
				T2.MoveNext()
			Next I1
		End If
		
		If obd.rows = 1 Then
			obd.rows = 2
		End If
		obd.row = obd.rows - 1
		obd.Col = 1
		If obd.Text <> "" Then
			obd.AddItem("")
		End If
		obd.Col = 1
		
		LongtRecord.Close()
		LongtRecord = Nothing
		
		T2.Close()
		T2 = Nothing
		
		SND = 5
		
		' The selected road index and name are saved to the parameters so that they persist.
		CurrentRoad = Roadselect.SelectedIndex
		currentroadname = VB6.GetItemString(Roadselect, CurrentRoad)
		Parameters.CurrentRoad1 = CurrentRoad
		Parameters.currentroadname = currentroadname
		Call GlobalParams.generalParam.writeparameters(Parameters)
		AddTosmooth()
		
		' From here on, errors are ignored: if the roadslist lookup fails, syvarm stays 0 and Acc
		' is checked.
		On Error Resume Next
		
		RsTemp = db.OpenRecordset("select  * from roadslist WHERE road='" & Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
		Dim syvarm As Short
		
		syvarm = 0
		
		syvarm = RsTemp.Fields("smooth").Value
		
		' A smooth value of 0 selects Acc and 1 selects BySec; any other value leaves both as they
		' were.
		Select Case syvarm
			
			Case 0
				Acc.Checked = True
			Case 1
				
				Acc.Checked = False
				BySec.Checked = True
			Case Else
				
		End Select
		
		
		RightE.Text = RsTemp.Fields("DisR").Value
		LeftE.Text = RsTemp.Fields("DisL").Value
		
		RsTemp.Close()
		RsTemp = Nothing
		
		If AcadVersion = True Then
			If Dir(AppPath & "\long5.dxf") <> "" Then
				Kill(AppPath & "\long5.dxf")
			End If
		End If
		
		' The first call only sets FlOAD. Later calls rebuild the longitudinal view, with GET2t
		' and AutoStarter only when AcadVersion is on.
		If FlOAD = False Then
			FlOAD = True
		Else
			If AcadVersion = True Then
				GET2t(t22, st22)
				BuildLong((True))
				Longtdu.AutoStarter()
			Else
				BuildLong((False))
			End If
		End If
		
		If AcadVersion = True Then
			' Doc1 is maximized (WindowState 3) when AcadVersion is on.
			If Doc1.WindowState <> 3 Then
				Doc1.WindowState = 3
			End If
		End If
		
		
		' Slopes are recomputed from the design grid before both grids get Fillnum10.
		updateallslopesLong(obd)
		
		Fillnum10(ObT)
		Fillnum10(obd)
		
		ObT.Redraw = True
		
		Longtdu.Design.Redraw = True
		Cursor.Current = Cursors.Default
		
		RD1 = RoadNames(Roadselect.Text)
		
		TITELS()
		GetLength(Dist1)
		' A nonzero length from GetLength sets the range as 0 to Dist1; a zero length clears the
		' range boxes and the tooltip.
		If CSng(Dist1.Text) <> 0 Then
			From1.Text = 0
		Else
			From1.Text = ""
			To1.Text = ""
			Dist1.Text = ""
			ToolTip1.SetToolTip(To1, "")
		End If
		To1.Text = Dist1.Text
		ToolTip1.SetToolTip(To1, "Total range =  " & ConvertPoint(Dist1.Text))
		
		UnloadProgbar()
		RoadsVAList.Refresh()
		RoadsVAList.ScaleChange = False
		Exit Sub
' Reached only from errors before the On Error Resume Next line.
errHandler: 
		Gasnum = 0
		Resume Next
	End Sub
End Class
