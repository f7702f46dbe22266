' Fills the material and device combo boxes from the pipes database, and keeps the listdesign
' grid's material (7), device (9) and valve (13–17) columns in step with them. Valves read from
' the database are placed on the grid row whose column 1 holds the same station. Grid events set
' the shared FlagVerChanged flag. A double-click on column 7 or 9 places fr2 and one of the two
' combos over that cell, and Enter moves the cursor through the grid or adds rows.
Option Strict Off
Option Explicit On
Imports SDFGrid
Imports ExtensionsUI
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6.Support
Partial Friend Class PipesSectionsBottom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The returned array is read from index 1 up to the count, so element 0 is never added. A
    ''' count of zero leaves the combo empty. The list is cleared first, so repeated calls do not
    ''' pile up entries.
    ''' </summary>
    Sub fillListDev()
        Dim pipesdevice As String()
        Dim i As Short
        Dim numOfPipesMateraial As Short

        cmbDevice.Items.Clear()
        PipeAir.GetNameDevices(pipes.pipesdb, pipesdevice, numOfPipesMateraial)
        For i = 1 To numOfPipesMateraial
            cmbDevice.Items.Add(pipesdevice(i))
        Next

    End Sub
    ''' <summary>
    ''' Works the same way as fillListDev, but pipe_type is passed along to the material query.
    ''' </summary>
    Public Sub fillListMat(ByRef pipe_type As Short)
        Dim MaterialList As String()
        Dim NumOfMaterials As Short
        Dim i As Short

        cmbMaterials.Items.Clear()
        PipeAir.GetNameMaterials(pipes.pipesdb, MaterialList, NumOfMaterials, pipe_type)
        For i = 1 To NumOfMaterials
            cmbMaterials.Items.Add(MaterialList(i))
        Next

    End Sub
    ''' <summary>
    ''' Blanks the material cell on each data row whose text equals MatName exactly. Row 0 is
    ''' skipped.
    ''' </summary>
    Sub deleteMat(ByVal MatName As String)
        Dim i As Short
        For i = 1 To listdesign.Rows - 1
            If listdesign.get_TextMatrix(i, 7) = MatName Then listdesign.set_TextMatrix(i, 7, "")

        Next

    End Sub

    ''' <summary>
    ''' Same as deleteMat, but for the device column (9).
    ''' </summary>
    Sub DeleteDev(ByVal DevName As String)
        Dim i As Short
        For i = 1 To listdesign.Rows - 1
            If listdesign.get_TextMatrix(i, 9) = DevName Then listdesign.set_TextMatrix(i, 9, "")

        Next
    End Sub
    ''' <summary>
    ''' Clears column 7 on every row from 1 down, whatever the cell holds.
    ''' </summary>
    Sub DeleteAllColumnMat()
        Dim i As Short
        For i = 1 To listdesign.Rows - 1

            listdesign.set_TextMatrix(i, 7, "")
        Next
    End Sub
    ''' <summary>
    ''' Clears column 9 on every row from 1 down, whatever the cell holds.
    ''' </summary>
    Sub DeleteAllColumnDev()
        Dim i As Short
        For i = 1 To listdesign.Rows - 1

            listdesign.set_TextMatrix(i, 9, "")
        Next
    End Sub

    ''' <summary>
    ''' Example: valves at stations 10 and 25, with column 1 of rows 1–4 holding 0, 10, 20 and 25.
    ''' The first valve matches row 2, so hh becomes 3. The second valve's search starts at row 3
    ''' and matches row 4.
    ''' </summary>
    Public Sub UpdateValvesInDesignList(ByRef pipesid As Integer)
        Dim valves() As PipesDorot.Valve
        Dim NumValves As Short

        ' Any error ends the update silently. Rows filled before that point keep their new
        ' values.
        On Error GoTo ErrHand
        pipes.GetValvesFromDB(valves, NumValves, pipesid)

        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim hh As Short
        ' Columns 13–17 are cleared on every data row before the valves are placed.
        If listdesign.Rows > 1 Then
            For j = 1 To listdesign.Rows - 1

                listdesign.set_TextMatrix(j, 13, "")
                listdesign.set_TextMatrix(j, 14, "")
                listdesign.set_TextMatrix(j, 15, "")
                listdesign.set_TextMatrix(j, 16, "")
                listdesign.set_TextMatrix(j, 17, "")

            Next
        End If
        If NumValves > 0 Then
            hh = 1
            For i = 1 To NumValves
                For k = hh To listdesign.Rows - 1

                    ' IsNumeric is checked first, so blank or text cells are passed over instead
                    ' of making CSng raise and end the update. The station test is exact Single
                    ' equality.
                    If IsNumeric(listdesign.get_TextMatrix(k, 1)) AndAlso valves(i).Station = CSng(listdesign.get_TextMatrix(k, 1)) Then
                        listdesign.set_TextMatrix(k, 13, valves(i).Vtype)
                        listdesign.set_TextMatrix(k, 14, valves(i).VtypeB)
                        listdesign.set_TextMatrix(k, 15, valves(i).size)
                        listdesign.set_TextMatrix(k, 16, valves(i).CoSize)
                        listdesign.set_TextMatrix(k, 17, valves(i).Device)
                        ' The next valve's search starts below this row. So each row gets at most
                        ' one valve, and valves must come back in the same order as the rows. A
                        ' valve whose station lies above the last matched row is not placed, and
                        ' hh stays unchanged.
                        hh = k + 1
                        Exit For
                    End If
                Next k
            Next

        End If
        Exit Sub
ErrHand:
    End Sub
    ''' <summary>
    ''' Runs the same clear-then-place steps as UpdateValvesInDesignList, so the same order and
    ''' matching rules apply.
    ''' </summary>
    Public Sub UpdateValvesInDesignTable(ByRef pipesid As Integer)
        Dim valves() As PipesDorot.Valve
        Dim NumValves As Short

        On Error GoTo ErrHand
        pipes.GetValvesFromDB(valves, NumValves, pipesid)

        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim hh As Short
        If listdesign.Rows > 1 Then
            For j = 1 To listdesign.Rows - 1

                listdesign.set_TextMatrix(j, 13, "")
                listdesign.set_TextMatrix(j, 14, "")
                listdesign.set_TextMatrix(j, 15, "")
                listdesign.set_TextMatrix(j, 16, "")
                listdesign.set_TextMatrix(j, 17, "")

            Next
        End If
        If NumValves > 0 Then
            hh = 1
            For i = 1 To NumValves
                For k = hh To listdesign.Rows - 1

                    If IsNumeric(listdesign.get_TextMatrix(k, 1)) AndAlso valves(i).Station = CSng(listdesign.get_TextMatrix(k, 1)) Then
                        listdesign.set_TextMatrix(k, 13, valves(i).Vtype)
                        listdesign.set_TextMatrix(k, 14, valves(i).VtypeB)
                        listdesign.set_TextMatrix(k, 15, valves(i).size)
                        listdesign.set_TextMatrix(k, 16, valves(i).CoSize)
                        listdesign.set_TextMatrix(k, 17, valves(i).Device)
                        hh = k + 1
                        Exit For
                    End If
                Next k
            Next

        End If
        Exit Sub
ErrHand:
    End Sub
    Private Sub listdesign_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listdesign.ClickEvent
        Dim General_param As GeneralParameters.Parameters
        ' If the parameters can't be read, the handler ends before FlagVerChanged is set.
        On Error GoTo ErrHand
        generalParam.readparameters(General_param)
        On Error GoTo ErrHandD
        FlagVerChanged = True
        With listdesign
            ' A click on column 13 or 14 of row 1 swaps which of the two columns is shown at 1050
            ' twips. The other column is set to zero width, so only one is visible after each
            ' toggle.
            If .row = 1 And (.col = 13 Or .col = 14) Then
                If .get_ColWidth(13) = 0 Then
                    .set_ColWidth(13, 1050)
                    .set_ColWidth(14, 0)
                Else
                    .set_ColWidth(13, 0)
                    .set_ColWidth(14, 1050)
                End If
            End If
        End With
        ' When KeepW is set, a click in column 4 or 5 stores the selected row and its value in
        ' form-level fields. A non-numeric cell makes CSng raise, which ends the handler after the
        ' flag and widths have already changed.
        If General_param.KeepW Then

            If listdesign.col = 4 Then
                cellselect = listdesign.RowSel
                cellselectvalue = CSng(listdesign.get_TextMatrix(cellselect, 4))
            End If
        End If
        If General_param.KeepW Then

            If listdesign.col = 5 Then
                cellselect = listdesign.RowSel
                cellselectvalue = CSng(listdesign.get_TextMatrix(cellselect, 5))
            End If

        End If
        Exit Sub
ErrHand:
ErrHandD:

    End Sub

    ''' <summary>
    ''' Does nothing on rows whose column 1 is empty.
    ''' </summary>
    Private Sub listdesign_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listdesign.DblClick
        On Error GoTo ErrHand
        If listdesign.get_TextMatrix(listdesign.row, 1) <> "" Then


            Select Case listdesign.col
                Case 7
                    cmbDevice.Visible = False
                    ' The grid position is turned into twips and CellTop/CellLeft are added, since
                    ' those are also in twips. The result is turned back into pixels.
                    fr2.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(listdesign.Top) + listdesign.CellTop)
                    ' Left is moved back by a quarter of the combo's width, and the width below
                    ' grows by the same amount, so the right edge lines up with the cell. Example:
                    ' cell left 2000 and combo 1200 twips gives left 1700, and width is
                    ' CellWidth+300.
                    fr2.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(listdesign.Left) + listdesign.CellLeft - VB6.PixelsToTwipsX(cmbMaterials.Width) / 4)
                    cmbMaterials.SelectedIndex = -1
                    cmbMaterials.Visible = True
                    fr2.Visible = True
                    ' fr2's width is set before the combo's, so both use the combo's earlier
                    ' width.
                    fr2.Width = VB6.TwipsToPixelsX(listdesign.CellWidth + VB6.PixelsToTwipsX(cmbMaterials.Width) / 4)
                    cmbMaterials.Width = VB6.TwipsToPixelsX(listdesign.CellWidth + VB6.PixelsToTwipsX(cmbMaterials.Width) / 4)
                    cmbMaterials.Visible = True
                    ' The cell geometry above is read while column 7 is current. Changing col
                    ' first would give the position of a different cell.
                    listdesign.col = 1
                    cmbMaterials.BringToFront()

                Case 9
                    cmbMaterials.Visible = False
                    fr2.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(listdesign.Top) + listdesign.CellTop)
                    fr2.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(listdesign.Left) + listdesign.CellLeft - VB6.PixelsToTwipsX(cmbDevice.Width) / 4)
                    cmbDevice.SelectedIndex = -1
                    fr2.Width = VB6.TwipsToPixelsX(listdesign.CellWidth + VB6.PixelsToTwipsX(cmbDevice.Width) / 4)
                    cmbDevice.Width = VB6.TwipsToPixelsX(listdesign.CellWidth + VB6.PixelsToTwipsX(cmbDevice.Width) / 4)
                    ' Same order as in the materials case: the cell geometry is read before col
                    ' moves to 1.
                    listdesign.col = 1
                    fr2.Visible = True
                    cmbDevice.Visible = True
                    cmbDevice.BringToFront()
                ' Any other column hides the overlay and gives focus back to the grid.
                Case Else
                    fr2.Visible = False
                    cmbDevice.Visible = False
                    cmbMaterials.Visible = False
                    listdesign.Focus()
            End Select


        End If
        Exit Sub
ErrHand:


    End Sub

    ''' <summary>
    ''' Any key press marks the design as changed.
    ''' </summary>
    Private Sub listdesign_KeyDownEvent(ByVal eventSender As System.Object, ByVal eventArgs As SDFlexGrid.KeyDownEventArgs) Handles listdesign.KeyDownEvent
        FlagVerChanged = True
    End Sub

    Private Sub listdesign_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As SDFlexGrid.KeyPressEventArgs) Handles listdesign.KeyPressEvent
        Dim KeyAsccis As Short
        On Error GoTo ErrHand


        FlagVerChanged = True

        KeyAsccis = eventArgs.KeyAscii
        ' Only Enter (13) is handled. In columns 1–11 it moves one column right. At column 12 or
        ' beyond it wraps to column 1 of the next row, and does nothing on the last row.
        Select Case KeyAsccis
            Case 13
                If listdesign.col <> 0 Then
                    If listdesign.col < 12 Then
                        listdesign.col += 1
                    Else
                        If listdesign.row + 1 < listdesign.Rows Then
                            listdesign.col = 1
                            listdesign.row += 1
                        End If
                    End If
                Else

                    If listdesign.col = 0 Then
                        ' In column 0, Enter on the last row adds a blank row and moves into it.
                        ' On any other row it inserts a blank row at the current index, which
                        ' pushes the current row down.
                        If listdesign.row = listdesign.Rows - 1 Then
                            listdesign.AddItem("")
                            listdesign.row += 1
                        Else
                            listdesign.AddItem("", listdesign.row)
                        End If
                    End If

                End If


        End Select
        Exit Sub
ErrHand:
    End Sub
End Class
