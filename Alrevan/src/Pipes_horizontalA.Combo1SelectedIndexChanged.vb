' Handles the choice of a pipeline in Combo1 by first saving the grid of the pipeline shown until
' now, then showing the newly chosen one. The chosen row in pipes_list supplies the pipeline type
' and profile, and the type decides the layout. Cable pipelines (type 3) get one of three grids
' picked by Combo2 and filled from the cables table. Every other type gets the listmanholes grid
' filled from the manholes table, sorted by station. The form fields pipesname (the previous
' pipeline's name until its save is done), isNeedUpdate (whether that save is due) and the static
' cptype (the previous type) carry state from one call to the next. When a save returns 0, the old
' entry is selected again, which raises this event anew, and the current call stops.
Partial Friend Class Pipes_horizontalA
    Inherits System.Windows.Forms.Form

	Public Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Dim n As GeneralParameters.Parameters
        Dim plfogram As String
        ' Keeps the previous call's pipeline type, because Static values survive between calls. It
        ' starts at 0, so the first call counts as coming from a non-cable pipeline.
        Static cptype As GlobalEnums.PipelineType
        Dim i, k, l, ntria As Short
        Dim iprec, Nm As Integer
        Dim rsData, rs1 As DAO.Recordset
        Dim db1 As DAO.QueryDef
        Dim db As DAO.QueryDef
        Dim ss(3) As String

        ' Any runtime error, including an ss index outside 0 to 3, jumps to err_. There it is
        ' logged and the handler ends, leaving the form as far as it got.
        On Error GoTo err_
        GlobalParams.generalParam.readparameters(n)

        ss(0) = "Sewage"
        ss(1) = "Drainage"
        ss(2) = "Water Supply"
        ss(3) = "Cables"

        ' The name is passed as a query parameter rather than joined into the SQL text, so quotes
        ' in a pipeline name cannot break the query. Rs is a form-level recordset, not a local
        ' one.
        db = pipes.pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select * from pipes_list where pipes_name = [pname]")
        db.Parameters("pname").Value = Combo1.Text
        Rs = db.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' When no pipes_list row matches, the type falls back to the general parameters, and
        ' plfogram stays unset. An unset plfogram never equals "Rect.", so the rectangular headers
        ' further down are not chosen.
        If Rs.RecordCount > 0 Then


            If Not IsDBNull(Rs.Fields("pipes_type").Value) Then
                CurrentPipeType = Rs.Fields("pipes_type").Value
            Else
                CurrentPipeType = n.Piptype
            End If
            If Not IsDBNull(Rs.Fields("pipes_profile").Value) Then
                plfogram = Rs.Fields("pipes_profile").Value
            Else
                plfogram = "Round"
            End If
            Dim teststart As String

            ' Names whose trimmed first character is a lowercase "w" skip loading the manhole
            ' prefix and start counter. In that case rtPref and StartCount keep whatever they
            ' showed before.
            teststart = Mid(Trim(Rs.Fields("pipes_name").Value), 1, 1)
            If teststart = "w" Then

            Else


                ' Field 7 is read by position, not by name. Its value is kept both in pipes.mhpref
                ' and in the rtPref box.
                If Not IsDBNull(Rs.Fields(7).Value) Then

                    pipes.mhpref = Rs.Fields(7).Value
                    rtPref.Text = pipes.mhpref
                Else
                    rtPref.Text = ""
                End If
                If Not IsDBNull(Rs.Fields("mhprefnew").Value) Then
                    StartCount.Text = Rs.Fields("mhprefnew").Value
                Else
                    StartCount.Text = ""
                End If
            End If

        Else
            CurrentPipeType = n.Piptype
        End If

        Rs.Close()
        Rs = Nothing
        ' ss is indexed directly by the pipe type: 0 Sewage, 1 Drainage, 2 Water Supply, 3 Cables.
        ' A type outside 0 to 3 raises an error here, before any layout changes.
        Label2.Text = MODULE11.convertstring(ss(CurrentPipeType), n.lang)

        pnlPipeStationPrefix.Visible = False

        ' Case 3 always leaves through Exit Sub or the jump to Continue_pip_20. So the
        ' listmanholes save, the column layout and the manholes load below run only for types 0 to
        ' 2.
        Select Case CurrentPipeType

            Case 3
                pipes.Combo2State = 0
                Flag = True


                ' Each position is its design value minus a share scaled by form size. For
                ' example, with formHeight 400 and a scale factor of 1, Top becomes 35 - 35/400*40
                ' = 31.5 before it is converted to the integer Top.
                Label1.Top = 35 - 35 / formHeight * 40 * GlobalParams.formScaleFactorH
                Combo1.Top = 32 - 32 / formHeight * 40 * GlobalParams.formScaleFactorH

                Label2.Left = 5 - 5 / formWidth * 40 * GlobalParams.formScaleFactorW
                Label2.Width = 60 - 60 / formWidth * 40 * GlobalParams.formScaleFactorW

                Label2.Top = 8 - 8 / formHeight * 40 * GlobalParams.formScaleFactorH

                Combo2.Top = 2 - 2 / formHeight * 40 * GlobalParams.formScaleFactorH
                Combo2.Left = Combo1.Left
                Combo2.Visible = True

                ' For cables, the normal manhole list and its frame are swapped out for the cable
                ' grid. Insertion is forced off.
                listmanholes.Visible = False
                Frame1.Visible = False
                Cablemanholes.Visible = True
                Insertion.CheckState = System.Windows.Forms.CheckState.Unchecked

                pnlManholePrefix.Visible = False
                ' Makes sure one of the three cable views is chosen. Index 0 is the centerline
                ' view in GridRoad, 1 is the Cablemanholes grid, and 2 is the water grid.
                If Combo2.SelectedIndex = -1 Then Combo2.SelectedIndex = 0

                ToolPipes_Horizontal.Items(0).Visible = False

                If Combo2.SelectedIndex = 0 Then

                    GridRoad.Visible = True

                    ' When the previous pipeline was not a cable, its listmanholes rows are saved
                    ' under the old pipesname first. If the save returns 0, the old name is looked
                    ' up and selected again, which re-enters this handler, and this call stops. If
                    ' the old name is not found, loading goes on.
                    If Not cptype = GlobalEnums.PipelineType.Cables Then
                        k = Horizontal.Updatemanholes(listmanholes, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Drainage, StartCount.Text)

                        If k = 0 Then
                            For i = 0 To Combo1.Items.Count - 1
                                If Combo1.Items(i).ToString() = pipesname Then
                                    Combo1.SelectedIndex = i
                                    Exit Sub
                                End If
                            Next
                        End If
                    End If

                    ' pipesname must still hold the previous name when UpdateCablesIP runs, so the
                    ' old cable's points are saved before the name is moved on. The new pipeline's
                    ' points are then restored. In this view isNeedUpdate is not touched.
                    If cptype = GlobalEnums.PipelineType.Cables Then
                        UpdateCablesIP(pipesname)
                        pipesname = Combo1.Text
                        RestorecablesIP(pipesname)
                    Else
                        pipesname = Combo1.Text
                        RestorecablesIP(pipesname)
                    End If
                ElseIf Combo2.SelectedIndex = 1 Then

                    ' isNeedUpdate = 1 means the grid still holds the previous pipeline's cable
                    ' rows. These are saved under the old pipesname before the grid is cleared.
                    If isNeedUpdate = 1 Then


                        k = Horizontal.Updatemanholes(Cablemanholes, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)

                        If k = 0 Then
                            For i = 0 To Combo1.Items.Count - 1
                                If Combo1.Items(i).ToString() = pipesname Then
                                    Combo1.SelectedIndex = i
                                    Exit Sub
                                End If
                            Next
                        End If
                        ' Each RemoveItem(2) removes whichever row now sits at index 2. With Rows
                        ' = 5 the loop runs three times and leaves only the header row 0 and row
                        ' 1, whose first eleven cells are then blanked.
                        For i = 2 To Cablemanholes.Rows - 1
                            Cablemanholes.RemoveItem(2)
                        Next
                        Cablemanholes.set_TextMatrix(1, 0, "")
                        Cablemanholes.set_TextMatrix(1, 1, "")
                        Cablemanholes.set_TextMatrix(1, 2, "")
                        Cablemanholes.set_TextMatrix(1, 3, "")
                        Cablemanholes.set_TextMatrix(1, 4, "")
                        Cablemanholes.set_TextMatrix(1, 5, "")
                        Cablemanholes.set_TextMatrix(1, 6, "")
                        Cablemanholes.set_TextMatrix(1, 7, "")
                        Cablemanholes.set_TextMatrix(1, 8, "")
                        Cablemanholes.set_TextMatrix(1, 9, "")
                        Cablemanholes.set_TextMatrix(1, 10, "")
                    End If
                    ' After loading, the grid belongs to the new pipeline, so the next change of
                    ' selection will save it. pipesname is moved on only after the save above.
                    isNeedUpdate = 1
                    modebox.SelectedIndex = 0
                    pipesname = Combo1.Text

                    ' Looks up the numeric pipes_id for the name. With no match the handler ends
                    ' here, and the progress bar reset and the cptype update at Continue_pip_20
                    ' are skipped.
                    db = pipes.pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select distinct pipes_id from pipes_list WHERE pipes_name=[pname]")
                    db.Parameters("pname").Value = pipesname
                    rs1 = db.OpenRecordset()
                    If rs1.RecordCount = 0 Then rs1.Close() : Exit Sub
                    rs1.MoveFirst()
                    Nm = rs1.Fields("pipes_id").Value
                    rs1.Close()

                    ' Nm comes from the database as an Integer, so it is joined straight into the
                    ' SQL text.
                    db1 = pipes.pipesdb.CreateQueryDef("", "select * FROM cables WHERE pipes_id=" & Nm)

                    rsData = db1.OpenRecordset()
                    ' A cable pipeline with no rows yet goes to Na_mi_to_ksekinisw to start its
                    ' manhole list. That path skips Continue_pip_20.
                    If rsData.RecordCount = 0 Then rsData.Close() : GoTo Na_mi_to_ksekinisw
                    ' A DAO dynaset's RecordCount covers only the records visited so far. MoveLast
                    ' makes it the full count before the loop relies on it.
                    rsData.MoveLast(0)
                    ntria = rsData.RecordCount
                    l = 1
                    rsData.MoveFirst()
                    For i = 1 To ntria

                        ' Grid row i holds record i, and rows are added only when the grid is too
                        ' short. Null fields leave their cell unchanged.
                        If Cablemanholes.Rows - 1 < i Then Cablemanholes.AddItem("", 0)

                        If Not IsDBNull(rsData.Fields("manholes_coor").Value) Then
                            Cablemanholes.set_TextMatrix(i, 0, rsData.Fields("manholes_coor").Value)
                        End If

                        If Not IsDBNull(rsData.Fields("manholes").Value) Then
                            Cablemanholes.set_TextMatrix(i, 1, rsData.Fields("manholes").Value)
                        End If
                        If Not IsDBNull(rsData.Fields("station").Value) Then
                            Cablemanholes.set_TextMatrix(i, 2, GlobalStringFunctions.makestring(rsData.Fields("station").Value, False))
                        End If
                        If Not IsDBNull(rsData.Fields("number").Value) Then
                            Cablemanholes.set_TextMatrix(i, 3, rsData.Fields("number").Value)
                        End If


                        If Not IsDBNull(rsData.Fields("diameter").Value) Then
                            Cablemanholes.set_TextMatrix(i, 4, rsData.Fields("diameter").Value)
                        End If
                        If Not IsDBNull(rsData.Fields("manholes_x").Value) Then
                            Cablemanholes.set_TextMatrix(i, 5, rsData.Fields("manholes_x").Value)
                        End If

                        If Not IsDBNull(rsData.Fields("manholes_y").Value) Then
                            Cablemanholes.set_TextMatrix(i, 6, rsData.Fields("manholes_y").Value)
                        End If

                        If Not IsDBNull(rsData.Fields("elevation").Value) Then
                            Cablemanholes.set_TextMatrix(i, 7, rsData.Fields("elevation").Value)
                        End If

                        If Not IsDBNull(rsData.Fields("depth").Value) Then
                            Cablemanholes.set_TextMatrix(i, 8, GlobalStringFunctions.makestring(rsData.Fields("depth").Value, False))
                        End If

                        If Not IsDBNull(rsData.Fields("ground").Value) Then
                            Cablemanholes.set_TextMatrix(i, 9, rsData.Fields("ground").Value)
                        End If

                        If Not IsDBNull(rsData.Fields("height").Value) Then
                            Cablemanholes.set_TextMatrix(i, 10, rsData.Fields("height").Value)
                        End If

                        If Not IsDBNull(rsData.Fields("length").Value) Then
                            Cablemanholes.set_TextMatrix(i, 11, rsData.Fields("length").Value)
                        End If

                        If Not IsDBNull(rsData.Fields("width").Value) Then
                            Cablemanholes.set_TextMatrix(i, 12, rsData.Fields("width").Value)
                        End If

                        If Not IsDBNull(rsData.Fields("type").Value) Then
                            Cablemanholes.set_TextMatrix(i, 13, rsData.Fields("type").Value)
                        End If

                        ' MoveNext is skipped after the last record, so the cursor never moves
                        ' past the end inside the loop.
                        If i < ntria Then rsData.MoveNext()
                    Next i

                    rsData.Close()
                    l = 2

                    ' Adds a blank row when the last row's manhole cell is filled, so an empty row
                    ' is left for new entries.
                    If Cablemanholes.get_TextMatrix(Cablemanholes.Rows - 1, 1) <> "" Then Cablemanholes.AddItem("", 0)
                    iprec = Combo1.SelectedIndex + 1
                    ' The 1-based position of the chosen pipeline in Combo1 is passed on.
                    pipes.AddAndSortNewManholes((iprec))

                Else

                    ' This view works like index 1 but uses ManholesGrid with four columns. An
                    ' empty cables result exits straight away, without the AddAndSortNewManholes
                    ' call that view 1 makes.
                    If Combo2.SelectedIndex = 2 Then
                        'grid water
                        If isNeedUpdate = 1 Then
                            k = Horizontal.Updatemanholes(ManholesGrid, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Cables, StartCount.Text)


                            If k = 0 Then
                                For i = 0 To Combo1.Items.Count - 1

                                    If Combo1.Items(i).ToString() = pipesname Then
                                        Combo1.SelectedIndex = i
                                        Exit Sub
                                    End If
                                Next
                            End If


                            For i = 2 To ManholesGrid.Rows - 1
                                ManholesGrid.RemoveItem(2)
                            Next
                            ManholesGrid.set_TextMatrix(1, 0, "")
                            ManholesGrid.set_TextMatrix(1, 1, "")
                            ManholesGrid.set_TextMatrix(1, 2, "")
                            ManholesGrid.set_TextMatrix(1, 3, "")
                        End If
                        isNeedUpdate = 1
                        modebox.SelectedIndex = 0
                        pipesname = Combo1.Text

                        db = pipes.pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select distinct pipes_id from pipes_list WHERE pipes_name=[pname]")
                        db.Parameters("pname").Value = pipesname
                        rs1 = db.OpenRecordset()
                        If rs1.RecordCount = 0 Then rs1.Close() : Exit Sub
                        rs1.MoveFirst()
                        Nm = rs1.Fields("pipes_id").Value
                        rs1.Close()

                        db1 = pipes.pipesdb.CreateQueryDef("", "select * FROM cables WHERE pipes_id=" & Nm)

                        rsData = db1.OpenRecordset()
                        If rsData.RecordCount = 0 Then rsData.Close() : Exit Sub

                        ' The grid is cleared again here because the earlier clear runs only when
                        ' isNeedUpdate was 1. Either way, the new rows never mix with old ones.
                        For i = 2 To ManholesGrid.Rows - 1
                            ManholesGrid.RemoveItem(2)
                        Next
                        ManholesGrid.set_TextMatrix(1, 0, "")
                        ManholesGrid.set_TextMatrix(1, 1, "")
                        ManholesGrid.set_TextMatrix(1, 2, "")
                        ManholesGrid.set_TextMatrix(1, 3, "")


                        rsData.MoveLast(0)
                        ntria = rsData.RecordCount
                        l = 1
                        rsData.MoveFirst()
                        For i = 1 To ntria

                            ' Rows - 2 < i keeps one spare row beyond the last filled one. For
                            ' example, a grid of 2 rows gets a third row for i = 1 and a fourth
                            ' for i = 2.
                            If ManholesGrid.Rows - 2 < i Then ManholesGrid.AddItem("", 0)

                            If Not IsDBNull(rsData.Fields("manholes").Value) Then
                                ManholesGrid.set_TextMatrix(i, 0, rsData.Fields("manholes").Value)
                            End If

                            If Not IsDBNull(rsData.Fields("length").Value) Then
                                ManholesGrid.set_TextMatrix(i, 1, rsData.Fields("length").Value)
                            End If

                            If Not IsDBNull(rsData.Fields("width").Value) Then
                                ManholesGrid.set_TextMatrix(i, 2, rsData.Fields("width").Value)
                            End If

                            If Not IsDBNull(rsData.Fields("type").Value) Then
                                ManholesGrid.set_TextMatrix(i, 3, rsData.Fields("type").Value)
                            End If

                            If i < ntria Then rsData.MoveNext()
                        Next i


                        ' Rows whose manhole cell is exactly one space are shrunk to zero height.
                        ' They stay in the grid but are not shown.
                        For i = 1 To ManholesGrid.Rows - 2
                            If ManholesGrid.get_TextMatrix(i, 0) = " " Then
                                ManholesGrid.set_RowHeight(i, 0)
                            End If
                        Next i

                        rsData.Close()
                        l = 2

                    End If

                End If
                ' Skips the listmanholes save, layout and load below, which apply only to types
                ' other than cables.
                GoTo Continue_pip_20

            Case Else

                ' GridRoad holds the left cable pipeline's own points only in the Centerline view
                ' (Combo2 index 0); the other views saved them when they were chosen.
                If cptype = GlobalEnums.PipelineType.Cables And Combo2.SelectedIndex = 0 Then
                    'move form from cable holes to present form
                    UpdateCablesIP(pipesname)
                End If
                ' Leaving the cable layout hides Combo2 and all the cable grids. DoEvents lets the
                ' form repaint before the longer load that follows.
                Combo2.SelectedIndex = -1
                Combo2.Visible = False
                listmanholes.Visible = True
                Frame1.Visible = True
                Cablemanholes.Visible = False
                GridRoad.Visible = False
                System.Windows.Forms.Application.DoEvents()

        End Select

        'update manholes
        If isNeedUpdate = 1 Then
            ' Same save-or-revert step as in the cable views, but for listmanholes. The previous
            ' pipeline's rows are stored under the old pipesname before the grid is emptied down
            ' to one blank row.
            k = Horizontal.Updatemanholes(listmanholes, pipesname, pipes.pipesdb, GlobalEnums.PipelineType.Drainage, StartCount.Text)
            If k = 0 Then
                For i = 0 To Combo1.Items.Count - 1
                    If Combo1.Items(i).ToString() = pipesname Then
                        Combo1.SelectedIndex = i
                        Exit Sub
                    End If
                Next
            End If
            For i = 2 To listmanholes.Rows - 1
                listmanholes.RemoveItem(2)
            Next
            listmanholes.set_TextMatrix(1, 0, "")
            listmanholes.set_TextMatrix(1, 1, "")
            listmanholes.set_TextMatrix(1, 2, "")
            listmanholes.set_TextMatrix(1, 3, "")
            listmanholes.set_TextMatrix(1, 4, "")
            listmanholes.set_TextMatrix(1, 5, "")
            listmanholes.set_TextMatrix(1, 6, "")
            listmanholes.set_TextMatrix(1, 7, "")
            listmanholes.set_TextMatrix(1, 8, "")
            listmanholes.set_TextMatrix(1, 9, "")
            listmanholes.set_TextMatrix(1, 10, "")
            listmanholes.set_TextMatrix(1, 11, "")
            listmanholes.set_TextMatrix(1, 12, "")
            listmanholes.set_TextMatrix(1, 13, "")
            listmanholes.set_TextMatrix(1, 14, "")
            listmanholes.set_TextMatrix(1, 18, "")
            listmanholes.set_TextMatrix(1, 19, "")

        End If
        ' Set here so the next change of selection will save the list that is about to be loaded.
        isNeedUpdate = 1


        ' Types 0 and 1 show the manhole name column and the manhole prefix panel. For example,
        ' with listmanholesColsWidth = 1000 the first four widths are 300, 300, 300 and 100.
        ' Label2 is centred: a width of 66 in a pane 200 wide gives Left = 67.
        If CurrentPipeType = 0 Or CurrentPipeType = 1 Then
            ToolPipes_Horizontal.Items(0).Visible = False
            listmanholes.set_ColWidth(0, listmanholesColsWidth * 0.3)
            listmanholes.set_ColWidth(1, listmanholesColsWidth * 0.3)
            listmanholes.set_ColWidth(2, listmanholesColsWidth * 0.3)
            listmanholes.set_ColWidth(3, listmanholesColsWidth * 0.1)
            Label2.Width = 70 - 70 / formWidth * 40 * GlobalParams.formScaleFactorW
            Label2.Left = (GlobalParams.panesRightWidth - Label2.Width) / 2
            pnlManholePrefix.Visible = True
        Else
            ' Type 2 is the only type reaching this branch. It hides column 1 (width 0), so with a
            ' base of 1000 the widths are 300, 0, 300 and 400, and it shows the station prefix
            ' panel instead.
            ToolPipes_Horizontal.Items(0).Visible = True
            listmanholes.set_ColWidth(0, listmanholesColsWidth * 0.3)
            listmanholes.set_ColWidth(1, 0)
            listmanholes.set_ColWidth(2, listmanholesColsWidth * 0.3)
            listmanholes.set_ColWidth(3, listmanholesColsWidth * 0.4)

            Label2.Width = 100 - 100 / formWidth * 40 * GlobalParams.formScaleFactorW
            Label2.Left = (GlobalParams.panesRightWidth - Label2.Width) / 2
            pnlManholePrefix.Visible = False
            pnlPipeStationPrefix.Visible = True
            pnlPipeStationPrefix.Left = 10

        End If

        ' Drainage with a "Rect." profile labels the pipe and manhole columns as sizes; other
        ' cases label them as diameters. Column 19 is always hidden, and only type 2 gets a
        ' vertical scroll bar alone.
        If CurrentPipeType = 1 And plfogram = "Rect." Then
            listmanholes.FormatString = "<Coor.     |<Man.      |<St.            |<P.size        |<|<|<|<|<|<|<size|<|<|<|<|<|<|<|<M.size          |<Man IL"

            listmanholes.set_ColWidth(19, 0)
            listmanholes.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarBoth
        ElseIf CurrentPipeType = 1 Then
            listmanholes.FormatString = "<Coor.     |<Man.      |<St.            |<P.diam       |<|<|<|<|<|<|<size|<|<|<|<|<|<|<|<M.diam          |<Man IL"
            listmanholes.set_ColWidth(19, 0)
            listmanholes.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarBoth
        ElseIf CurrentPipeType = 0 Then
            listmanholes.FormatString = "<Coor.     |<Man.      |<St.            |<P.diam    |<|<|<|<|<|<|<size|<|<|<|<|<|<|<|<M.diam  |<Man IL"
            listmanholes.set_ColWidth(19, 0)
            listmanholes.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarBoth
        Else
            listmanholes.FormatString = "<Coor.   |<Man.  |<St.        |<P.diam       |<|<|<|<|<|<|<size|<|<|<|<|<|<|<|<M.diam          |<Man IL"
            listmanholes.set_ColWidth(19, 0)
            listmanholes.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarVertical
        End If
        modebox.SelectedIndex = 0
        pipesname = Combo1.Text

        ' Same name-to-pipes_id lookup as in the cable views. If no row matches, the handler ends
        ' before the manholes load and before cptype is updated.
        db = pipes.pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text ( 255 ); select distinct pipes_id from pipes_list WHERE pipes_name=[pname]")
        db.Parameters("pname").Value = pipesname
        rs1 = db.OpenRecordset()
        If rs1.RecordCount = 0 Then rs1.Close() : Exit Sub
        rs1.MoveFirst()
        Nm = rs1.Fields("pipes_id").Value

        rs1.Close()
        rs1 = Nothing

        ' Rows are ordered by station, so grid row 1 is the lowest station.
        db1 = pipes.pipesdb.CreateQueryDef("", "select * FROM manholes WHERE pipes_id=" & Nm & " ORDER BY manholes_st ASC") ' Ascending
        rsData = db1.OpenRecordset()
        ' With no manholes, the grid is reduced to one blank row. Columns 4 to 17 are hidden, and
        ' a column width covers the whole column whatever the current row is.
        If rsData.RecordCount = 0 Then

            For i = 2 To listmanholes.Rows - 1
                listmanholes.RemoveItem(2)
            Next
            listmanholes.set_TextMatrix(1, 0, "")
            listmanholes.set_TextMatrix(1, 1, "")
            listmanholes.set_TextMatrix(1, 2, "")
            listmanholes.set_TextMatrix(1, 3, "")
            listmanholes.set_TextMatrix(1, 4, "")
            listmanholes.set_TextMatrix(1, 5, "")
            listmanholes.set_TextMatrix(1, 6, "")
            listmanholes.set_TextMatrix(1, 7, "")
            listmanholes.set_TextMatrix(1, 8, "")
            listmanholes.set_TextMatrix(1, 9, "")
            listmanholes.set_TextMatrix(1, 10, "")
            listmanholes.set_TextMatrix(1, 11, "")
            listmanholes.set_TextMatrix(1, 12, "")
            listmanholes.set_TextMatrix(1, 13, "")
            listmanholes.set_TextMatrix(1, 14, "")
            listmanholes.set_TextMatrix(1, 18, "")
            If pipes.tchek = False Then
                listmanholes.set_TextMatrix(0, 18, "M.diam")
            Else
                listmanholes.set_TextMatrix(0, 18, "M.size")
            End If
            For i = 0 To listmanholes.Rows - 1
                listmanholes.row = i
                For j = 4 To 17
                    listmanholes.set_ColWidth(j, 0)
                Next j
            Next i

        Else

            ' MoveLast is called for the same reason as in the cable load: it makes RecordCount
            ' the full count.
            rsData.MoveLast(0)
            ntria = rsData.RecordCount
            l = 1
            rsData.MoveFirst()

            ' Columns 4 to 17 still receive values below, but they are hidden from view.
            For j = 4 To 17
                listmanholes.set_ColWidth(j, 0)
            Next j
            For i = 1 To ntria

                If listmanholes.Rows - 1 < i Then listmanholes.AddItem("", 0)

                If Not IsDBNull(rsData.Fields("manholes_coor").Value) Then
                    listmanholes.set_TextMatrix(i, 0, rsData.Fields("manholes_coor").Value)
                End If

                If Not IsDBNull(rsData.Fields("manholes_name").Value) Then
                    listmanholes.set_TextMatrix(i, 1, rsData.Fields("manholes_name").Value)
                End If
                ' For drainage, column 3 prefers profile_size and falls back to the formatted
                ' diameter. Other types show the formatted diameter or leave the cell blank.
                If CurrentPipeType = 1 Then
                    If Not IsDBNull(rsData.Fields("profile_size").Value) Then
                        listmanholes.set_TextMatrix(i, 3, rsData.Fields("profile_size").Value)
                    Else
                        If Not IsDBNull(rsData.Fields("diameter").Value) Then
                            listmanholes.set_TextMatrix(i, 3, GlobalStringFunctions.makestring(rsData.Fields("diameter").Value, False))
                        End If
                    End If
                Else
                    If CurrentPipeType = 0 Then
                        If Not IsDBNull(rsData.Fields("diameter").Value) Then
                            listmanholes.set_TextMatrix(i, 3, GlobalStringFunctions.makestring(rsData.Fields("diameter").Value, False))
                        Else
                            listmanholes.set_TextMatrix(i, 3, "")
                        End If
                    Else
                        If Not IsDBNull(rsData.Fields("diameter").Value) Then
                            listmanholes.set_TextMatrix(i, 3, GlobalStringFunctions.makestring(rsData.Fields("diameter").Value, False))
                        Else
                            listmanholes.set_TextMatrix(i, 3, "")
                        End If
                    End If
                End If
                ' The column 18 header is set again on each pass and depends only on pipes.tchek.
                listmanholes.row = i
                If pipes.tchek = False Then
                    listmanholes.set_TextMatrix(0, 18, "M.diam")
                Else
                    listmanholes.set_TextMatrix(0, 18, "M.size")
                End If
                If Not IsDBNull(rsData.Fields("manholes_x").Value) Then
                    listmanholes.set_TextMatrix(i, 4, rsData.Fields("manholes_x").Value)
                End If

                If Not IsDBNull(rsData.Fields("manholes_y").Value) Then
                    listmanholes.set_TextMatrix(i, 5, rsData.Fields("manholes_y").Value)
                End If
                If Not IsDBNull(rsData.Fields("manholes_st").Value) Then
                    listmanholes.set_TextMatrix(i, 2, GlobalStringFunctions.makestring(rsData.Fields("manholes_st").Value, False))
                End If
                If Not IsDBNull(rsData.Fields("ip").Value) Then
                    listmanholes.set_TextMatrix(i, 6, rsData.Fields("ip").Value)
                End If
                If Not IsDBNull(rsData.Fields("il_lt").Value) Then
                    listmanholes.set_TextMatrix(i, 7, rsData.Fields("il_lt").Value)
                End If

                If Not IsDBNull(rsData.Fields("il_rt").Value) Then
                    listmanholes.set_TextMatrix(i, 8, rsData.Fields("il_rt").Value)
                End If

                If Not IsDBNull(rsData.Fields("slope").Value) Then
                    listmanholes.set_TextMatrix(i, 9, rsData.Fields("slope").Value)
                End If

                If Not IsDBNull(rsData.Fields("size").Value) Then
                    listmanholes.set_TextMatrix(i, 10, rsData.Fields("size").Value)
                End If

                ' size goes to both column 10 and the visible manhole size column 18.
                If Not IsDBNull(rsData.Fields("size").Value) Then
                    listmanholes.set_TextMatrix(i, 18, rsData.Fields("size").Value)
                End If

                ' If column 3 is still empty after the choice above, the raw, unformatted diameter
                ' is written there.
                If listmanholes.get_TextMatrix(i, 3) = "" And Not IsDBNull(rsData.Fields("diameter").Value) Then
                    listmanholes.set_TextMatrix(i, 3, rsData.Fields("diameter").Value)
                End If

                If Not IsDBNull(rsData.Fields("pop").Value) Then
                    listmanholes.set_TextMatrix(i, 11, rsData.Fields("pop").Value)
                End If

                If Not IsDBNull(rsData.Fields("height").Value) Then
                    listmanholes.set_TextMatrix(i, 12, GlobalStringFunctions.makeC(rsData.Fields("height").Value))
                End If

                ' A null shape is shown as "0" instead of leaving the cell as it was.
                If Not IsDBNull(rsData.Fields("shape").Value) Then
                    listmanholes.set_TextMatrix(i, 13, rsData.Fields("shape").Value)
                Else
                    listmanholes.set_TextMatrix(i, 13, CStr(0))
                End If

                If Not IsDBNull(rsData.Fields("ground").Value) Then
                    listmanholes.set_TextMatrix(i, 14, GlobalStringFunctions.makeC(rsData.Fields("ground").Value))
                End If
                If Not IsDBNull(rsData.Fields("wall_thick").Value) Then
                    listmanholes.set_TextMatrix(i, 15, GlobalStringFunctions.makeC(rsData.Fields("wall_thick").Value))
                End If

                If Not IsDBNull(rsData.Fields("receptor").Value) Then
                    listmanholes.set_TextMatrix(i, 16, GlobalStringFunctions.makeC(rsData.Fields("receptor").Value))
                End If

                If Not IsDBNull(rsData.Fields("manholes_material").Value) Then
                    listmanholes.set_TextMatrix(i, 17, rsData.Fields("manholes_material").Value)
                End If

                If Not IsDBNull(rsData.Fields("manhole_IL").Value) Then
                    If Not IsDBNull(rsData.Fields("manhole_IL").Value) Then
                        listmanholes.set_TextMatrix(i, 19, rsData.Fields("manhole_IL").Value)
                    End If
                End If


                If i < ntria Then rsData.MoveNext()
            Next i

            l = 2
            ' Adds a blank row for new entries when the last row's station cell is filled.
            If listmanholes.get_TextMatrix(listmanholes.Rows - 1, 2) <> "" Then listmanholes.AddItem("", 0)
            ' Stores the x and y cells (columns 4 and 5) of the grid's last row in MODULE11 for
            ' later use. A value of 0 is replaced by -5000.55.
            With listmanholes
                .row = .Rows - 1
                .col = 4
                MODULE11.ip_lastx2 = ROADS.PortVal(.Text)
                .col = 5
                MODULE11.ip_lasty2 = ROADS.PortVal(.Text)
                If MODULE11.ip_lastx2 = 0 Then MODULE11.ip_lastx2 = -5000.55
                If MODULE11.ip_lasty2 = 0 Then MODULE11.ip_lasty2 = -5000.55

            End With
        End If
        rsData.Close()
        rsData = Nothing
' The common end for successful loads: cptype records this type for the next call, and the
' progress bar on form ew is reset and hidden.
Continue_pip_20:
        SetWSPrefixTextToForm()
        cptype = CurrentPipeType
        My.Forms.ew.ProgressBar.Value = 0
        My.Forms.ew.ProgressBar.Visible = False
        Exit Sub
' Reached only from cable view 1 when the pipeline has no cable rows. It starts the manhole list
' from the 1-based position of the chosen pipeline and skips the cptype update.
Na_mi_to_ksekinisw:

        iprec = Combo1.SelectedIndex + 1
        pipes.AddAndSortNewManholes((iprec))



        Exit Sub

' The error's description is logged, and the handler then ends whatever the error number was.
err_:
        Dim e As ErrObject = Err()
        Logger.LogError("Combo1_SelectedIndexChanged Error = " & e.Description)

        If Err.Number = 3014 Then Exit Sub
    End Sub
End Class
