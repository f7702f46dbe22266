' Event handlers for the cross-section form's section grid, where each row holds a section name
' (column 1), a station (column 2) and an elevation (column 3). A click loads the chosen row: it
' saves layer slopes under the old station, reads the new row into the form, refills the side,
' utility, land, structure and basin grids from the database, and draws the section as design or
' existing road. Entering the grid writes screen data back under the station, and leaving it fills
' in missing elevations from the road's longitudinal profile. Station2.Text is the station key
' shared by all of these steps.
Option Compare Text
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

#Region "events of sectionList "
    Public Sub SectionsList_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SectionsList.ClickEvent
        ' When the block check box is ticked, clicking a row does nothing.
        If block.CheckState Then Exit Sub
        On Error GoTo err_
        Dim generalpar As GeneralParameters.Parameters
        Dim edgesl As RoadLayout.VarSlopes, land As RoadLayout.Develop
        edgesl.Initialize()
        Dim cc As Short, r As Short, c As Short
        Dim rec As DAO.Recordset


        Dim recrd As Object, SS As String, SC As String
        Dim bermscreen As RoadSect.Utilit

        ' Read before any column change, so it is the station of the clicked row; an empty value
        ' sends the handler down the short path below.
        Dim CUR As String = SectionsList.get_TextMatrix(SectionsList.row, 2)

        flagutil = True
        c = SectionsList.col
        r = SectionsList.row

        DxfSectC = False
        Dim Inl As Short, pertInl As Short, MyIndexInc As Short, Valu As String = ""
        GetSmoot(MyIndexInc, SC, Inl, pertInl, Valu)
        Exclude = pertInl
        GlobalParams.generalParam.readparameters(generalpar)

        ' The clicked cell is kept in c and r because the code below moves the grid's column to
        ' read cells, and both exit paths put it back.
        c = SectionsList.col
        r = SectionsList.row
        Call SectArray2(cc, False)
        ' Station2 still holds the previous section's station here, so the layer slopes shown on
        ' the left (0) and right (1) screens are stored under that station. This only happens when
        ' tab 0 is selected and a real layer (index above 0) is chosen.
        If LeftT.SelectedIndex = 0 Then
            If cmbInsertLayersL.SelectedIndex > 0 Then
                Call RoadSectLayers.getSlopeLayerScreen(SlopeExistL, 0)
                Call RoadSectLayers.PutSlopeLayerE(SlopeExistL, CStr(MyCsng(ConvertPoint(station2.Text))), cmbInsertLayersL.Text)
                Call RoadSectLayers.PutSlopeLayerScreen(SlopeExistL, 0)
            End If
        End If
        If RightT.SelectedIndex = 0 Then
            If cmbInsertLayersR.SelectedIndex > 0 Then

                Call RoadSectLayers.getSlopeLayerScreen(SlopeExistL, 1)
                Call RoadSectLayers.PutSlopeLayerE(SlopeExistL, CStr(MyCsng(ConvertPoint(station2.Text))), cmbInsertLayersR.Text)
                Call RoadSectLayers.PutSlopeLayerScreen(SlopeExistL, 1)

            End If
        End If
        SND = 5
        ' Redraw stays off while the column is moved to read the name, station and elevation, and
        ' is turned back on before the handler ends.
        SectionsList.Redraw = False
        SectionsList.col = 1
        CurrentSect = SectionsList.Text
        Name1.Text = CurrentSect
        SectionsList.col = 2
        ' The station goes through ConvertPoint and MyCsng and back to text, so the box holds a
        ' number in the form's format rather than the raw cell text.
        station2.Text = CStr(MyCsng(ConvertPoint(SectionsList.Text)))
        Me.Text = "Cross sections - Section's Name : " & CurrentSect
        CurrentRow.Text = SectionsList.row.ToString
        Name1.Visible = True
        ' The elevation column is read and shown in the title only when NoDes is False.
        If NoDes = False Then
            SectionsList.col = 3
            Elevation1.Text = SectionsList.Text
            Me.Text = "Cross sections - Section's Name : " & CurrentSect & "   /Elevation: " & makeC(MyCsng(ConvertPoint(SectionsList.Text)))
        End If

        Call FillSides()
        ' With station2 now holding the new station, the layer slopes stored for it are loaded
        ' back into the left and right screens.
        If LeftT.SelectedIndex = 0 Then
            If cmbInsertLayersL.SelectedIndex > 0 Then

                Call RoadSectLayers.GetSlopeLayerE(SlopeExistL, CStr(MyCsng(ConvertPoint(station2.Text))), cmbInsertLayersL.Text)
                Call RoadSectLayers.PutSlopeLayerScreen(SlopeExistL, 0)

            End If
        End If
        If RightT.SelectedIndex = 0 Then
            If cmbInsertLayersR.SelectedIndex > 0 Then

                Call RoadSectLayers.GetSlopeLayerE(SlopeExistL, CStr(MyCsng(ConvertPoint(station2.Text))), cmbInsertLayersR.Text)
                Call RoadSectLayers.PutSlopeLayerScreen(SlopeExistL, 1)

            End If
        End If
        Call Clear1()
        Call GetBerma2()
        Call GetBeside2()
        Call GetEdgeSlopes2()
        ' A row with no name or no station gets only the layer grids, looked up by section name,
        ' and then returns before any table is loaded from the database.
        If CurrentSect = "" Or CUR = "" Then
            SectionsList.col = c
            SectionsList.row = r
            Exist.Redraw = True
            Basin.Redraw = True
            Structure_Renamed.Redraw = True
            SectionsList.Redraw = True

            Dim LayerL As Object
            Dim LayerR As Object
            Call WhatTableOfLayer(LayerL, LayerR)
            If Not LayerL Is Nothing Then Call RoadSectLayers.GetSectLayers(Globalvalue, LayerL, CurrentSect, cmbInsertLayersL.Text, CShort(LeftT.SelectedIndex))
            If Not LayerR Is Nothing Then Call RoadSectLayers.GetSectLayers(Globalvalue, LayerR, CurrentSect, cmbInsertLayersR.Text, CShort(RightT.SelectedIndex))

            ExistInsert.Redraw = True
            DesInsert.Redraw = True
            StructInsert.Redraw = True
            Call Fillnums()
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
        SS = "exist1"
        If CurrentSect = "" Then
            SS = ""
        End If
        ' recrd is late-bound, so the same FillAllTbls call fills each grid from the table named
        ' in SS: first exist1, then structure1 and basin1.
        recrd = Exist
        Call FillAllTbls(db, SS, recrd)

        Call FillRD("")
        Call FillLD("")



        bermscreen.Initialize()
        ' Setting Rows to 1 and then 8 clears the previous section's utility rows and leaves an
        ' 8-row grid for PutUtilSCREEN to fill.
        Util.Rows = 1
        Util.Rows = 8

        Call GetUtil(Globalvalue, MyCsng(ConvertPoint(station2.Text)), bermscreen)
        Call PutUtilSCREEN(bermscreen)
        Call Fillnum10(Util)

        Call FillBarrier(Globalvalue, station2.Text)


        Call GetLand(Globalvalue, MyCsng(ConvertPoint(station2.Text)), land)
        Call PutLandSCREEN(land)


        SS = "structure1"
        If CurrentSect = "" Then
            SS = ""
        End If
        recrd = Structure_Renamed
        Call FillAllTbls(db, SS, recrd)

        SS = "basin1"
        If CurrentSect = "" Then
            SS = ""
        End If
        recrd = Basin
        Call FillAllTbls(db, SS, recrd)


        ' Slopes are recomputed in the basin and structure grids after both are filled, and each
        ' grid is then scrolled so row 38 is at the top.
        recrd = Basin
        Call updateallslopes(recrd)
        recrd.TopRow = 38
        recrd = Structure_Renamed
        Call updateallslopes(recrd)
        recrd.TopRow = 38

        Call GetSide(edgesl, station2.Text, SideSlope)

        ' Single quotes in the road name are doubled for the SQL literal, so a road named a'b is
        ' matched as 'a''b'.
        rec = db.OpenRecordset("select  * from roadslist WHERE road='" & Replace(Globalvalue, "'", "''") & "'")

        ' The dese field picks the drawing. 0 draws the design section, and any other non-null
        ' value draws the existing section from the Tab field, which is set to "110" when empty. A
        ' null dese is first set from the general parameters' DesOrE (0 design, 1 existing) and
        ' saved.
        If Not IsDBNull(rec.Fields("dese").Value) AndAlso rec.Fields("dese").Value = 0 Then
            Call Drawsect()
        Else
            If IsDBNull(rec.Fields("dese").Value) Then
                rec.Edit()
                rec.Fields("dese").Value = generalpar.DesOrE
                rec.Update()
                Select Case generalpar.DesOrE
                    Case 0 ' computations with des road
                        Call Drawsect()
                    Case 1 ' computations with exist road
                        Call DrawsectE(rec.Fields("Tab").Value)
                End Select
            Else
                If Not IsDBNull(rec.Fields("Tab").Value) Then
                    Call DrawsectE(rec.Fields("Tab").Value)
                Else
                    rec.Edit()
                    rec.Fields("Tab").Value = "110"
                    rec.Update()
                    Call DrawsectE("110")
                End If
            End If
        End If
        rec.Close()
        rec = Nothing

        Dim LayerL1 As Object
        Dim LayerR1 As Object
        Call WhatTableOfLayer(LayerL1, LayerR1)
        ' Layers are loaded again by station after drawing, except when the combo shows item 0 or
        ' nothing (-1).
        If cmbInsertLayersL.SelectedIndex <> 0 And cmbInsertLayersL.SelectedIndex <> -1 Then
            Call RoadSectLayers.GetSectLayers(Globalvalue, LayerL1, station2.Text, cmbInsertLayersL.Text, CShort(LeftT.SelectedIndex))
        End If
        If cmbInsertLayersR.SelectedIndex <> 0 And cmbInsertLayersR.SelectedIndex <> -1 Then
            Call RoadSectLayers.GetSectLayers(Globalvalue, LayerR1, station2.Text, cmbInsertLayersR.Text, CShort(RightT.SelectedIndex))
        End If
        Call Fillnums()


        SectionsList.col = c
        SectionsList.row = r


        DesInsert.Redraw = True
        Exist.Redraw = True
        Basin.Redraw = True
        Structure_Renamed.Redraw = True
        Cursor.Current = Cursors.Default

        Call PaintROW(SectionsList, 2, 0)
        Exit Sub
' Error 13 (type mismatch) skips the failing statement so the rest of the section still loads.
err_:


        If Err.Number = 13 Then Resume Next
        ' Error 438 (object does not support the property or method) leads to creating the
        ' typical, berm, edge-slope, smoothing and utility data for the road. Resume then runs the
        ' failing statement again.
        If Err.Number = 438 Then

            If Not rec Is Nothing Then rec.Close()
            rec = Nothing
            Call CreateTypical(Globalvalue)

            Call CreateBerma(Globalvalue)
            Call CreateEdgeSlopes(Globalvalue)


            Call AddTosmooth()
            Call CreateUtil(Globalvalue)
            Logger.LogInfo("cross sectionslist error resume =" & Err.Description)
            Resume

        End If

        ' For any other error the grids are redrawn and the handler ends without loading further.
        Exist.Redraw = True
        Basin.Redraw = True
        Structure_Renamed.Redraw = True
        SectionsList.Redraw = True
    End Sub

    ''' <summary>
    ''' Saves the current screen data to the database when focus comes back to the grid, before
    ''' another row can be clicked.
    ''' </summary>
    Public Sub SectionsList_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SectionsList.Enter
        Dim RR As Short

        RR = SectionsList.row
        ' writetoDB can move the grid's row, so the row is saved in RR first and put back after.
        writetoDB()
        SectionsList.row = RR
        SectionsList.col = 1
        Basin.Redraw = True

        ' Berm, edge-slope and beside data are read for the station in station2, and the utility
        ' and land screens are stored under that same station.
        Call GetBerma(MyCsng(ConvertPoint(station2.Text)), Xberma, Hberma, SLberma)
        Call GetEdgeSlopes(MyCsng(ConvertPoint(station2.Text)), GLOBALSLOPE2)
        Call GetBeside(MyCsng(ConvertPoint(station2.Text)), Be)
        Call Fillnum10(Util)
        Dim k As RoadSect.Utilit
        GetUtilSCREEN(k)
        Call PutUtil(Globalvalue, MyCsng(ConvertPoint(station2.Text)), k)

        Dim l As RoadLayout.Develop
        GetlandSCREEN(l)
        Call PutLand(Globalvalue, MyCsng(ConvertPoint(station2.Text)), l)
    End Sub

    ''' <summary>
    ''' Delete in column 0 erases the row. Key codes 43 to 57, which include the digits 48 to 57,
    ''' repaint the row, and any error is cleared without a message.
    ''' </summary>
    Private Sub SectionsList_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles SectionsList.KeyDownEvent
        On Error GoTo err_
        If e.KeyCode = System.Windows.Forms.Keys.Delete And SectionsList.col = 0 Then
            Erase1()
        End If
        If (e.KeyCode >= 43 And e.KeyCode <= 57) Then
            Call PaintROW(SectionsList, 2, 0)
        End If

        Exit Sub
err_:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Enter in the station column sorts the grid and moves to the name cell of the next row. Enter
    ''' in any other column adds a blank row.
    ''' </summary>
    Private Sub SectionsList_KeyPressEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles SectionsList.KeyPressEvent

        Dim KeyAscii As Short = e.KeyAscii
        If KeyAscii = 13 Then
            If SectionsList.col = 2 Then
                Call Sort8(SectionsList)
            End If

            If SectionsList.col = 2 Then
                If SectionsList.row < SectionsList.Rows - 1 Then
                    SectionsList.row = SectionsList.row + 1
                    SectionsList.col = 1
                    ' When the cursor reaches the seventh row below the top visible row, the grid
                    ' scrolls one row so the cursor stays in view.
                    If SectionsList.row = SectionsList.TopRow + 7 Then
                        SectionsList.TopRow = SectionsList.TopRow + 1
                        SectionsList.Refresh()
                    End If
                End If
            Else
                ' On the second-to-last row a blank row is added at the end and selected.
                ' Elsewhere a blank row is inserted at the current index, which pushes the current
                ' row down.
                If SectionsList.row = SectionsList.Rows - 2 Then
                    SectionsList.AddItem("")
                    SectionsList.row = SectionsList.row + 1
                Else
                    SectionsList.AddItem("", SectionsList.row)
                End If
                SectionsList.Redraw = True
            End If

        End If

    End Sub

    ''' <summary>
    ''' Stations with more than two decimals are reformatted: for "12.345" the text after the point
    ''' is "345", its length 3 is above 2, so makestring rewrites it, while "12.3" stays as typed.
    ''' </summary>
    Private Sub SectionsList_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SectionsList.LeaveCell
        If SectionsList.col = 2 Then
            If InStr(SectionsList.Text, ".") Then
                If Len(Mid(SectionsList.Text, InStr(SectionsList.Text, ".") + 1)) > 2 Then
                    SectionsList.Text = makestring(MyCsng(SectionsList.Text), False)
                End If
            End If
        End If
        ' FLAG5 lets DesEle run once on leaving a station cell, and the flag is cleared before the
        ' call.
        If SectionsList.col = 2 And FLAG5 Then
            FLAG5 = False
            SectionsList.Redraw = False
            DesEle()
            SectionsList.Redraw = True
        End If

    End Sub

    ''' <summary>
    ''' Fills every empty elevation cell by working out the level at its station from the road's
    ''' longitudinal profile.
    ''' </summary>
    Public Sub SectionsList_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SectionsList.Leave
        Dim cctemp As Object
        On Error GoTo err_
        Dim rec As DAO.Recordset
        ' r1 and r2 keep the grid's row and selection end when focus leaves.
        r1 = SectionsList.row
        Dim j As Short
        Dim estration(), estrationtemp() As Single, estrheights() As Single, m As Short
        Dim estrdia() As Single, estrtype() As String
        Dim gas As Single, gasHeight As Single, Fdia As Object
        r2 = SectionsList.RowSel
        cctemp = SectionsList
        Call Sort8(cctemp)
        Dim ccc1 As Short, tempid1
        Dim n1 As String, head As Single, level As Single, z1 As String
        ccc1 = SectionsList.row
        Dim myindexid As Object
        rec = db.OpenRecordset("select distinct *  from LONgDES WHERE road='" & Replace(Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
        If rec.RecordCount = 0 Then
            m = False
            rec.Close()
            rec = Nothing
            Exit Sub
        End If
        ' MoveLast and then MoveFirst make the DAO recordset report its full RecordCount before
        ' the arrays are sized.
        rec.MoveLast()
        rec.MoveFirst()
        ' The arrays are 1-based, with index 0 unused, and sized to the record count. Rows whose
        ' field 1 is blank are skipped, so fewer slots may be filled.
        ReDim estration(rec.RecordCount), estrheights(rec.RecordCount), estrationtemp(rec.RecordCount), estrdia(rec.RecordCount), estrtype(rec.RecordCount)
        tempid1 = 1
        For myindexid = 1 To rec.RecordCount
            ' tempid1 goes up only after a stored point that is not the last record. For rows A, B
            ' and then a blank row, A goes to 1 and B to 2, tempid1 becomes 3, and the blank row
            ' at EOF takes it back to 2, so m is 2.
            If Trim(rec.Fields(1).Value) <> "" Then
                n1 = rec.Fields(1).Value
                If n1 <> "" Then estration(tempid1) = CDbl(ConvertPoint(n1))
                If Trim(rec.Fields(2).Value) <> "" Then
                    Dim s1 As String
                    s1 = rec.Fields(2).Value
                    estrationtemp(tempid1) = CDbl(ConvertPoint(s1))
                End If
                ' Fdia keeps the last diam given, for a "d" height on a point with no diam of its own.
                If Not IsDBNull(rec.Fields("diam").Value) Then Fdia = rec.Fields("diam").Value
                If Not IsDBNull(rec.Fields(3).Value) Then
                    z1 = rec.Fields(3).Value
                    ' A height ending in d or D is that many diameters: the number times diam
                    ' times 0.025. For example "2d" with diam 40 gives 2 × 40 × 0.025 = 2.
                    If InStr(1, z1, "d") Or InStr(1, z1, "D") Then
                        If Not IsDBNull(rec.Fields("diam").Value) Then
                            estrheights(tempid1) = CSng(ConvertPoint(MyCsng(CDbl(Strings.Left(z1, Len(z1) - 1)) * rec.Fields("diam").Value * 0.025))) 'array with numbers
                        Else
                            estrheights(tempid1) = CSng(ConvertPoint(MyCsng(CDbl(Strings.Left(z1, Len(z1) - 1)) * Fdia * 0.025))) 'array with numbers
                        End If
                    Else
                        estrheights(tempid1) = CSng(ConvertPoint(z1))
                    End If
                End If
                If GlobalGas = 1 Then
                    If Not IsDBNull(rec.Fields("diam").Value) Then estrdia(tempid1) = rec.Fields("diam").Value
                    If Not IsDBNull(rec.Fields("Types").Value) Then estrtype(tempid1) = rec.Fields("Types").Value
                End If

                rec.MoveNext()
                If rec.EOF Then Exit For
                tempid1 = tempid1 + 1
            Else
                rec.MoveNext()
                If rec.EOF Then tempid1 = tempid1 - 1 : Exit For
            End If
        Next
        ' m is the number of stored profile points, and it becomes 0 when there is one or none.
        m = CShort(tempid1)

        If m <= 1 Then m = False
        rec.Close() : rec = Nothing

        With SectionsList
            .col = 1
            .row = .Rows - 1
            ' An extra empty row is added when the last row has a name, so there is always a blank
            ' row at the end.
            If .Text <> "" Then .Rows = .Rows + 1
            For j = 1 To .Rows - 2
                .row = j
                .col = 3
                ' Only rows with an empty elevation are computed, from the station in column 2. In
                ' gas mode OnGAS3 also gives a gas height, which goes into column 12.
                If .Text = "" Then
                    .col = 2
                    head = MyCsng(ConvertPoint(.Text))
                    If GlobalGas = False Then
                        Call OnLong2(estration, estrationtemp, estrheights, m, head, level, False) 'output in root -Calc
                    Else
                        Call OnGAS3(estration, estrationtemp, estrheights, m, estrdia, estrtype, gas, gasHeight, level, head) 'output to rootGas
                        .set_TextMatrix(.row, 12, makestring(gasHeight, False))
                    End If
                    .col = 3
                    ' With language 2 the level is written as a plain number; otherwise makeC
                    ' formats it.
                    If language = 2 Then .Text = CDbl(ConvertPoint(level)) Else .Text = makeC(level)
                End If
            Next
        End With
        SectionsList.row = ccc1
        Exit Sub
' ERH handles the error, and Resume Next carries on with the following statement.
err_:
        Call ERH(Err)
        Resume Next

    End Sub

#End Region
End Class
