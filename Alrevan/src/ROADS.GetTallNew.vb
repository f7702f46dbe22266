' Samples terrain cross sections along the current road (Globalvalue) from the project's
' triangulation files and writes them to the road's database tables. GetTallNew works station by
' station from the SectionsList grid. It loads the alignment and the triangles, finds each
' station's left and right border points, and has RoadSect.TopoSect build an offset/elevation
' profile whose centre is slot 40. It then optionally reduces the profile with CutSegments and
' stores it in the table or section layer chosen in the RoadWich dialog. GeTAll makes a similar
' pass over the stations in the road's names table, always into exist1, through
' RoadSect.SectGround. Both rely on module-level state such as db, Globalvalue, W19, W191 and the
' EXIT5 stop flag.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ROADS

    ''' <summary>
    ''' Recomputes one terrain table or section layer for every station listed in SectionsList, then
    ''' refreshes the grids and restores the selected row.
    ''' </summary>
    Public Sub GetTallNew()
        On Error GoTo err_

        Dim ans70 As Object
        Dim k As Object
        Dim GRID1, GRID2 As Integer
        Dim nam6 As Object
        Dim net6 As String
        Dim resx2() As Double
        Dim resy2() As Double
        Dim hordexst(), vordexst(), vxh() As Single
        Dim npt19 As Short
        Dim vter(), vhx() As Single
        Dim nlong As Short
        Dim vxx(), vyy() As Single
        Dim hpg() As String
        Dim centerflag As Short
        Dim TP(), points() As Double
        Dim coord() As Single
        Dim VI(), vj(), vk() As Integer
        Dim GParams As GeneralParameters.Parameters
        Dim nf, nb As Short
        Dim x201, y201 As Single
        Dim resxh(), resyh() As Double
        Dim vparr() As Single
        Dim NPto20() As Short
        Dim rzh(), rxh(), ryh() As Double
        Dim iline1 As Short
        Dim xa201, lefan201, right201, vord2, lefan2, ya201 As Double
        Dim sADJ, angle201, COADJ As Single
        Dim p51 As Short
        Dim errflag As Object
        Dim dof As Single
        Dim nam As String
        Dim ers As Object
        Dim offset2 As Single
        Dim nptlong As Short
        Dim ds As Short
        Dim answ As Short
        Dim file4g, wCor, file3 As String
        Dim langder201, din, langizq201 As Single
        Dim str_Renamed As String
        Dim rst As String
        Dim rs As DAO.Recordset
        Dim two As Single
        Dim vangle() As Double
        Dim ijk As Short
        Dim nval As Short

        GlobalParams.generalParam.readparameters(GParams)
        file4g = MODULE11.project & ".g"
        wCor = MODULE11.project & ".cor"
        file3 = MODULE11.project & ".tri"
        ' Without the project's .cor file there is no terrain to sample, so the run stops before
        ' the dialog opens or anything is deleted.
        If Dir(wCor) = "" Then
            answ = MsgBox(" " & MODULE11.convertstring("No topography has been computed", GParams.lang) & "!!!", , MODULE11.convertstring("Warning", GParams.lang))
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If
        ' Single quotes in the road name are doubled so the name can sit inside the SQL literal.
        rst = "select *  from roadslist where road='" & Replace(Globalvalue, "'", "''") & "'"
        rs = db.OpenRecordset(rst, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not IsDBNull(rs.Fields("center").Value) Then
            centerflag = rs.Fields("center").Value
        End If
        rs.Close()
        ' The selected grid row is saved here because the loop moves SectionsList.row; it is put
        ' back after the tables are refilled.
        ds = RoadSection.SectionsList.row
        Dim wc As New RoadWich
        wc.Which.BringToFront()
        wc.ShowDialog()
        GlobalParams.generalParam.readparameters(GParams)
        ' A W19 of -55 after the dialog closes ends the run with nothing deleted.
        If W19 = -55 Then Exit Sub
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        str_Renamed = Globalvalue & "exist1"
        rs = db.OpenRecordset("select distinct *  from " & str_Renamed & "")
        ' A nonzero W191 selects a named section layer: nb holds the layer type (0 general, 1
        ' design, 2 structure) and nf becomes 1. Otherwise WhichTable19 supplies the table suffix
        ' in net6, the label in str_Renamed and the grid in nam6, and nf stays 0.
        If W191 <> 0 Then
            Select Case W19
                Case 0
                    str_Renamed = RoadSect.AllLayers(W191).LayerName
                Case 1
                    str_Renamed = RoadSect.AllDesignLayers(W191).LayerName
                Case 2
                    str_Renamed = RoadSect.AllStructureLayers(W191).LayerName
            End Select
            nb = W19
            nf = 1
        Else
            WhichTable19(W19, net6, str_Renamed, nam6)
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' The prompt only appears when the exist1 table has rows. When it is empty, ans70 stays
        ' Nothing, which is not Cancel, so deletion goes ahead without asking.
        If rs.RecordCount > 0 Then
            ans70 = MsgBox(MODULE11.convertstring("About to erase all", GParams.lang) & " " & str_Renamed & " " & MODULE11.convertstring("data", GParams.lang), MsgBoxStyle.OkCancel, MODULE11.convertstring("Warning", GParams.lang))
        End If
        rs.Close()
        If ans70 = MsgBoxResult.Cancel Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' The target is emptied before sampling, so stations skipped by the loop end up with no
        ' row.
        If nf = 0 Then
            str_Renamed = Globalvalue & net6
            db.Execute("delete * from  " & str_Renamed & "  ")
        Else
            db.Execute("delete * from " & Globalvalue & "sectLayers where nameL='" & Replace(str_Renamed, "'", "''") & "' and typeL=" & nb & "  ")
        End If
        ew.ProgressBar.Visible = True
        ' The loop gets 57 percent of the bar, one step per grid row. For example, 59 rows give 57
        ' stations at 1 percent each, taking the bar from 2 to 59.
        two = 57 / (RoadSection.SectionsList.Rows - 2)
        ew.ProgressBar.Value = 2
        GEtRoadData(hpg, resx2, resy2, hordexst, vordexst, vxh, npt19, Globalvalue, False, "")
        ew.ProgressBar.Visible = True
        two = 57 / (RoadSection.SectionsList.Rows - 2)
        ew.ProgressBar.Value = 2
        AcadFunctions.percent = 2
        ' The index of the last chainage in vparr, used as the road length. With npt19 = 5 it is
        ' 14.
        nptlong = (npt19 * 4) - 6
        RoadCenterLine2.CenterLine2(resx2, resy2, hordexst, vordexst, vxh, rxh, ryh, rzh, NPto20, npt19, vparr, resxh, resyh, 0)
        offset2 = GParams.MinIntervalOffset
        ' A MinIntervalOffset of zero would give no sampling interval, so 0.4 is used instead.
        If offset2 = 0 Then
            offset2 = 0.4
        End If
        ' Each vertex from 2 on advances iline1 by four slots. The first slot gets the tangent
        ' angle along resxh/resyh, and the third gets the angle from the vertex point in rxh/ryh
        ' when vordexst is positive. For vertex 2 these are slots 1 and 3.
        ReDim vangle(nptlong)
        For ijk = 2 To npt19
            iline1 = iline1 + 1
            vangle(iline1) = geom.alfa(resxh(iline1), resyh(iline1), resxh(iline1 + 1), resyh(iline1 + 1))
            iline1 = iline1 + 2
            If vordexst(ijk) > 0 Then
                vangle(iline1) = geom.alfa(rxh(ijk), ryh(ijk), resxh(iline1), resyh(iline1))
            End If
            iline1 = iline1 + 1
        Next ijk
        GlobalFunctions.ReadFromFiles(TP, points, coord, VI, vj, vk, wCor, file3, GRID1, GRID2)
        RoadLongt.FindTriDist(resx2(1), resy2(1), resx2(2), resy2(2), TP, points, VI, vj, vk)
        ' A longitudinal profile stored under "longexist" is reused. When it has fewer than two
        ' points, it is computed from the terrain instead.
        GetLong2(vter, vhx, nlong, "longexist", "")
        If Not (nlong > 1) Then
            RoadLongt.GetLongData(resx2, resy2, hordexst, vordexst, vxh, npt19, 0, vter, vhx, nlong, file4g, wCor, file3, 2, 0, "")
        End If
        If EXIT5 = True Then 'exit from the program
            AcadFunctions.percent = 0
            MODULE11.ProgressBarFinish()
            Exit Sub
        End If
        'definition of the left  and right border

        langder201 = PortVal(RoadSection.Left5.Text)
        langizq201 = PortVal(RoadSection.Right5.Text)

        ers = 0
        ' Rows 1 to Rows-2 are processed. Column 1 holds the section name and column 2 the
        ' station, and rows with an empty station are skipped.
        For k = 1 To RoadSection.SectionsList.Rows - 2
            AcadFunctions.percent = AcadFunctions.percent + two
            ew.ProgressBar.Value = AcadFunctions.percent
            MODULE11.DoEventsSafetly()
            RoadSection.SectionsList.row = k
            RoadSection.SectionsList.col = 1
            nam = RoadSection.SectionsList.Text
            RoadSection.SectionsList.col = 2
            If RoadSection.SectionsList.Text <> "" Then
                din = GlobalStringFunctions.ConvertPoint(RoadSection.SectionsList.Text)
                ' A station before the start is placed by extending the first segment backwards by
                ' din.
                If din < 0 Then
                    angle201 = geom.alfa(resx2(1), resy2(1), resx2(2), resy2(2))
                    bordercor.trans2(resx2(1), resy2(1), din, -langder201, angle201, right201, vord2)       'view left
                    bordercor.trans2(resx2(1), resy2(1), din, -langizq201, angle201, lefan201, lefan2)   'view right

                ElseIf din > vparr(nptlong) Then
                    angle201 = geom.alfa(resx2(npt19 - 1), resy2(npt19 - 1), resx2(npt19), resy2(npt19))
                    dof = din - vparr(nptlong)
                    angle201 = geom.alfa(resx2(npt19 - 1), resy2(npt19 - 1), resx2(npt19), resy2(npt19))
                    bordercor.trans2(resx2(npt19), resy2(npt19), dof, -langder201, angle201, right201, vord2)  'view left
                    bordercor.trans2(resx2(npt19), resy2(npt19), dof, -langizq201, angle201, lefan201, lefan2) 'view right

                Else
                    ' OnCenter3 returns the centre point and the tangent direction at chainage
                    ' din.
                    Contours2.OnCenter3(resx2, resy2, hordexst, vordexst, vxh, rxh, ryh, NPto20, npt19, resxh, resyh, vangle, vparr, din, angle201, xa201, ya201)
                    ' Subtracting a right angle turns the tangent into the cross-section
                    ' direction. For example, a tangent of pi/2 gives angle 0, so cos 1 and sin 0,
                    ' and a width of -20 puts the border 20 units towards negative x from the
                    ' centre.
                    angle201 = angle201 - 3.14159265359 / 2
                    sADJ = Math.Sin(angle201)
                    COADJ = Math.Cos(angle201)


                    ' When the road takes its borders from a layer, a zero coordinate from
                    ' LeftRightXYbyLayer falls back to the fixed width. Otherwise the width is
                    ' replaced by the layer value. The replaced width stays in langder201 or
                    ' langizq201 for every later station.
                    If GetTopoByLayer(Globalvalue) = True Then
                        RoadSect.LeftRightXYbyLayer(resx2, resy2, hordexst, vordexst, vxh, npt19, din, right201, vord2, lefan201,
                    lefan2, Globalvalue, x201, y201)
                        If right201 = 0 Or vord2 = 0 Then
                            right201 = xa201 + langder201 * COADJ
                            vord2 = ya201 + langder201 * sADJ

                        Else
                            langder201 = -x201
                        End If
                        If lefan201 = 0 Or lefan2 = 0 Then
                            lefan201 = xa201 + langizq201 * COADJ
                            lefan2 = ya201 + langizq201 * sADJ
                        Else
                            langizq201 = y201
                        End If
                    Else
                        right201 = xa201 + langder201 * COADJ
                        vord2 = ya201 + langder201 * sADJ
                        lefan201 = xa201 + langizq201 * COADJ
                        lefan2 = ya201 + langizq201 * sADJ
                    End If

                End If
                ' TopoSect intersects the border-to-border line with the triangles and fills
                ' vxx/vyy with offsets and elevations. The p51 result decides whether the centre
                ' point is taken from the profile below.
                RoadSect.TopoSect(TP, points, coord, VI, vj, vk, GRID1, GRID2, right201, vord2, lefan201,
                     lefan2, langder201, langizq201, offset2, sADJ, COADJ, vxx, vyy, p51)
                If MODULE11.GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then 'escape key to cancel the process
                    somefunc.printstatus("<Cancel>", -1)
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    ew.ProgressBar.Value = 100
                    MODULE11.ProgressBarFinish()
                    Exit Sub
                End If
                ' EXIT5 only ends the loop. The grids are still refilled and the progress bar
                ' closed after it.
                If EXIT5 = True Then 'exit from the program
                    Exit For
                End If

                ' When the road has the centre flag and p51 is zero, the centre elevation is read
                ' from the longitudinal profile at station din and placed at offset 0 in slot 40.
                If centerflag And p51 = 0 Then
                    RoadLongt.OnLong(vter, vhx, nlong, din, vyy(40))
                    vxx(40) = 0
                End If
                ' A centre elevation of -100000 is stored as 0.
                If vyy(40) = -100000 Then
                    vyy(40) = 0
                End If
                ' Reduction to two segments only applies when the parameter is set and the chosen
                ' target is W19 = 2.
                If GParams.ConvertTopoDataTo2segments And W19 = 2 Then
                    CutSegments(vxx, vyy, langder201, langizq201)
                End If

                ' Rows go to the table chosen by WhichTable19, or to the sectLayers table under
                ' the layer name and type.
                If nf = 0 Then
                    nval = 1
                    UpdateAllExist(vxx, vyy, din, nam, nval)
                Else
                    RoadSectLayers.UpdateSectLayers(vxx, vyy, din, str_Renamed, nb)
                End If
            End If
        Next k

        ' End of loop diatomi

        RoadSection.SectionsList.row = RoadSection.SectionsList.Rows - 1
        ' Selecting the last row and firing its click handler happens before the exist1, structure
        ' and basin grids are refilled from the database.
        RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())
        net6 = "exist1"
        nam6 = RoadSection.Exist
        FillAllTbls(db, net6, nam6)

        net6 = "STRUCTURE1"
        nam6 = RoadSection.Structure_Renamed
        FillAllTbls(db, net6, nam6)


        net6 = "BASIN1"
        nam6 = RoadSection.Basin
        FillAllTbls(db, net6, nam6)

        Fillnums()
        RoadSection.SectionsList.row = ds
        RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())

        System.Windows.Forms.Cursor.Current = Cursors.Default
        AcadFunctions.percent = 0
        MODULE11.ProgressBarFinish()
        Exit Sub


' Any error ends the run with a message. Progress and cursor are reset, and rows already written
' stay in the database.
err_:
        MsgBox(Err.Description, , MODULE11.convertstring("Warning", GParams.lang))
        AcadFunctions.percent = 0
        MODULE11.ProgressBarFinish()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        errflag = 0

    End Sub
    ''' <summary>
    ''' Reduces an 81-slot profile to the centre slot 40, one left point in slot 39 and one right
    ''' point in slot 41. Every other slot is zeroed.
    ''' </summary>
    Public Sub CutSegments(ByRef offs() As Single, ByRef ele() As Single, ByRef leftx As Single, ByRef rightx As Single)

        'cut the segments vxx,vyy around left, right values

        On Error GoTo err_
        ' These are Object arrays, so slots never written stay Nothing. They become 0 when copied
        ' back into the Single arrays.
        Dim vt(80), vt2(80) As Object
        Dim ip As Short
        ip = 0
        'LEFT
        Do
            ' The left scan runs from slot 0 inwards and takes the first point with nonzero offset
            ' and elevation whose offset differs from leftx. The one exception is slot 39, which
            ' is taken even when its offset equals leftx. For example, offsets -20 at slot 0 and
            ' -18 at slot 1 with leftx -20 put -18 in slot 39.
            If offs(ip) <> 0 And ele(ip) <> 0 Then
                If offs(ip) <> leftx Or (leftx = offs(ip) And ip = 39) Then
                    vt(39) = offs(ip)
                    vt2(39) = ele(ip)
                    Exit Do
                End If

            End If
            ip = ip + 1
        Loop Until ip > 39
        vt(40) = offs(40)
        vt2(40) = ele(40)
        'RIGHT
        ip = 80
        ' The right scan mirrors the left one, running from slot 80 down to 41 and comparing with
        ' rightx.
        Do
            If offs(ip) <> 0 And ele(ip) <> 0 Then
                If offs(ip) <> rightx Or (rightx = offs(ip) And ip = 41) Then
                    vt(41) = offs(ip)
                    vt2(41) = ele(ip)
                    Exit Do
                End If
            End If
            ip = ip - 1
        Loop Until ip < 41

        ' Copying back overwrites the caller's arrays in place. A side with no qualifying point
        ' ends with offset and elevation 0 in its slot.
        For ip = 0 To 80
            offs(ip) = vt(ip)
            ele(ip) = vt2(ip)
        Next ip
        Exit Sub
err_:
        Err()


    End Sub
    ''' <summary>
    ''' Clears the road's exist1 table and rebuilds a ground section for each station in the names
    ''' table. A nonzero FLAG1 also drops stations whose hide1 is "*".
    ''' </summary>
    Function GeTAll(Optional ByRef FLAG1 As Short = 0) As Integer
        On Error GoTo err_

        Dim hordexst(), vxh() As Single
        Dim resx2(), resy2() As Double
        Dim vordexst(), vter(), vhx() As Single
        Dim npt19, nlong, center1 As Short
        Dim vparr() As Single
        Dim hpg() As String
        Dim TP(), points() As Double
        Dim coord() As Single
        Dim VI(), vj(), vk() As Integer
        Dim errflag As Object
        Dim nam, file4tri, file4cor, file4g As String
        Dim j As Short
        Dim str_Renamed As String
        Dim rst As String
        Dim rs As DAO.Recordset
        Dim nt As Short
        Dim leftkoy, rightkoy As Single
        Dim vxx(80) As Single
        Dim vyy(80) As Single
        Dim rsaf As DAO.Recordset
        Dim ij As Short
        Dim din As Single
        Dim vtemp(80) As Single
        Dim GRID1, GRID2 As Integer
        Dim pstep, pvalue As Single

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        'determination of points that belong to borders.

        rst = "select *  from roadslist where road='" & Replace(Globalvalue, "'", "''") & "'"
        rs = db.OpenRecordset(rst, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If Not IsDBNull(rs.Fields("center").Value) Then
            center1 = rs.Fields("center").Value
        End If
        ' Border offsets come from the roadslist row, defaulting to -20 on the left and 20 on the
        ' right.
        If Not IsDBNull(rs.Fields("Left5").Value) Then
            leftkoy = rs.Fields("Left5").Value
        Else
            leftkoy = -20
        End If
        If Not IsDBNull(rs.Fields("Right5").Value) Then
            rightkoy = rs.Fields("Right5").Value
        Else
            rightkoy = 20
        End If
        rs.Close()
        str_Renamed = Globalvalue & "names"
        rsaf = db.OpenRecordset("SELECT  * from  " & str_Renamed & "  ")
        nt = 0
        ' With no stations the function returns before exist1 is cleared.
        If rsaf.RecordCount = 0 Then
            rsaf.Close()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Function
        End If
        ' MoveLast is needed so the DAO RecordCount covers every row before the loops rely on it.
        rsaf.MoveLast()
        rsaf.MoveFirst()
        With rsaf
            ' With FLAG1 zero, every station with a non-null st is kept. Otherwise rows marked "*"
            ' in hide1 are skipped too. Only non-null st values are counted in nt.
            If FLAG1 = False Then 'do not take into account the invisible sections
                For ij = 1 To .RecordCount
                    If Not IsDBNull(.Fields("st").Value) Then
                        nt = nt + 1
                        ReDim Preserve vparr(nt)
                        vparr(nt) = .Fields("st").Value
                    End If
                    .MoveNext()
                Next ij
            Else
                For ij = 1 To .RecordCount
                    If Not IsDBNull(.Fields("st").Value) AndAlso (IsDBNull(.Fields("hide1").Value) OrElse .Fields("hide1").Value <> "*") Then
                        nt = nt + 1
                        ReDim Preserve vparr(nt)
                        vparr(nt) = .Fields("st").Value
                    End If
                    .MoveNext()
                Next ij
            End If
        End With
        rsaf.Close()
        str_Renamed = Globalvalue & "exist1"
        db.Execute("delete * from  " & str_Renamed & "  ")
        GEtRoadData(hpg, resx2, resy2, hordexst, vordexst, vxh, npt19, Globalvalue, False, "")
        file4g = MODULE11.project & ".g"
        file4cor = MODULE11.project & ".cor"
        file4tri = MODULE11.project & ".tri"

        ' The grid sizes start at zero before ReadFromFiles fills them.
        GRID1 = 0
        GRID2 = 0
        GlobalFunctions.ReadFromFiles(TP, points, coord, VI, vj, vk, file4cor, file4tri, GRID1, GRID2)
        If MODULE11.GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then
            somefunc.printstatus("<Cancel>", -1)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            ew.ProgressBar.Value = 100
            MODULE11.ProgressBarFinish()
            Exit Function
        End If

        RoadLongt.GetLongData(resx2, resy2, hordexst, vordexst, vxh, npt19, 0, vter, vhx, nlong, file4g, file4cor, file4tri, 2, 0, "")
        ' A stop flag raised while the longitudinal profile is computed is cleared, so it does not
        ' end the station loop.
        If EXIT5 = True Then
            EXIT5 = False
        End If
        ' The stations share 20 percent of the bar. For example, 40 stations advance it by 0.5
        ' each.
        pstep = 20 / nt
        pvalue = ew.ProgressBar.Value + pstep
        For j = 1 To nt
            ew.ProgressBar.Value = pvalue
            pvalue = pvalue + pstep
            ' The profile arrays are reused, so they are cleared for each station to leave
            ' unfilled slots at 0.
            System.Array.Clear(vxx, 0, vxx.Length)
            System.Array.Clear(vyy, 0, vyy.Length)
            ' The station value serves both as the row name (nam) and as the chainage (din).
            nam = PortVal(vparr(j))
            If MODULE11.GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then 'escape key to cancel the process
                somefunc.printstatus("<Cancel>", -1)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                ew.ProgressBar.Value = 100
                MODULE11.ProgressBarFinish()
                Exit Function
            End If
            din = PortVal(vparr(j))
            System.Array.Clear(vxx, 0, vxx.Length)
            System.Array.Clear(vyy, 0, vyy.Length)
            ' SectGround builds the ground profile at din between leftkoy and rightkoy. It uses
            ' the centre flag and the longitudinal profile.
            RoadSect.SectGround(TP, points, coord, VI, vj, vk, MODULE11.project, resx2, resy2, hordexst, vordexst, vxh, npt19, vter, vhx, nlong, center1, din, leftkoy, rightkoy, vxx, vyy, file4g, file4cor, file4tri, "")
            If EXIT5 = True Then 'exit from the program
                Exit For
            End If
            ' The profile passes through Throw5, with vtemp as a work array, before UpdateAllExist
            ' stores it under the station name.
            Throw5(vxx, vyy, vter, vhx, nlong, din, vtemp)
            UpdateAllExist(vxx, vyy, din, nam, 1)
            If MODULE11.GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then 'escape key to cancel the process
                somefunc.printstatus("<Cancel>", -1)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                ew.ProgressBar.Value = 100
                MODULE11.ProgressBarFinish()
                Exit Function
            End If
        Next j
        Exit Function

err_:
        errflag = 0
        ' Error 5 resumes at the next statement, so that step is skipped and the run carries on.
        ' Any other error closes the progress bar and ends the function.
        If Err.Number = 5 Then Resume Next
        AcadFunctions.percent = 0
        MODULE11.ProgressBarFinish()

    End Function
    ''' <summary>
    ''' Returns True only when the named table opens and has at least one row.
    ''' </summary>
    Function IfDitchExists(ByRef str_Renamed As String) As Boolean
        ' Any error, such as a table that cannot be opened, jumps to the end and leaves the result
        ' False.
        On Error GoTo 3
        Dim rsList As DAO.Recordset
        rsList = db.OpenRecordset("SELECT  * FROM " & str_Renamed, DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rsList.RecordCount > 0 Then
            IfDitchExists = True
        Else : IfDitchExists = False
        End If
        rsList.Close()
        Exit Function
3:
    End Function


End Module
