' Key, command-bar and pick-point handlers for a form that edits rows in two grids, Dimen and
' TypicalList, and shows the result in a DXF viewer, Pic. Edits to TypicalList give each row a tag
' in column 5, made of "r" plus a running counter InDex7. That counter is stored as WallIndex in
' the general parameters so later tags keep counting up. Command 33 uses a Static toggle to
' alternate between two ways of rebuilding wall.dxf before loading it into Pic.
' UpdatePickPointMode turns a picked X, Y into a station and writes it into TypicalList by
' comparing it with the column-1 values.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic


Partial Friend Class Dimensions_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Delete never touches rows 1 and 7. In a data column it clears only the current cell, and in
    ''' column 0 it clears columns 1 to 4 of the row. Every Delete, even on one of those two rows,
    ''' sets FLAG10 and both change flags.
    ''' </summary>
    Private Sub Dimen_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles Dimen.KeyDownEvent

        Dim row As Short
        Dim myGrid As SDFGrid.SDFlexGrid

        Select Case e.KeyCode
            Case Keys.Delete
                FLAG10 = True
                myGrid = Dimen

                ' Redraw is off while several cells are cleared, so the grid repaints once when it
                ' is turned back on.
                myGrid.Redraw = False
                row = myGrid.Row

                If myGrid.Col <> 0 And (myGrid.Row <> 1 And myGrid.Row <> 7) Then
                    myGrid.Text = ""
                ElseIf myGrid.Col = 0 And (myGrid.Row <> 1 And myGrid.Row <> 7) Then
                    myGrid.Col = 1
                    myGrid.Text = ""
                    myGrid.Col = 2
                    myGrid.Text = ""
                    myGrid.Col = 3
                    myGrid.Text = ""
                    myGrid.Col = 4
                    myGrid.Text = ""
                End If

                MyChange = True
                Dimen.Change = True
                myGrid.Row = row
                myGrid.Redraw = True
            ' Keys.Insert (45) to Keys.D9 (57) covers Insert, Help and the digit keys, because
            ' Delete is taken by the case above. Letters, F2, the decimal key and numeric-pad
            ' digits also count as edits, while arrows and other navigation keys leave the flags
            ' alone.
            Case Keys.Insert To Keys.D9, Keys.A To Keys.Z, Keys.F2, Keys.Decimal, Keys.NumPad0 To Keys.NumPad9
                MyChange = True
                Dimen.Change = True
        End Select


    End Sub

    ''' <summary>
    ''' After any key, TypicalList is renumbered with Fillnum10new and InDex7 is saved as WallIndex.
    ''' A runtime error jumps to Err_ and skips both steps.
    ''' </summary>
    Private Sub TypicalList_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles TypicalList.KeyPressEvent

        Dim Parameters As GeneralParameters.Parameters
        On Error GoTo Err_
        ' Reading first means the write at the end sends back the values just read, with only
        ' WallIndex replaced.
        Call generalParam.readparameters(Parameters)

        Dim Response1 As Object
        Dim SelCol As Short
        Dim myGrid As SDFGrid.SDFlexGrid

        myGrid = TypicalList
        ' SelCol keeps the user's column because tagging moves Col to 5; each tagging step moves
        ' it back.
        SelCol = myGrid.Col
        Select Case e.KeyAscii
            Case Keys.Enter

                Fillnum10(TypicalList)
                If myGrid.Col = 1 Then
                    Sort88(TypicalList)
                End If

                ' On the second-to-last row, a blank row is added and both the current row (only
                ' if untagged) and the next row get tags. For example, InDex7 = 4 with an untagged
                ' current row gives r5 on it and r6 on the next row, which becomes current. The
                ' next row is tagged without the empty check.
                If myGrid.Row = myGrid.Rows - 2 Then
                    myGrid.AddItem("", 0)
                    If myGrid.TextMatrix(myGrid.Row, 5) = "" Then
                        InDex7 = InDex7 + 1
                        myGrid.Col = 5
                        myGrid.Text = "r" & InDex7
                        myGrid.Col = SelCol
                    End If

                    myGrid.Row = CShort((myGrid.Row + 1))
                    InDex7 = InDex7 + 1
                    myGrid.Col = 5
                    myGrid.Text = "r" & InDex7
                    myGrid.Col = SelCol
                Else
                    ' Elsewhere, a blank row is added at the current row's index. Only if the
                    ' current row is untagged does it get a tag and the cursor move down one row.
                    myGrid.AddItem("", myGrid.Row)
                    If myGrid.TextMatrix(myGrid.Row, 5) = "" Then
                        InDex7 = InDex7 + 1
                        myGrid.Col = 5
                        myGrid.Text = "r" & InDex7
                        myGrid.Col = SelCol
                        myGrid.Row = CShort((myGrid.Row + 1))
                    End If

                End If

                ' The grid scrolls one row once the cursor is five or more rows below the top
                ' visible row; for example, TopRow 3 and Row 8 give TopRow 4.
                If myGrid.Row >= myGrid.TopRow + 5 Then myGrid.TopRow = myGrid.TopRow + 1

            ' KeyAscii 48 to 57 are the digits, 8 is backspace, and 43 and 45 are plus and minus.
            Case 48 To 57, 8, 43, 45
                If myGrid.TextMatrix(myGrid.Row, 5) = "" Then
                    InDex7 = InDex7 + 1
                    myGrid.TextMatrix(myGrid.Row, 5) = "r" & InDex7
                End If

                ' Of the accepted keys, all but backspace fall in 43 to 57, so a digit or sign
                ' typed in column 2 sets FLAG5.
                If e.KeyAscii >= 43 And e.KeyAscii <= 57 Then
                    If myGrid.Col = 2 Then
                        FLAG5 = True
                    End If
                End If

                myGrid.Redraw = True

        End Select
        Fillnum10new(TypicalList)
        Parameters.WallIndex = InDex7

        Call generalParam.writeparameters(Parameters)
        myGrid = Nothing
        Exit Sub
' Tags already given stay in the grid while the stored WallIndex keeps its earlier value.
Err_:
        Response1 = 0
    End Sub
    ''' <summary>
    ''' These handlers have empty bodies, so clicks, paints, text changes and form entry on these
    ''' controls do nothing here.
    ''' </summary>
    Private Sub Wdata2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wdata2.Click

    End Sub
    Private Sub station3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles station3.Click

    End Sub
    Private Sub station2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles station2.Click

    End Sub
    Private Sub Long11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Long11.Click

    End Sub
    Private Sub Label9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label9.Click

    End Sub
    Private Sub Label8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label8.Click

    End Sub
    Private Sub Label77_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label77.Click

    End Sub
    Private Sub Label7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label7.Click

    End Sub
    Private Sub Label4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label4.Click

    End Sub
    Private Sub Label3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub
    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click

    End Sub
    Private Sub FrameVer_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles FrameVer.Paint

    End Sub
    ''' <summary>
    ''' Keys.Delete has the value 46, which is inside 43 to 57, so the range test always passes and
    ''' FLAG5 depends only on column 2 being current. The new InDex7 is not written to the
    ''' parameters here.
    ''' </summary>
    Private Sub TypicalList_KeyDownEvent(ByVal Sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles TypicalList.KeyDownEvent

        Dim myGrid As SDFGrid.SDFlexGrid

        myGrid = TypicalList

        Select Case e.KeyCode
            Case Keys.Delete
                If myGrid.TextMatrix(myGrid.Row, 5) = "" Then
                    InDex7 = InDex7 + 1
                    myGrid.TextMatrix(myGrid.Row, 5) = "r" & InDex7
                End If

                If e.KeyCode >= 43 And e.KeyCode <= 57 Then
                    If TypicalList.Col = 2 Then
                        FLAG5 = True
                    End If
                End If
        End Select

        myGrid = Nothing

    End Sub
    Private Sub From1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles From1.TextChanged

    End Sub
    ''' <summary>
    ''' TypicalList is sorted each time it validates. Cancel is copied out and back unchanged, so
    ''' validation never blocks the focus change.
    ''' </summary>
    Private Sub TypicalList_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles TypicalList.Validating
        Dim Cancel As Boolean = e.Cancel

        Sort88(TypicalList)

        e.Cancel = Cancel
    End Sub
    Private Sub Height55_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Height55.Click

    End Sub
    Private Sub Name1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Name1.Click

    End Sub
    Private Sub Picture2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture2.Paint

    End Sub
    Private Sub WallVer_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter

    End Sub
    Private Sub rtxtHeight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtxtHeight.TextChanged

    End Sub
    ''' <summary>
    ''' Handles command-bar clicks by control Id; any Id not listed does nothing. Ids 7 to 10, 12
    ''' and 33 redraw Pic by zooming to extents and regenerating, and Id 32 sets shared values and
    ''' shows RoadScale.
    ''' </summary>
    Private Sub CommandBars1_Execute(ByVal sender As System.Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent) Handles CommandBars1.Execute

        ' cm is Static, so it survives between clicks and makes command 33 alternate: the first,
        ' third and later odd clicks take case 0, the even clicks case 1.
        Static cm As Short

        On Error GoTo err_
        ' Each array has bounds 0 to 4 (five elements) and is new on every call. Case 0 therefore
        ' passes Wdimension zero numbers, Nothing strings and ip1 and ip2 at 0.
        Dim Height(4) As String, MC(4) As String, Tyfos(4) As String
        Dim Photo3(4) As Single, Photo4(4) As String, Photo5(4) As String
        Dim Photo6(4) As String, Photo2(4) As Single, Photo1(4) As Single, rp1(4) As String, rp2(4) As String
        Dim ip1 As Single, ip2 As Single
        Dim Names() As String, pH() As Single, Inda As Short
        Select Case e.control.Id
            Case 12
                SetColor1()
                VScroll1.Value = 0
                HScroll1.Value = 0
                Pic.ZoomExtents()
                Pic.Regen(CType(0, DXFINPro51.MergeEnum))
            Case 32
                Cursor.Current = Cursors.WaitCursor
                Cursor.Current = Cursors.Default

                convertCivil.Sender1 = "WallVer"

                WallSect1 = 1
                PrintSect = 0
                LongOrCross = False
                DxfSectC = False

                RoadScale.Show()

                Exit Sub
            Case 7, 8, 9, 10
                ' Colours are loaded into Color1, changed by SetColor2 with the command Id (7 to
                ' 10), applied and then saved, so the choice is kept for later.
                ReadCOLOReS(Color1)
                SetColor2(CShort(e.control.Id))
                SetColor1()
                WriteColoreS(Color1)
                Pic.ZoomExtents()
                Pic.Regen(CType(0, DXFINPro51.MergeEnum))

            Case 33
                SectArray(Globalvalue, Names, pH, Inda, True)
                ' Any existing wall.dxf is deleted before the drawing is generated again.
                If System.IO.File.Exists(AppPath & "\wall.dxf") Then Kill(AppPath & "\wall.dxf")
                Select Case cm
                    Case 0
                        cm = 1
                        Wdimension(ip1, ip2, rp2, rp1, Photo6, Photo5, Photo4, Photo3, Photo2, Photo1)

                    Case 1

                        ' UpdateDBWalls runs before the arrays are refilled. GetWall3 then loads
                        ' them using the current row's column-5 tag as the key.
                        UpdateDBWalls()
                        cm = 0

                        Array.Clear(rp2, 0, rp2.Length)
                        Array.Clear(rp1, 0, rp1.Length)
                        Array.Clear(Photo6, 0, Photo6.Length)
                        Array.Clear(Photo5, 0, Photo5.Length)
                        Array.Clear(Photo4, 0, Photo4.Length)
                        Array.Clear(Photo3, 0, Photo3.Length)
                        Array.Clear(Photo2, 0, Photo2.Length)
                        Array.Clear(Photo1, 0, Photo1.Length)
                        Array.Clear(Tyfos, 0, Tyfos.Length)
                        Array.Clear(MC, 0, MC.Length)
                        Array.Clear(Height, 0, Height.Length)

                        GetWall3(rp2, rp1, Photo6, Photo5, Photo4, Photo3, Photo2, Photo1, Tyfos, MC, Height, TypicalList.TextMatrix(TypicalList.Row, 5))

                        ' Columns 1 and 2 are converted to Single implicitly. A blank or
                        ' non-numeric cell raises error 13, which the handler resumes past,
                        ' leaving the value at 0.
                        ip1 = TypicalList.TextMatrix(TypicalList.Row, 1)
                        ip2 = TypicalList.TextMatrix(TypicalList.Row, 2)
                        Wdimension(ip1, ip2, rp2, rp1, Photo6, Photo5, Photo4, Photo3, Photo2, Photo1)


                End Select
                ' After either branch, the rebuilt wall.dxf is loaded, zoom mode 1 is set and the
                ' scroll bars are reset. Regen runs again after SetColor1 and the zoom.
                Pic.filename = AppPath & "\wall.dxf"
                Pic.Regen(CType(0, DXFINPro51.MergeEnum))
                Pic.ZoomFunction = CType(1, DXFINPro51.ZoomFunctionEnum)
                VScroll1.Value = 0
                HScroll1.Value = 0
                SetColor1()
                Pic.ZoomExtents()
                Pic.Regen(CType(0, DXFINPro51.MergeEnum))
                Pic.Refresh(1)
                Exit Sub
        End Select


        Exit Sub
' Only error 13 (type mismatch) continues at the next statement. Any other error ends the handler
' with no message and leaves cm as already set.
err_:
        If (Err.Number = 13) Then
            Resume Next
        End If

    End Sub

    ''' <summary>
    ''' pn(0) and pn(1) are X and Y. FindStation2 matches them against the data from GEtWallData and
    ''' returns a station and a Found flag. The station is written at the index of the first row
    ''' whose column-1 value is larger, or at the end if none is, and every new tag is saved as
    ''' WallIndex at once.
    ''' </summary>
    Public Sub UpdatePickPointMode(ByVal pn() As Double)

        Dim X As Double, Y As Double
        Dim Found As Short
        Dim CurrentValue As String
        Dim Station As Double
        Dim row As Short, Added As Short
        Dim PointsX() As Double, PointsY() As Double
        Dim Stations() As Single
        Dim PointsCount As Short
        Dim StationFound As Single
        Dim ValuesA() As Single, ValuesB() As Single
        Dim WallNames() As String
        Dim Parameters As GeneralParameters.Parameters
        Call generalParam.readparameters(Parameters)
        ' InDex7 is reloaded from the stored WallIndex so that tags continue from the saved count.
        InDex7 = Parameters.WallIndex

        ' Any exception is swallowed by the empty Catch, and rows or tags changed before it stay
        ' as they are.
        Try
            X = pn(0)
            Y = pn(1)
            GEtWallData(WallNames, PointsX, PointsY, ValuesA, Stations, ValuesB, PointsCount, SpecialValue)
            FindStation2(PointsX, PointsY, Stations, PointsCount, X, Y, StationFound, Found)
            CurrentValue = SpecialValue
            Station = StationFound

            ' CurrentValue was just copied from SpecialValue, so this test depends only on Found
            ' being 1; otherwise nothing changes.
            If Found = 1 And CurrentValue = SpecialValue Then
                For row = 1 To TypicalList.Rows - 1
                    ' AndAlso keeps CSng off blank cells, so blank rows never end the search. For
                    ' example, stations 10, 20 and 30 in rows 1 to 3 and a pick at 25 stop the
                    ' loop at row 3, which receives 25.
                    If TypicalList.TextMatrix(row, 1) <> "" AndAlso CSng(TypicalList.TextMatrix(row, 1)) > Station Then
                        If TypicalList.TextMatrix(row, 5) = "" Then
                            InDex7 = InDex7 + 1
                            TypicalList.TextMatrix(row, 5) = "r" & InDex7
                            Parameters.WallIndex = InDex7
                            Call generalParam.writeparameters(Parameters)
                        End If
                        ' The existing row is tagged before the blank row is added, and the row at
                        ' that index is then tagged if blank, so each gets its own tag.
                        TypicalList.AddItem("", row)
                        If TypicalList.TextMatrix(row, 5) = "" Then
                            InDex7 = InDex7 + 1
                            TypicalList.TextMatrix(row, 5) = "r" & InDex7
                            Parameters.WallIndex = InDex7
                            Call generalParam.writeparameters(Parameters)
                        End If
                        TypicalList.TextMatrix(row, 1) = makestring(Station, False)
                        InsertRow(row, Station)
                        Added = 1
                        Exit For
                    End If
                Next

                ' With no larger station, the loop ends with row equal to Rows, one past the last
                ' index. A blank last row is reused; if the row above it is blank too, index row-2
                ' is removed and the station is written there.
                If Added = 0 Then
                    If TypicalList.TextMatrix(row - 1, 1) = "" Then
                        Dim RowIndex As Short
                        If TypicalList.TextMatrix(row - 2, 1) = "" Then
                            TypicalList.RemoveItem(row - 2)
                            TypicalList.TextMatrix(row - 2, 1) = makestring(Station, False)
                            RowIndex = row - 2
                            InsertRow(RowIndex, Station)
                        Else
                            TypicalList.TextMatrix(row - 1, 1) = makestring(Station, False)
                            RowIndex = row - 1
                            InsertRow(RowIndex, Station)
                        End If
                    ElseIf TypicalList.Rows - 1 < row Then
                        TypicalList.AddItem("", 0)
                        TypicalList.Row = TypicalList.Rows - 1
                        If TypicalList.TextMatrix(TypicalList.Row, 5) = "" Then
                            InDex7 = InDex7 + 1
                            TypicalList.TextMatrix(TypicalList.Row, 5) = "r" & InDex7
                            Parameters.WallIndex = InDex7
                            Call generalParam.writeparameters(Parameters)
                        End If
                        TypicalList.TextMatrix(row, 1) = makestring(Station, False)
                        InsertRow(row, Station)
                    End If
                End If

                ' A filled last row gets another blank row after it. The tag check here applies to
                ' the current row, TypicalList.Row.
                If TypicalList.TextMatrix(TypicalList.Rows - 1, 1) <> "" Then
                    TypicalList.AddItem("", 0)
                    If TypicalList.TextMatrix(TypicalList.Row, 5) = "" Then
                        InDex7 = InDex7 + 1
                        TypicalList.TextMatrix(TypicalList.Row, 5) = "r" & InDex7
                        Parameters.WallIndex = InDex7
                        Call generalParam.writeparameters(Parameters)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Resets ModeBox2 to its first entry, renumbers TypicalList, maximizes the form and restores
    ''' the default cursor. A failure at any step skips the remaining steps without notice.
    ''' </summary>
    Public Sub ModeBoxClose()
        Try
            ModeBox2.SelectedIndex = 0
            Fillnum10(TypicalList)
            WindowState = FormWindowState.Maximized
            Cursor.Current = Cursors.Default
        Catch ex As Exception
        End Try
    End Sub
End Class
