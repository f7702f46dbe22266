' Pastes copied road-section data back into the RoadSection form for the current section.
' ROADS.WhichTable first supplies the table key HH, the section-part name eh and the grid g, then
' the section is flagged as updated both in the database and in SectionsList. With no insert-layer
' entry chosen, eh decides which controls are refilled from the ROADS copy buffers, and the result
' is saved through ROADS.writetoDB. With an entry chosen, the LeftT tab picks one of three insert
' grids, which is filled and then passed to RoadSectLayers to store and reload that station's
' layers.
Option Compare Text
Imports XtremeSuiteControls
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form
	Public Sub Paste_button11()
		Dim c As Object
		Dim i, h, g As Object
		Dim eh As String
		Dim HH As String
        Dim n As Short
		' HH, eh and g are all read later: eh drives the Select Case, HH picks the extra grid
		' columns and slope boxes, and g is the grid in the Case Else path.
		ROADS.WhichTable(HH, eh, g)
        ROADS.FLAG10 = True
        ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
        ' Column 15 of the current SectionsList row reflects the update flag that was just saved
        ' for ROADS.CurrentSect.
        SectionsList.TextMatrix(SectionsList.row, 15) = True
		' Index -1 (nothing selected) is handled like index 0, so both take the section-part paste
		' path and never reach the layer grids.
		If cmbInsertLayersL.SelectedIndex = 0 Or cmbInsertLayersL.SelectedIndex = -1 Then
			' Under Option Compare Text these comparisons already ignore case, so the UCase calls
			' do not change the result, and the plain "BERMA" and "BESIDE ROAD" labels also match
			' eh in any casing.
			Select Case UCase(eh)
				Case UCase("left ditch")
					LR.Text = makestring(ROADS.ditch9.Leftditch.slopeL, False)
					LL.Text = makestring(ROADS.ditch9.Leftditch.slopeR, False)
					WidL.Text = makestring(ROADS.ditch9.Leftditch.bottom, False)
					FrSecEdL.Text = makestring(ROADS.ditch9.Leftditch.Depedg, False)
					DepthLC.Text = makestring(ROADS.ditch9.Leftditch.DepC, False)
					DepthLF.Text = makestring(ROADS.ditch9.Leftditch.DepF, False)
					SrLC.Text = makestring(ROADS.ditch9.Leftditch.SLC, False)
					SrLF.Text = makestring(ROADS.ditch9.Leftditch.SLF, False)
					SlLC.Text = makestring(ROADS.ditch9.Leftditch.SRC, False)
					SlLF.Text = makestring(ROADS.ditch9.Leftditch.SRF, False)
					DisL1.Text = makestring(ROADS.ditch9.Leftditch.Dist, False)
                    DisL.Text = makestring(ROADS.ditch9.Leftditch.dist1, False)
                    DLF.Text = makestring(ROADS.ditch9.Leftditch.DistlF, False)
                    DisLF.Text = makestring(ROADS.ditch9.Leftditch.DistF, False)
					' Stored flags are numbers: only 1 checks the box, and any other value, 0
					' included, leaves it unchecked.
					If ROADS.ditch9.Leftditch.freeze = 1 Then
						ChbFl.CheckState = System.Windows.Forms.CheckState.Checked
					Else
						ChbFl.CheckState = System.Windows.Forms.CheckState.Unchecked
					End If
					If ROADS.ditch9.Leftditch.CheckEx = 1 Then
						ChGrL.CheckState = System.Windows.Forms.CheckState.Checked
					Else
						ChGrL.CheckState = System.Windows.Forms.CheckState.Unchecked
					End If
					' Each stored 1/other value chooses one of two option buttons, so DepFfrom,
					' start_Renamed and end_Renamed each pick between a pair.
					If ROADS.ditch9.Leftditch.DepFfrom = 1 Then
						OptSideL.Checked = True
					Else
						OptEdgeL.Checked = True
					End If
					If ROADS.ditch9.Leftditch.start_Renamed = 1 Then
						OptFrDesL.Checked = True
					Else
						OptFrStL.Checked = True
					End If
					If ROADS.ditch9.Leftditch.end_Renamed = 1 Then
						OptAtDesL.Checked = True
					Else
						OptAtStL.Checked = True
					End If
					OffsL.Text = makestring(ROADS.ditch9.Leftditch.offs, False)
					DhL.Text = makestring(ROADS.ditch9.Leftditch.dH, False)
					' UpdateDitchl runs only after every left-ditch control holds the pasted
					' values.
					ROADS.UpdateDitchl()
				Case UCase("right ditch")
					' The right-side controls are filled from the same ditch9.Leftditch record
					' that the left case reads.
					RL.Text = makestring(ROADS.ditch9.Leftditch.slopeL, False)
					RR.Text = makestring(ROADS.ditch9.Leftditch.slopeR, False)
					WidR.Text = makestring(ROADS.ditch9.Leftditch.bottom, False)
					FrSecEdR.Text = makestring(ROADS.ditch9.Leftditch.Depedg, False)
					DepthRC.Text = makestring(ROADS.ditch9.Leftditch.DepC, False)
					DepthRF.Text = makestring(ROADS.ditch9.Leftditch.DepF, False)
					SlRC.Text = makestring(ROADS.ditch9.Leftditch.SLC, False)
					SlRF.Text = makestring(ROADS.ditch9.Leftditch.SLF, False)
					SrRC.Text = makestring(ROADS.ditch9.Leftditch.SRC, False)
					SrRF.Text = makestring(ROADS.ditch9.Leftditch.SRF, False)
					DisR.Text = makestring(ROADS.ditch9.Leftditch.Dist, False)
                    DisR1.Text = makestring(ROADS.ditch9.Leftditch.dist1, False)
                    DisRF.Text = makestring(ROADS.ditch9.Leftditch.DistlF, False)
                    DRF.Text = makestring(ROADS.ditch9.Leftditch.DistF, False)
					If ROADS.ditch9.Leftditch.freeze = 1 Then
						ChbFr.CheckState = System.Windows.Forms.CheckState.Checked
					Else
						ChbFr.CheckState = System.Windows.Forms.CheckState.Unchecked
					End If
					If ROADS.ditch9.Leftditch.CheckEx = 1 Then
						ChGrR.CheckState = System.Windows.Forms.CheckState.Checked
					Else
						ChGrR.CheckState = System.Windows.Forms.CheckState.Unchecked
					End If
					If ROADS.ditch9.Leftditch.DepFfrom = 1 Then
						OptSideR.Checked = True
					Else
						OptEdgeR.Checked = True
					End If
					If ROADS.ditch9.Leftditch.start_Renamed = 1 Then
						OptFrDesR.Checked = True
					Else
						OptFrStR.Checked = True
					End If
					If ROADS.ditch9.Leftditch.end_Renamed = 1 Then
						OptAtDesR.Checked = True
					Else
						OptAtStR.Checked = True
					End If
					OffsR.Text = makestring(ROADS.ditch9.Leftditch.offs, False)
					DhR.Text = makestring(ROADS.ditch9.Leftditch.dH, False)
					ROADS.UpdateDitchR()
				Case "BERMA"
					' Berma5(1..12) fill columns 1 to 3 of rows 2, 3, 5 and 6 in row order, and
					' rows 1 and 4 are left as they are; for example, Berma5(7) lands in row 5,
					' column 1.
					With Berma1
						.row = 2
						.col = 1
						.Text = ROADS.Berma5(1)
						.row = 2
						.col = 2
						.Text = ROADS.Berma5(2)
						.row = 2
						.col = 3
						.Text = ROADS.Berma5(3)
						.row = 3
						.col = 1
						.Text = ROADS.Berma5(4)
						.row = 3
						.col = 2
						.Text = ROADS.Berma5(5)
						.row = 3
						.col = 3
						.Text = ROADS.Berma5(6)
						.row = 5
						.col = 1
						.Text = ROADS.Berma5(7)
						.row = 5
						.col = 2
						.Text = ROADS.Berma5(8)
						.row = 5
						.col = 3
						.Text = ROADS.Berma5(9)
						.row = 6
						.col = 1
						.Text = ROADS.Berma5(10)
						.row = 6
						.col = 2
						.Text = ROADS.Berma5(11)
						.row = 6
						.col = 3
						.Text = ROADS.Berma5(12)
					End With
				Case "BESIDE ROAD"
					' Be2 entry k=1..4 goes to rows 2, 3, 5 and 6, with distance, width, height
					' and slope in columns 1 to 4.
					With Beside1
						.row = 2
						.col = 1
						.Text = ROADS.Be2.Bdist(1)
						.col = 2
						.Text = ROADS.Be2.Bwidth(1)
						.col = 3
						.Text = ROADS.Be2.Bheight(1)
						.col = 4
						.Text = ROADS.Be2.Bslope(1)
						.row = 3
						.col = 1
						.Text = ROADS.Be2.Bdist(2)
						.col = 2
						.Text = ROADS.Be2.Bwidth(2)
						.col = 3
						.Text = ROADS.Be2.Bheight(2)
						.col = 4
						.Text = ROADS.Be2.Bslope(2)
						.row = 5
						.col = 1
						.Text = ROADS.Be2.Bdist(3)
						.col = 2
						.Text = ROADS.Be2.Bwidth(3)
						.col = 3
						.Text = ROADS.Be2.Bheight(3)
						.col = 4
						.Text = ROADS.Be2.Bslope(3)
						.row = 6
						.col = 1
						.Text = ROADS.Be2.Bdist(4)
						.col = 2
						.Text = ROADS.Be2.Bwidth(4)
						.col = 3
						.Text = ROADS.Be2.Bheight(4)
						.col = 4
						.Text = ROADS.Be2.Bslope(4)
					End With
				Case UCase("SideSlopes by road height")
					With SideSlope
						' h starts at 1 to skip header row 0, so the grid's current row count
						' decides how many CopyVar entries are pasted.
						For h = 1 To SideSlope.Rows - 1
							.row = h
							.TextMatrix(h, 0) = ROADS.CopyVar.height1(h)
							.TextMatrix(h, 1) = ROADS.CopyVar.Lslope1(h)
							.TextMatrix(h, 2) = ROADS.CopyVar.Lslope2(h)
							.TextMatrix(h, 3) = ROADS.CopyVar.Rslope1(h)
							.TextMatrix(h, 4) = ROADS.CopyVar.Rslope2(h)
						Next h
					End With
				' Uses the same 12-cell layout as the berm grid: rows 2, 3, 5 and 6 by columns 1
				' to 3.
				Case UCase(UCase("Changing SideSlopes"))
					With EdgeSlopes
						.row = 2
						.col = 1
						.Text = ROADS.EdgeSlopes5(1)
						.row = 2
						.col = 2
						.Text = ROADS.EdgeSlopes5(2)
						.row = 2
						.col = 3
						.Text = ROADS.EdgeSlopes5(3)
						.row = 3
						.col = 1
						.Text = ROADS.EdgeSlopes5(4)
						.row = 3
						.col = 2
						.Text = ROADS.EdgeSlopes5(5)
						.row = 3
						.col = 3
						.Text = ROADS.EdgeSlopes5(6)
						.row = 5
						.col = 1
						.Text = ROADS.EdgeSlopes5(7)
						.row = 5
						.col = 2
						.Text = ROADS.EdgeSlopes5(8)
						.row = 5
						.col = 3
						.Text = ROADS.EdgeSlopes5(9)
						.row = 6
						.col = 1
						.Text = ROADS.EdgeSlopes5(10)
						.row = 6
						.col = 2
						.Text = ROADS.EdgeSlopes5(11)
						.row = 6
						.col = 3
						.Text = ROADS.EdgeSlopes5(12)
					End With
				Case UCase("References")
					' References and land development are redrawn by ROADS helpers from their own
					' copy buffers.
					ROADS.PutUtilSCREEN(ROADS.CopyUtil)
				Case UCase("land development")
					ROADS.PutLandSCREEN(ROADS.CopyDev)
				Case Else
					' Dropping to 1 row and then growing to 82 clears every data row and leaves 81
					' empty ones under the header before they are refilled.
					g.rows = 1
					g.rows = 82
					g.TopRow = 38
					ROADS.Fillnums5(g)
					' n starts at 0, so row c reads index c-1: row 1 uses st11(0) and row 81 uses
					' st11(80).
					For c = 1 To g.rows - 1
						g.row = c
						' A blank station skips the row, except index 40 (grid row 41), which
						' falls through so its cover, list and layer columns are still written
						' even when its station is empty.
						If ROADS.st11(n) = "" And n <> 40 Then GoTo lstnextb
						g.col = 1
						If Not ROADS.st11(n) = "" Then
							' Language 2 keeps the text through makeC and ConvertPoint, while
							' other languages also pass the value through MyCsng.
							If MODULE11.language = 2 Then
								g.Text = GlobalStringFunctions.ConvertPoint(GlobalStringFunctions.makeC(ROADS.st11(n)))
								g.col = 2
								g.Text = GlobalStringFunctions.makeC(GlobalStringFunctions.ConvertPoint(ROADS.el1(n)))
							Else
								g.Text = MODULE11.MyCsng(GlobalStringFunctions.ConvertPoint(GlobalStringFunctions.makeC(ROADS.st11(n))))
								g.col = 2
								g.Text = GlobalStringFunctions.makeC(MODULE11.MyCsng(GlobalStringFunctions.ConvertPoint(ROADS.el1(n))))
							End If
						End If
						' Columns 4 and 5 are filled only for basin1 and structure1, and column 9
						' only for structure1.
						If HH = "basin1" Or HH = "structure1" Then
							g.col = 4
							g.Text = ROADS.COVEr5(n)
							g.col = 5
							g.Text = ROADS.List5(n)
						End If
						If HH = "structure1" Then
							g.col = 9
							g.Text = ROADS.LayerT(n)
						End If
lstnextb:
						' n also advances on skipped rows through the label, so n stays equal to
						' c-1.
						n = n + 1
					Next c
					' Slope3(0..3) fill cut left, fill left, cut right and fill right, before
					' updateallslopes runs on the refilled grid.
					Select Case HH
						Case "basin1"
							CutLeft1.Text = ROADS.Slope3(0)
							FillLeft1.Text = ROADS.Slope3(1)
							CutRight1.Text = ROADS.Slope3(2)
							FillRight1.Text = ROADS.Slope3(3)
							ROADS.updateallslopes(g)
							g.TopRow = 38
							g.Redraw = True
							' The stored closure values are assigned directly as CheckState, so 0
							' gives unchecked and 1 gives checked.
							Closure.CheckState = ROADS.CopyClosure.left_Renamed
							ClosureR.CheckState = ROADS.CopyClosure.right_Renamed
						Case "structure1"
							CutLeft2.Text = ROADS.Slope3(0)
							FillLeft2.Text = ROADS.Slope3(1)
							CutRight2.Text = ROADS.Slope3(2)
							FillRight2.Text = ROADS.Slope3(3)
							ROADS.updateallslopes(g)
							g.TopRow = 38
							g.Redraw = True
					End Select
			End Select
			' Only this path saves through writetoDB and then returns, while the layer path below
			' saves through RoadSectLayers.
			ROADS.writetoDB()
			Exit Sub
		End If
		n = 0
		' Tab 0 fills ExistInsert, tab 1 DesInsert and tab 2 StructInsert, and i keeps the filled
		' grid for the RoadSectLayers calls.
		Select Case LeftT.SelectedIndex
			Case 0
				ExistInsert.Rows = 1
				ExistInsert.Rows = 82
				ExistInsert.TopRow = 38
				ROADS.Fillnums5(ExistInsert)
				For c = 1 To ExistInsert.Rows - 1
					ExistInsert.row = c
					' The same rule applies as in the Case Else path: blank stations are skipped
					' except index 40, and n tracks c-1.
					If ROADS.st11(n) = "" And n <> 40 Then GoTo lastb
					ExistInsert.col = 1
					If Not ROADS.st11(n) = "" Then
						If MODULE11.language = 2 Then
							ExistInsert.Text = GlobalStringFunctions.ConvertPoint(GlobalStringFunctions.makeC(ROADS.st11(n)))
							ExistInsert.col = 2
							ExistInsert.Text = GlobalStringFunctions.makeC(GlobalStringFunctions.ConvertPoint(ROADS.el1(n)))
						Else
							' Unlike the Case Else path, this branch for languages other than 2
							' uses MyCsng and makeC without ConvertPoint.
							ExistInsert.Text = GlobalStringFunctions.makeC(MODULE11.MyCsng(ROADS.st11(n)))
							ExistInsert.col = 2
							ExistInsert.Text = GlobalStringFunctions.makeC(MODULE11.MyCsng(ROADS.el1(n)))
						End If
					End If
lastb:
					n = n + 1
				Next c
				ExistInsert.Redraw = True
				' Only the existing-layer tab copies Slope3 into the four slope text boxes.
				txtCL.Text = makestring(ROADS.Slope3(0), False)
				txtFL.Text = makestring(ROADS.Slope3(1), False)
				txtRC.Text = makestring(ROADS.Slope3(2), False)
				txtRF.Text = makestring(ROADS.Slope3(3), False)
                i = ExistInsert
            Case 1
                DesInsert.Rows = 1
                DesInsert.Rows = 82
                DesInsert.TopRow = 38
                ROADS.Fillnums5(DesInsert)
                For c = 1 To DesInsert.Rows - 1
                    DesInsert.row = c
                    ' Design rows follow the same skip rule and index mapping as the
                    ' existing-layer grid.
                    If ROADS.st11(n) = "" And n <> 40 Then GoTo last
                    DesInsert.col = 1
                    If Not ROADS.st11(n) = "" Then
                        If MODULE11.language = 2 Then
                            DesInsert.Text = GlobalStringFunctions.ConvertPoint(GlobalStringFunctions.makeC(ROADS.st11(n)))
                            DesInsert.col = 2
                            DesInsert.Text = GlobalStringFunctions.makeC(GlobalStringFunctions.ConvertPoint(ROADS.el1(n)))
                        Else
                            DesInsert.Text = GlobalStringFunctions.makeC(MODULE11.MyCsng(ROADS.st11(n)))
                            DesInsert.col = 2
                            DesInsert.Text = GlobalStringFunctions.makeC(MODULE11.MyCsng(ROADS.el1(n)))
                        End If
                    End If
last:
                    n = n + 1
                Next c
                DesInsert.Redraw = True

                i = DesInsert
            Case 2
                StructInsert.Rows = 1
                StructInsert.Rows = 82
                StructInsert.TopRow = 38
                ROADS.Fillnums5(StructInsert)
                For c = 1 To StructInsert.Rows - 1
                    StructInsert.row = c
                    ' Structure rows follow the same skip rule and index mapping as well.
                    If ROADS.st11(n) = "" And n <> 40 Then GoTo last1
                    StructInsert.col = 1
                    If Not ROADS.st11(n) = "" Then
                        If MODULE11.language = 2 Then
                            StructInsert.Text = GlobalStringFunctions.ConvertPoint(GlobalStringFunctions.makeC(ROADS.st11(n)))
                            StructInsert.col = 2
                            StructInsert.Text = GlobalStringFunctions.makeC(GlobalStringFunctions.ConvertPoint(ROADS.el1(n)))
                        Else
                            StructInsert.Text = GlobalStringFunctions.makeC(MODULE11.MyCsng(ROADS.st11(n)))
                            StructInsert.col = 2
                            StructInsert.Text = GlobalStringFunctions.makeC(MODULE11.MyCsng(ROADS.el1(n)))
                        End If
                    End If
last1:
                    n = n + 1
                Next c
                StructInsert.Redraw = True

                i = StructInsert
        End Select
        ' The filled grid is stored for the global section, the station2 text, the text of the
        ' chosen layer item and the tab index, and GetSectLayers then reloads it with exactly the
        ' same arguments, so the put must come first.
        RoadSectLayers.PutSectLayers(ROADS.Globalvalue, i, station2.Text, VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex), LeftT.SelectedIndex)
        RoadSectLayers.GetSectLayers(ROADS.Globalvalue, i, station2.Text, VB6.GetItemString(cmbInsertLayersL, cmbInsertLayersL.SelectedIndex), LeftT.SelectedIndex)
    End Sub
End Class
