' Event handlers of the sections form. The insert-row menu handlers keep every section grid at its
' fixed size, with the left side in rows 1..40, the centre in row 41 and the right side in rows
' 42..81. The two layer combo boxes check each other so that when both sides show the same type
' they never show the same layer. The right combo's change handler picks which grid appears on the
' right for the chosen type and layer, saves and loads its slopes, and fills it for the current
' station. The toolbar handlers dispatch by item name to the form's operations.
Option Compare Text
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports AXDXFINPro51


Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form
#Region "SDF"

	''' <summary>
	''' A blank row inserted on the left removes row 1, the outermost left, before adding the blank
	''' at the cursor, so the grid keeps its row count. Example: at row 38, old rows 2..38 move out
	''' to 1..37, the blank lands at 38, and rows 39..81 stay where they were. On the right, row 81
	''' is removed instead, and at row 45 old rows 45..80 move out to 46..81. Row 41, the centre, is
	''' refused.
	''' </summary>
	Private Sub Exist_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Exist.mnuInsertRowEvent
		Try

			' y keeps the cursor row so it can be set back after the rows move.
			Dim x, y As Short
			Dim G = Exist
			' Redraw is off while the row is removed and added, and it is turned back on after the
			' cursor is restored.
			G.Redraw = False
			y = G.Row
			If G.Row <= 40 Then
				x = G.Row
				G.RemoveItem(1)
				G.AddItem("", x)
				Fillnums()
			ElseIf G.Row >= 42 Then
				x = G.Row
				G.RemoveItem(81)
				G.AddItem("", x)
				Fillnums()
			ElseIf G.Row = 41 Then
				MsgBox("A New row cannot be inserted on segment '0'.", vbExclamation, AppVerName)
			End If


			G.Row = y

			G.Redraw = True


			G = Nothing
		Catch ex As Exception


		End Try

	End Sub

	''' <summary>
	''' Same rule as Exist_mnuInsertRowEvent, applied to the ExistInsert grid.
	''' </summary>
	Private Sub ExistInsert_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles ExistInsert.mnuInsertRowEvent
		Try
			Dim x, y As Short
			Dim g = ExistInsert
			g.Redraw = False

			y = g.Row
			If g.Row <= 40 Then
				x = g.Row
				g.RemoveItem(1)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row >= 42 Then
				x = g.Row
				g.RemoveItem(81)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row = 41 Then
				MsgBox("A New row cannot be inserted on segment '0'.", vbExclamation, AppVerName)
			End If


			g.Row = y

			g.Redraw = True
			g = Nothing
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Same rule, applied to the ExistInsertR grid.
	''' </summary>
	Private Sub ExistInsertR_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles ExistInsertR.mnuInsertRowEvent
		Try
			Dim x, y As Short
			Dim g = ExistInsertR
			g.Redraw = False

			y = g.Row
			If g.Row <= 40 Then
				x = g.Row
				g.RemoveItem(1)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row >= 42 Then
				x = g.Row
				g.RemoveItem(81)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row = 41 Then
				MsgBox("A New row cannot be inserted on segment '0'.", vbExclamation, AppVerName)
			End If
			g.Row = y
			g.Redraw = True
			g = Nothing
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Same rule for Pavement, but Redraw is not switched off or back on here.
	''' </summary>
	Private Sub Pavement_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Pavement.mnuInsertRowEvent
		Try
			Dim x, y As Short
			Dim g = Pavement

			y = g.Row
			If g.Row <= 40 Then
				x = g.Row
				g.RemoveItem(1)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row >= 42 Then
				x = g.Row
				g.RemoveItem(81)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row = 41 Then
				MsgBox("A New row cannot be inserted on segment '0'.", vbExclamation, AppVerName)
			End If


			g.Row = y


			g = Nothing
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' The saved row is held in yy, a variable outside this method, not a local; StructInsertR's
	''' handler uses it too.
	''' </summary>
	Private Sub StructInsert_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles StructInsert.mnuInsertRowEvent
		Try
			Dim x As Short
			Dim g = StructInsert
			g.Redraw = False
			yy = g.Row
			If g.Row <= 40 Then
				x = g.Row
				g.RemoveItem(1)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row >= 42 Then
				x = g.Row
				g.RemoveItem(81)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row = 41 Then
				MsgBox("A New row cannot be inserted on segment '0'.", vbExclamation, AppVerName)
			End If


			g.Row = yy

			g.Redraw = True


			g = Nothing
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Same rule for StructInsertR, again saving the cursor row in the shared yy.
	''' </summary>
	Private Sub StructInsertR_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles StructInsertR.mnuInsertRowEvent
		Try
			Dim x As Short
			Dim g = StructInsertR
			g.Redraw = False
			yy = g.Row
			If g.Row <= 40 Then
				x = g.Row
				g.RemoveItem(1)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row >= 42 Then
				x = g.Row
				g.RemoveItem(81)
				g.AddItem("", x)
				Fillnums()

			ElseIf g.Row = 41 Then
				MsgBox("A New row cannot be inserted on segment '0'.", vbExclamation, AppVerName)
			End If


			g.Row = yy

			g.Redraw = True


			g = Nothing
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Same rule for TpDes; here the grid is renumbered by FillNums1 instead of Fillnums.
	''' </summary>
	Private Sub TpDes_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TpDes.mnuInsertRowEvent
		Try
			Dim x, y As Short
			Dim g = TpDes
			g.Redraw = False
			y = g.Row
			If g.Row <= 40 Then
				x = g.Row
				g.RemoveItem(1)
				g.AddItem("", x)
				FillNums1()

			ElseIf g.Row >= 42 Then
				x = g.Row
				g.RemoveItem(81)
				g.AddItem("", x)
				FillNums1()

			ElseIf g.Row = 41 Then
				MsgBox("A New row cannot be inserted on segment '0'.", vbExclamation, AppVerName)
			End If


			g.Row = y

			g.Redraw = True


			g = Nothing
		Catch ex As Exception
		End Try
	End Sub


	''' <summary>
	''' Same rule for TpStruc, also renumbered by FillNums1.
	''' </summary>
	Private Sub TpStruc_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles TpStruc.mnuInsertRowEvent
		Try
			Dim x, y As Short
			Dim g = TpStruc
			g.Redraw = False
			y = g.Row
			If g.Row <= 40 Then
				x = g.Row
				g.RemoveItem(1)
				g.AddItem("", x)
				FillNums1()

			ElseIf g.Row >= 42 Then
				x = g.Row
				g.RemoveItem(81)
				g.AddItem("", x)
				FillNums1()

			ElseIf g.Row = 41 Then
				MsgBox("A New row cannot be inserted on segment '0'.", vbExclamation, AppVerName)
			End If


			g.Row = y

			g.Redraw = True


			g = Nothing
		Catch ex As Exception
		End Try
	End Sub

#End Region
#Region "cmbInsertLayersL_Validating"



	''' <summary>
	''' This check applies only when both sides show the same type. If the new left layer equals the
	''' right one and differs from the last accepted left index, the change is cancelled and the old
	''' index is restored. If it equals the last accepted index, the left layer steps to the next
	''' item, or to the previous one at the end of the list. If the right combo has a single item,
	''' both sides are reset instead.
	''' </summary>
	Private Sub cmbInsertLayersL_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cmbInsertLayersL.Validating
		' Cancel is copied so it can be written back to e once, at EventExitSub.
		Dim Cancel As Boolean = e.Cancel
		On Error GoTo err1

		Dim CratL As Object = cmbInsertLayersL.SelectedIndex

		If Me.LeftT.SelectedIndex = Me.RightT.SelectedIndex Then

			If Me.cmbInsertLayersR.Items.Count > 1 Then

				Select Case Me.cmbInsertLayersR.SelectedIndex
					Case CratL
						If CratL <> ClickInsertL Then
							Cancel = True
							cmbInsertLayersL.SelectedIndex = ClickInsertL
						Else


							If ClickInsertL < cmbInsertLayersL.Items.Count - 1 Then
								cmbInsertLayersL.SelectedIndex = ClickInsertL + 1
							ElseIf (ClickInsertL - 1) >= 0 Then
								cmbInsertLayersL.SelectedIndex = ClickInsertL - 1
							End If
						End If
				End Select

			Else
				' The right combo is set to index 0, and the left type moves to the type after the
				' right one, wrapping through Mod, so the two sides show different types.
				ClickInsertL = 0
				cmbInsertLayersR.SelectedIndex = ClickInsertL
				LeftT.SelectedIndex = (RightT.SelectedIndex + 1) Mod LeftT.Items.Count
			End If


		End If

		' ClickInsertL stores the accepted index; the next check compares against it to tell a new
		' user choice from a repeat.
		ClickInsertL = cmbInsertLayersL.SelectedIndex

		GoTo EventExitSub

err1:
		' On error 380 the right combo returns to 0 and the left type steps past the right type,
		' this time without Mod. Any other error resumes at the next line.
		If Err.Number = 380 Then
			ClickInsertL = 0
			Me.cmbInsertLayersR.SelectedIndex = ClickInsertL
			LeftT.SelectedIndex = RightT.SelectedIndex + 1
		Else
			Resume Next
		End If
EventExitSub:
		e.Cancel = Cancel
	End Sub


#End Region
#Region "cmbInsertLayersR_SelectedIndexChanged"

	''' <summary>
	''' The right tab's type (0 ground, 1 design, 2 structure) chooses the grid. Index 0 of the
	''' layer combo shows the main grid on the right. Any other index shows that layer's insert grid
	''' at the right position, and the main grid stays visible only when the left side shows the
	''' same type's main layer.
	''' </summary>
	Private Sub cmbInsertLayersR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbInsertLayersR.SelectedIndexChanged
		Dim X1 As Object

		On Error GoTo er
		' The validation runs here first, so the same-layer rule already holds when the grid is
		' chosen.
		cmbInsertLayersR_Validating(cmbInsertLayersR, New System.ComponentModel.CancelEventArgs(False))
		Select Case Me.RightT.SelectedIndex
			Case 0 'exist 
				If cmbInsertLayersR.SelectedIndex <> 0 Then
					If LeftT.SelectedIndex = 0 And cmbInsertLayersL.SelectedIndex = 0 Then
						Exist.Visible = True
					Else : Exist.Visible = False
					End If
					ExistInsertR.Top = Exist.Top
					ExistInsertR.Left = Butto2 + swidth * 0.66

					ExistLayerSRR.Left = Butto2 + 0.66 * swidth
					ExistLayerSLR.Left = Butto2 + 0.66 * swidth
					' SlopeStrip takes its colour from AllLayers(9) directly; other names are
					' searched for in AllLayers.
					If GetItemString(Me.cmbInsertLayersR, Me.cmbInsertLayersR.SelectedIndex) = "SlopeStrip" Then
						ColorLayerR.BackColor = ColorTranslator.FromOle(AllLayers(9).layercolor)
					Else
						' This loop does not stop at the first match, so the last layer with that
						' name sets the colour.
						For i As Short = 0 To 30
							If AllLayers(i).LayerName = GetItemString(Me.cmbInsertLayersR, Me.cmbInsertLayersR.SelectedIndex) Then
								ColorLayerR.BackColor = ColorTranslator.FromOle(AllLayers(i).layercolor)
							End If
						Next i
					End If
					ExistInsertR.TopRow = 38
					ExistInsertR.Visible = True
					ExistInsertR.Redraw = True
					ExistInsertR.BringToFront()

					' The slopes on screen are saved for the station under the previous right
					' layer's name before the new layer's slopes are loaded. Reversing the order
					' would lose the edits.
					If PreLayerNameR <> "" Then
						getSlopeLayerScreen(SlopeExistL, 1)
						With station2
							PutSlopeLayerE(SlopeExistL, .Text, PreLayerNameR)
						End With
						PreLayerNameR = GetItemString(Me.cmbInsertLayersR, Me.cmbInsertLayersR.SelectedIndex)
					Else : PreLayerNameR = GetItemString(Me.cmbInsertLayersR, Me.cmbInsertLayersR.SelectedIndex)
					End If
					ExistLayerSRR.Visible = True
					ExistLayerSLR.Visible = True
					With station2
						GetSlopeLayerE(SlopeExistL, .Text, GetItemString(Me.cmbInsertLayersR, Me.cmbInsertLayersR.SelectedIndex))
					End With

					PutSlopeLayerScreen(SlopeExistL, 1)
					ColorLayerR.Visible = True
					ExistInsert.BringToFront()
					X1 = ExistInsertR
				Else
					ExistLayerSRR.Visible = False
					ExistLayerSLR.Visible = False
					ExistInsertR.Visible = False
					PreLayerNameR = ""
					ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.GL)
					ColorLayerR.Visible = True
					Exist.Left = Butto2 + 0.66 * swidth
					Exist.Visible = True
					Exist.Redraw = True
				End If
			Case 1 'design 
				If cmbInsertLayersR.SelectedIndex <> 0 Then
					If LeftT.SelectedIndex = 1 And cmbInsertLayersL.SelectedIndex = 0 Then
						Basin.Visible = True
						LeftSl1.Visible = True
						RightSl1.Visible = True
					Else
						Basin.Visible = False
						LeftSl1.Visible = False
						RightSl1.Visible = False
					End If

					ColorLayerR.Visible = True
					DesInsertR.Top = Basin.Top
					DesInsertR.Left = Butto2 + swidth * 0.66
					DesInsertR.TopRow = 38
					' The design search, like the structure search below, looks only at slots
					' 1..10 and stops at the first name that matches.
					For i As Short = 1 To 10
						If AllDesignLayers(i).LayerName = GetItemString(Me.cmbInsertLayersR, Me.cmbInsertLayersR.SelectedIndex) Then
							ColorLayerR.BackColor = ColorTranslator.FromOle(AllDesignLayers(i).layercolor)
							Exit For
						End If
					Next i
					DesInsertR.Visible = True
					DesInsertR.Redraw = True
					DesInsertR.BringToFront()

					' X1 is set only where a layer other than the main one is chosen, which is the
					' same case the loading step below requires.
					X1 = DesInsertR
				Else
					DesInsertR.Visible = False
					LeftSl1.Left = Butto2 + 0.66 * swidth
					RightSl1.Left = Butto2 + 0.66 * swidth
					Basin.Left = Butto2 + swidth * 0.66
					ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.DL)
					ColorLayerR.Visible = True
					Basin.Visible = True
					Basin.Redraw = True
					LeftSl1.Visible = True
					RightSl1.Visible = True
				End If
			Case 2 'structure 
				If cmbInsertLayersR.SelectedIndex <> 0 Then
					If LeftT.SelectedIndex = 2 And cmbInsertLayersL.SelectedIndex = 0 Then
						Structure_Renamed.Visible = True
						LeftSl2.Visible = True
						RightSl2.Visible = True
					Else
						Structure_Renamed.Visible = False
						LeftSl2.Visible = False
						RightSl2.Visible = False
					End If
					For i As Short = 1 To 10
						If AllStructureLayers(i).LayerName = GetItemString(Me.cmbInsertLayersR, Me.cmbInsertLayersR.SelectedIndex) Then
							ColorLayerR.BackColor = ColorTranslator.FromOle(AllStructureLayers(i).layercolor)
							Exit For
						End If
					Next i
					ColorLayerR.Visible = True
					StructInsertR.Top = Structure_Renamed.Top
					StructInsertR.Left = Butto2 + swidth * 0.66
					StructInsertR.TopRow = 38
					StructInsertR.Visible = True
					StructInsertR.Redraw = True
					StructInsertR.BringToFront()
					X1 = StructInsertR
				Else
					StructInsertR.Visible = False
					LeftSl2.Left = Butto2 + 0.66 * swidth
					RightSl2.Left = Butto2 + 0.66 * swidth
					Structure_Renamed.Left = Butto2 + swidth * 0.66
					ColorLayerR.BackColor = ColorTranslator.FromOle(Color8.sl)
					ColorLayerR.Visible = True
					Structure_Renamed.Visible = True
					Structure_Renamed.Redraw = True
					LeftSl2.Visible = True
					RightSl2.Visible = True
				End If
		End Select
		' When a station is entered, the chosen layer grid is filled for it. For design and
		' structure layers its slopes are then recomputed and the grid is redrawn.
		If station2.Text <> "" Then
			If Me.cmbInsertLayersR.SelectedIndex <> 0 And Me.cmbInsertLayersR.SelectedIndex <> -1 Then
				GetSectLayers(Globalvalue, X1, station2.Text, cmbInsertLayersR.Text, Me.RightT.SelectedIndex)
			End If
			If Me.cmbInsertLayersR.SelectedIndex <> 0 And Me.cmbInsertLayersR.SelectedIndex <> -1 And Me.RightT.SelectedIndex <> 0 Then
				Select Case Me.RightT.SelectedIndex
					Case 1
						updateallslopes(DesInsertR)
						updatebyslope(DesInsertR, False)
						DesInsertR.Redraw = True
					Case 2
						updateallslopes(StructInsertR)
						updatebyslope(StructInsertR, False)
						StructInsertR.Redraw = True
				End Select
			End If
		End If
		Exit Sub
er:
		' Any error skips to the next statement, so the rest of the layout work still runs.
		Resume Next
	End Sub

#End Region
#Region "cmbInsertLayersR_Validating"


	''' <summary>
	''' This mirrors cmbInsertLayersL_Validating with the sides swapped, using ClickInsertR and
	''' moving RightT.
	''' </summary>
	Private Sub cmbInsertLayersR_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles cmbInsertLayersR.Validating

		Dim Cancel As Boolean = e.Cancel

		On Error GoTo err1

		Dim CratR As Object = cmbInsertLayersR.SelectedIndex

		If Me.RightT.SelectedIndex = Me.LeftT.SelectedIndex Then

			If Me.cmbInsertLayersL.Items.Count > 1 Then

				Select Case Me.cmbInsertLayersL.SelectedIndex
					Case CratR
						If CratR <> ClickInsertR Then
							Cancel = True
							cmbInsertLayersR.SelectedIndex = ClickInsertR
						Else


							If ClickInsertR < cmbInsertLayersR.Items.Count - 1 Then
								cmbInsertLayersR.SelectedIndex = ClickInsertR + 1

							ElseIf (ClickInsertR - 1) >= 0 Then
								cmbInsertLayersR.SelectedIndex = ClickInsertR - 1
							End If
						End If
				End Select

			Else
				ClickInsertR = 0
				cmbInsertLayersR.SelectedIndex = ClickInsertR
				' The right type moves to the one after the left type, wrapping through Mod.
				RightT.SelectedIndex = (LeftT.SelectedIndex + 1) Mod RightT.Items.Count
			End If

		End If

		ClickInsertR = cmbInsertLayersR.SelectedIndex

		GoTo EventExitSub

err1:
		If Err.Number = 380 Then
			ClickInsertR = 0
			Me.cmbInsertLayersR.SelectedIndex = ClickInsertR
			RightT.SelectedIndex = LeftT.SelectedIndex + 1
		Else
			Resume Next
		End If
EventExitSub:
		e.Cancel = Cancel
	End Sub

#End Region
#Region "CostLayer_Click"

	''' <summary>
	''' This handler is empty, so clicking cmbLayersName does nothing here.
	''' </summary>
	Private Sub CostLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLayersName.Click

	End Sub

#End Region
#Region "Toolbar3_ItemClicked"
	''' <summary>
	''' Items not listed below do nothing.
	''' </summary>
	Private Sub Toolbar3_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Toolbar3.ItemClicked
		Select Case e.ClickedItem.Name
			Case "openb"
				LoadFromEx()
			Case "Saveb"
				SaveEx()
			Case "Eraseb"
				EraseEx()
			Case "EraseAll"
				EraseAllEx()
			Case "Copyb"
				CopyEx()
			Case "Paste"
				PastEx()
			Case "SuperEleb"
				' This shows the form RoadSuper without waiting for it to close.
				RoadSuper.Show()
			Case "Extract"
				ExtractEx()
			Case "layout"
				' Sender1 is set before the layout form opens as a modal dialog.
				Sender1 = "roadsl"
				Dim RoadLayout_frm1 As New RoadLayout_frm
				RoadLayout_frm1.ShowDialog()
			Case "Status"
				' Here the status form is shown through RoadExtractSTAT itself, without waiting
				' for it to close. ToolStrip3 instead opens a new instance as a modal dialog.
				Walls2.SenderOfStatOption = 0
				RoadExtractSTAT.Show()
		End Select
	End Sub
#End Region
#Region "ToolStrip3_ItemClicked"
	Private Sub ToolStrip3_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip3.ItemClicked
		Select Case e.ClickedItem.Name
			Case "Extractb"
				ExtractEx()
			Case "layoutb"
				Sender1 = "roadsl"
				Dim RoadLayout_frm1 As New RoadLayout_frm
				RoadLayout_frm1.ShowDialog()
			Case "Statusb"
				Walls2.SenderOfStatOption = 0
				Dim RoadExtractSTAT1 As New RoadExtractSTAT
				RoadExtractSTAT1.ShowDialog()
		End Select
	End Sub
#End Region
#Region "Toolbar1_ItemClicked"
	Private Sub Toolbar1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles Toolbar1.ItemClicked
		' With Resume Next, a failing action goes straight on to the next statement instead of
		' raising an error.
		On Error Resume Next
		Select Case e.ClickedItem.Name
			Case "TopoClear"
				' SenderOfCross chooses the target; values other than 1 and 2 do nothing.
				Select Case SenderOfCross
					Case 1
						TopoCLEAR111()
					Case 2
						ClearExStruc()
				End Select

			Case "Get1"
				Get11()
			Case "Get2"
				Get22()
			Case "Copy_button1"
				Select Case SenderOfCross
					Case 1
						Copy_button11()
					Case 2
						CopyExStruc()
				End Select

			Case "Paste_button"
				Select Case SenderOfCross
					Case 1
						Paste_button11()

					Case 2
						PastExStruc()
				End Select
			Case "Slopes"
				' Only the design (1) and structure (2) tabs set SlopeSender. For any other tab it
				' keeps its earlier value when the slopes form opens.
				Select Case LeftT.SelectedIndex
					Case 1
						SlopeSender = 1
					Case 2
						SlopeSender = 2
				End Select
				SlopesStrDes.Show()
		End Select
	End Sub
#End Region
End Class
