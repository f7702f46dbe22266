' Loads guardrail and left-ditch settings for one road station into the controls of the
' RoadSection form. PutGuardrailscreen copies a GuardRail record that is already filled onto the
' form. FillBarrier first obtains the record: from the road data through GetGuardrail, or from
' SetDefaultGuardrail when no road name is given. It then fills the same controls and resets any
' grid that has no data. FillLD reads one row of the left-ditch table for the station shown in
' station2 and fills the ditch fields. fromfilll is True while FillLD writes the controls and is
' set back to False at Finish.
Option Strict Off
Option Explicit On


Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Imports VBA = Microsoft.VisualBasic.Compatibility.VB6.Support
Imports Microsoft.VisualBasic.FileIO


Partial Module ROADS
	
	
	
	''' <summary>
	''' Writes an existing record onto the form without fetching it. Unlike FillBarrier, it leaves
	''' According untouched and does not reset empty grids, so rows from an earlier fill remain.
	''' </summary>
	Public Sub PutGuardrailscreen(ByRef guard As Alrevan.ROADS.GuardRail)
		' Any runtime error jumps to Erro, which shows the message and leaves the form partly
		' filled.
		On Error GoTo Erro
		Dim i As Object
		Dim JJ As Boolean
		
		If guard.show = True Then
			RoadSection.Always.Checked = True
		Else
			RoadSection.Always.Checked = False
		End If
		
		
		' Scans the three width rows. JJ turns True at the first nonzero offset, height change or
		' slope; for example, WWslopes(2)=0.5 alone is enough. If all nine values are zero, the
		' Wwidth grid keeps its previous contents.
		For i = 1 To 3
			
			If guard.heightsdef.WWoffsets(i) <> 0 Then
				JJ = True
				Exit For
			End If
			
			If guard.heightsdef.WWdH(i) <> 0 Then
				JJ = True
				Exit For
			End If
			
			If guard.heightsdef.WWslopes(i) <> 0 Then
				JJ = True
				Exit For
			End If
			
		Next i
		
		If JJ = True Then
			For i = 1 To 3
				RoadSection.Wwidth.set_TextMatrix(i, 1, makestring(guard.heightsdef.WWoffsets(i), False))
				RoadSection.Wwidth.set_TextMatrix(i, 2, makestring(guard.heightsdef.WWdH(i), False))
				RoadSection.Wwidth.set_TextMatrix(i, 3, makestring(guard.heightsdef.WWslopes(i), False))
			Next i
		End If
		
		' Slope rows start at grid row 1 because row 0 is the header. A row is added only while
		' the grid has fewer than 3 rows, so a 1-row grid grows to 3 and fits i=1 and i=2. A
		' larger numH needs the extra rows to exist already, or set_TextMatrix raises an error
		' that ends at Erro.
		If guard.heightsdef.numH > 0 Then
			For i = 1 To guard.heightsdef.numH
				If RoadSection.SdFlexGrid1.Rows < 3 Then RoadSection.SdFlexGrid1.AddItem("")
				RoadSection.SdFlexGrid1.set_TextMatrix(i, 0, "1:")
				RoadSection.SdFlexGrid1.set_TextMatrix(i, 1, makeC(guard.heightsdef.slopes(i)))
				RoadSection.SdFlexGrid1.set_TextMatrix(i, 2, makeC(guard.heightsdef.heights(i)))
			Next i
		End If
		
		Exit Sub
Erro: 
		MsgBox(Err.Description)
		
	End Sub
	
	Public Sub FillBarrier(ByRef Road As String, ByRef Station As String)
		On Error GoTo Erro
		Dim guard As Alrevan.ROADS.GuardRail
		Dim i As Object
		Dim JJ As Boolean
		If Road <> "" Then
			' CSng converts the station text, so a non-numeric station raises an error and ends in
			' the message box.
			GetGuardrail(guard, CSng(Station), Road)
		Else
			SetDefaultGuardrail(guard)
		End If
		
		' show decides which option button is checked: True checks Always and clears According,
		' False checks According.
		If guard.show = True Then
			RoadSection.According.Checked = False
			RoadSection.Always.Checked = True
		Else
			RoadSection.According.Checked = True
		End If
		
		
		For i = 1 To 3
			
			If guard.heightsdef.WWoffsets(i) <> 0 Then
				JJ = True
				Exit For
			End If
			
			If guard.heightsdef.WWdH(i) <> 0 Then
				JJ = True
				Exit For
			End If
			
			If guard.heightsdef.WWslopes(i) <> 0 Then
				JJ = True
				Exit For
			End If
			
		Next i
		
		If JJ = True Then
			
			For i = 1 To 3
				RoadSection.Wwidth.set_TextMatrix(i, 1, makestring(guard.heightsdef.WWoffsets(i), False))
				RoadSection.Wwidth.set_TextMatrix(i, 2, makestring(guard.heightsdef.WWdH(i), False))
				RoadSection.Wwidth.set_TextMatrix(i, 3, makestring(guard.heightsdef.WWslopes(i), False))
			Next i
			
		Else
			
			' Setting Rows to 1 and then 4 discards the old cells and recreates three blank data
			' rows, which are then numbered 1 to 3 in column 0.
			RoadSection.Wwidth.Rows = 1
			RoadSection.Wwidth.Rows = 4
			RoadSection.Wwidth.Refresh()
			For i = 1 To 3
				RoadSection.Wwidth.set_TextMatrix(i, 0, i)
			Next i
			
			
		End If
		
		If guard.heightsdef.numH > 0 Then
			For i = 1 To guard.heightsdef.numH
				If RoadSection.SdFlexGrid1.Rows < 3 Then RoadSection.SdFlexGrid1.AddItem("")
				RoadSection.SdFlexGrid1.set_TextMatrix(i, 0, "1:")
				RoadSection.SdFlexGrid1.set_TextMatrix(i, 1, makeC(guard.heightsdef.slopes(i)))
				RoadSection.SdFlexGrid1.set_TextMatrix(i, 2, makeC(guard.heightsdef.heights(i)))
			Next i
		Else
			' Same reset for the slope grid: eight blank data rows, each labelled "1:" in column 0
			' as the ratio prefix.
			RoadSection.SdFlexGrid1.Rows = 1
			RoadSection.SdFlexGrid1.Rows = 9
			RoadSection.SdFlexGrid1.Refresh()
			For i = 1 To 8
				RoadSection.SdFlexGrid1.set_TextMatrix(i, 0, "1:")
			Next i
		End If
		
		
		Exit Sub
Erro: 
		MsgBox(Err.Description)
		
	End Sub
	''' <summary>
	''' St1 is not read; the station comes from RoadSection.station2.Text instead.
	''' </summary>
	Public Sub FillLD(ByRef St1 As String)
		On Error GoTo erreur
		
		fromfilll = True
		Dim i As Object
		Dim rs1 As DAO.Recordset
		Dim su1 As String
		Dim cc As String
		Dim qd As DAO.QueryDef
		
		cc = Globalvalue & "ditchL1"
		
		' The table name is joined into the SQL text from Globalvalue plus "ditchL1". The station
		' goes in as the text parameter pSt, trimmed inside the query.
		qd = db.CreateQueryDef("", "PARAMETERS pSt Text; select * from  " & cc & "  where st= trim$(pSt)")
		qd.Parameters("pSt").Value = ConvertPoint(RoadSection.station2.Text)
		rs1 = qd.OpenRecordset()
		' With no matching row, the controls get defaults. GoTo Finish skips all field reads but
		' still clears fromfilll.
		If rs1.RecordCount = 0 Then
			RoadSection.ChGrL.CheckState = 0
			RoadSection.ChbFl.CheckState = 0
			RoadSection.DhL.Enabled = False
			RoadSection.OffsL.Enabled = False
			RoadSection.OptSideL.Checked = True
			RoadSection.OptFrDesL.Checked = True
			RoadSection.OptAtStL.Checked = True
			RoadSection.ThickL.Text = CStr(0)
			RoadSection.HL.Text = CStr(0)
			GoTo Finish
		End If
		' Each field is copied only when it is not null, so a null leaves whatever text the
		' control already showed.
		If IsDBNull(rs1.Fields("SlopL").Value) = False Then
			su1 = rs1.Fields("SlopL").Value
			RoadSection.LL.Text = makestring(su1, False)
			su1 = ""
		End If
		
		If IsDBNull(rs1.Fields("SlopR").Value) = False Then
			su1 = rs1.Fields("SlopR").Value
			RoadSection.LR.Text = makestring(su1, False)
			su1 = ""
		End If
		
		If IsDBNull(rs1.Fields("Dist").Value) = False Then
			su1 = rs1.Fields("Dist").Value
			RoadSection.DisL1.Text = makestring(su1, False)
			su1 = ""
		End If
		
		If IsDBNull(rs1.Fields("dist1").Value) = False Then
			su1 = rs1.Fields("dist1").Value
			RoadSection.DisL.Text = makestring(su1, False)
			su1 = ""
		End If
		
		If IsDBNull(rs1.Fields("DistF").Value) = False Then
			su1 = rs1.Fields("DistF").Value
			RoadSection.DisLF.Text = makestring(su1, False)
			su1 = ""
		End If
		
		If IsDBNull(rs1.Fields("bottom").Value) = False Then
			su1 = rs1.Fields("bottom").Value
			RoadSection.WidL.Text = makestring(su1, False)
			su1 = ""
		End If
		
		If IsDBNull(rs1.Fields("DepC").Value) = False Then
			su1 = rs1.Fields("DepC").Value
			RoadSection.DepthLC.Text = makestring(su1, False)
			su1 = ""
		End If
		
		If IsDBNull(rs1.Fields("DepF").Value) = False Then
			su1 = rs1.Fields("DepF").Value
			RoadSection.DepthLF.Text = makestring(su1, False)
			su1 = ""
		End If
		
		' Depedg takes priority. DepB is used only when Depedg is null and DepB is not the text
		' "-5000", which counts as no value here.
		If IsDBNull(rs1.Fields("Depedg").Value) = False Then
			su1 = rs1.Fields("Depedg").Value
			RoadSection.FrSecEdL.Text = makestring(su1, False)
			su1 = ""
		Else
			If IsDBNull(rs1.Fields("DepB").Value) = False Then
				If rs1.Fields("DepB").Value <> "-5000" Then
					su1 = rs1.Fields("DepB").Value
					RoadSection.FrSecEdL.Text = makestring(su1, False)
					su1 = ""
				End If
			End If
		End If
		
		
		' A value of 1 selects the first option and any other value the alternative. A null value
		' selects the first option, the same default used when no row is found.
		If IsDBNull(rs1.Fields("DepFfrom").Value) = False Then
			If rs1.Fields("DepFfrom").Value = 1 Then
				RoadSection.OptSideL.Checked = True
			Else
				RoadSection.OptEdgeL.Checked = True
			End If
		Else
			RoadSection.OptSideL.Checked = True
		End If
		
		
		If IsDBNull(rs1.Fields("start").Value) = False Then
			If rs1.Fields("start").Value = 1 Then
				RoadSection.OptFrDesL.Checked = True
			Else
				RoadSection.OptFrStL.Checked = True
			End If
		Else
			RoadSection.OptFrDesL.Checked = True
		End If
		
		
		If IsDBNull(rs1.Fields("End").Value) = False Then
			If rs1.Fields("End").Value = 1 Then
				RoadSection.OptAtDesL.Checked = True
			Else
				RoadSection.OptAtStL.Checked = True
			End If
		Else
			RoadSection.OptAtStL.Checked = True
		End If
		
		
		If IsDBNull(rs1.Fields("SlLC").Value) = False Then
			su1 = rs1.Fields("SlLC").Value
			RoadSection.SlLC.Text = makeC(su1)
			su1 = ""
		End If
		If IsDBNull(rs1.Fields("SlRC").Value) = False Then
			su1 = rs1.Fields("SlRC").Value
			RoadSection.SrLC.Text = makeC(su1)
			su1 = ""
		End If
		If IsDBNull(rs1.Fields("DistlF").Value) = False Then
			su1 = rs1.Fields("DistlF").Value
			RoadSection.DLF.Text = makeC(su1)
			su1 = ""
		End If
		If IsDBNull(rs1.Fields("SlLF").Value) = False Then
			su1 = rs1.Fields("SlLF").Value
			RoadSection.SlLF.Text = makeC(su1)
			su1 = ""
		End If
		If IsDBNull(rs1.Fields("SlRF").Value) = False Then
			su1 = rs1.Fields("SlRF").Value
			RoadSection.SrLF.Text = makeC(su1)
			su1 = ""
		End If
		
		' When CheckEx is 1, ChGrL is checked and the dH and offset boxes are filled and enabled.
		' Otherwise both boxes are disabled and their text is left as it was.
		If IsDBNull(rs1.Fields("CheckEx").Value) = False Then
			If rs1.Fields("CheckEx").Value = 1 Then
				RoadSection.ChGrL.CheckState = 1
				
				If IsDBNull(rs1.Fields("dH").Value) = False Then
					su1 = rs1.Fields("dH").Value
					RoadSection.DhL.Text = makeC(su1)
					su1 = ""
				End If
				If IsDBNull(rs1.Fields("offs").Value) = False Then
					su1 = rs1.Fields("offs").Value
					RoadSection.OffsL.Text = makeC(su1)
					su1 = ""
				End If
				
				RoadSection.OffsL.Enabled = True
				RoadSection.DhL.Enabled = True
				
			Else
				RoadSection.ChGrL.CheckState = 0
				RoadSection.DhL.Enabled = False
				RoadSection.OffsL.Enabled = False
			End If
		Else
			RoadSection.ChGrL.CheckState = 0
			RoadSection.DhL.Enabled = False
			RoadSection.OffsL.Enabled = False
		End If
		
		
		If IsDBNull(rs1.Fields("freeze").Value) = False Then
			If rs1.Fields("freeze").Value = 1 Then
				RoadSection.ChbFl.CheckState = 1
			Else
				RoadSection.ChbFl.CheckState = 0
				
			End If
		Else
			RoadSection.ChbFl.CheckState = 0
			
		End If
		
		
		' thick and theight are written raw, without makeC or makestring formatting; a null value
		' becomes "0".
		If IsDBNull(rs1.Fields("thick").Value) = False Then
			RoadSection.ThickL.Text = rs1.Fields("thick").Value
		Else
			RoadSection.ThickL.Text = CStr(0)
		End If
		
		If IsDBNull(rs1.Fields("theight").Value) = False Then
			RoadSection.HL.Text = rs1.Fields("theight").Value
		Else
			RoadSection.HL.Text = CStr(0)
		End If
Finish: 
		
		fromfilll = False
		
		Exit Sub
' Resume Next continues at the statement after the failing one, so a missing field or bad value
' skips only that step and the fill carries on.
erreur: 
		Resume Next
		fromfilll = i
	End Sub
End Module
