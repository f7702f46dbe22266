' Reacts to the user leaving a cell of the listdesign grid by reformatting the edited values and
' recomputing the linked columns of each selected row. Column 1 holds cumulative distance, column
' 2 the step from the previous row, column 3 quota, column 4 the difference pen minus quota, and
' column 5 the slope in percent between rows. pen comes from column 11, or, when that is zero,
' from OnLong over one of two profiles loaded for the pipe chosen in PipesSectionsRight.Combo1.
' The running values ant, quota, distA, distB and ipC are shared by all blocks of a row and carry
' into the next row, so the order of the blocks matters. After the row loop, the KeepW parameter
' may shift later column 4 values and call pipes.Recalc, and last the distance columns 1 and 2 are
' kept consistent for the current row.
Option Strict Off
Option Explicit On
Partial Friend Class PipesSectionsBottom
	Inherits System.Windows.Forms.Form
	'UPGRADE_WARNING: El evento listdesign.LeaveCell puede desencadenarse cuando se inicializa el formulario y afectar al estado de la aplicación. Haga clic para obtener más información: ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEC3AA1FDA4"'
	Private Sub listdesign_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listdesign.LeaveCell
		' quota and ant are the current and previous values in the slope formula (quota - ant) /
		' (distB - distA) * 100, and distA and distB are the matching column 1 distances; all four
		' keep their values between blocks and between rows.
		Dim quota, ant, distA, distB As Double
		Dim PenB As Single
		' xP/yP with count ip, and XgrF/YgrF with count iXgr, are the two profiles filled by
		' GetdatGround; the code reads element (count) as the last x of each.
		Dim xP() As Single
		Dim yP() As Single
		Dim ip As Short
		' ipC is the distance handed to OnLong and also the value compared with XgrF(iXgr) to
		' choose a profile; it starts at zero and is not reset between rows.
		Dim ipC As Single
		' Row from which pipes.Recalc restarts after a KeepW change, copied from cellselect before
		' cellselect is cleared.
		Dim startRow As Short
		Dim XgrF() As Single
		Dim YgrF() As Single
		Dim iXgr As Short
		Dim Param As GeneralParameters.Parameters
		Dim ir As Short
		Dim valQ, pen As Single
		Dim myID As Integer
		' Only the column 4 Recalc call tests this flag, and that call runs before the column 5
		' branch can set it.
		Dim rounded As Boolean
		Dim i As Short
		Dim S, SA, ik As Single
		rounded = False
		' Any runtime error jumps to L0 and leaves the sub; cells written before the error stay
		' changed.
		On Error GoTo L0
		'UPGRADE_WARNING: El objeto pipes.pipesdb no se puede convertir con vbNullObject. Haga clic para obtener más información: ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE26-4A39CF247A99"'
		
		If listdesign.row = 0 Or IsNothing(pipes.pipesdb) Then Exit Sub
		' The ID comes from the text selected in PipesSectionsRight.Combo1, so both profiles below
		' belong to that pipe; the guard above leaves when row 0 is current or no pipes database
		' is open.
		myID = pipes.GetpipesID(pipes.pipesdb, PipesSectionsRight.Combo1.Text)
		' Flag 1 fills XgrF/YgrF, the profile tried first whenever the distance is within its last
		' x.
		pipes.GetdatGround(pipes.pipesdb, myID, iXgr, XgrF, YgrF, 1)
		' Flag 0 fills xP/yP, used past the end of XgrF or when the XgrF lookup gives pen <= 0.
		pipes.GetdatGround(pipes.pipesdb, myID, ip, xP, yP, 0)
		
		
		' Since listdesign.col stays fixed, an edit in column 3 runs only the column 3 blocks,
		' column 4 the column 4 blocks, and column 5 both slope blocks. Row i - 1 is always
		' readable because row is at least 1.
		For i = listdesign.row To listdesign.RowSel
			If listdesign.col = 4 Then
				' Derives this row's quota as pen - column 4, e.g. pen 120 and a column 4 value of
				' 2.5 give 117.5. VB And evaluates both sides, so XgrF(iXgr) is indexed even when
				' iXgr is 0.
				If iXgr > 0 And ipC <= XgrF(iXgr) Then
					ipC = PortVal(listdesign.TextMatrix(i, 1))
					If ipC > XgrF(iXgr) Then
						' Pulls a distance past the last x back by 0.01, e.g. a last x of 100 and
						' a distance of 100.5 give 100.49.
						ipC = ipC - 0.01
					End If
					pen = PortVal(listdesign.TextMatrix(i, 11))
					' A nonzero column 11 value is used as pen directly; zero means pen is looked
					' up on XgrF/YgrF and, if that still gives zero or less, on xP/yP.
					If pen = 0 Then
						OnLong(XgrF, YgrF, iXgr, ipC, pen)
						If pen <= 0 Then OnLong(xP, yP, ip, ipC, pen)
					End If
					quota = pen - PortVal(listdesign.TextMatrix(i, 4))
					' ipC moves to the previous row's distance; this block does not use it again,
					' but the profile test at its top sees it on the next row.
					ipC = PortVal(listdesign.TextMatrix(i - 1, 1))
					If ipC > XgrF(iXgr) Then
						ipC = PortVal(GlobalStringFunctions.makestring(ipC)) - 0.01
					End If
				Else
					' Without a usable XgrF range only xP/yP is used, and an empty profile (ip =
					' 0) leaves quota as earlier steps set it.
					If ip > 0 Then
						ipC = PortVal(listdesign.TextMatrix(i, 1))
						If ipC > xP(ip) Then
							ipC = ipC - 0.01
						End If
						pen = PortVal(listdesign.TextMatrix(i, 11))
						If pen = 0 Then OnLong(xP, yP, ip, ipC, pen)
						quota = pen - PortVal(listdesign.TextMatrix(i, 4))
						ipC = PortVal(listdesign.TextMatrix(i - 1, 1))
						If ipC > xP(ip) Then
							ipC = PortVal(GlobalStringFunctions.makestring(ipC)) - 0.01
						End If
					End If
				End If
			ElseIf listdesign.col = 3 Then 
				' An empty column 3 leaves quota unchanged; otherwise every branch sets quota to
				' the typed value and only moves ipC to the previous row's distance.
				If Not listdesign.TextMatrix(i, 3) = "" Then
					If iXgr > 0 And ipC <= XgrF(iXgr) Then
						ipC = PortVal(listdesign.TextMatrix(i, 1))
						If ipC > XgrF(iXgr) Then
							ipC = ipC - 0.01
						End If
						ipC = PortVal(listdesign.TextMatrix(i - 1, 1))
						If ipC > XgrF(iXgr) Then
							ipC = PortVal(GlobalStringFunctions.makestring(ipC)) - 0.01
						End If
						quota = PortVal(listdesign.TextMatrix(i, 3))
					Else
						If ip > 0 Then
							ipC = PortVal(listdesign.TextMatrix(i, 1))
							If ipC > xP(ip) Then
								ipC = ipC - 0.01
							End If
							ipC = PortVal(listdesign.TextMatrix(i - 1, 1))
							If ipC > xP(ip) Then
								ipC = PortVal(GlobalStringFunctions.makestring(ipC)) - 0.01
							End If
							quota = PortVal(listdesign.TextMatrix(i, 3))
						Else
							quota = PortVal(listdesign.TextMatrix(i, 3))
						End If
					End If
				End If
			End If
			' ant takes the previous row's column 3 value only when that value is numeric;
			' otherwise it keeps its earlier value, zero on the first row.
			If Not listdesign.TextMatrix(i - 1, 3) = "" And IsNumeric(listdesign.TextMatrix(i - 1, 3)) Then
				ant = PortVal(listdesign.TextMatrix(i - 1, 3))
			End If
			If listdesign.col = 3 Then
				If Not listdesign.TextMatrix(i, 3) = "" And IsNumeric(listdesign.TextMatrix(i, 3)) Then listdesign.TextMatrix(i, 3) = makeC(listdesign.TextMatrix(i, 3))
				' The slope into this row needs a numeric quota and distance here and a numeric
				' quota in the previous row, e.g. ant 100, quota 101, distA 0 and distB 50 give
				' PenB = 2.
				If Not listdesign.TextMatrix(i, 3) = "" And IsNumeric(listdesign.TextMatrix(i, 3)) And Not listdesign.TextMatrix(i, 1) = "" And IsNumeric(listdesign.TextMatrix(i, 1)) And Not listdesign.TextMatrix(i - 1, 3) = "" And IsNumeric(listdesign.TextMatrix(i - 1, 3)) Then
					listdesign.TextMatrix(i, 3) = makeC(listdesign.TextMatrix(i, 3))
					If i > 0 Then
						distA = PortVal(listdesign.TextMatrix(i - 1, 1))
					End If
					distB = PortVal(listdesign.TextMatrix(i, 1))
					' Equal distances would divide by zero, so the slope is then left as it was.
					If Not distB - distA = 0 Then
						PenB = (quota - ant) / (distB - distA) * 100
						' Row 1's slope cell is never written here.
						If i > 1 Then
							listdesign.TextMatrix(i, 5) = GlobalStringFunctions.makestring(PenB)
						End If
						
					Else
					End If
				End If
				' The next row's slope depends on this row's quota, so it is recomputed too; this
				' overwrites ant, quota, distA and distB for the later blocks of the same row.
				If i < listdesign.Rows - 1 Then
					If Not listdesign.TextMatrix(i + 1, 1) = "" And IsNumeric(listdesign.TextMatrix(i + 1, 1)) And Not listdesign.TextMatrix(i + 1, 3) = "" And IsNumeric(listdesign.TextMatrix(i + 1, 3)) Then
						distA = PortVal(listdesign.TextMatrix(i, 1))
						distB = PortVal(listdesign.TextMatrix(i + 1, 1))
						ant = quota
						quota = PortVal(listdesign.TextMatrix(i + 1, 3))
						If Not listdesign.TextMatrix(i, 3) = "" Then
							If Not distB - distA = 0 Then
								PenB = (quota - ant) / (distB - distA) * 100
								listdesign.TextMatrix(i + 1, 5) = GlobalStringFunctions.makestring(PenB)
								
							Else
							End If
						Else
						End If
					End If
				End If
			ElseIf listdesign.col = 5 Then 
				If i = 1 Then
				Else
					If Not listdesign.TextMatrix(i, 5) = "" And IsNumeric(listdesign.TextMatrix(i, 5)) And Not listdesign.TextMatrix(i, 1) = "" And IsNumeric(listdesign.TextMatrix(i, 1)) Then
						listdesign.TextMatrix(i, 5) = GlobalStringFunctions.makestring(listdesign.TextMatrix(i, 5))
						distA = PortVal(listdesign.TextMatrix(i - 1, 1))
						distB = PortVal(listdesign.TextMatrix(i, 1))
						PenB = PortVal(listdesign.TextMatrix(i, 5))
						S = PenB * (distB - distA) / 100
						SA = S + ant
						listdesign.TextMatrix(i, 3) = makeC(SA)
					Else
					End If
				End If
			End If
			' Mirrors the column 3 logic, using the quota derived from column 4 at the top of the
			' loop and ant from the previous row's column 3.
			If listdesign.col = 4 Then
				If Not listdesign.TextMatrix(i, 4) = "" And IsNumeric(listdesign.TextMatrix(i, 4)) Then listdesign.TextMatrix(i, 4) = makeC(listdesign.TextMatrix(i, 4))
				
				If Not (listdesign.TextMatrix(i, 4) = "") And IsNumeric(listdesign.TextMatrix(i, 4)) And Not listdesign.TextMatrix(i, 1) = "" And IsNumeric(listdesign.TextMatrix(i, 1)) And Not listdesign.TextMatrix(i - 1, 4) = "" And IsNumeric(listdesign.TextMatrix(i - 1, 4)) Then
					listdesign.TextMatrix(i, 4) = makeC(listdesign.TextMatrix(i, 4))
					If i > 0 Then
						distA = PortVal(listdesign.TextMatrix(i - 1, 1))
					End If
					distB = PortVal(listdesign.TextMatrix(i, 1))
					
					If Not distB - distA = 0 Then
						PenB = (quota - ant) / (distB - distA) * 100
						If i > 1 Then
							listdesign.TextMatrix(i, 5) = GlobalStringFunctions.makestring(PenB)
						End If
						
					Else
					End If
					' Recomputes the next row's slope from this row's derived quota to the next
					' row's column 3, again overwriting ant and quota.
					If i < listdesign.Rows - 1 Then
						If Not listdesign.TextMatrix(i + 1, 1) = "" And IsNumeric(listdesign.TextMatrix(i + 1, 1)) And Not listdesign.TextMatrix(i + 1, 3) = "" And IsNumeric(listdesign.TextMatrix(i + 1, 3)) Then
							
							distA = PortVal(listdesign.TextMatrix(i, 1))
							distB = PortVal(listdesign.TextMatrix(i + 1, 1))
							
							ant = quota
							quota = PortVal(listdesign.TextMatrix(i + 1, 3))
							
							If Not distB - distA = 0 Then
								PenB = (quota - ant) / (distB - distA) * 100
								
								listdesign.TextMatrix(i + 1, 5) = GlobalStringFunctions.makestring(PenB)
							Else
							End If
						End If
					End If
				End If
			ElseIf listdesign.col = 5 Then 
				If i = 1 Then
				Else
					If Not listdesign.TextMatrix(i, 5) = "" And IsNumeric(listdesign.TextMatrix(i, 5)) And Not listdesign.TextMatrix(i, 1) = "" And IsNumeric(listdesign.TextMatrix(i, 1)) Then
						listdesign.TextMatrix(i, 5) = GlobalStringFunctions.makestring(listdesign.TextMatrix(i, 5))
						distA = PortVal(listdesign.TextMatrix(i - 1, 1))
						distB = PortVal(listdesign.TextMatrix(i, 1))
						PenB = PortVal(listdesign.TextMatrix(i, 5))
						S = PenB * (distB - distA) / 100
						SA = S + ant
						' Here ipC is taken from this row's own distance before the profile test.
						ipC = PortVal(listdesign.TextMatrix(i, 1))
						If iXgr > 0 And ipC <= XgrF(iXgr) Then
							If ipC > XgrF(iXgr) Then
								ipC = ipC - 0.01
							End If
							pen = PortVal(listdesign.TextMatrix(i, 11))
							If pen = 0 Then OnLong(XgrF, YgrF, iXgr, ipC, pen)
							If pen <= 0 Then
								If ipC > xP(ip) Then
									ipC = ipC - 0.01
								End If
								OnLong(xP, yP, ip, ipC, pen)
							End If
							listdesign.TextMatrix(i, 4) = makeC(pen - SA)
						Else
							If ip > 0 Then
								If ipC > xP(ip) Then
									ipC = ipC - 0.01
								End If
								pen = PortVal(listdesign.TextMatrix(i, 11))
								If pen = 0 Then OnLong(xP, yP, ip, ipC, pen)
								listdesign.TextMatrix(i, 4) = makeC(pen - SA)
							End If
						End If
						
					Else
					End If
				End If
			End If
			' Keeps column 4 in step with a typed column 3 as column 4 = pen - column 3, with pen
			' found as in the blocks above.
			If listdesign.col = 3 Then
				If Not listdesign.TextMatrix(i, 3) = "" And IsNumeric(listdesign.TextMatrix(i, 3)) Then listdesign.TextMatrix(i, 3) = makeC(listdesign.TextMatrix(i, 3))
				If Not listdesign.TextMatrix(i, 3) = "" And IsNumeric(listdesign.TextMatrix(i, 3)) And Not listdesign.TextMatrix(i, 1) = "" And IsNumeric(listdesign.TextMatrix(i, 1)) Then
					' valQ and ipC take the cell text through implicit conversion under Option
					' Strict Off, not through PortVal.
					valQ = listdesign.TextMatrix(i, 3)
					ipC = listdesign.TextMatrix(i, 1)
					If iXgr > 0 And ipC <= XgrF(iXgr) Then
						If ipC > XgrF(iXgr) Then
							ipC = ipC - 0.01
						End If
						pen = PortVal(listdesign.TextMatrix(i, 11))
						If pen = 0 Then OnLong(XgrF, YgrF, iXgr, ipC, pen)
						If pen <= 0 Then
							If ipC > xP(ip) Then
								ipC = ipC - 0.01
							End If
							OnLong(xP, yP, ip, ipC, pen)
						End If
						listdesign.TextMatrix(i, 4) = makeC(pen - valQ)
					Else
						If ip > 0 Then
							If ipC > xP(ip) Then
								ipC = ipC - 0.01
							End If
							pen = PortVal(listdesign.TextMatrix(i, 11))
							If pen = 0 Then OnLong(xP, yP, ip, ipC, pen)
							listdesign.TextMatrix(i, 4) = makeC(pen - valQ)
						End If
					End If
				End If
			End If
			
			' The reverse case: column 3 = pen - column 4.
			If listdesign.col = 4 Then
				If Not listdesign.TextMatrix(i, 4) = "" And IsNumeric(listdesign.TextMatrix(i, 4)) Then listdesign.TextMatrix(i, 4) = makeC(listdesign.TextMatrix(i, 4))
				If Not listdesign.TextMatrix(i, 4) = "" And IsNumeric(listdesign.TextMatrix(i, 4)) And Not listdesign.TextMatrix(i, 1) = "" And IsNumeric(listdesign.TextMatrix(i, 1)) Then
					valQ = listdesign.TextMatrix(i, 4)
					ipC = listdesign.TextMatrix(i, 1)
					If iXgr > 0 And ipC <= XgrF(iXgr) Then
						If ipC > XgrF(iXgr) Then
							ipC = ipC - 0.01
						End If
						pen = PortVal(listdesign.TextMatrix(i, 11))
						If pen = 0 Then OnLong(XgrF, YgrF, iXgr, ipC, pen)
						If pen <= 0 Then
							If ipC > xP(ip) Then
								ipC = ipC - 0.01
							End If
							OnLong(xP, yP, ip, ipC, pen)
						End If
						listdesign.TextMatrix(i, 3) = makeC(pen - valQ)
					Else
						If ip > 0 Then
							If ipC > xP(ip) Then
								ipC = ipC - 0.01
							End If
							pen = PortVal(listdesign.TextMatrix(i, 11))
							If pen = 0 Then OnLong(xP, yP, ip, ipC, pen)
							listdesign.TextMatrix(i, 3) = makeC(pen - valQ)
						End If
					End If
				End If
			End If
			' From the third row on, a typed column 3 value is joined to the nearest earlier row
			' with numeric columns 1 and 3, and any rows between them are filled by straight-line
			' interpolation.
			If listdesign.col = 3 And Not listdesign.TextMatrix(i, 3) = "" And IsNumeric(listdesign.TextMatrix(i, 3)) And i - 1 > 1 Then
				ik = -1
				' Scans upwards and stops at the first row where both values are numeric; ik stays
				' -1 if none is found.
				For ir = i - 1 To 1 Step -1
					If Not listdesign.TextMatrix(ir, 3) = "" And IsNumeric(listdesign.TextMatrix(ir, 3)) And Not listdesign.TextMatrix(ir, 1) = "" And IsNumeric(listdesign.TextMatrix(ir, 1)) Then
						ik = ir
						Exit For
					End If
				Next 
				' Resets quota and distB to row i's own values, because the blocks above may have
				' left the next row's values in them.
				If Not ik = i - 1 And Not ik = -1 Then 'caso in cui modifichimo i valori per i punti dopo lultimo punto rigido
					quota = PortVal(listdesign.TextMatrix(i, 3))
					distB = PortVal(listdesign.TextMatrix(i, 1))
				End If
				If Not ik = -1 Then 'se nom ho trovato nessun punto rigido precedente non devo nemmeno interpolare
					ant = PortVal(listdesign.TextMatrix(ik, 3))
					distA = PortVal(listdesign.TextMatrix(ik, 1))
					' Example: row ik at distance 0 with quota 100 and row i at distance 100 with
					' quota 102 give PenB = 2.
					If Not distB - distA = 0 Then PenB = (quota - ant) / (distB - distA) * 100
					' When ik is i - 1, no row lies between them and the slope written earlier
					' stands.
					If Not ik + 1 = i Then ' se il punto da validare è successivo al trovato 
						' Each row gets PenB in column 5; a row with a numeric distance also gets
						' SA = ant + PenB / 100 * step, column 4 = pen - SA and its own step
						' slope, and then ant and distA move to it, so in the example a row at 40
						' gets 100.8.
						For ir = ik + 1 To i
							listdesign.TextMatrix(ir, 5) = GlobalStringFunctions.makestring(PenB)
							If Not listdesign.TextMatrix(ir, 1) = "" And IsNumeric(listdesign.TextMatrix(ir, 1)) Then
								
								distB = PortVal(listdesign.TextMatrix(ir, 1))
								SA = PenB / 100 * (distB - distA) + ant
								listdesign.TextMatrix(ir, 3) = makeC(SA)
								valQ = listdesign.TextMatrix(ir, 3)
								ipC = listdesign.TextMatrix(ir, 1)
								If iXgr > 0 And ipC <= XgrF(iXgr) Then
									If ipC > XgrF(iXgr) Then
										ipC = ipC - 0.01
									End If
								Else
									If ipC > xP(ip) Then
										ipC = ipC - 0.01
									End If
								End If
								pen = PortVal(listdesign.TextMatrix(ir, 11))
								If pen = 0 Then
									If iXgr > 0 And ipC <= XgrF(iXgr) Then
										OnLong(XgrF, YgrF, iXgr, ipC, pen)
										If pen <= 0 Then OnLong(xP, yP, ip, ipC, pen)
									Else
										OnLong(xP, yP, ip, ipC, pen)
									End If
								End If
								listdesign.TextMatrix(ir, 4) = makeC(pen - valQ)
								
								listdesign.TextMatrix(ir, 5) = GlobalStringFunctions.makestring((SA - ant) / (distB - distA) * 100)
								ant = SA
								distA = PortVal(listdesign.TextMatrix(ir, 1))
							End If
						Next ir
					End If
				End If
			End If
			' Same interpolation for a typed column 4; the anchor must have numeric columns 1 and
			' 4, but its quota is read from column 3.
			If listdesign.col = 4 And Not listdesign.TextMatrix(i, 4) = "" And IsNumeric(listdesign.TextMatrix(i, 4)) And i - 1 > 1 Then
				ik = -1
				For ir = i - 1 To 1 Step -1
					If Not listdesign.TextMatrix(ir, 4) = "" And IsNumeric(listdesign.TextMatrix(ir, 4)) And Not listdesign.TextMatrix(ir, 1) = "" And IsNumeric(listdesign.TextMatrix(ir, 1)) Then
						ik = ir
						Exit For
					End If
				Next 
				' Rebuilds row i's quota as pen - column 4, because earlier blocks may have left
				' another row's quota in it.
				If Not ik = i - 1 And Not ik = -1 Then 'caso in cui modifichimo i valori per i punti dopo l'ultimo punto rigido
					ipC = PortVal(listdesign.TextMatrix(i, 1))
					If iXgr > 0 And ipC <= XgrF(iXgr) Then
						If ipC > XgrF(iXgr) Then
							ipC = ipC - 0.01
						End If
					Else
						If ipC > xP(ip) Then
							ipC = ipC - 0.01
						End If
					End If
					
					pen = PortVal(listdesign.TextMatrix(i, 11))
					If pen = 0 Then
						If iXgr > 0 And ipC <= XgrF(iXgr) Then
							OnLong(XgrF, YgrF, iXgr, ipC, pen)
							If pen <= 0 Then OnLong(xP, yP, ip, ipC, pen)
						Else
							OnLong(xP, yP, ip, ipC, pen)
						End If
					End If
					
					quota = pen - PortVal(listdesign.TextMatrix(i, 4))
					distB = PortVal(listdesign.TextMatrix(i, 1))
				End If
				If Not ik = -1 Then 'se nom ho trovato nessun punto rigido precedente non devo nemmeno interpolare
					ant = PortVal(listdesign.TextMatrix(ik, 3))
					distA = PortVal(listdesign.TextMatrix(ik, 1))
					If Not distB - distA = 0 Then
						PenB = (quota - ant) / (distB - distA) * 100
					End If
					If Not ik + 1 = i Then ' se il punto da validare è successivo al trovato
						' Column 4 = pen - SA is written first, and column 3 is then derived from
						' the formatted column 4 text, so the two columns agree with what is
						' shown.
						For ir = ik + 1 To i
							listdesign.TextMatrix(ir, 5) = GlobalStringFunctions.makestring(PenB)
							If Not listdesign.TextMatrix(ir, 1) = "" And IsNumeric(listdesign.TextMatrix(ir, 1)) Then
								
								distB = PortVal(listdesign.TextMatrix(ir, 1))
								SA = PenB / 100 * (distB - distA) + ant
								ipC = PortVal(listdesign.TextMatrix(ir, 1))
								pen = PortVal(listdesign.TextMatrix(ir, 11))
								If pen = 0 Then
									If iXgr > 0 And ipC <= XgrF(iXgr) Then
										OnLong(XgrF, YgrF, iXgr, ipC, pen)
										If pen <= 0 Then OnLong(xP, yP, ip, ipC, pen)
									Else
										OnLong(xP, yP, ip, ipC, pen)
									End If
								End If
								listdesign.TextMatrix(ir, 4) = makeC(pen - SA)
								valQ = listdesign.TextMatrix(ir, 4)
								ipC = listdesign.TextMatrix(ir, 1)
								If iXgr > 0 And ipC <= XgrF(iXgr) Then
									If ipC > XgrF(iXgr) Then
										ipC = ipC - 0.01
									End If
								Else
									If ipC > xP(ip) Then
										ipC = ipC - 0.01
									End If
								End If
								pen = PortVal(listdesign.TextMatrix(ir, 11))
								If pen = 0 Then
									If iXgr > 0 And ipC <= XgrF(iXgr) Then
										OnLong(XgrF, YgrF, iXgr, ipC, pen)
										If pen <= 0 Then OnLong(xP, yP, ip, ipC, pen)
									Else
										OnLong(xP, yP, ip, ipC, pen)
									End If
								End If
								listdesign.TextMatrix(ir, 3) = makeC(pen - valQ)
								
								listdesign.TextMatrix(ir, 5) = GlobalStringFunctions.makestring((SA - ant) / (distB - distA) * 100)
								ant = SA
								distA = PortVal(listdesign.TextMatrix(ir, 1))
							End If
						Next ir
					End If
				End If
			End If
			
			' Column 6 is only reformatted; nothing else here depends on it.
			If listdesign.col = 6 And Not listdesign.TextMatrix(i, 6) = "" Then listdesign.TextMatrix(i, 6) = GlobalStringFunctions.makestring(listdesign.TextMatrix(i, 6))
		Next 
		' Param is read once, after the row loop; only KeepW is used from it.
		GlobalParams.generalParam.readparameters(Param)
		
		' With KeepW on, a change to column 4 at row cellselect is carried down: the difference
		' from cellselectvalue is added to each later non-empty column 4, e.g. 2.0 changed to 2.5
		' adds 0.5. Clearing cellselect stops the same shift from being applied again.
		If Param.KeepW And Not cellselect = 0 And Not listdesign.TextMatrix(cellselect, 4) = "" Then
			If Not CDbl(listdesign.TextMatrix(cellselect, 4)) = cellselectvalue And Not listdesign.TextMatrix(cellselect, 5) = GlobalStringFunctions.makestring(cellselectvalue) Then
				If listdesign.col = 4 Then
					' i + 1 runs up to Rows - 1, the last row.
					For i = cellselect To listdesign.Rows - 2
						If Not listdesign.TextMatrix(i + 1, 4) = "" Then listdesign.TextMatrix(i + 1, 4) = makeC(CDbl(listdesign.TextMatrix(i + 1, 4)) + (CDbl(listdesign.TextMatrix(cellselect, 4)) - cellselectvalue))
					Next 
					rounded = True
					startRow = cellselect
					cellselect = 0
				End If
			End If
		End If
		' pipes.Recalc over column 4 runs from startRow only after that shift.
		If Param.KeepW And rounded Then Call pipes.Recalc(startRow, listdesign.Rows, 4, 0)
		' Recalc over column 5 needs an empty slope cell in row 1 and column 5 being edited; if
		' the block above already cleared cellselect, this block is skipped.
		If Param.KeepW And Not cellselect = 0 And Not listdesign.TextMatrix(cellselect, 5) = "" And listdesign.TextMatrix(1, 5) = "" Then
			If Not CDbl(listdesign.TextMatrix(cellselect, 5)) = cellselectvalue And Not listdesign.TextMatrix(cellselect, 4) = make3(cellselectvalue) Then
				If listdesign.col = 5 Then
					rounded = True
					startRow = cellselect
					cellselect = 0
					Call pipes.Recalc(startRow, listdesign.Rows, 5, 0)
				End If
			End If
		End If
		' Distances are fixed up only for the current row, not the whole selection, and only when
		' the previous row's distance is numeric.
		If listdesign.row > 0 And IsNumeric(listdesign.TextMatrix(listdesign.row - 1, 1)) Then
			If listdesign.col = 2 And Not listdesign.TextMatrix(listdesign.row, 2) = "" And IsNumeric(listdesign.TextMatrix(listdesign.row, 2)) Then
				listdesign.TextMatrix(listdesign.row, 2) = GlobalStringFunctions.makestring(listdesign.TextMatrix(listdesign.row, 2))
				' A typed step sets the cumulative distance, e.g. a previous distance of 100 plus
				' a step of 25 gives 125; the next row's step is then recomputed so its own
				' distance stays the same, e.g. 150 - 125 = 25.
				listdesign.TextMatrix(listdesign.row, 1) = GlobalStringFunctions.makestring(PortVal(listdesign.TextMatrix(listdesign.row - 1, 1)) + PortVal(listdesign.TextMatrix(listdesign.row, 2)))
				If Not listdesign.row = listdesign.Rows - 1 Then
					i = listdesign.row + 1
					If Not listdesign.TextMatrix(i, 1) = "" And IsNumeric(listdesign.TextMatrix(i, 1)) And Not listdesign.TextMatrix(i - 1, 1) = "" And IsNumeric(listdesign.TextMatrix(i - 1, 1)) Then
						listdesign.TextMatrix(i, 2) = GlobalStringFunctions.makestring(PortVal(listdesign.TextMatrix(i, 1)) - PortVal(listdesign.TextMatrix(i - 1, 1)))
					End If
				End If
			ElseIf listdesign.col = 1 And Not listdesign.TextMatrix(listdesign.row, 1) = "" And IsNumeric(listdesign.TextMatrix(listdesign.row, 1)) And IsNumeric(listdesign.TextMatrix(listdesign.row - 1, 1)) Then 
				listdesign.TextMatrix(listdesign.row, 1) = GlobalStringFunctions.makestring(listdesign.TextMatrix(listdesign.row, 1))
				' A typed cumulative distance gives back the step from the previous row, and the
				' next row's step is refreshed the same way.
				listdesign.TextMatrix(listdesign.row, 2) = GlobalStringFunctions.makestring(PortVal(listdesign.TextMatrix(listdesign.row, 1)) - PortVal(listdesign.TextMatrix(listdesign.row - 1, 1)))
				If Not listdesign.row = listdesign.Rows - 1 Then
					i = listdesign.row + 1
					If Not listdesign.TextMatrix(i, 1) = "" And IsNumeric(listdesign.TextMatrix(i, 1)) And Not listdesign.TextMatrix(i - 1, 1) = "" And IsNumeric(listdesign.TextMatrix(i - 1, 1)) Then
						listdesign.TextMatrix(i, 2) = GlobalStringFunctions.makestring(PortVal(listdesign.TextMatrix(i, 1)) - PortVal(listdesign.TextMatrix(i - 1, 1)))
					End If
				End If
			End If
		End If
		' Reached only on the normal path; the exit through L0 leaves ba unchanged.
		ba = ba - 1
		Exit Sub
' Error target: the handler ends without reporting the error.
L0: 
	End Sub
End Class
