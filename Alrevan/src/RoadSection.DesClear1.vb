' After the user confirms, clears the data of one part of a road cross-section and then saves. The
' layer combo sets the scope: index 0 or -1 means the whole table of the tab chosen in RightT, and
' any other index means one inserted layer. Only the whole-section path deletes rows from the
' database, matched by station. Each tab case resets its grids or blanks its fields, and layer
' grids are reloaded through PutSectLayers. Fillnums and then writetoDB run for every confirmed
' clear, and errors are shown in a message box.
Option Compare Text

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Class RoadSection
Inherits System.Windows.Forms.Form

	Public Sub DesClear1()
		' des holds the message box answer, and ii and jj are late-bound loop counters.
		Dim des1, des, rowlast, ii, jj As Object
		Dim which As String
		Dim tablname As String
		' Both arrays have 81 elements (0 to 80) and are only passed to FillDes in the ditch
		' cases.
		Dim numarray(80) As Single
        Dim mumarray(80) As Single
        Dim ffff As GeneralParameters.Parameters
        ' Any runtime error jumps to the handler, which reports it and leaves, so a failed delete,
        ' grid reset or layer load does not reach the save.
        On Error GoTo Err_Renamed
        ' Of the parameters read into ffff, only lang is used here, to translate the warning text.
        GlobalParams.generalParam.readparameters(ffff)

		' Indexes 0 and -1 both mean the whole section. In the single-layer branch tablname stays
		' empty, but the delete below runs only on the whole-section path.
		If cmbInsertLayersR.SelectedIndex <> 0 And (cmbInsertLayersR.SelectedIndex <> -1) Then
			which = VB6.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex)
		Else
			' WhichTable2 supplies the table name and the label used in the warning, and rowlast
			' is not read afterwards.
			WhichTable2(tablname, which, rowlast)
		End If
		
		' Choosing Cancel skips every step below and changes nothing.
		des = MsgBox(convertstring("About to erase current  section's", ffff.lang) & "  " & which & "  data  !! ", MsgBoxStyle.OkCancel, convertstring("warning", ffff.lang))
		If des = MsgBoxResult.Ok Then
			Dim tabl As String
			tabl = Globalvalue & tablname
			'''checking
			If station2.Text <> "" And ((cmbInsertLayersR.SelectedIndex = 0) Or (cmbInsertLayersR.SelectedIndex = -1)) Then db.Execute("delete * from  " & tabl & " where trim(st)= '" & Replace(Trim(station2.Text), "'", "''") & "'")
			Select Case RightT.SelectedIndex
				'''checking
				Case 0 'existing
					If cmbInsertLayersR.SelectedIndex <> 0 And (cmbInsertLayersR.SelectedIndex <> -1) Then
						' Setting Rows to 1 drops all data rows, and setting it to 82 regrows
						' blank ones. TopRow 38 scrolls the view before the selected layer is
						' reloaded for this station.
						ExistInsertR.Rows = 1
						ExistInsertR.Rows = 82
						ExistInsertR.TopRow = 38
                        PutSectLayers(Globalvalue, ExistInsertR, station2.Text, VB6.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), CShort(RightT.SelectedIndex))


					Else
						Exist.Rows = 1
						Exist.Rows = 82
						Exist.TopRow = 38
					End If
				Case 1 'demolition
					If cmbInsertLayersR.SelectedIndex <> 0 And (cmbInsertLayersR.SelectedIndex <> -1) Then
						DesInsertR.Rows = 1
						DesInsertR.Rows = 82
						DesInsertR.TopRow = 38
                        PutSectLayers(Globalvalue, DesInsertR, station2.Text, VB6.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), CShort(RightT.SelectedIndex))

					Else
						' A whole demolition clear blanks Basin and then reloads DesInsertR once
						' for each layer item from index 1. Index 0 is skipped because it is the
						' whole-section entry, and the grid is reset before each load.
						Basin.Rows = 1
						Basin.Rows = 82
						Basin.TopRow = 38
						For jj = 1 To cmbInsertLayersR.Items.Count - 1
							DesInsertR.Rows = 1
							DesInsertR.Rows = 82
							DesInsertR.TopRow = 38
                            PutSectLayers(Globalvalue, DesInsertR, station2.Text, VB6.GetItemString(cmbInsertLayersR, jj), CShort(RightT.SelectedIndex))


						Next jj
						CutLeft1.Text = ""
						FillLeft1.Text = ""
						CutRight1.Text = ""
						FillRight1.Text = ""
					End If
				Case 2 'Structures
					If cmbInsertLayersR.SelectedIndex <> 0 And (cmbInsertLayersR.SelectedIndex <> -1) Then
						StructInsertR.Rows = 1
						StructInsertR.Rows = 82
						StructInsertR.TopRow = 38
                        PutSectLayers(Globalvalue, StructInsertR, station2.Text, VB6.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), CShort(RightT.SelectedIndex))


					Else
						Structure_Renamed.Rows = 1
						Structure_Renamed.Rows = 82
						Structure_Renamed.TopRow = 38
						For jj = 1 To cmbInsertLayersR.Items.Count - 1
							StructInsertR.Rows = 1
							StructInsertR.Rows = 82
							StructInsertR.TopRow = 38
                            PutSectLayers(Globalvalue, StructInsertR, station2.Text, VB6.GetItemString(cmbInsertLayersR, jj), CShort(RightT.SelectedIndex))


						Next jj
						CutLeft2.Text = ""
						CutRight2.Text = ""
						FillLeft2.Text = ""
						FillRight2.Text = ""
					End If
				Case 3 'left Dich
					LL.Text = ""
					LR.Text = ""
					WidL.Text = ""
					DisL.Text = ""
					DisL1.Text = ""
					DisLF.Text = ""
					DepthLC.Text = ""
					DepthLF.Text = ""
					DhL.Text = ""
					OffsL.Text = ""
					SlLC.Text = ""
					SlLF.Text = ""
					SrLC.Text = ""
					SrLF.Text = ""
					FrSecEdL.Text = ""
					DLF.Text = ""
					' FillDes runs for indexes 1, 2, 3, 5, 79, 78, 77 and 75 with the same arrays
					' and grids. ChangeLDitchInCross then flags the left ditch as changed.
					FillDes(mumarray, numarray, 1, Basin, Structure_Renamed)
					FillDes(mumarray, numarray, 2, Basin, Structure_Renamed)
					FillDes(mumarray, numarray, 3, Basin, Structure_Renamed)
					FillDes(mumarray, numarray, 5, Basin, Structure_Renamed)
					FillDes(mumarray, numarray, 79, Basin, Structure_Renamed)
					FillDes(mumarray, numarray, 78, Basin, Structure_Renamed)
					FillDes(mumarray, numarray, 77, Basin, Structure_Renamed)
					FillDes(mumarray, numarray, 75, Basin, Structure_Renamed)
					ChangeLDitchInCross = True
				Case 4 'right Dich
					RL.Text = ""
					RR.Text = ""
					WidR.Text = ""
					DisR.Text = ""
					DisR1.Text = ""
					DisRF.Text = ""
					DepthRC.Text = ""
					DepthRF.Text = ""
					DhR.Text = ""
					OffsR.Text = ""
					SlRC.Text = ""
					SlRF.Text = ""
					SrRC.Text = ""
					SrRF.Text = ""
					FrSecEdR.Text = ""
					DRF.Text = ""
                    ' This mirrors the left ditch case and sets ChangeRDitchInCross instead.
                    FillDes(mumarray, numarray, 1, Basin, Structure_Renamed)
                    FillDes(mumarray, numarray, 2, Basin, Structure_Renamed)
                    FillDes(mumarray, numarray, 3, Basin, Structure_Renamed)
                    FillDes(mumarray, numarray, 5, Basin, Structure_Renamed)
                    FillDes(mumarray, numarray, 79, Basin, Structure_Renamed)
                    FillDes(mumarray, numarray, 78, Basin, Structure_Renamed)
                    FillDes(mumarray, numarray, 77, Basin, Structure_Renamed)
                    FillDes(mumarray, numarray, 75, Basin, Structure_Renamed)
                    ChangeRDitchInCross = True
				Case 5 'berma
					' Only rows 2, 3, 5 and 6, columns 1 to 3, are blanked, so rows 1 and 4 keep
					' their contents.
					Berma1.row = 2
					For ii = 1 To 3
						Berma1.col = ii
						Berma1.Text = ""
					Next ii
					Berma1.row = 3
					For ii = 1 To 3
						Berma1.col = ii
						Berma1.Text = ""
					Next ii
					Berma1.row = 5
					For ii = 1 To 3
						Berma1.col = ii
						Berma1.Text = ""
					Next ii
					Berma1.row = 6
					For ii = 1 To 3
						Berma1.col = ii
						Berma1.Text = ""
					Next ii
				Case 6 'slopes
					' Shrinking the grid to one row and regrowing it blanks the data rows: 5 for
					' slopes here and 7 for the next case.
					SideSlope.Rows = 1
					SideSlope.Rows = 6
				Case 7 'ÕÐÔín
					Util.Rows = 1
					Util.Rows = 8
				Case 8 'separation model
					' Only rows 1 to 3 in columns 1 and 2 are cleared.
					Land.TextMatrix(1, 1) = ""
					Land.TextMatrix(1, 2) = ""
					Land.TextMatrix(2, 1) = ""
					Land.TextMatrix(2, 2) = ""
					Land.TextMatrix(3, 1) = ""
					Land.TextMatrix(3, 2) = ""
				Case 9 'ÅðëéäÞìùìéí
					' This follows the berm pattern, but with columns 1 to 4.
					Beside1.row = 2
					For ii = 1 To 4
						Beside1.col = ii
						Beside1.Text = ""
					Next ii
					Beside1.row = 3
					For ii = 1 To 4
						Beside1.col = ii
						Beside1.Text = ""
					Next ii
					Beside1.row = 5
					For ii = 1 To 4
						Beside1.col = ii
						Beside1.Text = ""
					Next ii
					Beside1.row = 6
					For ii = 1 To 4
						Beside1.col = ii
						Beside1.Text = ""
					Next ii
				Case 10
					' This uses the same rows and columns as the berm case.
					EdgeSlopes.row = 2
					For ii = 1 To 3
						EdgeSlopes.col = ii
						EdgeSlopes.Text = ""
					Next ii
					EdgeSlopes.row = 3
					For ii = 1 To 3
						EdgeSlopes.col = ii
						EdgeSlopes.Text = ""
					Next ii
					EdgeSlopes.row = 5
					For ii = 1 To 3
						EdgeSlopes.col = ii
						EdgeSlopes.Text = ""
					Next ii
					EdgeSlopes.row = 6
					For ii = 1 To 3
						EdgeSlopes.col = ii
						EdgeSlopes.Text = ""
					Next ii
			End Select
			' Fillnums runs before writetoDB even when RightT's index matches no case, so a save
			' still happens after the delete.
			Fillnums()
			Call writetoDB()
			' Redraw is switched back on for these grids after the clear.
			Basin.Redraw = True
			Structure_Renamed.Redraw = True
			Pavement.Redraw = True
			Exist.Redraw = True
			StructInsert.Redraw = True
			DesInsert.Redraw = True
			ExistInsert.Redraw = True
		End If
		Exit Sub
Err_Renamed: 
		'UPGRADE_NOTE: Object des1 may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		des1 = 0
		MsgBox(Err.Description, MsgBoxStyle.Critical)
	End Sub
End Class
