' Rebuilds the ground line of the current road cross-section from stored surface data and loads it
' into one of the form's section grids. Get31 cuts the section itself from the files with the .cor
' and .tri extensions, and Get41 hands the cut to SectGround using the .dor and .dri files. Both
' look up the road's center flag and pick the target layer from the insert-layer combo or from
' WhichTable2. Both refuse ditch layers, ask for confirmation and mark the section as updated
' before touching any data. The station comes from column 2 of the current SectionsList row and
' the widths from Left5 and Right5; the result goes through Throw5 and FillGround into the grid
' chosen by RightT. Option Compare Text makes the = and <> string comparisons in this file
' case-insensitive.
Option Compare Text

Imports System.Math

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cuts the ground profile across the current station from the points read from project files,
    ''' optionally replaces the center level, and loads the profile into the grid selected by
    ''' RightT. It returns without changing grids if the layer is a ditch, the user cancels, or
    ''' TopoSect reports a nonzero result.
    ''' </summary>
    Public Sub Get31()
        Dim progressDone As Object
        Dim result As Short
        Dim ang As Single
        Dim xLeft, yLeft, xRight, yRight As Double
        Dim H(), X11(), Y11() As Single
        Dim X(), Y() As Double
        Dim line4Ax(), line4Ay() As Single
        Dim BC7, longN As Short
        Dim Outx(), Outy() As Single
        Dim temp333, LayerName As String
        Dim Fld As Object
        Dim Cline() As String
        Dim center As Short
        Dim Lines1x(), Lines1y() As Double
        Dim Lines1z() As Single
        Dim leftOffset, rightOffset As Single
        Dim param As GeneralParameters.Parameters
        Dim sinalfa, cosalfa As Single
        Dim alfa As Object
        Dim n, llevels As Integer
        Dim cx, cy, que As String
        Dim lngFunct As Object
        Dim max_de As Single
        Dim cnt As Short
        Dim m1, t, user As Single
        Dim NewZ(80) As Single
        Dim rs As DAO.Recordset
        Dim lines1(), Irighth(), arraya() As Integer

        On Error GoTo eer1123
        GlobalParams.generalParam.readparameters(param)
        ' MinIntervalOffset is passed to TopoSect as max_de, and a stored value of 0 falls back to
        ' 0.4.
        max_de = param.MinIntervalOffset

        If max_de = 0 Then max_de = 0.4

        ' Doubling single quotes keeps a road name containing an apostrophe from ending the SQL
        ' literal. Only the center field is used; a null leaves center at 0, which skips the
        ' center-level step later.
        rs = db.OpenRecordset("select *  from roadslist where road=" & "'" & Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not IsDBNull(rs.Fields("center").Value) Then center = rs.Fields("center").Value
        rs.Close()
        rs = Nothing

        cnt = 0

        Dim AnotherTable As Short = 0
        ' Index 0 and -1 (no selection) both mean the default layer, resolved by WhichTable2. Any
        ' other entry names an insert layer and sets AnotherTable, so results go to the InsertR
        ' grids and are saved with PutSectLayers.
        If cmbInsertLayersR.SelectedIndex <> 0 And cmbInsertLayersR.SelectedIndex <> -1 Then
            LayerName = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex)
            AnotherTable = 1
        Else
            WhichTable2(temp333, LayerName, Fld)
        End If
        ' Ditch layers are never overwritten by this routine, and the match ignores case.
        If UCase(LayerName) = UCase("Right ditch") Or UCase(LayerName) = UCase("left ditch") Then
            Exit Sub
        End If

        ' Confirmation comes before any state changes. Basin.Redraw is set before the Cancel
        ' check, so a cancel still leaves that grid redrawing.
        lngFunct = MsgBox(convertstring("About to erase", param.lang) & "  " & LayerName & " " & convertstring("data", param.lang), MsgBoxStyle.OkCancel, convertstring("Warning", param.lang))
        Basin.Redraw = True
        If lngFunct = MsgBoxResult.Cancel Then Exit Sub
        ' From here on the section counts as changed (FLAG10, the database update field for
        ' CurrentSect, column 15 of the current row), even if no ground line is produced later.
        FLAG10 = True
        Call UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' Loads the centerline geometry for the road in Globalvalue; OnCenterLine and
        ' LeftRightXYbyLayer use it to place points at station m1.
        GEtRoadData(Cline, X, Y, H, X11, Y11, BC7, Globalvalue, False, "")

        cx = project & ".g"
        cy = project & ".cor"
        que = project & ".tri"
        ' The index arrays start with one slot before ReadFromFiles fills them together with the
        ' coordinate arrays from the .cor and .tri files.
        ReDim lines1(1)
        ReDim Irighth(1)
        ReDim arraya(1)
        ReadFromFiles(Lines1x, Lines1y, Lines1z, lines1, Irighth, arraya, cy, que, 0, 0)

        ' longN = 0 means no profile was found under longexist, which switches how the center
        ' level is obtained below.
        GetLong2(line4Ax, line4Ay, longN, "longexist", "")

        ' The left end is placed at offset -t and the right end at offset -user along the
        ' centerline normal.
        t = MyCsng(Left5.Text)
        user = MyCsng(Right5.Text)

        ' Column 2 of the current row holds the station. An empty cell skips the whole computation
        ' but still restores the cursor and finishes the progress bar.
        SectionsList.row = MyCsng(CurrentRow.Text)
        SectionsList.col = 2
        If SectionsList.Text <> "" Then

            m1 = MyCsng(SectionsList.Text)

            n = UBound(Lines1x)
            llevels = UBound(lines1)

            ' With layer-based topography, a zero coordinate on a side is treated as no endpoint
            ' found, and that side falls back to the typed width. Otherwise the width is replaced
            ' by the returned offset, with the left one negated.
            If GetTopoByLayer(Globalvalue) Then
                LeftRightXYbyLayer(X, Y, H, X11, Y11, BC7, m1, xLeft, yLeft, xRight, yRight, Globalvalue, leftOffset, rightOffset)
                If xLeft = 0 Or yLeft = 0 Then
                    OnCenterLine(X, Y, H, X11, Y11, BC7, m1, -t, xLeft, yLeft, ang)
                Else
                    t = -leftOffset
                End If
                If xRight = 0 Or yRight = 0 Then
                    OnCenterLine(X, Y, H, X11, Y11, BC7, m1, -user, xRight, yRight, ang)
                Else
                    user = rightOffset
                End If
            Else
                OnCenterLine(X, Y, H, X11, Y11, BC7, m1, -t, xLeft, yLeft, ang)
                OnCenterLine(X, Y, H, X11, Y11, BC7, m1, -user, xRight, yRight, ang)
            End If

            ' The section direction is the angle of the left-to-right chord. TopoSect uses its
            ' sine and cosine with t, user and max_de to sample the surface between the two
            ' endpoints into Outx and Outy.
            alfa = geom.alfa(xLeft, yLeft, xRight, yRight)
            sinalfa = Sin(alfa)
            cosalfa = Cos(alfa)
            TopoSect(Lines1x, Lines1y, Lines1z, lines1, Irighth, arraya, n, llevels, xLeft, yLeft, xRight, yRight, t, user, max_de, sinalfa, cosalfa, Outx, Outy, result)
            ' A nonzero result ends the routine before any grid is cleared.
            If result <> 0 Then Exit Sub

            ' When the road's center flag is set, Outy(40) is replaced. It comes from the surface
            ' at the centerline point through Level3 when there is no longitudinal profile, and
            ' from that profile at m1 through OnLong otherwise.
            If center <> 0 Then
                If longN = 0 Then
                    OnCenterLine(X, Y, H, X11, Y11, BC7, m1, 0, xLeft, yLeft, ang)
                    Outy(40) = Level3(xLeft, yLeft, Lines1x, Lines1y, Lines1z, lines1, Irighth, arraya, 0)
                Else
                    OnLong(line4Ax, line4Ay, longN, m1, Outy(40))
                End If
            End If

            '*******SECTION**************
            Select Case RightT.SelectedIndex
                ' Tabs 0, 1 and 2 map to the existing-ground, Basin and structure grids. Tabs 3
                ' and 4 write nothing here, so only Fillnums runs for them.
                Case 0

                    If AnotherTable = 1 Then

                        ' Dropping to one row discards the old contents before the grid grows back
                        ' to 82 rows; TopRow 38 scrolls the view to that row.
                        ExistInsertR.Rows = 1
                        ExistInsertR.Rows = 82
                        ExistInsertR.TopRow = 38
                        ' Throw5 receives the output arrays with the longitudinal profile, longN,
                        ' the station and NewZ before FillGround writes Outx and Outy into the
                        ' grid.
                        Throw5(Outx, Outy, line4Ax, line4Ay, longN, m1, NewZ)
                        FillGround(ExistInsertR, Outx, Outy)
                        ' Insert layers are stored per road, station and layer name through
                        ' PutSectLayers, and the last argument matches the tab index.
                        PutSectLayers(Globalvalue, ExistInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 0)

                    Else
                        Exist.Rows = 1
                        Exist.Rows = 82
                        Exist.TopRow = 38
                        Throw5(Outx, Outy, line4Ax, line4Ay, longN, m1, NewZ)
                        FillGround(Exist, Outx, Outy)
                        ' Default-layer grids are saved through their own Update routine instead
                        ' of PutSectLayers.
                        UpdateExist()

                    End If

                Case 1
                    If AnotherTable = 1 Then

                        DesInsertR.Rows = 1
                        DesInsertR.Rows = 82
                        DesInsertR.TopRow = 38
                        Throw5(Outx, Outy, line4Ax, line4Ay, longN, m1, NewZ)
                        FillGround(DesInsertR, Outx, Outy)
                        PutSectLayers(Globalvalue, DesInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 1)
                        ' For design and structure insert layers, the saved data is read back into
                        ' the grid right after saving.
                        GetSectLayers(Globalvalue, DesInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 1)

                    Else
                        Basin.Rows = 1
                        Basin.Rows = 82
                        Basin.TopRow = 38
                        Throw5(Outx, Outy, line4Ax, line4Ay, longN, m1, NewZ)
                        FillGround(Basin, Outx, Outy)
                        UpdateBasin()

                    End If

                Case 2
                    If AnotherTable = 1 Then

                        StructInsertR.Rows = 1
                        StructInsertR.Rows = 82
                        StructInsertR.TopRow = 38
                        Throw5(Outx, Outy, line4Ax, line4Ay, longN, m1, NewZ)
                        FillGround(StructInsertR, Outx, Outy)
                        PutSectLayers(Globalvalue, StructInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 2)
                        GetSectLayers(Globalvalue, StructInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 2)

                    Else
                        Structure_Renamed.Rows = 1
                        Structure_Renamed.Rows = 82
                        Structure_Renamed.TopRow = 38

                        Throw5(Outx, Outy, line4Ax, line4Ay, longN, m1, NewZ)
                        FillGround(Structure_Renamed, Outx, Outy)

                        UpdateStructure()

                    End If

                Case 3

                Case 4

            End Select

            ' Fillnums runs for every tab, including 3 and 4.
            Fillnums()
        End If

        Basin.Redraw = True
        Cursor.Current = System.Windows.Forms.Cursors.Default
        percent = progressDone
        Call ProgressBarFinish()
        Exit Sub
' Restores redraw and the cursor and shows the error. The recordset is closed only if the error
' struck while it was open, because the normal path sets rs to Nothing after closing it.
eer1123:
        Basin.Redraw = True
        Cursor.Current = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description)
        If Not rs Is Nothing Then rs.Close()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Follows the same flow as Get31, but the surface comes from the .dor and .dri files and
    ''' SectGround produces the section in tra1 and tra2. SectGround also returns a longitudinal
    ''' line in Lines1x, Lines1y and n1. This routine adds the Pavement tab and does not touch
    ''' Basin.Redraw or the progress bar.
    ''' </summary>
    Public Sub Get41()
        Dim H(), X11(), Y11() As Single
        Dim X(), Y() As Double
        Dim Lines1x(), Lines1y() As Single
        Dim BC7, n1 As Short
        Dim AnotherTable, LayerName As String
        Dim Fld As Object
        Dim Cline() As String
        Dim center As Short
        Dim line3A(), line3Ax() As Double
        Dim line3Ay() As Single
        Dim param As GeneralParameters.Parameters
        Dim cx, cy, que As String
        Dim lngFunct As Object
        Dim a, t, user As Single
        Dim tra1(80) As Single
        Dim tra2(80) As Single
        Dim NewZ(80) As Single
        Dim rs As DAO.Recordset
        Dim arraya(), Irighth(), lines1() As Integer
        Dim boC As Short = 0

        On Error GoTo eer1
        GlobalParams.generalParam.readparameters(param)
        rs = db.OpenRecordset("select *  from roadslist where road=" & "'" & Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not IsDBNull(rs.Fields("center").Value) Then center = rs.Fields("center").Value
        rs.Close()
        rs = Nothing

        ' boC does the job that AnotherTable does in Get31; here AnotherTable is only the string
        ' that WhichTable2 fills.
        If cmbInsertLayersR.SelectedIndex <> 0 And cmbInsertLayersR.SelectedIndex <> -1 Then
            LayerName = Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex)
            boC = 1
        Else
            WhichTable2(AnotherTable, LayerName, Fld)
        End If
        If UCase(LayerName) = UCase("Right ditch") Or UCase(LayerName) = UCase("left ditch") Then
            Exit Sub
        End If

        lngFunct = MsgBox(convertstring("About to erase", param.lang) & "  " & LayerName & " " & convertstring("data", param.lang), MsgBoxStyle.OkCancel, convertstring("Warning", param.lang))
        If lngFunct = MsgBoxResult.Cancel Then Exit Sub
        FLAG10 = True
        Call UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        GEtRoadData(Cline, X, Y, H, X11, Y11, BC7, Globalvalue, False, "")

        cx = project & ".g"
        cy = project & ".dor"
        que = project & ".dri"
        ReDim arraya(1)
        ReDim Irighth(1)
        ReDim lines1(1)

        ' The three index arrays are passed in the order arraya, Irighth, lines1, and SectGround
        ' later receives them in that same order.
        ReadFromFiles(line3A, line3Ax, line3Ay, arraya, Irighth, lines1, cy, que, 0, 0)

        t = MyCsng(Left5.Text)
        user = MyCsng(Right5.Text)

        SectionsList.row = MyCsng(CurrentRow.Text)
        SectionsList.col = 2
        If SectionsList.Text <> "" Then
            a = MyCsng(SectionsList.Text)
            ' SectGround receives the station, the widths, the centerline, the center flag and the
            ' file names. Throw5 below then uses the Lines1x, Lines1y and n1 it returns as the
            ' longitudinal line.
            SectGround(line3A, line3Ax, line3Ay, arraya, Irighth, lines1, project, X, Y, H, X11, Y11, BC7, Lines1x, Lines1y, n1, center, a, t, user, tra1, tra2, cx, cy, que, "")
            '*******SECTION**************
            Select Case RightT.SelectedIndex
                Case 0
                    If boC = 1 Then

                        ExistInsertR.Rows = 1
                        ExistInsertR.Rows = 82
                        ExistInsertR.TopRow = 38
                        Throw5(tra1, tra2, Lines1x, Lines1y, n1, a, NewZ)
                        FillGround(ExistInsertR, tra1, tra2)
                        PutSectLayers(Globalvalue, ExistInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 0)
                    Else
                        Exist.Rows = 1
                        Exist.Rows = 82
                        Exist.TopRow = 38
                        Throw5(tra1, tra2, Lines1x, Lines1y, n1, a, NewZ)
                        FillGround(Exist, tra1, tra2)
                        UpdateExist()
                    End If

                Case 1
                    If boC = 1 Then
                        DesInsertR.Rows = 1
                        DesInsertR.Rows = 82
                        DesInsertR.TopRow = 38
                        Throw5(tra1, tra2, Lines1x, Lines1y, n1, a, NewZ)
                        FillGround(DesInsertR, tra1, tra2)
                        PutSectLayers(Globalvalue, DesInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 1)
                        GetSectLayers(Globalvalue, DesInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 1)
                    Else
                        Basin.Rows = 1
                        Basin.Rows = 82
                        Basin.TopRow = 38
                        Throw5(tra1, tra2, Lines1x, Lines1y, n1, a, NewZ)
                        FillGround(Basin, tra1, tra2)
                        UpdateBasin()

                    End If

                Case 2
                    If boC = 1 Then
                        StructInsertR.Rows = 1
                        StructInsertR.Rows = 82
                        StructInsertR.TopRow = 38
                        Throw5(tra1, tra2, Lines1x, Lines1y, n1, a, NewZ)
                        FillGround(StructInsertR, tra1, tra2)
                        PutSectLayers(Globalvalue, StructInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 2)
                        GetSectLayers(Globalvalue, StructInsertR, station2.Text, Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbInsertLayersR, cmbInsertLayersR.SelectedIndex), 2)
                    Else
                        Structure_Renamed.Rows = 1
                        Structure_Renamed.Rows = 82
                        Structure_Renamed.TopRow = 38
                        Throw5(tra1, tra2, Lines1x, Lines1y, n1, a, NewZ)
                        FillGround(Structure_Renamed, tra1, tra2)
                        UpdateStructure()

                    End If
                Case 3

                    ' Pavement has no insert variant and no save call, so only the grid is
                    ' refilled.
                    Pavement.Rows = 1
                    Pavement.Rows = 82
                    Pavement.TopRow = 38
                    Throw5(tra1, tra2, Lines1x, Lines1y, n1, a, NewZ)
                    FillGround(Pavement, tra1, tra2)
            End Select
            Fillnums()
        End If
' Success also falls through to this label, so the cursor reset runs on both paths, while the
' message box appears only when Err.Number is set.
eer1:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        If Err.Number <> 0 Then MsgBox(Err.Description)
        If Not rs Is Nothing Then rs.Close()

    End Sub

End Class
