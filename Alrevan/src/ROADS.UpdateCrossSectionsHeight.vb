' Recomputes design elevations at each stored station after the longitudinal profile changes, then
' shifts structure and basin elevations by the difference and flags the matching names rows for
' section update. UpdateCrossSectionsHeight reads stations from the road's names table and gets
' old elevations, either from GetDesCl over LONGDES or from getdesigndata2. New elevations come
' from the Design grid or from getdesigndata. It then walks three tables in station order against
' those results. GetSectallData2 builds one station's ground line from exist1, then applies basin1
' rows, or Structure1 rows when there are none. SortCenter rearranges a grid around row 41. All
' share Globalvalue, db and the flagChange flag.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports DAO

Partial Module ROADS

    ''' <summary>
    ''' Does nothing unless flagChange is set, and returns early when the road's roadslist mode is
    ''' 0.
    ''' </summary>
    Public Sub UpdateCrossSectionsHeight()

        Dim exist1(80) As Single
        Dim partial1(80) As Single
        Dim flagExist1(80) As Short
        On Error GoTo ERRor_Handler
        Dim partial2(80) As Single
        Dim exist2(80) As Single
        Dim partial4(80) As Single
        Dim partial5(80) As Single
        Dim partial3(4) As Single
        Dim exCO(80) As Single
        Dim shirt(80) As Single
        Dim leyT1(80) As Single
        Dim hmd(80) As Single
        Dim parCO(4) As Single
        Dim hmd1(80) As Single
        Dim DEX1(80) As Single
        Dim DLI(80), DLI1(80) As Single
        Dim LPY(80), LPY1(80) As Single
        Dim LPX(80), LPX1(80) As Single
        Dim UHI(80), UHI1(80) As Single
        Dim Dph(80) As Single
        Dim flagPartial1(80) As Short
        Dim HYP(80) As String
        Dim i As Short, k As Short, n As Short, s As Short
        Dim Rs As DAO.Recordset
        Dim que As DAO.Recordset
        Dim qu1 As String
        Dim DesH() As Single
        Dim STd() As Single
        Dim H_Dim As Short
        Dim LM1(), RM1() As Single
        Dim LR() As Single
        Dim nOld As Short
        Dim Stc() As Single
        Dim LYPOld() As String
        Dim flagYpOld As Short
        Dim LEX() As Single
        Dim LEX1() As Single
        Dim DEX() As Single
        Dim flagYp As Short
        Dim LYP() As Single
        Dim LYP1() As String
        Dim elN() As Single
        Dim elOld() As Single
        Dim LYPn() As Single
        Dim vf As Single
        Dim id As Single = 0
        Dim rf As DAO.Recordset
        Dim flagUpdate As Boolean = False

        ' Per-road tables are named by appending a suffix to Globalvalue, such as names,
        ' structure1 and basin1.
        qu1 = Trim(Globalvalue) & "names"

        ' The flag is cleared before any work, so a later exit, such as mode 0 below, still leaves
        ' it cleared until the profile changes again, unless an unhandled error ends the update.
        If flagChange = False Then Exit Sub
        flagChange = False


        Rs = db.OpenRecordset("select  st from " & qu1 & " order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Rs.RecordCount <> 0 Then
            rf = db.OpenRecordset("SELECT DISTINCT * FROM roadslist WHERE road='" & Replace(Globalvalue, "'", "''") & "' ", DAO.RecordsetTypeEnum.dbOpenDynaset)

            rf.MoveFirst()
            If rf.Fields("mode").Value = 0 Then
                Exit Sub
            End If
            ' MoveLast is needed before RecordCount is read, because a dynaset's count is complete
            ' only after the last row is reached. STd is 1-based, so H_Dim stations fill STd(1) to
            ' STd(H_Dim).
            Rs.MoveLast()
            H_Dim = Rs.RecordCount
            ReDim STd(H_Dim)
            Rs.MoveFirst()
            For s = 1 To H_Dim
                STd(s) = Rs.Fields(0).Value
                Rs.MoveNext()
            Next
            ' DesH receives one elevation per STd entry, with the same 1-based indexing, taken
            ' from the stored LONGDES profile.
            GetDesCl(DesH, STd)


            ReDim LEX(Longtdu.Design.Rows - 1)
            ReDim LEX1(Longtdu.Design.Rows - 1)
            ReDim DEX(Longtdu.Design.Rows - 1)
            ReDim LYP(Longtdu.Design.Rows - 1)
            ReDim LYP1(Longtdu.Design.Rows - 1)


            ' Reads grid columns 1, 2 and 4 into LEX, LEX1 and DEX for each row whose column 1 is
            ' filled. The text converts implicitly under Option Strict Off. n counts the filled
            ' rows, and case 0 reads nothing.
            If GlobalGas = 0 Then
                For s = 1 To Longtdu.Design.Rows - 1
                    Longtdu.Design.Row = s
                    Longtdu.Design.Col = 1
                    If Longtdu.Design.Text <> "" Then
                        For k = 0 To 3
                            Select Case k
                                Case 0
                                Case 1
                                    Longtdu.Design.Col = 1
                                    If Longtdu.Design.Text <> "" Then LEX(s) = Longtdu.Design.Text
                                Case 2
                                    Longtdu.Design.Col = 2
                                    If Longtdu.Design.Text <> "" Then LEX1(s) = Longtdu.Design.Text
                                Case 3
                                    Longtdu.Design.Col = 4
                                    If Longtdu.Design.Text <> "" Then DEX(s) = Longtdu.Design.Text
                            End Select
                        Next
                        n = n + 1
                    End If
                Next
            Else
                ' The first call fills the arrays later used for old elevations (LM1, RM1, LR,
                ' nOld), and the second fills those used for new ones.
                getdesigndata2(LM1, RM1, LR, nOld, 0, Stc, LYPOld, flagYpOld)
                getdesigndata(LEX, LEX1, DEX, n, 0, LYP, LYP1, flagYp, LYPn)
            End If

            ' The bar advances only once, by vf, after all three tables are processed. For
            ' example, if the bar is visible at 60 with H_Dim = 13, then vf = (99-60)/13 = 3 and
            ' it ends at 63. A hidden bar restarts at 0 and ends at 30/H_Dim.
            If ew.ProgressBar.Visible = True Then
                If ew.ProgressBar.Value <= 90 Then
                    vf = (99 - ew.ProgressBar.Value) / H_Dim
                    id = ew.ProgressBar.Value
                End If
            Else
                ew.ProgressBar.Value = 0
                ew.ProgressBar.Visible = True
                ew.ProgressBar.Value = 0
                vf = 30 / H_Dim
            End If

            If GlobalGas = 0 Then
                Longtdu.Design.Col = 4
                Longtdu.Design.Row = 0
                ' When column 4's header is "r", each inner DEX value is replaced by itself times
                ' the absolute change in the ratio ΔLEX1/ΔLEX between the segments before and
                ' after the row. For rows (0,100), (100,101), (200,99), the ratios are 0.01 and
                ' -0.02, so DEX(2) is multiplied by 0.03. The loop stops at Rows-2 so that s+1
                ' stays in range. A zero ΔLEX keeps the previous ratio.
                If Trim(UCase(Longtdu.Design.Text)) = UCase("r") Then
                    Longtdu.Design.Row = 1
                    For s = 2 To Longtdu.Design.Rows - 2
                        Dim x1 As Single
                        Dim x2 As Single
                        Dim y1 As Single
                        Dim y2 As Single

                        x1 = LEX1(s - 1) : y1 = LEX(s - 1) : x2 = LEX1(s) : y2 = LEX(s)
                        If y2 - y1 <> 0 Then shirt(1) = (x2 - x1) / (y2 - y1)
                        x1 = LEX1(s) : y1 = LEX(s) : x2 = LEX1(s + 1) : y2 = LEX(s + 1)
                        If y2 - y1 <> 0 Then shirt(2) = (x2 - x1) / (y2 - y1)

                        DEX(s) = DEX(s) * Math.Abs(shirt(2) - shirt(1))

                    Next
                End If

            End If

            ' elN holds new and elOld old elevations per station, both indexed like STd.
            ReDim elN(H_Dim), elOld(H_Dim)
            If GlobalGas = 1 Then
                For s = 1 To H_Dim
                    elN(s) = OnGAS2A(LEX, LEX1, DEX, n, STd(s))
                Next
                For s = 1 To H_Dim
                    elOld(s) = OnGAS2A(LM1, RM1, LR, nOld, STd(s))
                Next
            Else
                For s = 1 To H_Dim
                    RoadLongt.OnLong2(LEX, LEX1, DEX, n, STd(s), elN(s), False)
                Next
            End If

            ' A last station that evaluated to 0 takes the previous station's value.
            If elN(UBound(elN)) = 0 Then elN(UBound(elN)) = elN(UBound(elN) - 1)

            If GlobalGas = 0 Then
                ' Without gas mode, the old elevations are the LONGDES values from GetDesCl.
                ReDim elOld(UBound(STd))
                For i = 1 To UBound(STd)
                    elOld(i) = DesH(i)
                Next
            End If


            Rs.MoveFirst()

            qu1 = Trim(Globalvalue) & "names"
            Rs = db.OpenRecordset("select  * from " & qu1 & " order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
            qu1 = Globalvalue & "structure1"
            ' Rows with a null offset are removed from both tables before the matching pass.
            db.Execute("delete * from " & qu1 & " where offset is Null ;")
            qu1 = Globalvalue & "basin1"
            db.Execute("delete  * FROM " & qu1 & " where offset is Null ;")

            ' Pass 0 edits structure1, pass 1 basin1, and pass 2 the names table.
            For i = 0 To 2
                Select Case i
                    Case 0
                        qu1 = Globalvalue & "structure1"
                    Case 1
                        qu1 = Globalvalue & "basin1"
                    Case 2
                        qu1 = Trim(Globalvalue) & "names"
                End Select
                ' Only rows with a numeric st are read, sorted numerically so they can be merged
                ' with the ascending STd list.
                que = db.OpenRecordset("SELECT * FROM  " & qu1 & " where isNumeric(st)=true  ORDER BY csng(st) asc")
                If (que.RecordCount <> 0) Then
                    que.MoveLast()
                    que.MoveFirst()
                End If
                k = 1
                ' Merge walk: k runs over stations 1..H_Dim (elN.Length is H_Dim+1) while the
                ' recordset cursor runs over rows. Only stations whose elevation moved by more
                ' than 0.001 are edited.
                While Not (que.EOF) And k < elN.Length
                    If Math.Abs(elN(k) - elOld(k)) > 0.001 Then
                        ' The row's st is compared as text with STd(k).ToString. Every row at a
                        ' matching station is edited while k stays put. Elevations get the change
                        ' rounded to 3 decimals, so going from 101.2 to 101.5 adds 0.3.
                        If (que.Fields("st").Value = STd(k).ToString) Then
                            que.Edit()
                            If i = 2 Then
                                que.Fields("updatesect").Value = True
                            Else
                                que.Fields("Elevation").Value = CSng(que.Fields("Elevation").Value + Math.Round(elN(k) - elOld(k), 3))
                            End If

                            que.Update()
                            que.MoveNext()
                            flagUpdate = True
                        Else
                            ' After a run of matched rows, the first mismatch advances to the next
                            ' station and the same row is tested again. Otherwise a lower row
                            ' station skips the row and a higher one advances the station. For
                            ' stations 100 and 120 with rows 100, 100, 110, 120, both 100 rows are
                            ' edited, 110 is skipped, and 120 is edited.
                            If flagUpdate Then
                                k += 1
                                flagUpdate = False
                            ElseIf CSng(que.Fields("st").Value) < STd(k) Then
                                que.MoveNext()
                            Else
                                k += 1
                            End If
                        End If
                    Else
                        k += 1
                    End If

                End While
                que.Close()

            Next
            id = id + vf
            ew.ProgressBar.Value = id

        End If

        que = db.OpenRecordset("select * from wallslist")

        que = db.OpenRecordset("select * from wallslist")
        Dim mlen As Double = que.RecordCount
        ' Calls GetSect4 for the road only when wallslist has rows.
        If mlen <> 0 Then GetSect4(Globalvalue, 0)

        MessageForm.Close()
        Cursor.Current = Cursors.Default
        Exit Sub
ERRor_Handler:
        ' Error numbers 380, 9, 3078 and 91 run CreateWallDB and continue at the statement after
        ' the failing one. Any other error sets flagChange again, so the next call repeats the
        ' update, and then ends the sub.
        If Err.Number = 380 Or Err.Number = 9 Or Err.Number = 3078 Or Err.Number = 91 Then
            CreateWallDB()
            Resume Next
        End If
        flagChange = True
        Cursor.Current = Cursors.Default
        MessageForm.Close()
    End Sub

    ''' <summary>
    ''' Loads the road's LONGDES points in INDEXPUT order into 1-based arrays. ST goes to TH1,
    ''' ELEVATION to Stcha1 and tt to Elev1. Each St1 station is evaluated through RoadLongt.OnLong2
    ''' and makeC into desh.
    ''' </summary>
    Public Function GetDesCl(ByRef desh() As Single, ByRef St1() As Single)
        Dim elevat As Single
        Dim cnt As Object
        On Error GoTo ERRor_Handler
        Dim id As Object
        Dim i As Short
        Dim Dpg1 As DAO.Recordset
        Dim idmax As Short
        Dim queryDefTable As QueryDef
        Dim TH1(), Stcha1(), Elev1() As Single

        queryDefTable = db.CreateQueryDef("", "select distinct road,ST,ELEVATION,tt,INDEXPUT  from LONgDES WHERE road='" & Replace(Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
        Dpg1 = queryDefTable.OpenRecordset
        queryDefTable.Close()
        queryDefTable = Nothing
        If Not Dpg1.EOF Then
            Dpg1.MoveLast()
            Dpg1.MoveFirst()
        End If

        ReDim TH1(Dpg1.RecordCount), Stcha1(Dpg1.RecordCount), Elev1(Dpg1.RecordCount)

        ' id counts stored points. A row with a null ST is skipped, and its slot is reused by the
        ' next row. Three valid rows end with id = 3, because the loop exits on EOF before
        ' incrementing.
        id = 1
        For cnt = 1 To Dpg1.RecordCount
            If Not IsDBNull(Dpg1.Fields(1).Value) Then
                TH1(id) = Dpg1.Fields(1).Value
                If Not IsDBNull(Dpg1.Fields(2).Value) Then Stcha1(id) = Dpg1.Fields(2).Value
                If Not IsDBNull(Dpg1.Fields(3).Value) Then Elev1(id) = Dpg1.Fields(3).Value
                Dpg1.MoveNext()
                If Dpg1.EOF Then Exit For
                id = id + 1
            Else
                Dpg1.MoveNext()
                If Dpg1.EOF Then id = id - 1 : Exit For
            End If
        Next
        idmax = id
        ' With one point or none, including an empty recordset where id stays 1, the point count
        ' passed on is 0.
        If idmax > 1 Then
            Dpg1.Close() : Dpg1 = Nothing
        Else : idmax = 0 : Dpg1.Close() : Dpg1 = Nothing
        End If

        ReDim desh(UBound(St1))
        For i = 1 To UBound(St1)
            RoadLongt.OnLong2(TH1, Stcha1, Elev1, idmax, St1(i), elevat, False)
            desh(i) = makeC(elevat)
        Next

        Exit Function
' Errors are passed on to the caller.
ERRor_Handler:
        Dim vall As Object
        vall = 0
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Function

    ''' <summary>
    ''' Produces one station's ground line in xg and g, and fills xh2 and h2 from GetSeCutOnly.
    ''' Every error, including 3080, continues at the next statement.
    ''' </summary>
    Public Sub GetSectallData2(ByRef st3 As Single, ByRef xg() As Single, ByRef g() As Single, ByRef xh2() As Single, ByRef h2() As Single, ByRef Slope() As Single, ByRef db As DAO.Database)

        Dim s As Object
        Dim ParaUp As GeneralParameters.Parameters
        Dim cr As Short
        Dim Srim As Single
        On Error GoTo ERRor_Handler
        Dim xgNew(80) As Single
        Dim Gnew(80) As Single
        Dim Dpg1 As DAO.Recordset
        Dim Dpg As DAO.Recordset
        Dim j As Short
        Dim Ds As String
        Dim idd(80) As Short
        Dim xgold(80) As Single
        Dim Gold(80) As Single


        System.Array.Clear(xg, 0, xg.Length)
        System.Array.Clear(g, 0, g.Length)

        System.Array.Clear(xh2, 0, xh2.Length)
        System.Array.Clear(h2, 0, h2.Length)
        System.Array.Clear(Slope, 0, Slope.Length)
        generalParam.readparameters(ParaUp)

        Ds = Globalvalue & "exist1"
        Dpg1 = db.OpenRecordset("select distinct * from " & Ds & " where trim(st)='" & Trim(st3) & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Dpg1.RecordCount Then
            With Dpg1
                .MoveLast()
                .MoveFirst()
                For j = 0 To .RecordCount - 1
                    ' INDEXPUT is 1-based and the arrays are 0-based, so row INDEXPUT 1 lands in
                    ' element 0.
                    xg(.Fields("INDEXPUT").Value - 1) = PortVal(.Fields("offset").Value)
                    g(.Fields("INDEXPUT").Value - 1) = PortVal(.Fields("Elevation").Value)
                    .MoveNext()
                Next
            End With
        End If
        Dpg1.Close()


        ' Copies elements 0 to 80 before the basin rows can change xg and g, so structure rows are
        ' applied to the unmodified ground.
        For s = 0 To 80
            xgold(s) = xg(s)
            Gold(s) = g(s)


        Next
        Dpg1 = Nothing
        Ds = Globalvalue & "basin1"
        Dpg = db.OpenRecordset("select distinct * from " & Ds & " where CDBL(st)='" & PortVal(st3) & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Dpg.RecordCount Then
            With Dpg
                .MoveLast()
                .MoveFirst()
                For j = 0 To .RecordCount - 1
                    GetSeCutOnly(Dpg, xg, g, Srim, idd, xh2, h2)
                    .MoveNext()
                    ' cr counts the basin rows, and Structure1 is read only when there are none.
                    cr = cr + 1
                Next
            End With
        End If

        If cr = 0 Then

            Ds = Globalvalue & "Structure1"
            Dpg = db.OpenRecordset("select distinct * from " & Ds & " where CDBL(st)= '" & PortVal(st3) & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Dpg.RecordCount Then
                ' xh2 and h2 are cleared to Nothing before the structure rows are applied.
                xh2 = Nothing
                h2 = Nothing
                With Dpg
                    .MoveLast()
                    .MoveFirst()
                    For j = 0 To .RecordCount - 1
                        GetSeCutOnly(Dpg, xgold, Gold, Srim, idd, xh2, h2)

                        .MoveNext()
                    Next
                End With
            End If
        End If

        Dpg.Close()
        Dpg = Nothing
        Exit Sub
ERRor_Handler:
        Select Case Err.Number
            Case 3080
                Resume Next
            Case Else
        End Select
        Resume Next

    End Sub

    ''' <summary>
    ''' Row 41, column 1 of the grid is the center position. A negative value sorts left from 41,
    ''' and any other non-empty value except the literal "0" sorts right. For example, "0.0" takes
    ''' the right branch.
    ''' </summary>
    Sub SortCenter(ByRef Ob2 As Object, ByRef RR As Short)

        With Ob2
            .row = 41
            .Col = 1
            If PortVal(.Text) < 0 Then
                SORTLEFT(Ob2, 41)
            ElseIf .Text <> "" And .Text <> "0" Then
                SORTRIGHT(Ob2, 41)
            ' With the center at "0", only row RR is re-sorted: SORTRIGHT when it lies below row
            ' 41, and Sort3 when it lies above. RR equal to 41 does nothing.
            ElseIf .Text = "0" Then 'fix center
                If (RR > 41) Then
                    SORTRIGHT(Ob2, RR)
                    Exit Sub
                ElseIf (RR < 41) Then
                    Sort3(Ob2, RR, 1)
                    Exit Sub

                End If

            ElseIf .Text = "" Then
                ' With the center empty, row RR's columns 1 and 2 move into row 41 and are cleared
                ' from RR. Column 3 is also cleared unless the grid is named exist. For example,
                ' RR = 45 holding 3.5 and 100.2 leaves those values in row 41.
                .row = RR
                .Col = 1
                Dim BB As Single = PortVal(.Text)
                .text = ""
                .Col = 2
                Dim CC As Single = PortVal(.Text)
                .Text = ""
                Dim mm = LCase(Ob2.Name)
                If mm <> "exist" Then
                    .Col = 3
                    .text = ""
                End If
                .Col = 1
                .row = 41
                .Text = BB
                .Col = 2
                .Text = CC

            End If
            If .Text = "" Then
            End If
        End With
    End Sub


End Module
