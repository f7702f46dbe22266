' Lays out and runs the lifecycle of a wall form that works in two modes set by SenderOfWall: mode
' 1 shows FrameVer and mode 2 shows FrameDimen beside the Pic drawing area. The command-bar resize
' handler does most of the layout. It fits Pic, the scroll bars, Picture1 and the side frame into
' the command-bar client rectangle, then calls ArrangeRest and Pic.ZoomExtents.
' Form_Initialize_Renamed and the Activated handler reuse that layout or its height rule. The exit
' button copies Dimen.Change into MyChange; in mode 2, FormClosing reads MyChange before calling
' UpdateDBWalls, and FormClosed saves the command-bar layout and clears both flags.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class Dimensions_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sizes are worked out in twips and converted to pixels when assigned; any runtime error jumps
    ''' to ERR1 and leaves the layout as far as it got.
    ''' </summary>
    Public Sub CommandBars1_ResizeEvent(eventSender As Object, eventArgs As EventArgs) _
Handles CommandBars1.ResizeEvent

        On Error GoTo ERR1
        Dim additem As Short
        Dim Lef As Integer, Wid As Integer, Rigt As Integer, Botom As Integer, rigt2 As Integer
        ' The four out values land in Lef, Rigt, Wid, Botom in that order; below, Lef offsets the
        ' left edge, Rigt serves as the top edge, Wid as the right edge and Botom only in the
        ' height rule.
        CommandBars1.GetClientRect(Lef, Rigt, Wid, Botom)
        Pic.Left = TwipsToPixelsX(Lef + 100)

        Select Case SenderOfWall
            Case 1
                ' Pic takes the space left of the mode's frame, less the vertical scroll bar and a
                ' 200 twip gap; a zero or negative result is skipped, so Pic keeps its previous
                ' width.
                If PixelsToTwipsX(FrameVer.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef > 0 Then _
                Pic.Width = TwipsToPixelsX(PixelsToTwipsX(FrameVer.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef)
                CoordCrossFrame.Left = Pic.Left
                HScroll1.Left = Pic.Left
                If PixelsToTwipsX(FrameVer.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef > 0 Then _
                    HScroll1.Width = TwipsToPixelsX(PixelsToTwipsX(FrameVer.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef)
                ' VScroll1 and Picture1 sit flush against Pic's right edge.
                VScroll1.Left = TwipsToPixelsX(PixelsToTwipsX(Pic.Width) + PixelsToTwipsX(Pic.Left))
                Picture1.Left = TwipsToPixelsX(PixelsToTwipsX(Pic.Width) + PixelsToTwipsX(Pic.Left))
                ' This offset is in pixels: Buttons1 ends 10 pixels left of Dimen.
                Buttons1.Left = Dimen.Left - Buttons1.Width - 10
            Case 2
                If PixelsToTwipsX(FrameDimen.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef > 0 Then _
                Pic.Width = TwipsToPixelsX(PixelsToTwipsX(FrameDimen.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef)
                CoordCrossFrame.Left = Pic.Left
                HScroll1.Left = Pic.Left
                If PixelsToTwipsX(FrameDimen.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef > 0 Then _
                    HScroll1.Width = TwipsToPixelsX(PixelsToTwipsX(FrameDimen.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef)
                VScroll1.Left = TwipsToPixelsX(PixelsToTwipsX(Pic.Width) + PixelsToTwipsX(Pic.Left))
                Picture1.Left = TwipsToPixelsX(PixelsToTwipsX(Pic.Width) + PixelsToTwipsX(Pic.Left))
                Buttons1.Top = Dimen.Top
                Buttons1.Left = Dimen.Left - Buttons1.Width - 10
        End Select
        additem = PixelsToTwipsX(Buttons1.Width) + 100 + Lef
        ' A client top above 311 twips places the controls just below the command bars; otherwise
        ' they are pinned at 27 pixels.
        If Rigt > 311 Then
            ' Picture1 and HScroll1 take Pic's bottom edge as it stands before Pic is moved and
            ' resized in this pass.
            Picture1.Top = TwipsToPixelsY(PixelsToTwipsY(Pic.Height) + PixelsToTwipsY(Pic.Top))
            HScroll1.Top = TwipsToPixelsY(PixelsToTwipsY(Pic.Height) + PixelsToTwipsY(Pic.Top))
            Pic.Top = TwipsToPixelsY(Rigt)
            FrameVer.Top = TwipsToPixelsY(Rigt)
            FrameDimen.Top = TwipsToPixelsY(Rigt)
            VScroll1.Top = TwipsToPixelsY(Rigt - 5)
            If PixelsToTwipsY(Picture1.Top) - Rigt > 0 Then VScroll1.Height = TwipsToPixelsY(PixelsToTwipsY(Picture1.Top) - Rigt)
            ' Pic's share of the client height depends on GetSystemMetrics(16): above 800 gives
            ' 56%, exactly 800 with Botom of 7800 gives 46%, anything else 50%. A 6000 twip client
            ' area at 56% gives a 3360 twip Pic.
            rigt2 = pipes.GetSystemMetrics(16)
            If rigt2 > 800 Then
                Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.56)
            ElseIf rigt2 = 800 And Botom = 7800 Then
                Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.46)
            Else
                Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.5)
            End If
            ArrangeRest()
        Else
            Pic.Top = 27
            FrameVer.Top = 27
            FrameDimen.Top = 27
            VScroll1.Top = 27
            rigt2 = pipes.GetSystemMetrics(16)
            If rigt2 = 800 And Botom = 7800 Then
                Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.46)
            Else
                If rigt2 > 800 Then
                    Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.56)
                Else
                    Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.5)
                End If
            End If
            ' A Pic height of exactly 30 twips is replaced by half the client height.
            If PixelsToTwipsY(Pic.Height) = 30 Then Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.5)
            ArrangeRest()

        End If
        Select Case SenderOfWall
            Case 1
                ' The client width cancels out, so FrameVer's right edge lands on Wid. With Wid
                ' 9000 and a 2500 twip frame, Left becomes 6500, and Pic then shrinks to fit left
                ' of it.
                FrameVer.Left = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - PixelsToTwipsX(FrameVer.Width) - (PixelsToTwipsX(Me.ClientRectangle.Width) - Wid))
                If PixelsToTwipsX(FrameVer.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef > 0 Then _
                    Pic.Width = TwipsToPixelsX(PixelsToTwipsX(FrameVer.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef)
                VScroll1.Left = TwipsToPixelsX(PixelsToTwipsX(Pic.Width) + PixelsToTwipsX(Pic.Left))
                Picture1.Left = TwipsToPixelsX(PixelsToTwipsX(Pic.Width) + PixelsToTwipsX(Pic.Left))
                HScroll1.Width = Pic.Width
                FrameDimen.Visible = False
                FrameVer.Visible = True
            Case 2
                FrameVer.Visible = False
                FrameDimen.Visible = True
                ' When the client area extends less than 3000 twips past Wid, FrameDimen is
                ' right-aligned to Wid as in mode 1; otherwise it is right-aligned to the form's
                ' client edge.
                If PixelsToTwipsX(Me.ClientRectangle.Width) - Wid < 3000 Then
                    FrameDimen.Left = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - PixelsToTwipsX(FrameDimen.Width) - (PixelsToTwipsX(Me.ClientRectangle.Width) - Wid))
                Else
                    FrameDimen.Left = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - PixelsToTwipsX(FrameDimen.Width))
                End If
                If PixelsToTwipsX(FrameDimen.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef > 0 Then _
                    Pic.Width = TwipsToPixelsX(PixelsToTwipsX(FrameDimen.Left) - PixelsToTwipsX(VScroll1.Width) - 200 - Lef)

                VScroll1.Left = TwipsToPixelsX(PixelsToTwipsX(Pic.Width) + PixelsToTwipsX(Pic.Left))
                Picture1.Left = TwipsToPixelsX(PixelsToTwipsX(Pic.Width) + PixelsToTwipsX(Pic.Left))
                HScroll1.Width = Pic.Width
        End Select
        ' The coordinate strip spans the horizontal scroll bar plus Picture1, so it runs under
        ' both Pic and its vertical scroll bar.
        CoordCrossFrame.Width = TwipsToPixelsX(PixelsToTwipsX(HScroll1.Width) + PixelsToTwipsX(Picture1.Width))
        CoordCross.Width = TwipsToPixelsX(PixelsToTwipsX(HScroll1.Width) + PixelsToTwipsX(Picture1.Width))
        If PixelsToTwipsX(Me.Width) < 10000 Then
        Else
            additem = PixelsToTwipsX(Buttons1.Width) + 100 + Lef
        End If
        Select Case SenderOfWall
            Case 2
                ' Dimen is centred over the horizontal scroll bar span, and Buttons1 is moved to
                ' stay just left of it.
                Dimen.Left = TwipsToPixelsX(PixelsToTwipsX(HScroll1.Width) / 2 - PixelsToTwipsX(Dimen.Width) / 2)
                Buttons1.Left = Dimen.Left - Buttons1.Width - 10
                additem = PixelsToTwipsX(Buttons1.Width) + 100 + Lef
        End Select

        ' Refits the drawing to Pic's new size after every layout pass.
        Pic.ZoomExtents()

        Exit Sub
' Errors anywhere above end the handler with no message.
ERR1:

    End Sub

	Private Sub Exitbutton1_Click(eventSender As Object, eventArgs As EventArgs) Handles Exitbutton1.Click

		' MyChange keeps the edit flag after Dimen.Change is cleared below; in mode 2, FormClosing
		' reads it to decide whether to call UpdateWallCross.
		If Dimen.Change Then
			MyChange = True
		End If
		' The progress bar is shown full for a moment before ProgressBarFinish runs.
		ew.ProgressBar.Value = 100
		Sleep(50)
		ProgressBarFinish()
		Dimen.Change = False
		Me.Close()
		If Not dosntload("WallVer") Then
			Me.Close()
		End If


	End Sub
	''' <summary>
	''' Applies the same Pic height rule as the resize handler each time the form is activated, then
	''' rearranges and refits the drawing.
	''' </summary>
	Public Sub WallVer_Activated(eventSender As Object, eventArgs As EventArgs) Handles Me.Activated

        On Error GoTo ERR1
        Dim compline1(3) As Integer
        ToolFrame.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - 50)
        If PixelsToTwipsX(Me.ClientRectangle.Width) > 100 Then ToolFrame.Width = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - 100)
        If PixelsToTwipsY(Me.ClientRectangle.Height) > 100 Then ToolFrame.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - 50)
        ' Only the fourth value is used here, in the same place as Botom in the resize handler,
        ' for the 800 by 7800 case.
        CommandBars1.GetClientRect(compline1(0), compline1(1), compline1(2), compline1(3))
        Dim rightw As Short
        rightw = pipes.GetSystemMetrics(16)
        If rightw = 800 And compline1(3) = 7800 Then
            Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.46)
        Else
            If rightw > 800 Then
                Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.56)
            Else
                Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.5)
            End If
        End If
        If PixelsToTwipsY(Pic.Height) = 30 Then Pic.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) * 0.5)
        ' A fixed height of 5385 twips applies when Pic still reads 30 twips and the client area
        ' has no height.
        If PixelsToTwipsY(Pic.Height) = 30 And PixelsToTwipsY(Me.ClientRectangle.Height) = 0 Then Pic.Height = TwipsToPixelsY(5385)
        ArrangeRest()
        Pic.ZoomExtents()
ERR1:
    End Sub
    ''' <summary>
    ''' Sizes ToolFrame, then runs the command-bar layout once by calling its handler directly.
    ''' </summary>
    Private Sub Form_Initialize_Renamed()
        ToolFrame.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - 50)
		If PixelsToTwipsX(Me.ClientRectangle.Width) > 100 Then ToolFrame.Width = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - 100)
		If PixelsToTwipsY(Me.ClientRectangle.Height) > 100 Then ToolFrame.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - 50)
		CommandBars1_ResizeEvent(CommandBars1, New System.EventArgs())
	End Sub

    Private Sub WallVer_FormClosing(eventSender As Object, eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        On Error GoTo ERR1
        ' Only mode 2 writes back on close. UpdateWallCross gets a copy of the wall display names
        ' when MyChange is set, and UpdateDBWalls runs either way.
        Select Case SenderOfWall
            Case 2
                If MyChange Then
                    Dim Sdfe4() As String = CType(CopyArray(GetWallsDisplayNames()), String())
                    UpdateWallCross((Sdfe4), Globalvalue)
                End If
                UpdateDBWalls()
            Case 1

        End Select
        Exit Sub
ERR1:
        Dim str5 As Object
        str5 = 0
        ' An error during the write-back skips only the failing statement and continues with the
        ' next one.
        Resume Next
        eventArgs.Cancel = Cancel
    End Sub
    ''' <summary>
    ''' ToolFrame fills the client height, reduced by 50 twips once the client area is over 500
    ''' twips tall, and is 100 twips narrower than the client width.
    ''' </summary>
    Private Sub WallVer_Resize(eventSender As Object, eventArgs As EventArgs) Handles Me.Resize
        ToolFrame.Height = Me.ClientRectangle.Height

        If PixelsToTwipsX(Me.ClientRectangle.Width) > 100 Then ToolFrame.Width = TwipsToPixelsX(PixelsToTwipsX(Me.ClientRectangle.Width) - 100)
        If PixelsToTwipsY(Me.ClientRectangle.Height) > 100 Then
            If PixelsToTwipsY(Me.ClientRectangle.Height) - 500 > 0 Then ToolFrame.Height = TwipsToPixelsY(PixelsToTwipsY(Me.ClientRectangle.Height) - 50)
        End If

    End Sub

	Private Sub WallVer_FormClosed(eventSender As Object, eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error GoTo ERR1
		Select Case SenderOfWall
			Case 1
				' Each mode saves its command-bar layout under its own key, so the two modes keep
				' separate toolbar arrangements.
				CommandBars1.SaveCommandBars("AlreVan", "AlreVan2004", "Wall_vertical")
			Case 2
				CommandBars1.SaveCommandBars("AlreVan", "AlreVan2004", "Wall_dimen")
		End Select
		WriteColoreS(Color1)

		' Both change flags are cleared, so a later opening starts with no pending changes.
		MyChange = False
		Dimen.Change = False
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		' Open companion forms are closed together with this one.
		If Not dosntload("RoadsL") Then
			RoadLayout_frm.Close()
		End If
		If Not dosntload("Wallinit") Then
			Wallinit.Close()
		End If
ERR1:
	End Sub

	Private Sub Mode1_Enter(eventSender As Object, eventArgs As EventArgs) Handles Mode1.Enter
		Select Case Mode1.SelectedIndex
			Case 1
			Case 2
		End Select

	End Sub

	Private Sub Modebox2_SelectedIndexChanged(eventSender As Object, eventArgs As EventArgs) Handles ModeBox2.SelectedIndexChanged
        Dim MyParams As GeneralParameters.Parameters
        ' InDex7 is reloaded from the stored parameters on every selection, so new row names
        ' continue from the last saved wall index.
        generalParam.readparameters(MyParams)
        InDex7 = MyParams.WallIndex

		If ModeBox2.Text = "Select" Then Exit Sub
		If ModeBox2.SelectedIndex = 1 Then
			On Error GoTo ERR1
			Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
			Dim spacelist As Short
			Dim ACommand2 As String
			' Scans upward for the last row that has an end value in column 2; if no such row is
			' found down to row 1, the loop leaves spacelist at 0 and nothing is appended.
			For spacelist = TypicalList.Rows - 1 To 1 Step -1
				If TypicalList.TextMatrix(spacelist, 2) <> "" Then Exit For
			Next spacelist
			If spacelist <> 0 Then
				' A new span is added only when Dist11 lies beyond the last end value. With a last
				' end of 12.5 and Dist11 of 30, the new row runs from 12.5 to 30.
				If CSng(TypicalList.TextMatrix(spacelist, 2)) < CDbl(makestring(CSng(Dist11.Text), False)) Then
					TypicalList.AddItem("", spacelist + 1)
					If TypicalList.TextMatrix(spacelist + 1, 5) = "" Then
						' Each new row is named "r" plus the next counter value, and the counter
						' is saved right away.
						InDex7 = InDex7 + 1
						TypicalList.TextMatrix(spacelist + 1, 5) = "r" & CStr(InDex7)
                        MyParams.WallIndex = InDex7
                        generalParam.writeparameters(MyParams)
                    End If
					TypicalList.TextMatrix(spacelist + 1, 1) = TypicalList.TextMatrix(spacelist, 2)
					TypicalList.TextMatrix(spacelist + 1, 2) = makestring(CSng(Dist11.Text), False)

				End If


			End If

			' Rows from the bottom up to row 2 that have an empty end value are removed; row 1 is
			' kept even when it is empty.
			For spacelist = TypicalList.Rows - 1 To 2 Step -1
				If TypicalList.TextMatrix(spacelist, 2) = "" Then
					TypicalList.RemoveItem(spacelist)
				End If
			Next spacelist
			ACommand2 = "Click the location of the Typical section on the Wall centerline"

			' Starts a point pick whose result is handled under the wallDimensionsPick control
			' type.
			AcadCommands.AcadCommnadsMode.CommandPickPoint(AcadCommands.ParentControlType.wallDimensionsPick, ACommand2)
		End If

		Exit Sub

ERR1:
		' A type mismatch (error 13), such as non-numeric text passed to CSng, skips only the
		' failing statement. Any other error restores the cursor, saves the counter and resets
		' ModeBox2 to its first entry.
		If Err.Number = 13 Then
            Resume Next

        End If
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Err.Clear()
        MyParams.WallIndex = InDex7
        generalParam.writeparameters(MyParams)
        ModeBox2.SetSelected(0, True)
		ModeBox2.SelectedIndex = 0
	End Sub

	Private Sub okbutton1_Click(eventSender As Object, eventArgs As EventArgs) Handles okbutton1.Click
        ' Because of Resume Next, BuildWall still runs if either update fails; the wall is updated
        ' first, then the database, and then the wall is rebuilt.
        On Error Resume Next
		UpdateWall2()
        UpdateDBWalls()
		If FLAG10 Then
        End If
        BuildWall()
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
End Class
