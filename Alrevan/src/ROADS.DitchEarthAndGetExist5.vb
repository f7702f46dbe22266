' Works out left and right ditch cross-section areas and widths for one station, and loads a
' station's ground profile from a database table. DitchEarthBySection takes the ground profile
' xg/g and the design points xh/h. Slots 0 to 16 describe the left side and slots 64 to 80 the
' right side. It passes point sets to SectArea or geom.polygonarea and writes an area, a width and
' a cut flag for each side. GetExist5 fills 81-slot xg/g arrays from table rows ordered by
' indexput. Both routines swallow errors instead of raising them.
Partial Module ROADS

    ''' <summary>
    ''' Each output is written only when a branch finishes. LeftD, RightD and the widths otherwise
    ''' keep the caller's values; only lcut and rcut are always reset.
    ''' </summary>
    Sub DitchEarthBySection(ByRef st As Single, ByRef xg() As Single, ByRef g() As Single, ByRef xh() As Single, ByRef h() As Single, _
    ByRef LeftD As Single, ByRef RightD As Single, ByRef leftdwidth As Single, ByRef rightdwidth As Single, _
    ByRef MaxWidth As Single, ByRef lcut As Boolean, ByRef rcut As Boolean)
        On Error GoTo ErrorHandler
        Dim f As Object
        Dim rx, ry, uu, uu1 As Single
        Dim parea As Double
        Dim rtmp(0 To 80) As Single, gtmp(0 To 80) As Single
        Dim t11, t22 As Short
        Dim rvar(), gvar() As Double
        Dim rL(), gL() As Double
        Dim gx As Single, gy As Single, hx As Single, hy As Single, cx As Single, cy As Single
        Dim Psq As RoadSect.Utilit
        Dim area, sarea, dx As Double
        lcut = False : rcut = False
        ' The left side is skipped when xh(16) is zero or the offset gap between slots 13 and 14
        ' exceeds MaxWidth, and control then goes to the right side.
        If xh(16) <> 0 And System.Math.Abs(xh(13) - xh(14)) <= MaxWidth Then
            ' OnSect gets the ground arrays and an offset and leaves its result in the fourth
            ' argument. gy, hy and cy are those values at offsets xh(16), xh(14) and xh(13).
            OnSect(xg, g, xh(16), gy, 0)
            OnSect(xg, g, xh(14), hy, 0)
            OnSect(xg, g, xh(13), cy, 0)

            ' Fix truncates toward zero, so this branch needs h(16) at least a whole unit below
            ' gy. For example h(16)=100.4 and gy=101.0 give Fix(-0.6)=0, which takes the ElseIf
            ' branch instead.
            If Fix(h(16) - gy) < 0 Then
                If h(11) = 0 Then
                    ' When h(11) is zero and h(0) is above h(16), no left result is produced.
                    If h(0) <= h(16) Then
                        ' Nonzero points go into rvar/rL from index 1 in descending slot order.
                        ' rtmp/gtmp copy all slots 0 to 16, zeros included, for SectArea.
                        For f = 16 To 0 Step -1
                            If h(f) <> 0 And xh(f) <> 0 Then
                                t22 += 1
                                ReDim Preserve rvar(0 To t22), rL(0 To t22)
                                rvar(t22) = xh(f)
                                rL(t22) = h(f)
                            End If
                            rtmp(f) = xh(f)
                            gtmp(f) = h(f)
                        Next f
                        SectArea(xg, g, rtmp, gtmp, Psq, sarea, parea, area, dx)
                        LeftD = sarea
                        ' If no point was collected, t22 is 0 and rvar is empty. The index error
                        ' then sends control to the handler, which exits with the right side
                        ' unprocessed.
                        leftdwidth = System.Math.Abs(rvar(t22) - rvar(1))
                    Else
                        ' h is ByRef, so this levels the caller's slot 11 at the height of slot
                        ' 16.
                        h(11) = h(16)
                        ' The nearest nonzero offset below slot 11 is the second point handed to
                        ' inter with slot 13. If none exists, cx and hx stay 0.
                        For f = 10 To 0 Step -1
                            If xh(f) <> 0 Then
                                cx = xh(f) : hx = h(f)
                                Exit For
                            End If
                        Next f
                        xh(11) = inter(h(13), xh(13), hx, cx, h(11))
                        OnSect(xg, g, xh(11), gx, 0)
                        For f = 16 To 11 Step -1
                            If h(f) <> 0 And xh(f) <> 0 Then
                                t22 += 1
                                ReDim Preserve rvar(0 To t22), rL(0 To t22)
                                rvar(t22) = xh(f)
                                rL(t22) = h(f)
                            End If
                        Next f
                        ' Only slots 16 down to 11 form the polygon, and lcut flags this truncated
                        ' case to the caller.
                        LeftD = geom.polygonarea(Nothing, rvar, rL, t22)
                        leftdwidth = System.Math.Abs(rvar(t22) - rvar(1))
                        lcut = True
                    End If
                End If
            ElseIf Fix(h(16) - gy) = 0 Then
                For f = 16 To 0 Step -1
                    If h(f) <> 0 And xh(f) <> 0 Then
                        t22 += 1
                        ReDim Preserve rvar(0 To t22), rL(0 To t22)
                        rvar(t22) = xh(f)
                        rL(t22) = h(f)
                    End If
                    rtmp(f) = xh(f)
                    gtmp(f) = h(f)
                Next f
                SectArea(xg, g, rtmp, gtmp, Psq, sarea, parea, area, dx)
                LeftD = sarea
                leftdwidth = System.Math.Abs(rvar(t22) - rvar(1))
            Else
                ' In the above-ground case, each DikurKav call runs only when the design point is
                ' lower than its ground value at two decimals. uu/uu1 and rx/ry start at zero, so
                ' SectArea runs only when both calls produced nonzero results.
                If System.Math.Round(h(14), 2) < System.Math.Round(hy, 2) Then DikurKav(xg, g, xh(14), h(14), xh(15), h(15), uu, uu1)
                If System.Math.Round(h(13), 2) < System.Math.Round(cy, 2) Then DikurKav(xg, g, xh(12), h(12), xh(13), h(13), rx, ry)
                If rx <> 0 And ry <> 0 And uu <> 0 And uu1 <> 0 Then
                    ' All other rtmp/gtmp slots are still zero here, so only slots 12 to 15
                    ' contribute to SectArea.
                    rtmp(12) = rx
                    gtmp(12) = ry
                    rtmp(13) = xh(13)
                    gtmp(13) = h(13)
                    rtmp(14) = xh(14)
                    gtmp(14) = h(14)
                    rtmp(15) = uu
                    gtmp(15) = uu1
                    SectArea(xg, g, rtmp, gtmp, Psq, sarea, parea, area, dx)
                    LeftD = sarea
                    leftdwidth = System.Math.Abs(rtmp(12) - rtmp(15))
                End If
            End If
        End If

        ' The right guard has no Abs, so a negative xh(67)-xh(66) always passes the width test.
        If xh(64) = 0 Or (xh(67) - xh(66) > MaxWidth) Then
            Exit Sub
        End If
        ' The left pass may have filled rtmp/gtmp slots that SectArea would otherwise still see.
        ' rx, ry, uu and uu1 are reset so the nonzero test reflects only the right-side DikurKav
        ' calls.
        Array.Clear(rtmp, LBound(rtmp), (UBound(rtmp) - LBound(rtmp)) + 1)
        Array.Clear(gtmp, LBound(gtmp), (UBound(gtmp) - LBound(gtmp)) + 1)
        rx = 0 : ry = 0 : uu = 0 : uu1 = 0

        OnSect(xg, g, xh(64), gy, 0)
        OnSect(xg, g, xh(66), hy, 0)
        OnSect(xg, g, xh(67), cy, 0)

        ' This mirrors the left side with slots in ascending order: h(69) takes the role of h(11)
        ' and h(80) that of h(0).
        If Fix(h(64) - gy) < 0 Then
            If h(69) = 0 Then
                If h(80) <= h(64) Then
                    For f = 64 To 80
                        If h(f) <> 0 And xh(f) <> 0 Then
                            t11 += 1
                            ReDim Preserve gvar(0 To t11), gL(0 To t11)
                            gvar(t11) = xh(f) : gL(t11) = h(f)
                        End If
                        rtmp(f) = xh(f)
                        gtmp(f) = h(f)
                    Next f
                    SectArea(xg, g, rtmp, gtmp, Psq, sarea, parea, area, dx)
                    RightD = sarea
                    ' There is no Abs here, so the right width is the signed difference between
                    ' the last and first collected offsets.
                    rightdwidth = gvar(t11) - gvar(1)
                Else
                    h(69) = h(64)
                    For f = 70 To 80
                        If xh(f) <> 0 Then
                            cx = xh(f) : hx = h(f)
                            Exit For
                        End If
                    Next f
                    xh(69) = inter(h(67), xh(67), hx, cx, h(69))
                    OnSect(xg, g, xh(69), gx, 0)
                    For f = 64 To 69
                        If h(f) <> 0 And xh(f) <> 0 Then
                            t11 += 1
                            ReDim Preserve gvar(0 To t11), gL(0 To t11)
                            gvar(t11) = xh(f) : gL(t11) = h(f)
                        End If
                    Next f
                    RightD = geom.polygonarea(Nothing, gvar, gL, t11)
                    rightdwidth = gvar(t11) - gvar(1)
                    rcut = True
                End If
            End If
        ElseIf Fix(h(64) - gy) = 0 Then
            For f = 64 To 80
                If h(f) <> 0 And xh(f) <> 0 Then
                    t11 += 1
                    ReDim Preserve gvar(0 To t11), gL(0 To t11)
                    gvar(t11) = xh(f) : gL(t11) = h(f)
                End If
                rtmp(f) = xh(f)
                gtmp(f) = h(f)
            Next f
            SectArea(xg, g, rtmp, gtmp, Psq, sarea, parea, area, dx)
            RightD = sarea
            rightdwidth = gvar(t11) - gvar(1)
        Else

            ' Here slots 65/66 feed rx/ry and slots 67/68 feed uu/uu1, the reverse of the
            ' left-side pairing.
            If System.Math.Round(h(66), 2) < System.Math.Round(hy, 2) Then DikurKav(xg, g, xh(65), h(65), xh(66), h(66), rx, ry)
            If System.Math.Round(h(67), 2) < System.Math.Round(cy, 2) Then DikurKav(xg, g, xh(67), h(67), xh(68), h(68), uu, uu1)
            If rx <> 0 And ry <> 0 And uu <> 0 And uu1 <> 0 Then
                rtmp(65) = rx
                gtmp(65) = ry
                rtmp(66) = xh(66)
                gtmp(66) = h(66)
                rtmp(67) = xh(67)
                gtmp(67) = h(67)
                rtmp(68) = uu
                gtmp(68) = uu1
                SectArea(xg, g, rtmp, gtmp, Psq, sarea, parea, area, dx)
                RightD = sarea
                rightdwidth = rtmp(68) - rtmp(65)
            End If
        End If
        Exit Sub
ErrorHandler:
        ' Any error ends the routine quietly, and outputs already assigned stay as they are.
        Err.Clear() : Exit Sub


    End Sub
    ''' <summary>
    ''' The return value counts the rows stored into xg/g.
    ''' </summary>
    Function GetExist5(ByRef str3 As String, ByRef xg() As Single, ByRef g() As Single, ByRef St5 As Single, ByRef Cover() As Short, _
    ByRef WALL As String(), Optional ByRef Road As String = "") As Short
        On Error GoTo ErrorHandler

        ' Road is ByRef, so an empty caller value is replaced by Globalvalue in the caller too.
        If Road = "" Then
            Road = Globalvalue
        End If

        ' Rows with a Null elevation are deleted from the table itself, not just filtered out of
        ' this read.
        db.Execute("delete * FROM " & str3 & " where elevation Is Null ;")
        ' The arrays are fresh with 81 slots, so any slot no row supplies reads as 0.
        g = Nothing
        xg = Nothing
        ReDim g(0 To 80)
        ReDim xg(0 To 80)

        Dim rs2 As DAO.Recordset

        ' When language is 2 the match compares trimmed st text; otherwise it matches val(st)
        ' against Val(CStr(St5)).
        If language = 2 Then
            rs2 = db.OpenRecordset("SELECT  * FROM  " & str3 & "  where trim(st)='" & Trim(St5) & "' " & _
            "order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Else
            rs2 = db.OpenRecordset("SELECT  * FROM  " & str3 & "  where val(st)='" & Val(CStr(St5)) & "' " & _
            "order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If

        If rs2.RecordCount <> 0 Then

            Dim k As Short
            Dim t1 As String
            ' DAO counts a dynaset fully only after MoveLast, and RecordCount bounds the loops
            ' below.
            rs2.MoveLast()
            rs2.MoveFirst()
            With rs2
                ' Only tables named Road plus structure1 or BASIN1, compared case-insensitively,
                ' also carry Cover and wallblock.
                If LCase(str3) = LCase(Trim(Road) & "structure1") Or LCase(str3) = LCase(Trim(Road) & "BASIN1") Then
                    Dim countrec As Short = .RecordCount - 1
                    k = 0
                    While k <= countrec
                        If Not ((IsDBNull(.Fields("offset").Value))) Then
                            ' A row is kept when its elevation or offset is nonzero and INDEXPUT
                            ' is nonzero. INDEXPUT is 1-based, so INDEXPUT 3 lands in slot 2.
                            If ((MyCsng(.Fields("Elevation").Value) <> 0) Or (.Fields("offset").Value <> 0)) And (.Fields("INDEXPUT").Value <> 0) Then
                                t1 = CStr(.Fields("Elevation").Value)
                                g(.Fields("INDEXPUT").Value - 1) = makeC(ConvertPoint(t1))
                                t1 = ""
                                t1 = CStr(.Fields("offset").Value)
                                xg(.Fields("INDEXPUT").Value - 1) = makeC(ConvertPoint(t1))
                                t1 = ""

                                GetExist5 += 1
                                If Not ((IsDBNull(.Fields("Cover").Value))) Then
                                    ' Cover and WALL are not resized here, so the caller's arrays
                                    ' must already reach INDEXPUT-1.
                                    Cover(.Fields("INDEXPUT").Value - 1) = CShort(.Fields("Cover").Value)
                                End If
                                If Not ((IsDBNull(.Fields("wallblock").Value))) Then
                                    t1 = CStr(.Fields("wallblock").Value)
                                    WALL(.Fields("INDEXPUT").Value - 1) = RoadSect.NewBlockPath(t1)
                                    t1 = ""
                                End If
                            End If
                        End If
                        .MoveNext()
                        k += 1
                    End While
                Else
                    Dim countrec As Short = .RecordCount - 1
                    k = 0
                    While k <= countrec
                        ' This path tests offset through CStr rather than IsDBNull.
                        If CStr(.Fields("offset").Value) <> "" Then
                            If ((MyCsng(.Fields("Elevation").Value) <> 0) Or (.Fields("offset").Value <> 0)) And (.Fields("INDEXPUT").Value <> 0) Then
                                t1 = CStr(.Fields("Elevation").Value)
                                g(.Fields("INDEXPUT").Value - 1) = MyCsng(makeC(ConvertPoint(t1)))
                                t1 = ""
                                t1 = CStr(.Fields("offset").Value)
                                xg(.Fields("INDEXPUT").Value - 1) = MyCsng(makeC(ConvertPoint(t1)))
                                t1 = ""
                                GetExist5 += 1
                            End If
                        End If
                        .MoveNext()
                        k += 1
                    End While
                End If
            End With
        End If
        rs2.Close()
        rs2 = Nothing

        Exit Function
ErrorHandler:

        ' Every error, 3080 included, resumes at the next statement, so the function never raises.
        ' A failed statement leaves its slot unchanged, and the return value counts only
        ' increments that ran.
        Select Case Err.Number
            Case 3080

                Resume Next
        End Select
        Resume Next
    End Function

End Module
