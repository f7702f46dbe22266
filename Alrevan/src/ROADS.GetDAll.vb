' Rebuilds the stored cross-section ground points of the current road, either for the block of
' rows selected in the RoadSection grid or for every row. A dialog first picks the target layer or
' table, the user confirms, and the old rows are deleted. The road geometry, the ground files and
' the longitudinal profile are then reloaded, and each station goes through SectGround, Throw5 and
' a write-back, with its updatesect flag set. The full rebuild also refills the form's tables and
' restores the originally selected row. The globals Globalvalue (road name and table prefix),
' project (file stem) and EXIT5 (abort flag) tie the steps together.
Partial Module ROADS

    Sub GetDAll()
        On Error GoTo L4
    Dim d, e, f As Object 'temporary variable
    Dim g, h, i, j As String
    Dim k As Object
    Dim l As Short
    Dim m As Object
    Dim o() As Single
    Dim p As Object
    Dim r As String
    Dim s() As Single
    Dim t(), u() As Double
    Dim v(), w(), x() As Single
    Dim y As Short
    Dim z As Short
    Dim aa As Object
    Dim ad As Single
    Dim ahx(80) As Single
    Dim ahy(80) As Single
    Dim al As Single
    Dim an As Single
    Dim az As String
    Dim bd(80) As Single
    Dim bl As DAO.Recordset
    Dim bh() As String
    Dim bi() As Double
    Dim bj() As Double
    Dim bk() As Single
    Dim bp() As Integer
    Dim bq() As Integer
    Dim br() As Integer
    Dim br2 As Short
    Dim c As Short
    Dim dd As Boolean
    Dim de As Short
    Dim df, up As Single
    Dim fp, ge As Integer
    Dim gr As Short
    Dim cx As Integer
    Dim W17, W18 As Short
    Dim dc As GeneralParameters.Parameters

        dd = True
        GlobalParams.generalParam.readparameters(dc)
        ' The road name is embedded with its single quotes doubled so the SQL literal stays
        ' intact; the first matching roadslist row supplies the centre value.
        bl = db.OpenRecordset("select *  from roadslist where road='" & Replace(Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' A null centre falls back to 1, so SectGround always receives a number in c.
        If Not IsDBNull(bl.Fields("center").Value) Then
            c = bl.Fields("center").Value
        Else
            c = CDbl(1)
        End If
        ' Remembered so the full rebuild can put the grid selection back on this row after
        ' refilling the tables.
        br2 = My.Forms.RoadSection.SectionsList.row
        ' With the block box ticked, only the selected rows m to k are erased and rebuilt.
        d = My.Forms.RoadSection.block.Checked
        ' Row and RowSel can lie either way round, so later code has three cases: a single row, m
        ' below k, and m above k. Both loops walk from the larger index down to the smaller.
        m = My.Forms.RoadSection.SectionsList.row
        k = My.Forms.RoadSection.SectionsList.RowSel
        Dim RF As New RoadWich
        RF.Which.BringToFront()
        RF.Which.SelectedIndex = 1
        RF.ShowDialog()
        ' Read again after the dialog closes, so dc holds the values current at that point.
        GlobalParams.generalParam.readparameters(dc)
        ' A W19 of -55 after the dialog makes the routine stop before anything is erased.
        If W19 = -55 Then Exit Sub
        ' A nonzero W191 selects a named layer from one of three layer lists, chosen by W19. W17
        ' keeps that kind and W18 = 1 marks layer mode, which later sends the full rebuild to
        ' sectLayers. Otherwise WhichTable19 supplies the table suffix r, the name az and the grid
        ' p, and W18 stays 0.
        If W191 <> 0 Then
            Select Case W19
                Case 0
                    az = AllLayers(W191).LayerName
                Case 1
                    az = AllDesignLayers(W191).LayerName
                Case 2
                    az = AllStructureLayers(W191).LayerName
            End Select
            W17 = W19
            W18 = 1
        Else
            Call WhichTable19(W19, r, az, p)
        End If
        Cursor.Current = Cursors.Default

        If d Then
            aa = MsgBox(convertstring("About to erase all selected", dc.lang) & " " & az & " data", vbOKCancel, convertstring("Warning", dc.lang))
            If aa = vbCancel Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            FLAG10 = True
            Cursor.Current = Cursors.WaitCursor
            ' In block mode, az changes from the display name shown in the prompt to the actual
            ' table name, the road prefix plus r.
            az = Globalvalue & r
            If m = k Then
                My.Forms.RoadSection.SectionsList.col = 2
                My.Forms.RoadSection.SectionsList.row = m
                ' The grid's last row is never erased or rebuilt in any branch. Deletion matches
                ' the station text in column 2 after PortVal converts it.
                If m <> My.Forms.RoadSection.SectionsList.Rows - 1 Then
                    db.Execute("delete * from  " & az & " where CDBL(st)='" & PortVal(My.Forms.RoadSection.SectionsList.Text) & "'")
                    ' Concatenating the Boolean dd writes True into updatesect, marking the
                    ' station as changed.
                    db.Execute("update " & Globalvalue & "names set updatesect =" & dd & " where st='" & PortVal(My.Forms.RoadSection.SectionsList.Text) & "'")
                    Call ClearSidesRow(W19, My.Forms.RoadSection.SectionsList.row)
                End If
            ElseIf m < k Then
                For l = k To m Step -1
                    My.Forms.RoadSection.SectionsList.row = l
                    My.Forms.RoadSection.SectionsList.col = 2
                    If l <> My.Forms.RoadSection.SectionsList.Rows - 1 Then
                        db.Execute("delete * from  " & az & " where CDBL(st)='" & PortVal(My.Forms.RoadSection.SectionsList.Text) & "' ")
                        db.Execute("update " & Globalvalue & "names set updatesect =" & dd & " where st='" & PortVal(My.Forms.RoadSection.SectionsList.Text) & "'")
                        Call ClearSidesRow(W19, My.Forms.RoadSection.SectionsList.row)
                    End If
                Next l
            ElseIf m > k Then
                My.Forms.RoadSection.SectionsList.col = 2
                For l = m To k Step -1
                    My.Forms.RoadSection.SectionsList.row = l
                    If l <> My.Forms.RoadSection.SectionsList.Rows - 1 Then
                        My.Forms.RoadSection.SectionsList.col = 2
                        db.Execute("delete * from  " & az & " where CDBL(st)='" & PortVal(My.Forms.RoadSection.SectionsList.Text) & "'")
                        Call ClearSidesRow(W19, My.Forms.RoadSection.SectionsList.row)
                        db.Execute("update " & Globalvalue & "names set updatesect =" & dd & " where st='" & PortVal(My.Forms.RoadSection.SectionsList.Text) & "'")
                    End If
                Next l
            End If
            ' The road geometry is reloaded into t, u, o, v, s and y. The three file names are
            ' derived from project and are passed unchanged to ReadFromFiles, GetLongData and
            ' SectGround.
            Call GEtRoadData(bh, t, u, o, v, s, y, Globalvalue, False, "")
                j = project & ".g"
                i = project & ".dor"
                h = project & ".dri"
                ' bp, bq and br are reset to two elements, and fp and ge to zero, before
                ' ReadFromFiles receives them, so no values from an earlier call carry over.
                ReDim bq(1)
                ReDim br(1)
                ReDim bp(1)
                fp = 0
                ge = 0
                Call ReadFromFiles(bi, bj, bk, bp, bq, br, i, h, fp, ge)
                ' The centre-line profile that Throw5 checks each point against, read as for the
                ' full rebuild; cx and gr must start at zero.
                cx = 0
                gr = 0
                Call RoadLongt.GetLongData(t, u, o, v, s, y, cx, w, x, z, j, i, h, gr)
                If EXIT5 = True Then Exit Sub

            ' The left and right widths typed on the form bound every section SectGround builds in
            ' this run.
            al = PortVal(My.Forms.RoadSection.Left5.Text)
            an = PortVal(My.Forms.RoadSection.Right5.Text)
            If m = k Then
                My.Forms.RoadSection.SectionsList.col = 2
                If m <> (My.Forms.RoadSection.SectionsList.Rows - 1) Then
                    ' Both 81-point buffers are zeroed again just before SectGround, so no point
                    ' from the previous station can leak into this one.
                    Array.Clear(ahx, 0, ahx.Length)
                    Array.Clear(ahy, 0, ahy.Length)
                    My.Forms.RoadSection.SectionsList.row = m
                    My.Forms.RoadSection.SectionsList.col = 1
                    g = My.Forms.RoadSection.SectionsList.Text
                    My.Forms.RoadSection.SectionsList.col = 2
                    ' Rows with an empty station cell are skipped; column 1 supplies the label g
                    ' that UpdateAllExist stores with the points.
                    If My.Forms.RoadSection.SectionsList.Text <> "" Then
                        ad = PortVal(My.Forms.RoadSection.SectionsList.Text)
                        Array.Clear(ahx, 0, ahx.Length)
                        Array.Clear(ahy, 0, ahy.Length)
                        ' SectGround fills ahx and ahy for station ad. Throw5 then adjusts them
                        ' against the profile and writes bd, and UpdateAllExist stores the result.
                        Call SectGround(bi, bj, bk, bp, bq, br, project, t, u, o, v, s, y, w, x, z, c, ad, al, an, ahx, ahy, j, i, h, "")
                        Cursor.Current = Cursors.Default
                        Call Throw5(ahx, ahy, w, x, z, ad, bd)
                        Call UpdateAllExist(ahx, ahy, ad, g, 1)
                        db.Execute("update " & Globalvalue & "names set updatesect =" & dd & " where st='" & ad & "'")
                    End If
                End If

            ElseIf m < k Then
                For l = k To m Step -1
                    My.Forms.RoadSection.SectionsList.row = l
                    If l <> My.Forms.RoadSection.SectionsList.Rows - 1 Then
                        Array.Clear(ahx, 0, ahx.Length)
                        Array.Clear(ahy, 0, ahy.Length)
                        My.Forms.RoadSection.SectionsList.col = 1
                        g = My.Forms.RoadSection.SectionsList.Text
                        My.Forms.RoadSection.SectionsList.col = 2
                        If My.Forms.RoadSection.SectionsList.Text <> "" Then
                            ad = PortVal(My.Forms.RoadSection.SectionsList.Text)
                            Array.Clear(ahx, 0, ahx.Length)
                            Array.Clear(ahy, 0, ahy.Length)
                            Call SectGround(bi, bj, bk, bp, bq, br, project, t, u, o, v, s, y, w, x, z, c, ad, al, an, ahx, ahy, j, i, h, "")
                            ' EXIT5, set during SectGround, ends the loop early; rows already
                            ' written stay written.
                            If EXIT5 = True Then Exit For
                            Call Throw5(ahx, ahy, w, x, z, ad, bd)
                            Call UpdateAllExist(ahx, ahy, ad, g, 1)
                        End If
                    End If
                    ' This update runs for every row in the loop, including skipped ones. A
                    ' skipped row therefore re-marks the station held in ad from the last
                    ' processed row. For example, an empty cell on row 5 after row 6 was processed
                    ' marks row 6's station again.
                    db.Execute("update " & Globalvalue & "names set updatesect =" & dd & " where st='" & ad & "'")
                Next l
            ElseIf m > k Then
                My.Forms.RoadSection.SectionsList.col = 2
                For l = m To k Step -1
                    My.Forms.RoadSection.SectionsList.row = l
                    If l <> (My.Forms.RoadSection.SectionsList.Rows - 1) Then
                        Array.Clear(ahx, 0, ahx.Length)
                        Array.Clear(ahy, 0, ahy.Length)
                        My.Forms.RoadSection.SectionsList.col = 1
                        g = My.Forms.RoadSection.SectionsList.Text
                        My.Forms.RoadSection.SectionsList.col = 2
                        If My.Forms.RoadSection.SectionsList.Text <> "" Then
                            ad = PortVal(My.Forms.RoadSection.SectionsList.Text)
                            Array.Clear(ahx, 0, ahx.Length)
                            Array.Clear(ahy, 0, ahy.Length)
                            Call SectGround(bi, bj, bk, bp, bq, br, project, t, u, o, v, s, y, w, x, z, c, ad, al, an, ahx, ahy, j, i, h, "")
                            If EXIT5 = True Then Exit For
                            Call Throw5(ahx, ahy, w, x, z, ad, bd)
                            Call UpdateAllExist(ahx, ahy, ad, g, 1)
                        End If
                    End If
                    db.Execute("update " & Globalvalue & "names set updatesect =" & dd & " where st='" & ad & "'")
                Next l
            End If
        Else
            aa = MsgBox(convertstring("About to erase all", dc.lang) & " " & az & " " & convertstring("data", dc.lang), vbOKCancel, convertstring("Warning", dc.lang))
            If aa = vbCancel Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If

            ' With W18 = 0 the whole table is emptied. In layer mode only the sectLayers rows
            ' matching this layer name and kind W17 are deleted.
            If W18 = 0 Then
                az = Globalvalue & r
                db.Execute("delete * from  " & az & "  ")
            Else
                db.Execute("delete * from " & Globalvalue & "sectLayers where nameL='" & Replace(az, "'", "''") & "' and typeL=" & W17 & "  ")
            End If

            Cursor.Current = Cursors.WaitCursor
            Call GEtRoadData(bh, t, u, o, v, s, y, Globalvalue, False, "")
            j = project & ".g"
            i = project & ".dor"
            h = project & ".dri"
            ReDim bp(1)
            ReDim bq(1)
            ReDim br(1)
            ge = 0
            fp = 0
            Call ReadFromFiles(bi, bj, bk, bp, bq, br, i, h, ge, fp)
            cx = 0
            gr = 0
            Call RoadLongt.GetLongData(t, u, o, v, s, y, cx, w, x, z, j, i, h, gr)
            ' Unlike the block path, this abort also resets the cursor before leaving.
            If EXIT5 = True Then
                Cursor.Current = Cursors.Default
                Exit Sub
            End If
            al = PortVal(My.Forms.RoadSection.Left5.Text)
            an = PortVal(My.Forms.RoadSection.Right5.Text)
            ' de = 1 marks the progress-bar setup, so the handler skips error 5 raised here. It is
            ' cleared at 244 before the loop starts.
            de = 1
            ew.ProgressBar.Value = 0
            ew.ProgressBar.Visible = True
            With My.Forms.RoadSection.SectionsList
                ' Eighty-five percent of the bar is spread over data rows 1 to Rows-2. For
                ' example, Rows = 12 gives 10 rows and df = 8.5, so the bar reaches 85 on the last
                ' row, and the remaining 15 is added at the end.
                df = 85 / (.Rows() - 2)
                up = df
                de = 0
                For e = 1 To .Rows() - 2
                    ew.ProgressBar.Value = up
                    up = up + df
                    Array.Clear(ahx, 0, ahx.Length)
                    Array.Clear(ahy, 0, ahy.Length)
                    My.Forms.RoadSection.SectionsList.row = e
                    My.Forms.RoadSection.SectionsList.col = 1
                    g = My.Forms.RoadSection.SectionsList.Text
                    My.Forms.RoadSection.SectionsList.col = 2
                    If My.Forms.RoadSection.SectionsList.Text <> "" Then
                        ad = PortVal(My.Forms.RoadSection.SectionsList.Text)
                        Array.Clear(ahx, 0, ahx.Length)
                        Array.Clear(ahy, 0, ahy.Length)
                        Call SectGround(bi, bj, bk, bp, bq, br, project, t, u, o, v, s, y, w, x, z, c, ad, al, an, ahx, ahy, j, i, h, "")
                        If EXIT5 = True Then
                            Exit For
                        End If
                        Call Throw5(ahx, ahy, w, x, z, ad, bd)
                        ' Splitting the section into two segments happens only when the general
                        ' parameter asks for it and W19 is 2.
                        If dc.ConvertTopoDataTo2segments = True And W19 = 2 Then Call CutSegments(ahx, ahy, al, an)
                        ' W18 chooses the destination, so a layer rebuild writes through
                        ' UpdateSectLayers under the layer name az and kind W17.
                        If W18 = 0 Then
                            Call UpdateAllExist(ahx, ahy, ad, g, 1)
                        Else
                            Call UpdateSectLayers(ahx, ahy, ad, az, W17)
                        End If
                    End If
                    db.Execute("update " & Globalvalue & "names set updatesect =" & dd & " where st='" & ad & "'")
                Next e
            End With
            ' Selecting the last row and raising the click handler refreshes the form before the
            ' four tables exist1, PAVEMENT1, STRUCTURE1 and BASIN1 are reloaded into their grids.
            My.Forms.RoadSection.SectionsList.row = (My.Forms.RoadSection.SectionsList.Rows - 1)
            My.Forms.RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())
            '*** Now CALL Fill Tbls for Everything*****
            r = "exist1"
            p = My.Forms.RoadSection.Exist
            Call FillAllTbls(db, r, p)
            r = "PAVEMENT1"
            p = My.Forms.RoadSection.Pavement
            Call FillAllTbls(db, r, p)
            r = "STRUCTURE1"
            p = My.Forms.RoadSection.Structure_Renamed
            Call FillAllTbls(db, r, p)
            r = "BASIN1"
            p = My.Forms.RoadSection.Basin
            Call FillAllTbls(db, r, p)
            Call Fillnums()
            ' The row saved at the start is reselected before DikurrAllFast and a second click
            ' event, so the user returns to where they were.
            My.Forms.RoadSection.SectionsList.row = br2
            Call DikurrAllFast()
            My.Forms.RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())
            ew.ProgressBar.Value = 100
            ProgressBarFinish()
            Cursor.Current = Cursors.Default
        End If
        ' Keeps the normal path from falling into the error handler.
        Exit Sub
L4:
        ' Resume Next continues at the statement after the failing one, and only for error 5 while
        ' de is 1. Any other error resets the cursor, hides the bar and shows the error text.
        If de = 1 And Err.Number = 5 Then Resume Next
        Cursor.Current = Cursors.Default
        ew.ProgressBar.Visible = False
        MsgBox(Err.Description, vbOKOnly, convertstring("Warning", dc.lang))
    End Sub
End Module
