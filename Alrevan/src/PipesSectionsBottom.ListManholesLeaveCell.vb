' Keeps the listmanholes grid consistent after the user leaves an edited cell, recomputing the
' other columns of each selected row from the column that was edited. An elevation (column 4),
' CuttoBack (column 5), cover (column 6) or slope (column 7) edit rederives the related elevation,
' cover (column 15 minus column 4) and percentage slope. Slopes are measured from the upstream
' row's elevation plus its CuttoBack, over the difference of the column 2 values, less the column
' 13 manhole size when the project flag p from pipes.Getdatproject is nonzero. After the row loop,
' columns 2 and 3 are kept as cumulative distance and segment length. When parameter Keep is set,
' a change measured against the form fields cellselect and cellselectvalue is pushed to the rows
' below and handed to pipes.RecalcManholes.
Partial Friend Class PipesSectionsBottom
	Inherits System.Windows.Forms.Form
	Private Sub listmanholes_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listmanholes.LeaveCell
		' sr marks the lowest row with column 2 text; lastmanhole holds a row index, first as the
		' start of a slope spread and later as the row passed to RecalcManholes.
		Dim row, sr, lastmanhole As Short
		' In most branches b holds the upstream row's column 2 value and Ground the current row's;
		' in the cover branch Ground first holds column 15.
		Dim Elevation, InverValue, z, LowerValue, OldLevel, Ground, previnver, b As Double
		' i and slope are Single, so percentages stored in them are narrowed before use.
		Dim i, cover, CuttoBack, slope As Single
		Dim k, n As Short
		Dim param As GeneralParameters.Parameters
		Dim p, mode As Short
		Dim updates, keepValue As Boolean
        ' Returns before any form state is read when the grid has fewer than three columns.
        If listmanholes.Cols < 3 Then Exit Sub

        updates = False
		
		' This runs before On Error is set, so a non-numeric label raises out of the method
		' instead of reaching L0.
		CurPipeType = CShort(PipesSectionsRight.CurPipeType_lbl.Text)
		pipesname = PipesSectionsRight.PipeName_lbl.Text
		' Only rows 1 and up are processed.
		If listmanholes.row < 1 Then Exit Sub
		
        ' Any runtime error from here on, such as CDbl on non-numeric cell text, jumps to L0. That
        ' skips every remaining step; cellselect and cellselectvalue are still reset at L0.
        Err.Clear() : On Error GoTo L0
		
		' param supplies the Keep flag that gates the three propagation blocks after the main
		' loop.
		generalParam.readparameters(param)
		
		Dim str, str1, str2, str3, str4 As String
        ' Of the values returned, only keepValue and p are used below: keepValue becomes Keepslope
        ' and p decides whether the manhole size is subtracted from a run.
        pipes.Getdatproject(pipesdb, str, str1, str2, str3, keepValue, p, mode, str4, False, 0)
		
		' Keepslope changes how CuttoBack is chosen for an upstream row; the rule is described at
		' the first slope calculation.
		If keepValue Then
			Keepslope = True
		Else
			Keepslope = False
		End If
		' sr is the lowest row with non-empty column 2 text, found by scanning upward; when the
		' scan finds no row, sr stays 0, no row passes the row < sr tests and CuttoBack then
		' always comes from column 5.
		For row = listmanholes.Rows - 1 To 1 Step -1 
			If listmanholes.get_TextMatrix(row, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(1, 2)) Then sr = row : Exit For
		Next row
		
		' Walks the selected rows top down. If RowSel is above the current row the body never
		' runs, but the distance and Keep blocks after the loop still do.
		For row = listmanholes.row To listmanholes.RowSel
            ' The branch is picked by the grid's current column, which is the same for every row
            ' in the selection.
            If listmanholes.col = 4 Then
                ' An elevation edit needs numeric column 4 and column 2 on both this row and the
                ' one above; for row 1 the row above is row 0, and the numeric checks decide
                ' whether it takes part.
                If listmanholes.get_TextMatrix(row, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 4)) And listmanholes.get_TextMatrix(row - 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row - 1, 4)) And listmanholes.get_TextMatrix(row - 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row - 1, 2)) And listmanholes.get_TextMatrix(row, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 2)) Then
								
                    ' makeC rewrites the typed text in the grid's format, and OldLevel is then
                    ' read back from the formatted text.
                    listmanholes.set_TextMatrix(row, 4, makeC((listmanholes.get_TextMatrix(row, 4))))
                    OldLevel = listmanholes.get_TextMatrix(row, 4)
                    If Keepslope Then
                        ' Upstream CuttoBack rule, repeated in every branch: with Keepslope set,
                        ' an interior upstream row (index above 1 and below sr) whose column 5 is
                        ' zero contributes its column 7 slope divided by 100; otherwise its column
                        ' 5 value is used. E.g. column 5 of 0 and column 7 of 1.5 give 0.015.
                        If (PortVal(listmanholes.get_TextMatrix(row - 1, 5)) = 0 And row - 1 > 1 And row - 1 < sr) Then
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row - 1, 7)) / 100
                        Else
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row - 1, 5))
                        End If
                    Else
                        CuttoBack = PortVal(listmanholes.get_TextMatrix(row - 1, 5))
                    End If
                    ' LowerValue is the upstream elevation raised by CuttoBack, the reference the
                    ' slope is measured from.
                    LowerValue = PortVal(listmanholes.get_TextMatrix(row - 1, 4)) + CuttoBack
                    b = PortVal(listmanholes.get_TextMatrix(row - 1, 2))
                    Ground = PortVal(listmanholes.get_TextMatrix(row, 2))
                    ' InverValue only matters when p is nonzero, where it shortens the run between
                    ' the two column 2 values.
                    InverValue = GetManholeSize(listmanholes.get_TextMatrix(row, 13))
                    If InverValue = -1 Then InverValue = 1
                    ' Equal column 2 values would make the p = 0 divisor zero, so the slope is
                    ' then left as it was. Example: upstream elevation 100 with CuttoBack 0.05
                    ' gives LowerValue 100.05; an edited elevation of 101.05 at 50 units further
                    ' gives (1.0 / 50) * 100 = 2 with p = 0, or about 2.04 with p nonzero and a
                    ' size of 1.
                    If Ground - b <> 0 Then
                        If p = 0 Then 'inside line
                            listmanholes.set_TextMatrix(row, 7, makestring(((OldLevel - LowerValue) / (Ground - b)) * 100))
                        Else
                            listmanholes.set_TextMatrix(row, 7, makestring(((OldLevel - LowerValue) / (Ground - b - InverValue)) * 100))
                        End If
                    End If
                End If
				
                ' Cover is column 15 minus the new elevation, e.g. 103.2 less 101.05 gives 2.15.
                If listmanholes.get_TextMatrix(row, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 4)) And listmanholes.get_TextMatrix(row, 15) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 15)) Then
                    If Keepslope Then
                        If (PortVal(listmanholes.get_TextMatrix(row, 5)) = 0 And row > 1 And row < sr) Then
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 7)) / 100
                        Else
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                        End If
                    Else
                        CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                    End If
                    listmanholes.set_TextMatrix(row, 6, makeC(CDbl(PortVal(listmanholes.get_TextMatrix(row, 15)) - PortVal(listmanholes.get_TextMatrix(row, 4)))))
                End If
				
                ' On any row but the last, the row below takes this row as its upstream row, so
                ' its column 7 slope is recomputed from the new elevation with the same formula.
                If row < listmanholes.Rows - 1 Then
                    If listmanholes.get_TextMatrix(row, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 4)) And listmanholes.get_TextMatrix(row, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 2)) And listmanholes.get_TextMatrix(row + 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row + 1, 4)) And listmanholes.get_TextMatrix(row + 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row + 1, 2)) Then
                        OldLevel = listmanholes.get_TextMatrix(row + 1, 4)
                        If Keepslope Then
                            If (PortVal(listmanholes.get_TextMatrix(row, 5)) = 0 And row > 1 And row < sr) Then
                                CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 7)) / 100
                            Else
                                CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                            End If
                        Else
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                        End If
                        LowerValue = PortVal(listmanholes.get_TextMatrix(row, 4)) + CuttoBack
                        b = PortVal(listmanholes.get_TextMatrix(row, 2))
                        Ground = PortVal(listmanholes.get_TextMatrix(row + 1, 2))
                        InverValue = GetManholeSize(listmanholes.get_TextMatrix(row, 13))
                        If InverValue = -1 Then InverValue = 1
                        If Ground - b <> 0 Then
                            If p = 0 Then 'inside line
                                listmanholes.set_TextMatrix(row + 1, 7, makestring(((OldLevel - LowerValue) / (Ground - b)) * 100))
                            Else
                                listmanholes.set_TextMatrix(row + 1, 7, makestring(((OldLevel - LowerValue) / (Ground - b - InverValue)) * 100))
                            End If
                        End If
                    End If
                End If
                'end col 4
            ElseIf listmanholes.col = 5 Then
                ' A column 5 edit is reformatted first; only a negative value changes the cover,
                ' which becomes column 15 minus elevation minus column 5, e.g. 105 - 100 - (-0.2)
                ' = 5.2.
                If listmanholes.get_TextMatrix(row, 5) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 5)) Then
                    listmanholes.set_TextMatrix(row, 5, makeC(listmanholes.get_TextMatrix(row, 5)))
                    If listmanholes.get_TextMatrix(row, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 4)) And listmanholes.get_TextMatrix(row, 15) <> "" Then
                        If IsNumeric(listmanholes.get_TextMatrix(row, 15)) Then
                            If PortVal(listmanholes.get_TextMatrix(row, 5)) < 0 Then
                                listmanholes.set_TextMatrix(row, 6, makeC(CDbl(PortVal(listmanholes.get_TextMatrix(row, 15)) - PortVal(listmanholes.get_TextMatrix(row, 4)) - PortVal(listmanholes.get_TextMatrix(row, 5)))))
                            End If
                        End If
                    End If
                    ' The new column 5 value shifts LowerValue for the row below, so that row's
                    ' slope is recomputed.
                    If row < listmanholes.Rows - 1 Then
                        If listmanholes.get_TextMatrix(row, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 4)) And listmanholes.get_TextMatrix(row, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 2)) And listmanholes.get_TextMatrix(row + 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row + 1, 4)) And listmanholes.get_TextMatrix(row + 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row + 1, 2)) Then
                            OldLevel = listmanholes.get_TextMatrix(row + 1, 4)
                            If Keepslope Then
                                If (PortVal(listmanholes.get_TextMatrix(row, 5)) = 0 And row > 1 And row < sr) Then
                                    CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 7)) / 100
                                Else
                                    CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                                End If
                            Else
                                CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                            End If
                            LowerValue = PortVal(listmanholes.get_TextMatrix(row, 4)) + CuttoBack
                            b = PortVal(listmanholes.get_TextMatrix(row, 2))
                            Ground = PortVal(listmanholes.get_TextMatrix(row + 1, 2))
                            InverValue = GetManholeSize(listmanholes.get_TextMatrix(row, 13))
                            If InverValue = -1 Then InverValue = 1
                            If Ground - b <> 0 Then
                                If p = 0 Then 'inside line
                                    listmanholes.set_TextMatrix(row + 1, 7, makestring(((OldLevel - LowerValue) / (Ground - b)) * 100))
                                Else
                                    listmanholes.set_TextMatrix(row + 1, 7, makestring(((OldLevel - LowerValue) / (Ground - b - InverValue)) * 100))
                                End If
                            End If
                        End If
                    End If
                End If
                'end col 5
            ElseIf listmanholes.col = 7 Then
                ' The typed slope is reformatted first, so the value read into slope is the
                ' formatted one.
                If listmanholes.get_TextMatrix(row, 7) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 7)) Then
                    listmanholes.set_TextMatrix(row, 7, makestring(CDbl(listmanholes.get_TextMatrix(row, 7))))
                End If
                ' The slope is turned into an elevation: z is the rise over the run between the
                ' column 2 values (less the manhole size when p is nonzero) and is added to
                ' LowerValue. E.g. LowerValue 100.05, slope 2 and a run of 50 give z = 1 and
                ' elevation 101.05. Nothing is divided, so a zero run just gives z = 0.
                If listmanholes.get_TextMatrix(row - 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row - 1, 2)) And listmanholes.get_TextMatrix(row, 7) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 7)) And listmanholes.get_TextMatrix(row, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 2)) And listmanholes.get_TextMatrix(row - 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row - 1, 4)) Then
                    b = PortVal(listmanholes.get_TextMatrix(row - 1, 2))
                    Ground = PortVal(listmanholes.get_TextMatrix(row, 2))
                    If Keepslope Then
                        If (PortVal(listmanholes.get_TextMatrix(row - 1, 5)) = 0 And row - 1 > 1 And row - 1 < sr) Then
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row - 1, 7)) / 100
                        Else
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row - 1, 5))
                        End If
                    Else
                        CuttoBack = PortVal(listmanholes.get_TextMatrix(row - 1, 5))
                    End If
                    LowerValue = PortVal(listmanholes.get_TextMatrix(row - 1, 4)) + CuttoBack
                    slope = PortVal(listmanholes.get_TextMatrix(row, 7))
                    InverValue = GetManholeSize(listmanholes.get_TextMatrix(row, 13))
                    If InverValue = -1 Then InverValue = 1
                    If p = 0 Then 'inside line
                        z = ((slope) * (Ground - b)) / 100
                    Else
                        z = ((slope) * (Ground - b - InverValue)) / 100
                    End If
                    Elevation = z + LowerValue
                    listmanholes.set_TextMatrix(row, 4, makeC(CDbl(Elevation)))
                    ' Cover then follows the new elevation as column 15 minus column 4.
                    If listmanholes.get_TextMatrix(row, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 4)) And listmanholes.get_TextMatrix(row, 15) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 15)) Then
                        CuttoBack = 0
                        If Keepslope Then
                            If (PortVal(listmanholes.get_TextMatrix(row, 5)) = 0 And row > 1 And row < sr) Then
                                CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 7)) / 100
                            End If
                        Else
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                        End If
                        listmanholes.set_TextMatrix(row, 6, makeC(CDbl(PortVal(listmanholes.get_TextMatrix(row, 15)) - PortVal(listmanholes.get_TextMatrix(row, 4)))))
                    End If
                End If
                'end col 7
            ElseIf listmanholes.col = 6 Then 'cover
                ' A cover edit fixes the elevation as column 15 minus the cover, e.g. 103.2 - 2.15
                ' = 101.05, and then recomputes this row's slope from the row above as in the
                ' elevation branch.
                If listmanholes.get_TextMatrix(row, 6) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 6)) And listmanholes.get_TextMatrix(row, 15) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 15)) Then
                    listmanholes.set_TextMatrix(row, 6, makeC(listmanholes.get_TextMatrix(row, 6)))
                    Ground = PortVal(listmanholes.get_TextMatrix(row, 15))
                    cover = CDbl(PortVal(listmanholes.get_TextMatrix(row, 6)))
                    If Keepslope Then
                        If (PortVal(listmanholes.get_TextMatrix(row, 5)) = 0 And row > 1 And row < sr) Then
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 7)) / 100
                        Else
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                        End If
                    Else
                        CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                    End If
                    OldLevel = CDbl(Ground - cover)
                    ' The slope below uses OldLevel directly rather than reading column 4 back.
                    listmanholes.set_TextMatrix(row, 4, makeC(CDbl(OldLevel)))
                    If Keepslope Then
                        If (PortVal(listmanholes.get_TextMatrix(row - 1, 5)) = 0 And row - 1 > 1 And row - 1 < sr) Then
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row - 1, 7)) / 100
                        Else
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row - 1, 5))
                        End If
                    Else
                        CuttoBack = PortVal(listmanholes.get_TextMatrix(row - 1, 5))
                    End If
                    LowerValue = PortVal(listmanholes.get_TextMatrix(row - 1, 4)) + CuttoBack
                    b = PortVal(listmanholes.get_TextMatrix(row - 1, 2))
                    Ground = PortVal(listmanholes.get_TextMatrix(row, 2))
                    InverValue = GetManholeSize(listmanholes.get_TextMatrix(row, 13))
                    If InverValue = -1 Then InverValue = 1
                    If Ground - b <> 0 Then
                        If p = 0 Then 'inside line
                            listmanholes.set_TextMatrix(row, 7, makestring(((OldLevel - LowerValue) / (Ground - b)) * 100))
                        Else
                            listmanholes.set_TextMatrix(row, 7, makestring(((OldLevel - LowerValue) / (Ground - b - InverValue)) * 100))
                        End If
                    End If
                End If
				
                ' Converting is called for this row when the row above has no cover text and this
                ' row now has a numeric cover.
                If listmanholes.get_TextMatrix(row - 1, 6) = "" And listmanholes.get_TextMatrix(row, 6) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 6)) Then
                    Converting(CShort(row))
                End If
				
                ' As in the other branches, the row below is re-sloped against this row's
                ' elevation.
                If row < listmanholes.Rows - 1 Then
                    If listmanholes.get_TextMatrix(row, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 4)) And listmanholes.get_TextMatrix(row, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 2)) And listmanholes.get_TextMatrix(row + 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row + 1, 4)) And listmanholes.get_TextMatrix(row + 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(row + 1, 2)) Then
                        OldLevel = CDbl(listmanholes.get_TextMatrix(row + 1, 4))
                        If Keepslope Then
                            If (PortVal(listmanholes.get_TextMatrix(row, 5)) = 0 And row > 1 And row < sr) Then
                                CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 7)) / 100
                            Else
                                CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                            End If
                        Else
                            CuttoBack = PortVal(listmanholes.get_TextMatrix(row, 5))
                        End If
                        LowerValue = PortVal(listmanholes.get_TextMatrix(row, 4)) + CuttoBack
                        b = PortVal(listmanholes.get_TextMatrix(row, 2))
                        Ground = PortVal(listmanholes.get_TextMatrix(row + 1, 2))
                        InverValue = GetManholeSize(listmanholes.get_TextMatrix(row, 13))
                        If InverValue = -1 Then InverValue = 1
                        If Ground - b <> 0 Then
                            If p = 0 Then 'inside line
                                listmanholes.set_TextMatrix(row + 1, 7, makestring(((OldLevel - LowerValue) / (Ground - b)) * 100))
                            Else
                                listmanholes.set_TextMatrix(row + 1, 7, makestring(((OldLevel - LowerValue) / (Ground - b - InverValue)) * 100))
                            End If
                        End If
                    End If
                End If
            End If
			
            ' After an elevation edit at row 3 or below, the nearest row above with numeric
            ' elevation and column 2 is looked for; any rows skipped on the way lack a numeric
            ' value in one of those columns.
            If listmanholes.col = 4 And listmanholes.get_TextMatrix(row, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(row, 4)) And row - 1 > 1 Then
                lastmanhole = -1
                ' The upward scan stops at the first qualifying row; if it passes row 1 without
                ' one, lastmanhole stays -1 and nothing is spread.
                For k = row - 1 To 1 Step -1
                    If listmanholes.get_TextMatrix(k, 4) = "" And listmanholes.get_TextMatrix(k, 7) <> "" Then previnver = k
                    If listmanholes.get_TextMatrix(k, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(k, 4)) And listmanholes.get_TextMatrix(k, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(k, 2)) Then
                        lastmanhole = k : Exit For
                    End If
                Next k
                ' Runs only when at least one row lies between that row and the edited one; a
                ' single slope i is then spread across the whole span.
                If lastmanhole <> row - 1 And lastmanhole <> -1 Then
                    OldLevel = PortVal(listmanholes.get_TextMatrix(row, 4))
                    Ground = PortVal(listmanholes.get_TextMatrix(row, 2))
                    slope = 0
                    ' Here the Keepslope rule tests lastmanhole against 1 and sr by inequality,
                    ' not by range, and the result goes into slope rather than CuttoBack.
                    If Keepslope And lastmanhole <> sr And lastmanhole <> 1 Then
                        If PortVal(listmanholes.get_TextMatrix(lastmanhole, 5)) = 0 Then
                            slope = PortVal(listmanholes.get_TextMatrix(lastmanhole, 7)) / 100
                        Else
                            slope = PortVal(listmanholes.get_TextMatrix(lastmanhole, 5))
                        End If
                    Else
                        slope = PortVal(listmanholes.get_TextMatrix(lastmanhole, 5))
                    End If
                    LowerValue = PortVal(listmanholes.get_TextMatrix(lastmanhole, 4)) + slope
                    b = PortVal(listmanholes.get_TextMatrix(lastmanhole, 2))
                    InverValue = GetManholeSize(listmanholes.get_TextMatrix(row, 13))
                    If InverValue = -1 Then InverValue = 1
                    
                    If p = 0 Then 'inside line
                        ' i uses the same percentage formula as the two-row case but over the full
                        ' span. E.g. upstream elevation 100 at distance 0 with CuttoBack 0, and
                        ' the edited elevation 102 at 100, give i = 2.
                        i = ((OldLevel - LowerValue) / (Ground - b)) * 100
                    Else
                        i = ((OldLevel - LowerValue) / (Ground - b - InverValue)) * 100
                    End If
                    ' Every row from lastmanhole + 1 to the edited row gets slope i. Rows with
                    ' numeric column 2 also get an elevation, a recomputed slope and a cover, and
                    ' then become the reference: LowerValue moves to that elevation plus the row's
                    ' own CuttoBack and b to its column 2. With the example above, a middle row at
                    ' 40 gets 100.8; a nonzero CuttoBack there raises every later elevation, the
                    ' edited row's included.
                    For n = lastmanhole + 1 To row
                        listmanholes.set_TextMatrix(n, 7, makestring(i))
                        If listmanholes.get_TextMatrix(n, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(n, 2)) Then
                            Ground = PortVal(listmanholes.get_TextMatrix(n, 2))
                            'redo elevation
                            InverValue = GetManholeSize(listmanholes.get_TextMatrix(row, 13))
                            If InverValue = -1 Then InverValue = 1
                            
                            ' The manhole size is taken from the edited row's column 13 for every
                            ' row n, not from row n itself.
                            If p = 0 Then 'inside line
                                Elevation = (i / 100) * (Ground - b) + LowerValue
                            Else
                                Elevation = (i / 100) * (Ground - b - InverValue) + LowerValue
                            End If
                            listmanholes.set_TextMatrix(n, 4, makeC(Elevation))
                            InverValue = GetManholeSize(listmanholes.get_TextMatrix(row, 13))
                            If InverValue = -1 Then InverValue = 1
                            'slope
                            If p = 0 Then 'inside line
                                If Ground - b <> 0 Then listmanholes.set_TextMatrix(n, 7, makestring(((Elevation - LowerValue) / (Ground - b)) * 100))
                            Else
                                If Ground - b - InverValue <> 0 Then listmanholes.set_TextMatrix(n, 7, makestring(((Elevation - LowerValue) / (Ground - b - InverValue)) * 100))
                            End If
                            
                            ' This CuttoBack choice has no row-range test: with Keepslope, a zero
                            ' column 5 always falls back to column 7 divided by 100.
                            slope = 0
                            If Keepslope Then
                                If PortVal(listmanholes.get_TextMatrix(n, 5)) = 0 Then
                                    slope = PortVal(listmanholes.get_TextMatrix(n, 7)) / 100
                                Else
                                    slope = PortVal(listmanholes.get_TextMatrix(n, 5))
                                End If
                            Else
                                slope = PortVal(listmanholes.get_TextMatrix(n, 5))
                            End If
                            'cover
                            If listmanholes.get_TextMatrix(n, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(n, 4)) And listmanholes.get_TextMatrix(n, 15) <> "" And IsNumeric(listmanholes.get_TextMatrix(n, 15)) Then
                                ' Cover here is written with makestring, where the other branches
                                ' use makeC.
                                listmanholes.set_TextMatrix(n, 6, makestring(PortVal(listmanholes.get_TextMatrix(n, 15)) - PortVal(listmanholes.get_TextMatrix(n, 4))))
                            End If
                            LowerValue = Elevation + slope
                            b = PortVal(listmanholes.get_TextMatrix(n, 2))
                        End If
                    Next n
                End If
            End If
			
        Next row
		
        ' For pipe types other than 2, columns 2 and 3 are kept consistent for the current row
        ' only, not the whole selection: column 2 is cumulative and column 3 is the difference
        ' from the row above.
        If CurPipeType <> 2 Then
            If listmanholes.row > 0 And IsNumeric(listmanholes.get_TextMatrix(listmanholes.row - 1, 2)) Then
                ' Editing column 3 sets column 2 to the row above plus that length, e.g. 120 + 30
                ' = 150; the next row's column 3 is then redone, e.g. 200 - 150 = 50.
                If listmanholes.col = 3 And listmanholes.get_TextMatrix(listmanholes.row, 3) <> "" And IsNumeric(listmanholes.get_TextMatrix(listmanholes.row, 3)) Then
                    listmanholes.set_TextMatrix(listmanholes.row, 3, makestring(CDbl(listmanholes.get_TextMatrix(listmanholes.row, 3))))
                    listmanholes.set_TextMatrix(listmanholes.row, 2, makestring(PortVal(listmanholes.get_TextMatrix(listmanholes.row - 1, 2)) + PortVal(listmanholes.get_TextMatrix(listmanholes.row, 3))))
                    If listmanholes.row <> listmanholes.Rows - 1 Then
                        n = listmanholes.row + 1
                        If listmanholes.get_TextMatrix(n, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(n, 2)) And listmanholes.get_TextMatrix(n - 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(n - 1, 2)) Then
                            listmanholes.set_TextMatrix(n, 3, makestring(PortVal(listmanholes.get_TextMatrix(n, 2)) - PortVal(listmanholes.get_TextMatrix(n - 1, 2))))
                        End If
                    End If
                ElseIf listmanholes.col = 2 And listmanholes.get_TextMatrix(listmanholes.row, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(listmanholes.row, 2)) And IsNumeric(listmanholes.get_TextMatrix(listmanholes.row - 1, 2)) Then
                    ' Editing column 2 gives column 3 as the difference from the row above, and
                    ' the next row's column 3 is refreshed the same way.
                    listmanholes.set_TextMatrix(listmanholes.row, 2, makestring(CDbl(listmanholes.get_TextMatrix(listmanholes.row, 2))))
                    listmanholes.set_TextMatrix(listmanholes.row, 3, makestring(PortVal(listmanholes.get_TextMatrix(listmanholes.row, 2)) - PortVal(listmanholes.get_TextMatrix(listmanholes.row - 1, 2))))
                    If listmanholes.row <> listmanholes.Rows - 1 Then
                        n = listmanholes.row + 1
                        If listmanholes.get_TextMatrix(n, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(n, 2)) And listmanholes.get_TextMatrix(n - 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(n - 1, 2)) Then
                            listmanholes.set_TextMatrix(n, 3, makestring(PortVal(listmanholes.get_TextMatrix(n, 2)) - PortVal(listmanholes.get_TextMatrix(n - 1, 2))))
                        End If
                    End If
                End If
            End If
        End If
		
        ' Each Keep block needs a nonzero cellselect and sets it to 0 when it acts, so at most one
        ' of them acts per call. Here a changed cover in row cellselect adds the same change to
        ' every later non-empty cover, e.g. 1.5 changed to 1.8 adds 0.3 to each row below.
        If param.Keep And cellselect <> 0 And listmanholes.get_TextMatrix(cellselect, 6) <> "" Then
            If CDbl(listmanholes.get_TextMatrix(cellselect, 6)) <> cellselectvalue Then
                If listmanholes.col = 6 Then
                    For n = cellselect To listmanholes.Rows - 2
                        If listmanholes.get_TextMatrix(n + 1, 6) <> "" Then
                            listmanholes.set_TextMatrix(n + 1, 6, makeC(CDbl(listmanholes.get_TextMatrix(n + 1, 6)) + (CDbl(listmanholes.get_TextMatrix(cellselect, 6)) - cellselectvalue)))
                        End If
                    Next n
                    updates = True
                    lastmanhole = cellselect
                    cellselect = 0
                End If
            End If
        End If
        ' At this point updates can only have been set by the cover block, and lastmanhole holds
        ' the row whose cover changed.
        If param.Keep And updates = True Then
            pipes.RecalcManholes(lastmanhole, listmanholes.Rows, 6, 0)
        End If
		
        ' A slope change is handed on only when row 1 has no slope text; unlike the other two
        ' blocks, no cover is adjusted here first.
        If param.Keep And cellselect <> 0 And listmanholes.get_TextMatrix(cellselect, 7) <> "" Then
            If listmanholes.get_TextMatrix(1, 7) = "" Then
                If CDbl(listmanholes.get_TextMatrix(cellselect, 7)) <> cellselectvalue Then
                    If listmanholes.col = 7 Then 'slope
                        updates = True
                        lastmanhole = cellselect
                        cellselect = 0
                        pipes.RecalcManholes(lastmanhole, listmanholes.Rows, 7, 0)
                    End If
                End If
            End If
        End If
		
        ' A changed column 5 value lowers every later non-empty cover by the change, e.g. 0 raised
        ' to 0.1 subtracts 0.1 from each, before RecalcManholes is called with column 5.
        If param.Keep And cellselect <> 0 And listmanholes.get_TextMatrix(cellselect, 5) <> "" Then
            If CDbl(listmanholes.get_TextMatrix(cellselect, 5)) <> cellselectvalue Then
                If listmanholes.col = 5 Then
                    For n = cellselect To listmanholes.Rows - 2
                        If listmanholes.get_TextMatrix(n + 1, 6) <> "" Then listmanholes.set_TextMatrix(n + 1, 6, makeC(CDbl(listmanholes.get_TextMatrix(n + 1, 6)) - (CDbl(listmanholes.get_TextMatrix(cellselect, 5)) - cellselectvalue)))
                    Next n
                    updates = True
                    lastmanhole = cellselect
                    cellselect = 0
                    pipes.RecalcManholes(lastmanhole, listmanholes.Rows, 5, 0)
                End If
            End If
        End If
		
        ' Resetting here stops the next cell leave from comparing against a stale value. After an
        ' error the same reset is done at L0.
        cellselectvalue = 0 : cellselect = 0
L0: 
		' After an error the message is shown and the selection state is reset; the cells may
		' still be partly updated.
		If Err.Number <> 0 Then
			MsgBox(Err.Description)
			cellselectvalue = 0 : cellselect = 0
		End If
		Err.Clear()
    End Sub
End Class
