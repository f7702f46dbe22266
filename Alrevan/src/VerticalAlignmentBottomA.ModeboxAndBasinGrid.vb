' Handles a form's mode selector, an import of longitudinal points, and the editing events of the
' basin, existing and wall grids. Choosing mode 1, 2 or 3 reads the last point of the obd grid
' into Lastx1 and Lasty1, calls LastTopo and puts the picture's zoom into end-move mode. Mode 1
' also rebuilds the shared Station and ele arrays from the ObT grid. getsub shows a dialog, and
' the W22 value after it decides whether the imported points go into Topo or Design. Leaving the
' basin, existing or wall grid runs Fillnum10 on that grid and RoadsVAList.UpdateWall.
Option Strict Off
Option Explicit On
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports DXFINPro51.ZoomFunctionEnum
Partial Friend Class VerticalAlignmentBottomA
	Inherits System.Windows.Forms.Form


    Private Sub Modebox_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Modebox.MouseUp
        Dim j As Object
		
		' Dividing by the MouseButtons flag &H100000 maps Left, Right and Middle to 1, 2 and 4.
		Dim Button As Short = eventArgs.Button \ &H100000
		' Dividing by &H10000 likewise maps the Shift, Control and Alt key flags (&H10000,
		' &H20000, &H40000) to 1, 2 and 4.
		Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
		Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
		Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
		
		' Error 13 is a type mismatch, such as CSng on non-numeric cell text, and it resumes at
		' the next line so one bad cell does not stop the update. Any other error ends the handler
		' silently.
		On Error GoTo LocalError2
		If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox.SelectedIndex = 3 Then

			' The obd cursor is saved because the reads below move it, and it is restored after
			' ObT has been read.
			Dim ROW1, COl2 As Short
			ROW1 = obd.Row
			COl2 = obd.Col
			
			With obd
				If Insert5 = False Then 
					' On the last row of obd, column 0 goes into Lastx1. Column 1 goes into Lasty1
					' only when column 0 has text, and an empty column 1 leaves Lasty1 unchanged.
					.Row = .rows - 1
					.Col = 0
					If .Text <> "" Then
						Lastx1 = CSng(.Text)
						.Col = 1
                        If .Text <> "" Then Lasty1 = CSng(.Text)
                    Else
                        ' With rows = 2 the grid holds only rows 0 and 1, so both values are set
                        ' to the fixed -5000.55 rather than kept from before.
                        If .rows = 2 Then

                            Lastx1 = -5000.55
                            Lasty1 = -5000.55
                        End If
                    End If

					' LastTopo is called with obd on its last row and column 0.
					.Col = 0
					Call LastTopo
				End If
			End With
			
			If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox.SelectedIndex = 3 Then
				VerticalAlignmentPic.Pic.ZoomFunction = zmEndMove
			Else
				VerticalAlignmentPic.Pic.ZoomFunction = zmSwitch
				VerticalAlignmentPic.Pic.ZoomEnd()
				VerticalAlignmentPic.Pic.Refresh("strErr")
            End If

			With ObT
				If Modebox.SelectedIndex = 1 Then
					nele = 0
					.Row = 1
					' Column 1 is gathered as Station and column 2 as ele into 1-based arrays that
					' grow by one for each row with text in column 1. Rows with a blank column 1
					' are skipped, and nele ends as the count.
					For j = 1 To .rows
						.Col = 1
                        If .Text <> "" Then
                            nele += 1
                            ReDim Preserve Station(nele)
                            Station(nele) = CSng(.Text)
                            .Col = 2
                            ReDim Preserve ele(nele)
                            ele(nele) = CSng(.Text)
                        End If
                        If .Row + 1 < .rows Then .Row = .Row + 1
                    Next j
				End If
			End With
			
			With obd
                .Row = ROW1
                .Col = COl2
			End With
			If Modebox.SelectedIndex = 3 Then PaintROW(obd, 2, 0)
			
			With obd
				' The grid scrolls down one row when the restored row lies between 2 and the last
				' row and sits exactly seven rows below the top visible row. For example, Row 10
				' with TopRow 3 gives TopRow 4.
				If .Row <= .rows - 1 And .Row > 1 Then
					If .TopRow = .Row - 7 Then .TopRow = .TopRow + 1
				End If
			End With
		End If
		
		Exit Sub
LocalError2: 
		If Err.Number = 13 Then Resume Next
	End Sub
	
    Sub getsub(ByVal fileg As String, ByVal filecor As String, ByVal filetri As String)
        Dim j As Object
        Dim East() As Single
        Dim North() As Double
        Dim Chain() As Double
        Dim Superele() As Single

        Dim south() As Single
        Dim pcount As Short
        Dim string1() As String
        Dim nele As Short
        Dim mystring As String
        Dim LK As Integer
        Dim myX() As Single
        Dim myy() As Single
        Dim flagt As Short

        On Error GoTo err1

        Cursor.Current = Cursors.Default

        With New RoadWich

            .Longs.bringtofront()

            ' The dialog's list starts on entry 0 when filetri ends in "tri" in any letter case,
            ' for example "ROAD.TRI", and on entry 1 otherwise.
            If UCase(Strings.Right(filetri, 3)) = UCase("tri") Then
                .Longs.SelectedIndex = 0
            Else
                .Longs.SelectedIndex = 1
            End If
            .ShowDialog()

        End With
        ' A W22 of -55 after the dialog ends the import before any data is read.
        If W22 = -55 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor

        Call Me.Refresh
        ' When Globalvalue is empty, the road list's selection handler is invoked before
        ' Globalvalue is passed to GEtRoadData.
        If Globalvalue = "" Then Call RoadsVAList.Roadselect_SelectedIndexChanged(Nothing, New System.EventArgs())
        Call GEtRoadData(string1, North, Chain, East, south, Superele, nele, Globalvalue, False, "")

        LK = 0 : flagt = 5 : mystring = ""
        ' GetLongData returns pcount points in myX and myy, which are read from index 1.
        Call GetLongData(North, Chain, East, south, Superele, nele, LK, myX, myy, pcount, fileg, filecor, filetri, flagt, False, mystring)
        ' A W22 of 0 fills Topo with makeC-formatted values. Any other value sets FlagChange3 and
        ' fills Design with makestring instead.
        If W22 = 0 Then
            With Topo
                .Redraw = False
                ' Setting Rows to 1 and then 2 drops all data rows but keeps row 0. Each point is
                ' written into row j and a row is added after it, so pcount 3 leaves rows 0 to 4
                ' with row 4 empty.
                .Rows = 1 : .Rows = 2
                For j = 1 To pcount
                    .Row = j
                    .Col = 1 : .Text = makeC(myX(j))
                    .Col = 2 : .Text = makeC(myy(j))
                    .Rows = .Rows + 1
                Next j
                Call Fillnum10(Topo)
                .Redraw = True
            End With
        Else
            FlagChange3 = 1
            With Design
                .Redraw = False
                .Rows = 1 : .Rows = 2
                For j = 1 To pcount
                    .Row = j
                    .Col = 1 : .Text = makestring(myX(j), False)
                    .Col = 2 : .Text = makestring(myy(j), False)
                    .Rows = .Rows + 1
                Next j
                Call Fillnum10(Design)
                .Redraw = True
            End With
        End If
        Cursor.Current = Cursors.Default
        Exit Sub
err1:
        ' On any error, the load is abandoned, the cursor and grid redraw are restored and the error is shown.
        Cursor.Current = Cursors.Default
        Topo.Redraw = True
        Design.Redraw = True
        MsgBox(Err.Description)

    End Sub
	
    Private Sub sdflexBasin_EnterCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sdflexBasin.EnterCell
        Dim Srow As Object
        If sdflexBasin.col = 4 Then
            Srow = sdflexBasin.row

        End If
    End Sub

    Private Sub sdflexBasin_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sdflexBasin.LeaveCell
        Dim declag As Object
        On Error GoTo no
        ' FLAG5 is cleared with redraw switched off and back on around it, and any error is
        ' ignored.
        If FLAG5 = True Then
            sdflexBasin.Redraw = False
            FLAG5 = False
            sdflexBasin.Redraw = True
        End If
no:
    End Sub

    Private Sub sdflexBasin_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sdflexBasin.Leave
        ' Wall data is updated and the grid passed to Fillnum10 before the redraw steps. An error
        ' in those steps ends the handler silently.
        RoadsVAList.UpdateWall()
        Fillnum10(sdflexBasin)

        Dim declag As Object
        On Error GoTo noo
        If Not declag Then
            Dim ROW, TOPROW As Short

            ROW = sdflexBasin.row

            TOPROW = sdflexBasin.TopRow
            sdflexBasin.Redraw = False

            sdflexBasin.row = ROW
            sdflexBasin.Redraw = True
        End If
noo:
    End Sub

    Private Sub sdflexBasin_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sdflexBasin.mnuSendto
        ' Column 3 of the basin grid is excluded from SendForAll.
        If sdflexBasin.col <> 3 Then Call SendForAll(sdflexBasin)
    End Sub

    Private Sub sdflexBasin_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sdflexBasin.RowColChange
        Dim cmbBasin As Object
        Dim pot As Object
        On Error GoTo LocalError2
        Dim k1 As Object
        k1 = sdflexBasin.row
        ' Codes 37 to 40 are the Windows virtual keys for the left, up, right and down arrows. A
        ' negative GetAsyncKeyState result means the key is down at the moment of the call, so
        ' this branch reacts to arrow-key moves in column 4.
        If (GetAsyncKeyState(38) < 0 Or GetAsyncKeyState(40) < 0 Or GetAsyncKeyState(39) < 0 Or GetAsyncKeyState(37) < 0) And sdflexBasin.col = 4 Then cmbBasin.Visible = False

        ' Row 41 is excluded. The first character of the cell text is taken as the list index. The
        ' list is placed over the current cell in twips, with its left edge a quarter of its width
        ' left of the cell and its width set to the cell width plus that quarter.
        If (GetAsyncKeyState(38) < 0 Or GetAsyncKeyState(40) < 0 Or GetAsyncKeyState(39) < 0 Or GetAsyncKeyState(37) < 0) And sdflexBasin.col = 4 And sdflexBasin.row <> 41 Then

            pot = True
            cmbBasin.ListIndex = CShort(Strings.Left(sdflexBasin.Text, 1))
            If sdflexBasin.col = 4 Then
                cmbBasin.Top = VB6.PixelsToTwipsY(CType(sdflexBasin, System.Windows.Forms.Control).Top) + sdflexBasin.CellTop
                Dim BasinDepth As Object
                BasinDepth = 1
                cmbBasin.ListIndex = CShort(Strings.Left(sdflexBasin.Text, 1))
                cmbBasin.left = VB6.PixelsToTwipsX(CType(sdflexBasin, System.Windows.Forms.Control).Left) + sdflexBasin.CellLeft - (cmbBasin.width / 4)
                cmbBasin.width = sdflexBasin.CellWidth + (cmbBasin.width / 4)
                cmbBasin.ZOrder()
            End If
        End If
        Exit Sub
LocalError2:
        ' A type mismatch, such as a non-digit first character, resumes at the next line, and any
        ' other error ends the handler.
        If Err.Number = 13 Then Resume Next
    End Sub

    Private Sub sdflexExist_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sdflexExist.Leave
        ' These are the same two steps as leaving the basin grid, but here Fillnum10 runs before
        ' UpdateWall.
        Fillnum10(sdflexExist)
        RoadsVAList.UpdateWall()
    End Sub
	
    Private Sub sdflexExist_mnuSendto(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sdflexExist.mnuSendto
        Call SendForAll(sdflexExist)
    End Sub
	
    Private Sub sdflexWallData_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles sdflexWallData.Leave
        Fillnum10(sdflexWallData)
        RoadsVAList.UpdateWall()
    End Sub

	''' <summary>
	''' Opens the slopes dialog modally, and the method returns once it is closed.
	''' </summary>
	Private Sub RoadVerticalDesignSlopes()
		
		With New RoadVerticalSlopesA
			.ShowDialog()
		End With
	End Sub
End Class
