' Writes one cross-section's side slopes and points to recordsets and reads them back with their
' elevations restored. InterFill finds the station's row in Rs, stores four slope values in a
' column group chosen by tbl and shows them in the sections grid. It then appends one rs3 record
' per kept point and copies the points into h1/xh1, subtracting RealH when the shared flags ask
' for relative elevations. InterGetExist undoes that shift by adding RealH back into h5/xh5 when
' EleDH is 1, and fills g/xg from the first Exist entry whose station equals st. Both walk point
' arrays indexed 0 to 80.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Module ROADS
    ''' <summary>
    ''' When 1, and with the other conditions below met, InterFill stores elevations less RealH and
    ''' InterGetExist adds RealH back.
    ''' </summary>
    Public EleDH As Short
    ''' <summary>
    ''' Read only for in-section calls of InterFill; with EleDH equal to 1 and tbl other than 3 it
    ''' makes h1 hold elevations less RealH.
    ''' </summary>
    Public CSele As Boolean

    Function InterFill(ByRef St1 As Single, ByRef xh1 As Single(), ByRef h1 As Single(),
        ByRef Slope1 As Single(), ByRef St5 As Single, ByRef xh As Single(),
        ByRef h As Single(), ByRef Slope As Single(), ByRef Rs As DAO.Recordset, ByRef rs3 As DAO.Recordset,
        ByRef tbl As Short, ByRef RealH As Single, ByRef CoverTa As Short(), ByRef Nempty As Short(),
        ByRef Nempty2 As Short(), ByRef CoverAddST As String(), ByRef sublayers2 As String(),
        Optional ByRef OutOfSec As Boolean = False,
        Optional ByRef RoadHasVert As Boolean = False)


        On Error GoTo errorhandler


        Dim i As Short
        Dim Slope6(80) As Single

        ' The station is matched as trimmed text, so St5 must convert to the same text the st
        ' column holds; with no match the slopes are skipped but the points are still written
        ' below.
        Rs.FindFirst("trim(st)= '" & VB.Trim(CStr(St5)) & "'")

        If Rs.NoMatch = False Then
            Rs.Edit()

            ' tbl 0 fills the dslope columns and grid columns 4 to 7, and tbl 1 fills the sslope
            ' columns and grid columns 8 to 11; any other value writes the row back unchanged.
            If tbl = 0 Then
                Rs.Fields("dslopelc").Value = Slope(1)
                Rs.Fields("dslopelf").Value = Slope(2)
                Rs.Fields("dsloperc").Value = Slope(3)
                Rs.Fields("dsloperf").Value = Slope(4)
                If OutOfSec = False Then
                    With RoadSection.SectionsList
                        ' The found row's INDEXPUT value selects the grid row to refresh.
                        .row = Rs.Fields("INDEXPUT").Value
                        .col = 4
                        .Text = Extensions.Format(Slope(1), "0.00")
                        .col = 5
                        .Text = Extensions.Format(Slope(2), "0.00")
                        .col = 6
                        .Text = Extensions.Format(Slope(3), "0.00")
                        .col = 7
                        .Text = Extensions.Format(Slope(4), "0.00")
                    End With
                End If
            ElseIf tbl = 1 Then
                Rs.Fields("sslopelc").Value = Slope(1)
                Rs.Fields("sslopelf").Value = Slope(2)
                Rs.Fields("ssloperc").Value = Slope(3)
                Rs.Fields("ssloperf").Value = Slope(4)
                If OutOfSec = False Then
                    With RoadSection.SectionsList
                        .row = Rs.Fields("INDEXPUT").Value
                        .col = 8
                        .Text = Extensions.Format(Slope(1), "0.00")
                        .col = 9
                        .Text = Extensions.Format(Slope(2), "0.00")
                        .col = 10
                        .Text = Extensions.Format(Slope(3), "0.00")
                        .col = 11
                        .Text = Extensions.Format(Slope(4), "0.00")
                    End With


                End If
            End If
            Rs.Update()
        End If
        ' Outputs are cleared first, so points skipped below stay zero.
        Array.Clear(h1, 0, h1.Length)
        Array.Clear(xh1, 0, xh1.Length)
        Array.Clear(Slope1, 0, Slope1.Length)
        ' Slope6 gets one slope per point and is used only when tbl is 0 or 1.
        Call ComputeAllSlopes(xh, h, Slope6)
        For i = 0 To 80
            If CStr(xh(i)) <> "" And Nempty(i) = 1 And Nempty2(i) = 1 Then
                ' A point with zero offset and zero elevation is skipped, except index 40, which
                ' is always written.
                If xh(i) <> 0 Or h(i) <> 0 Or i = 40 Then
                    rs3.AddNew()
                    rs3.Fields("st").Value = St5
                    rs3.Fields("Elevation").Value = makeC(MyCsng(h(i)))
                    rs3.Fields("offset").Value = makestring(xh(i))
                    If tbl = 0 Or tbl = 1 Then
                        rs3.Fields("Slope").Value = ConvertPoint(xsectslopes(makestring(Slope6(i))))
                        rs3.Fields("Cover").Value = CoverTa(i)
                        If CoverAddST(i) <> "" Then
                            rs3.Fields("wallblock").Value = CoverAddST(i)
                        End If
                        If tbl = 1 Then
                            If sublayers2(i) <> "" Then
                                rs3.Fields("Layers").Value = sublayers2(i)
                            End If
                        End If
                    End If
                    ' INDEXPUT is one-based: point 0 is stored as 1 and point 80 as 81.
                    rs3.Fields("INDEXPUT").Value = i + 1
                    ' Out-of-section calls test RoadHasVert and in-section calls test CSele. With
                    ' EleDH 1 and tbl not 3, h of 105.3 and RealH of 100 give h1 of 5.3; otherwise
                    ' h1 copies h.
                    If OutOfSec = True Then 'INTERP OUT OF SEC._NT
                        If RoadHasVert = True And ROADS.EleDH = 1 And tbl <> 3 Then 'INSERTED
                            If h(i) <> 0 Or xh(i) <> 0 Or i = 40 Then '7-3-2003
                                h1(i) = h(i) - RealH
                            End If
                        Else
                            h1(i) = h(i)
                        End If
                    Else
                        If ROADS.CSele = True And ROADS.EleDH = 1 And tbl <> 3 Then 'INSERTED
                            If h(i) <> 0 Or xh(i) <> 0 Or i = 40 Then '7-3-2003
                                h1(i) = h(i) - RealH
                            End If
                        Else
                            h1(i) = h(i)
                        End If
                    End If
                    xh1(i) = xh(i)
                    rs3.Update()

                End If
            End If

        Next i
        ' St1 tracks the last in-section station; out-of-section calls leave it unchanged.
        If OutOfSec = False Then
            St1 = St5
        End If
        For i = 1 To 4
            Slope1(i) = Slope(i)
        Next i


        ' The caller's input arrays are emptied once their points have been stored.
        Array.Clear(h, 0, h.Length)
        Array.Clear(xh, 0, xh.Length)
        Array.Clear(Slope, 0, Slope.Length)


        Exit Function

errorhandler:
        ' A type mismatch resumes at the next statement. Any other error cancels the pending
        ' record edit or add and is passed to the caller.
        If Err.Number = 13 Then
            Resume Next
        End If
        Dim ex As Exception = Err.GetException()
        If Not Rs Is Nothing AndAlso Rs.EditMode <> DAO.EditModeEnum.dbEditNone Then Rs.CancelUpdate()
        If Not rs3 Is Nothing AndAlso rs3.EditMode <> DAO.EditModeEnum.dbEditNone Then rs3.CancelUpdate()
        Throw ex
    End Function
    Function InterGetExist(ByRef Exist As Section(), ByRef xg As Single(), ByRef g As Single(),
        ByRef st As Single, ByRef RealH As Single, ByRef xh As Single(), ByRef h As Single(),
        ByRef xh5 As Single(), ByRef h5 As Single())


        On Error GoTo errorhandler

        Dim i As Short
        Dim j As Object
        Array.Clear(g, 0, g.Length)
        Array.Clear(xg, 0, xg.Length)


        Array.Clear(h5, 0, h5.Length)
        Array.Clear(xh5, 0, xh5.Length)
        ' With EleDH 1, nonzero points get RealH added back, undoing InterFill's shift: 5.3 with
        ' RealH 100 gives 105.3. Offsets are copied for every index, zero ones included.
        If EleDH = 1 Then
            Array.Clear(h5, 0, h5.Length)
            Array.Clear(xh5, 0, xh5.Length)
            For i = 0 To 80
                If h(i) <> 0 Or xh(i) <> 0 Then
                    h5(i) = h(i) + RealH
                End If
                xh5(i) = xh(i)
            Next
        Else
            ' In this branch only points with a nonzero elevation or offset are copied, and both
            ' values are copied unchanged.
            Array.Clear(h5, 0, h5.Length)
            Array.Clear(xh5, 0, xh5.Length)
            For i = 0 To 80
                If h(i) <> 0 Or xh(i) <> 0 Then
                    h5(i) = h(i)
                    xh5(i) = xh(i)
                End If
            Next
        End If
        ' Only the first Exist entry with an equal station is copied; with no match, g and xg stay
        ' zero.
        For j = 0 To UBound(Exist)
            If Exist(j).st = st Then
                With Exist(j)
                    For i = 0 To 80
                        If CStr(.offset(i)) <> "" Then
                            ' Points whose elevation and offset are both zero are left at zero.
                            If MyCsng(.Elev(i)) <> 0 Or .offset(i) <> 0 Then
                                g(i) = MyCsng(.Elev(i))
                                xg(i) = .offset(i)
                            End If
                        End If
                    Next
                End With
                Exit For
            End If
        Next


        Exit Function

errorhandler:
        ' Error 9, a subscript out of range such as an array with fewer than 81 entries, resumes
        ' at the next statement so the remaining points are still handled; other error numbers
        ' fall through to the end of the function.
        Select Case Err.Number
            Case 9
                Resume Next
        End Select
    End Function

End Module
