' Builds, stores and merges road cross-section data held in DAO tables and in fixed 81-slot
' arrays, and collects utility block names for drawing. Slots 0 to 39 hold points left of the
' centreline and slots 40 to 80 hold points at or right of it; AddNewSection writes INDEXPUT
' values that GetSectallData later turns back into slots as INDEXPUT minus 1. GetSectallData reads
' ground points, then design points, and, depending on the RptStructure parameter, merges them
' through Mergetables or reloads design points from a structure table. AddBlocksUtilitesInDXF
' gathers distinct utility block names across all stations and inserts each one once.
Option Strict Off
Option Explicit On


Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Alrevan.Strings
Imports Alrevan.UTIL
Imports Alrevan.SECT
Imports Alrevan.INOUT
Imports Alrevan.SECT1
Imports Alrevan.GlobalFunctions
Imports Alrevan.GlobalStringFunctions
Imports Alrevan.My.MyProjectSpecial
Imports ACCOREDTMLib.AcGrAxisAlignment

Partial Module ROADS

    ''' <summary>
    ''' Writes the first i points of one section as new rows at TempStation, after passing the
    ''' arrays and count to SortByStationForGEOPACK; nothing is written when i is 0.
    ''' </summary>
    Public Sub AddNewSection(ByVal TempStation As Single, ByRef TempOffset() As Double, ByRef TempElevation() As Double, ByVal i As Short, ByRef Rs As DAO.Recordset)
        Dim j, Start As Object
        Dim LeftSide As Object
        ' Start is raised before each row is written, so left-side points are numbered from 2, not
        ' 1.
        Start = 1
        LeftSide = False
        If i = 0 Then Exit Sub
        SortByStationForGEOPACK(TempOffset, TempElevation, i)
        For j = 0 To i - 1
            Rs.AddNew()
            Rs.Fields("st").value = TempStation
            Rs.Fields("offset").value = MyCsng(TempOffset(j))
            Rs.Fields("Elevation").value = MyCsng(TempElevation(j))
            Start = Start + 1
            ' The test reads back the value just stored, so it sees the offset after MyCsng. Only
            ' the first point with offset >= 0 enters here. For offsets -5, -2, 0, 3 the INDEXPUT
            ' values are 2, 3, 41, 42: an exact 0 takes 41 and a first positive offset takes 42.
            ' Later points count on from there.
            If Rs.Fields("offset").value >= 0 And LeftSide = False Then
                LeftSide = True
                If Rs.Fields("offset").value > 0 Then
                    Rs.Fields("INDEXPUT").value = 42
                    Start = 42
                Else
                    Rs.Fields("INDEXPUT").value = 41
                    Start = 41
                End If
            Else
                Rs.Fields("INDEXPUT").value = Start
            End If
            Rs.Update()
        Next
    End Sub

    ''' <summary>
    ''' Combines ground (xg, g) and design (Xsub, Hsub) into Xg2/g2. Left entries fill downward from
    ''' slot 39 and right entries fill upward from slot 40. A zero elevation marks an empty slot
    ''' throughout. Xg2 and g2 are not cleared here, so the caller passes zeroed arrays.
    ''' </summary>
    Public Sub Mergetables(ByRef xg() As Single, ByRef g() As Single, ByRef Xsub() As Single, ByRef Hsub() As Single, ByRef Xg2() As Single, ByRef g2() As Single)
        On Error GoTo MSGERR
        Dim i As Object
        Dim ii As Short
        Dim STR4, STR2 As Single
        Dim npn As Short
        npn = 40
        Dim npn2 As Short = 40
        'left  
        For ii = 0 To 80
            If Hsub(ii) <> 0 Then
                STR2 = Xsub(ii)
                Exit For
            End If
        Next
        For ii = 80 To 0 Step -1
            If Hsub(ii) <> 0 Then
                STR4 = Xsub(ii)
                Exit For
            End If
        Next
        ' When the whole design ends left of the centreline, left ground points at or beyond its
        ' right end are kept before the design points.
        If STR4 < 0 Then
            For ii = 39 To 0 Step -1
                If g(ii) <> 0 Then
                    If xg(ii) >= STR4 Then
                        npn = npn - 1
                        Xg2(npn) = xg(ii)
                        g2(npn) = g(ii)
                    End If
                End If
            Next
        End If
        '---right
        If STR2 > 0 Then
            For ii = 40 To 80
                If g(ii) <> 0 Then
                    If xg(ii) <= STR2 Then
                        Xg2(npn2) = xg(ii)
                        g2(npn2) = g(ii)
                        npn2 = npn2 + 1
                    End If
                End If
            Next
        End If
        '-------------------------
        For ii = 39 To 0 Step -1
            ' npn 0 means slot 0 is filled, so stopping here keeps the index from going negative.
            If npn = 0 Then
                Exit For
            End If
            If Hsub(ii) <> 0 Then
                If Xsub(ii) < 0 Then
                    npn = npn - 1
                    Xg2(npn) = Xsub(ii)
                    g2(npn) = Hsub(ii)
                End If
            End If
        Next
        For ii = 40 To 80
            If Hsub(ii) <> 0 Then
                If Xsub(ii) >= 0 Then
                    Xg2(npn2) = Xsub(ii)
                    g2(npn2) = Hsub(ii)
                    npn2 = npn2 + 1
                End If
            End If
        Next
        ' Adds ground points outside the design's outer left point. Each candidate is compared
        ' with the offset stored last. For example, ground at -4, -8 and -10, visited in that
        ' order past a design edge at -6, stores -8 and then -10 and skips -4.
        For ii = 39 To 0 Step -1
            If npn = 0 Then
                Exit For
            End If
            If g(ii) <> 0 Then
                If xg(ii) <= Xg2(npn) Then
                    npn = npn - 1
                    Xg2(npn) = xg(ii)
                    g2(npn) = g(ii)
                End If
            End If
        Next
        ' Right-side counterpart: a ground point is appended only when it is at or beyond the last
        ' stored offset, and the npn2 > 80 check stops writes past slot 80.
        For ii = 40 To 80
            If npn2 > 80 Then Exit For
            If g(ii) <> 0 Then
                If xg(ii) >= Xg2(npn2 - 1) Then
                    Xg2(npn2) = xg(ii)
                    g2(npn2) = g(ii)
                    npn2 = npn2 + 1
                End If
            End If
        Next

        Exit Sub
' Any runtime error ends the merge silently, leaving Xg2/g2 partly filled.
MSGERR:
        i = 0
    End Sub

    ''' <summary>
    ''' Two passes build V, a 1-based list of utility block names. Pass one takes the first station
    ''' that has any named block and keeps its distinct full names. Pass two visits the other
    ''' stations and compares names only by the text after the last backslash. Each listed name is
    ''' then inserted, and str1 receives a copy of V only when U &gt; 0.
    ''' </summary>
    Function AddBlocksUtilitesInDXF(ByRef str1() As String) As Object
        On Error GoTo cancErr
        Dim i, ii, ibound1, iround, in1 As Object
        Dim shtname() As String
        Dim Usl() As Single
        Dim Slanum, ifound As Short
        Dim Roadutil As Utilit
        Dim V() As String
        Dim U As Short
        Dim Shttile, Shttile1 As String
        U = 0
        Call SectArray(Globalvalue, shtname, Usl, Slanum, True)
        For iround = 1 To Slanum
            U = 0
            Call GetUtil(Globalvalue, Usl(iround), Roadutil)
            With Roadutil
                If .Unum <> 0 Then
                    ReDim V(.Unum)
                    For ii = 1 To .Unum
                        For ibound1 = 1 To ii Step 1
                            ' An entry counts as new only when it is non-blank, is not "Break
                            ' point", and differs from every V slot up to ii. Unfilled slots
                            ' compare equal to an empty string.
                            If (.UBlock(ii) <> "") And Not (.UBlock(ii) = V(ibound1)) And Not (.UBlock(ii) = "Break point") Then
                                ifound = 1
                            Else
                                ifound = 0
                                Exit For
                            End If
                        Next ibound1
                        If ifound = 1 Then
                            U = U + 1
                            V(U) = .UBlock(ii)
                        End If
                    Next ii
                End If
                If U > 0 Then
                    ReDim Preserve V(U)
                    Exit For
                End If
            End With
        Next iround
        ' Resetting ifound means that if pass one found nothing, the inner loop below never runs
        ' and pass two adds nothing either.
        ifound = 0
        Roadutil.UBlock.Clear()
        Roadutil.Udepth.Clear()
        Roadutil.Uinvert.Clear()
        Roadutil.Udia.Clear()
        Roadutil.Uname.Clear()
        Roadutil.uoffset.Clear()
        Roadutil.Unum = 0
        Roadutil.UST = ""
        For iround = 1 To Slanum
            ' The station currently shown in RoadSection.station2 is left out of pass two.
            If Usl(iround) = ConvertPoint(RoadSection.station2.text) Then
                GoTo ri03
            End If
            Call GetUtil(Globalvalue, Usl(iround), Roadutil)

            With Roadutil
                For ii = 1 To .Unum
                    If (.UBlock(ii) <> "") Then
                        ' The upper bound U is read once when this loop starts, so a name added
                        ' during this station is not compared against other new names until the
                        ' next block.
                        For ibound1 = 1 To U
                            Shttile = cut_point(.UBlock(ii))
                            Shttile = Mid(Shttile, InStrRev(Shttile, "\") + 1)
                            Shttile1 = cut_point(V(ibound1))
                            Shttile1 = Mid(Shttile1, InStrRev(Shttile1, "\") + 1)
                            If (Shttile <> Shttile1) And (.UBlock(ii) <> "") And Not (.UBlock(ii) = "Break point") Then
                                ifound = 1
                            Else
                                ifound = 0
                                Exit For
                            End If
                        Next ibound1
                        If ifound = 1 Then
                            U = U + 1
                            ReDim Preserve V(U)
                            V(U) = .UBlock(ii)
                        End If
                    End If
                Next ii
            End With
ri03:
        Next iround
        For in1 = 1 To U
            If Not (V(in1) = "") And Not (V(in1) = "Break point") Then
                Call InsertBlock(V(in1))
            End If
        Next
        If U = 0 Then Exit Function
        str1 = VB6.CopyArray(V)
        Exit Function
cancErr:
        i = 0
    End Function
    ''' <summary>
    ''' Returns 1 when table clobalRD has rows at station stN, and 0 when it has none or an error
    ''' occurs. Rows with a null elevation are deleted permanently before the check.
    ''' </summary>
    Function GetExistTB(ByRef clobalRD As String, ByRef stN As Single) As Short
        On Error GoTo msgerr
        db.Execute("delete * FROM " & clobalRD & " where elevation Is Null ;")

        Dim rs1 As DAO.Recordset
        ' Language 2 matches the station as trimmed text, while other languages compare its
        ' numeric value.
        If language = 2 Then
            rs1 = db.OpenRecordset("SELECT  * FROM  " & clobalRD & "  where trim(st)='" & Trim(stN) & "' " & "order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Else
            rs1 = db.OpenRecordset("SELECT  * FROM  " & clobalRD & "  where val(st)='" & Val(stN) & "' " & "order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If
        If rs1.RecordCount <> 0 Then
            GetExistTB = 1
        Else
            GetExistTB = 0
        End If
        rs1.Close()
        rs1 = Nothing
        Exit Function
msgerr:
        Dim kk As Object = 0
        Exit Function
    End Function

    ''' <summary>
    ''' Fills xg/g with ground points and xh2/h2 with design points for station st3 of Road. The
    ''' unmerged ground is also copied into xg1/g1.
    ''' </summary>
    Sub GetSectallData(ByVal Road As String, ByVal st3 As Single, ByRef xg() As Single, ByRef g() As Single, _
                        ByRef xh2() As Single, ByRef h2() As Single, ByRef COver1() As Short, ByRef Slope() As Single, ByVal db As DAO.Database, _
                        ByRef xg1() As Single, ByRef g1() As Single, Optional ByRef Skip As Short = False)
        On Error GoTo ErrorRoutine
        Dim Xsub(80) As Single
        Dim Hsub(80) As Single
        Dim i As Short
        Dim sx2(80) As Single
        Dim sh2(80) As Single
        Dim stotal As Short
        Dim SlopeValue As Single
        Clear(xg)
        Clear(g)
        Clear(xh2)
        Clear(h2)
        Clear(Slope)
        Dim params As Parameters
        generalParam.readparameters(params)
        Dim str As String
        '----
        str = Road & "exist1"
        Dim Rsb As DAO.Recordset
        If language = 2 Then
            Rsb = db.OpenRecordset("select distinct * from " & str & " where trim(st)='" & Trim(st3) & "' " & "order by indexput", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        Else
            Rsb = db.OpenRecordset("select distinct * from " & str & " where val(st)='" & Val(st3) & "' " & "order by indexput", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        End If
        If Rsb.RecordCount <> 0 Then
            With Rsb
                .MoveFirst()
                For i = 0 To .RecordCount - 1
                    ' INDEXPUT 1 to 81 maps to slots 0 to 80, so 41 lands in slot 40, the first
                    ' right-side slot.
                    xg(Rsb.Fields("INDEXPUT").value - 1) = MyCsng(ConvertPoint(Rsb.Fields("offset").value))
                    g(Rsb.Fields("INDEXPUT").value - 1) = MyCsng(ConvertPoint(Rsb.Fields("Elevation").value))
                    .MoveNext()
                Next
            End With
        End If
        Rsb.Close()
        ArrayCopy(xg, xg1)
        ArrayCopy(g, g1)
        ' sx2/sh2 keep the unmerged ground so the structure passes below still work from it after
        ' xg/g are overwritten.
        ArrayCopy(xg, sx2)
        ArrayCopy(g, sh2)

        Rsb = Nothing
        '-----------

        str = Road & "basin1"

        Dim Rsb1 As DAO.Recordset
        ' Unlike the ground query, this one always matches the station as trimmed text, whatever
        ' the language.
        Rsb1 = db.OpenRecordset("select distinct * from " & str & " where trim(st)='" & Trim(st3) & "' " & "order by indexput", DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Rsb1.RecordCount <> 0 Then
            With Rsb1
                .MoveFirst()
                For i = 0 To .RecordCount - 1
                    ' Each basin row is passed to GetSeCutOnly together with the ground arrays and
                    ' the design outputs xh2/h2.
                    Call GetSeCutOnly(Rsb1, xg, g, SlopeValue, COver1, xh2, h2)
                    .MoveNext()
                    stotal = stotal + 1
                Next
            End With
        End If
        Dim RSstr As DAO.Recordset
        Dim j3 As Short
        If params.RptStructure = 2 Then
            ' Mode 2 replaces xg/g with the merged ground-and-design profile. It then reloads
            ' design points from the Structure1 table named after Globalvalue, not after Road.
            Call Mergetables(xg, g, xh2, h2, Xsub, Hsub)
            ArrayCopy(Xsub, xg)
            ArrayCopy(Hsub, g)
            str = Globalvalue & "Structure1"
            Rsb1.Close()
            rsb1 = db.OpenRecordset("select distinct * from " & str & " where trim(st)= '" & Trim(st3) & "' " & "order by indexput", DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Rsb1.RecordCount <> 0 Then
                Clear(xh2)
                Clear(h2)
                RSstr = rsb1
                With RSstr
                    .MoveFirst()
                    For j3 = 0 To .RecordCount - 1
                        Call GetSeCutOnly(rsb1, sx2, sh2, SlopeValue, COver1, xh2, h2)
                        .MoveNext()
                    Next
                End With
                RSstr = Nothing
            End If
        End If
        ' Mode 3 does no merge and reloads design points from the Road-prefixed Structure1 table.
        If params.RptStructure = 3 Then
            str = Road & "Structure1"
            Rsb1.Close()
            rsb1 = db.OpenRecordset("select distinct * from " & str & " where trim(st)= '" & Trim(st3) & "' " & "order by indexput", DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Rsb1.RecordCount <> 0 Then
                Clear(xh2)
                Clear(h2)
                RSstr = rsb1
                With RSstr
                    .MoveFirst()
                    For j3 = 0 To .RecordCount - 1
                        Call GetSeCutOnly(rsb1, sx2, sh2, SlopeValue, COver1, xh2, h2)
                        .MoveNext()
                    Next
                End With
                RSstr = Nothing
            End If
        End If
        rsb1.Close()
        rsb1 = Nothing
        Exit Sub
' Every error, 3080 included, resumes at the next statement, so a failed query leaves the arrays
' partly filled rather than stopping.
ErrorRoutine:
        Select Case Err.Number
            Case 3080
                Resume Next
        End Select
        Resume Next
    End Sub
    Sub UnloadProgbar()

        ' The bar is shown full, then Sleep(120) runs before ProgressBarFinish is called.
        ew.ProgressBar.Value = 100

        Sleep(120)

        ProgressBarFinish()
    End Sub
End Module
