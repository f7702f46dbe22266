' Moves values entered on the RoadSection form into the project and its grids, checks that a layer
' is chosen for segments in a grid, and resolves a road name against the project database.
' writetoDB calls the section Update routines and then copies cut/fill and closure values into the
' SectionsList row named by CurrentRow. writetoDB2 does the same for the typical section in
' TypicalList. Both report failure by returning False. checklayers signals the first missing layer
' through its ByRef flag. checkifroadexist sets Globalvalue and the current-road parameters before
' possibly calling RoadSection.ExtractEx.
Partial Module ROADS

    ''' <summary>
    ''' Returns False without writing anything when dosntload("RoadSection") is True, and False when
    ''' any later step raises an error; otherwise True.
    ''' </summary>
    Function writetoDB() As Boolean
        Dim RoadNumber As Short
        Dim errNumber As Object
        On Error GoTo err1

        If dosntload("RoadSection") = True Then
            Return False
        End If

        ' These three updates run for every section; the barrier is keyed by Globalvalue, which
        ' checkifroadexist sets, and by the station2 text.
        UpdateBerma()
        UpdateBeside()
        UpdateBarrier(Globalvalue, RoadSection.station2.Text)

        ' The remaining updates and the side slope run only when Name1 has text.
        If RoadSection.Name1.Text <> ("") Or RoadSection.Name1.Text <> ("") Then
            UpdateBasin()
            UpdateStructure()
            UpdateExist()

            ' Ditch data is rewritten only when RoadSectLayers flags a change, so untouched
            ' ditches keep their stored values.
            If RoadSectLayers.ChangeLDitch = True Then
                UpdateDitchl()
            End If
            If RoadSectLayers.ChangeRDitch = True Then
                UpdateDitchR()
            End If


            AddSide(RoadSection.SideSlope, RoadSection.station2.Text)
        End If
        ' A value too large for Short raises an error here, which lands in err1 and returns False.
        RoadNumber = MyCsng(RoadSection.CurrentRow.Text)
        With RoadSection.SectionsList
            .row = RoadNumber
            .col = 4
            ' Each cell is overwritten only when its box has text, so a cleared box keeps the
            ' grid's existing value. Columns 4–7 take the first left-cut, left-fill, right-cut and
            ' right-fill set, and 8–11 the second set in the same order.
            If RoadSection.CutLeft1.Text <> ("") Then .Text = RoadSection.CutLeft1.Text
            .col = 5
            If RoadSection.FillLeft1.Text <> ("") Then .Text = RoadSection.FillLeft1.Text
            .col = 6
            If RoadSection.CutRight1.Text <> ("") Then .Text = RoadSection.CutRight1.Text
            .col = 7
            If RoadSection.FillRight1.Text <> ("") Then .Text = RoadSection.FillRight1.Text

            .col = 8
            If RoadSection.CutLeft2.Text <> ("") Then .Text = RoadSection.CutLeft2.Text
            .col = 9
            If RoadSection.FillLeft2.Text <> ("") Then .Text = RoadSection.FillLeft2.Text
            .col = 10
            If RoadSection.CutRight2.Text <> ("") Then .Text = RoadSection.CutRight2.Text
            .col = 11
            If RoadSection.FillRight2.Text <> ("") Then .Text = RoadSection.FillRight2.Text

            .col = 12
            ' Unlike the cut/fill cells, both closure cells are always written.
            .Text = RoadSection.Closure.CheckState
            .col = 13
            .Text = RoadSection.ClosureR.CheckState
        End With
        Return True
' Reached on any runtime error; updates that already ran are not undone.
err1:
        writetoDB = False
        errNumber = Err.Number

    End Function
    Function writetoDB2() As Boolean
        Dim errNumber As Object
        On Error GoTo err1
        ' Takes station3 from column 11 of the selected TypicalList row when station3 is blank or
        ' flagex3 is set.
        If RoadSection.station3.Text = ("") Or flagex3 = True Then
            RoadSection.station3.Text = RoadSection.TypicalList.get_TextMatrix(RoadSection.TypicalList.row, 11)
        End If

        ' This test sees the refreshed station3, so the selection handler fires only if column 11
        ' was also blank or flagex3 is set.
        If RoadSection.station3.Text = ("") Or flagex3 = True Then
            RoadSection.Roadselect1_SelectedIndexChanged(Nothing, New System.EventArgs())
        End If

        Dim RoadNumber1 As Short = MyCsng(RoadSection.CurrentRow.Text)
        UpdateTypicalS()
        UpdateTypicalD()

        ' Columns 3–10 are written unconditionally, so an empty box blanks its cell, unlike in
        ' writetoDB.
        With RoadSection.TypicalList
            .row = RoadNumber1
            .col = 3
            .Text = RoadSection.TYLCUT.Text
            .col = 4
            .Text = RoadSection.TYLFIL.Text
            .col = 5
            .Text = RoadSection.TYRCUT.Text
            .col = 6
            .Text = RoadSection.TYRFILL.Text
            .col = 7
            .Text = RoadSection.TYLCUT1.Text
            .col = 8
            .Text = RoadSection.TYLFIL1.Text
            .col = 9
            .Text = RoadSection.TYRCUT1.Text
            .col = 10
            .Text = RoadSection.TYRFILL1.Text
        End With

        Return True
err1:
        writetoDB2 = False
        errNumber = Err.Number
    End Function
    ''' <summary>
    ''' The result comes only through Fout, which is set True on the first missing layer and never
    ''' set False, so the caller must clear it beforehand. The return value is never assigned, and
    ''' an error exits via err1 with Fout unchanged.
    ''' </summary>
    Public Function checklayers(ByVal ob1 As Object, ByVal nos As Short, ByRef Fout As Boolean)

        Dim row1, j As Short
        Dim par1 As Parameters
        On Error GoTo err1
        generalParam.readparameters(par1)
        ' The same row scan repeats nos times; j only changes the section number in the message
        ' prefix.
        For j = 1 To nos
            Dim bb As String = " " & convertstring("Section", par1.lang) & Str(j)
            ' Rows 24–40 are checked against the row above each one.
            For row1 = 24 To 40
                With ob1
                    .row = row1
                    .Col = 1
                    ' A row counts as used when column 1 is non-empty and not zero; AndAlso keeps
                    ' an empty cell from reaching the comparison with zero.
                    If (.Text <> "") AndAlso (.Text <> 0) Then
                        .Col = 8
                        If .Text = "" Then
                            ' Moves to the neighbour row. A message follows unless that row has
                            ' column 1 exactly 0, column 2 non-empty and non-zero, and column 8
                            ' filled. Example: row 30 has column 1 = 5 and column 8 empty; row 29
                            ' has 0, 3 and a layer, so nothing is reported. If row 29's column 8
                            ' is empty, a message is shown.
                            .row = row1 - 1
                            .Col = 1
                            If (.Text = "") OrElse (.Text <> 0) Then
                                ' The message names the segment from RoadLayout.ns1 at row1 − 41.
                                ' The progress bar is hidden and the cursor restored before the
                                ' modal box (16 is the critical icon with an OK button). Exiting
                                ' reports only the first gap found.
                                bb = bb & " " & convertstring("No layer was chosen for segment:", par1.lang) & " '" & RoadLayout.ns1(row1 - 41) & "'"
                                ew.ProgressBar.Visible = False
                                Cursor.Current = Cursors.Default
                                MsgBox(bb, 16 + 0, AppVerName)
                                Fout = True
                                Exit Function
                            End If
                            .Col = 2
                            If (.Text = "") OrElse (.Text <> 0) Then
                                If (.Text <> "") Then
                                    .Col = 8
                                    If .Text = "" Then
                                        bb = bb & " " & convertstring("No layer was chosen for segment:", par1.lang) & " '" & RoadLayout.ns1(row1 - 41) & "'"
                                        ew.ProgressBar.Visible = False
                                        Cursor.Current = Cursors.Default
                                        MsgBox(bb, 16 + 0, AppVerName)
                                        Fout = True
                                        Exit Function
                                    End If
                                Else
                                    bb = bb & " " & convertstring("No layer was chosen for segment:", par1.lang) & " '" & RoadLayout.ns1(row1 - 41) & "'"
                                    ew.ProgressBar.Visible = False
                                    Cursor.Current = Cursors.Default
                                    MsgBox(bb, 16 + 0, AppVerName)
                                    Fout = True
                                    Exit Function
                                End If
                            Else
                                bb = bb & " " & convertstring("No layer was chosen for segment:", par1.lang) & " '" & RoadLayout.ns1(row1 - 41) & "'"
                                ew.ProgressBar.Visible = False
                                Cursor.Current = Cursors.Default
                                MsgBox(bb, 16 + 0, AppVerName)
                                Fout = True
                                Exit Function
                            End If
                        End If
                    End If
                End With
            Next
            ' Same check for rows 42–58, but each is compared with the row below; here row1 − 41
            ' maps rows 42..58 to ns1(1)..ns1(17).
            For row1 = 42 To 58
                With ob1
                    .row = row1
                    .Col = 1
                    If (.Text <> "") AndAlso (.Text <> 0) Then
                        .Col = 8
                        If .Text = "" Then
                            .row = row1 + 1
                            .Col = 1
                            If (.Text = "") OrElse (.Text <> 0) Then
                                bb = bb & " " & convertstring("No layer was chosen for segment:", par1.lang) & " '" & RoadLayout.ns1(row1 - 41) & "'"
                                ew.ProgressBar.Visible = False
                                Cursor.Current = Cursors.Default
                                MsgBox(bb, 16 + 0, AppVerName)
                                Fout = True
                                Exit Function
                            End If
                            .Col = 2
                            If (.Text = "") OrElse (.Text <> 0) Then
                                If (.Text <> "") Then
                                    .Col = 8
                                    If .Text = "" Then
                                        bb = bb & " " & convertstring("No layer was chosen for segment:", par1.lang) & " '" & RoadLayout.ns1(row1 - 41) & "'"
                                        ew.ProgressBar.Visible = False
                                        Cursor.Current = Cursors.Default
                                        MsgBox(bb, 16 + 0, AppVerName)
                                        Fout = True
                                        Exit Function
                                    End If
                                Else
                                    bb = bb & " " & convertstring("No layer was chosen for segment:", par1.lang) & " '" & RoadLayout.ns1(row1 - 41) & "'"
                                    ew.ProgressBar.Visible = False
                                    Cursor.Current = Cursors.Default
                                    MsgBox(bb, 16 + 0, AppVerName)
                                    Fout = True
                                    Exit Function
                                End If
                            Else
                                bb = bb & " " & convertstring("No layer was chosen for segment:", par1.lang) & " '" & RoadLayout.ns1(row1 - 41) & "'"
                                ew.ProgressBar.Visible = False
                                Cursor.Current = Cursors.Default
                                MsgBox(bb, 16 + 0, AppVerName)
                                Fout = True
                                Exit Function
                            End If
                        End If
                    End If
                End With
            Next
        Next

        Exit Function

' Errors end the check silently, without setting Fout.
err1:

    End Function
    ''' <summary>
    ''' Looks up myroad to set Globalvalue, then persists the current road index and name through
    ''' generalParam. If centerlines holds records, it either warns that the typical section is
    ''' empty or runs RoadSection.ExtractEx.
    ''' </summary>
    Public Sub checkifroadexist(ByVal myroad As String)
        Dim par1 As Parameters
        Dim dbClosed As Boolean
        On Error GoTo here
        ws = DAODBEngine_definst.Workspaces(0)
        db = ws.OpenDatabase(project & ".rod")
        ' Single quotes are doubled so a name containing an apostrophe stays inside the SQL
        ' literal. If no row matches, reading a field of the empty recordset raises a DAO error
        ' and jumps to here, skipping the parameter update.
        Dim rs As Object = db.OpenRecordset("select distinct * from roadslist where roadname='" & Replace(myroad, "'", "''") & "'")
        Globalvalue = rs.Fields("Road").Value
        Dim rs1 As Object = db.OpenRecordset("select * from centerlines", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' For a DAO dynaset, RecordCount counts only records accessed so far, so it is used only
        ' as zero versus non-zero at the test below.
        Dim j As Short = rs1.RecordCount
        db.Close()
        db = Nothing
        DbOpen = False
        ws.Close()
        ws = Nothing
        ' Tells the cleanup at here that the database and workspace are already closed.
        dbClosed = True
        CurrentRoad = curroadind() - 1
        currentroadname = curroad()
        generalParam.readparameters(par1)
        par1.CurrentRoad1 = CurrentRoad
        par1.currentroadname = currentroadname
        ' Written back so that later readparameters calls see the newly selected road.
        generalParam.writeparameters(par1)


        If j > 0 Then
            If IsTypicalEmpty() = True Then
                generalParam.readparameters(par1)
                MsgBox(convertstring("The typical section is empty. The operation will be aborted!", par1.lang), MsgBoxStyle.Exclamation, AppVerName)
            Else
                RoadSection.ExtractEx()
            End If
        End If
' Reached on both the normal and the error path; it closes the module-level db and ws only when
' the normal path did not already do so.
here:
        If Not dbClosed Then
            If Not db Is Nothing Then db.Close()
            db = Nothing
            DbOpen = False
            If Not ws Is Nothing Then ws.Close()
            ws = Nothing
        End If
    End Sub
End Module
