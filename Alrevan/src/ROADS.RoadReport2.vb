' Builds the cross-section earthworks report for one road, writes it to the project's .rd3 file,
' and echoes the stripping and ditch tables into the StripList box on the RoadRbt form. The
' station list comes from SectArray. Junction and bridge/tunnel boundary entries are appended to
' it, then it is insertion-sorted and thinned, and the parallel arrays ysect (chainage), SectH
' (label) and StripAr (type code) are kept in step throughout. Cut, fill and stripping areas per
' station come from GetSectallData and SectArea2, and each interval's volume is the mean of its
' two end areas times the chainage gap. The optional stripping and ditch tables are written first
' to AppPath\temp and then copied into the report, and the ditch pass rebuilds the station list
' with junctH set to 1. Column headings come from language-specific template files on numbers 8, 9
' and 10.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math

Partial Module ROADS
    ''' <summary>
    ''' Road is the road id string; the characters after its first one index
    ''' RoadJunctions.RJunctions. The routine reads controls on the RoadRbt and ew forms, so both
    ''' must exist when it runs, and both exit paths close file numbers 7 to 10.
    ''' </summary>
    Sub RoadReport2(ByRef Road As String)
        '
        ''Cross earthworks report
        '
        On Error GoTo err_
        Dim m7 As Object
        Dim ix1 As Short
        Dim ix2 As Short
        Dim horzH As Single
        Dim horzV As Single
        Dim vol As Object
        Dim onh As Short
        Dim onv As Short
        Dim TotalVolC As Object
        Dim TotalVolF As Object
        Dim azim As Double
        Dim vat As Double
        Dim dirv As Object
        Dim gp As Single
        Dim pjW2 As Single
        Dim pjW1 As Single
        Dim Wd As Object
        Dim wid As Object
        Dim Lnks As String
        Dim lang As Short
        Dim ParamC As GeneralParameters.Parameters
        ' Station labels printed in each table's first column, parallel to ysect.
        Dim SectH() As String
        ' Station chainages, 1-based; the value -1 marks a station removed from the tables, and
        ' such entries are gathered at the front by the sorts.
        Dim ysect() As Single
        Dim yst As Single
        Dim yend As Single
        ' Stays 0 while the main volume table is built and becomes 1 for the ditch pass; it
        ' selects which branches of the shared junction and bridge code run and which arrays err_
        ' grows.
        Dim junctH As Short
        ' In the ditch pass, a copy of the SectArray chainages taken before any junction or bridge
        ' entry is appended; nguide holds their count, and both go to RoadLongt.OnLong.
        Dim Y() As Single
        Dim nguide As Short
        Dim nsectH As Short
        Dim FG() As String
        Dim Xp() As Double
        Dim Yp() As Double
        Dim Rp() As Single
        Dim Lp() As Single
        Dim Ap() As Single
        Dim nElem As Short
        Dim x1c As Double
        Dim x2c As Double
        Dim y2c As Double
        Dim y1c As Double
        Dim VolDet() As Single
        Dim Util As RoadSect.Utilit
        Dim vold() As Single
        Dim uditches() As Single
        Dim SectL As RoadView.Vsect
        Dim SectH1 As RoadView.Vsect
        Dim SectH2 As RoadView.Vsect
        Dim SectR As RoadView.Vsect
        Dim ErrCode As Object
        Dim dirt As Short
        Dim distj As String
        Dim Jtype As String
        Dim JLine As String
        Dim RightName As String
        Dim LeftName As String
        Dim sLen2 As Single
        Dim i As Short
        Dim sLen1 As Single
        Dim vmh As Object
        Dim vm As Object
        Dim h As Object
        Dim hdcp As Object
        Dim dl As Object
        Dim PG As Short
        Dim current As Single
        Dim dist As Single
        Dim OldY As Single
        Dim CP1 As Short
        ' Index of the first station not marked -1 after sorting; every table loop starts there.
        Dim sf As Short
        Dim yfromJ As Single
        Dim pj1 As String
        Dim text As String
        Dim Include As Short
        Dim EndChain As Single
        Dim j1 As Short
        Dim IDX As Short
        ' nsectH is still 0 when these are dimensioned, so wJ and Wd1 have indices 0 to 20 until
        ' err_ grows them in the ditch pass.
        Dim wJ(nsectH + 2 + 18) As Single
        Dim Wd1(nsectH + 2 + 18) As Single
        ' Type code per station: Nothing (tested as 0) for a SectArray station, 1 for a junction
        ' heading row, 4 and 5 for junction start and end, and 6 and 3 for bridge or tunnel start
        ' and end. In the ditch pass, -1 and -2 mark stations inside left-only and right-only
        ' junctions, and -3 marks the start of a two-sided one.
        Dim StripAr() As Object
        Dim VJunct() As Single
        Dim HJunct() As Single
        Dim wW() As Single
        Dim wC() As Single
        ' Per-station cut and fill cross areas, and below them the cut and fill stripping areas,
        ' all filled by RoadSect.SectArea2 through its ByRef arguments.
        Dim sAreaC() As Object
        Dim sAreaF() As Object
        Dim StripC() As Object
        Dim StripF() As Object
        Dim Horz As Short
        Dim IncludePrm As Short
        Dim Scut As Single
        Dim Sfill As Single
        Dim wCode() As Short
        Dim STH() As Short
        Dim nSectD As Short
        Dim dwL, dwR As Single
        Dim lcut, rcut As Boolean
        '
        SectArray(Road, SectH, ysect, nsectH, False)
        ' Chainage of the last SectArray station, handed to every JuncRange call and never changed
        ' afterwards.
        EndChain = ysect(nsectH)
        '
        GlobalParams.generalParam.readparameters(ParamC)
        ParamC.VolT = RoadRbt.VolT.CheckState
        ParamC.STRIP = RoadRbt.STRIP.CheckState
        ' The local Include goes to SectArea2, but the stripping line in the report heading tests
        ' ParamC.Include11 instead.
        Include = RoadRbt.Include1.CheckState
        ParamC.ExcludeDitch = RoadRbt.ExDitch.CheckState
        ' MaxWidth text goes through CType, so text that is not a number raises an error that err_
        ' reports, and the report stops there; the strip depths go through PortVal.
        ParamC.MaxDitchwidth = CType(RoadRbt.MaxWidth.Text, Single)
        ParamC.Scut = PortVal(RoadRbt.stcut.Text)
        ParamC.Sfill = PortVal(RoadRbt.stfill.Text)

        GlobalParams.generalParam.writeparameters(ParamC)
        ParamC.VolT = RoadRbt.VolT.CheckState
        ParamC.STRIP = RoadRbt.STRIP.CheckState
        'Write PARAMETERS file
        GlobalParams.generalParam.writeparameters(ParamC)
        '
        RoadRbt.StripList.Items.Clear()

        ' Twenty spare slots past the SectArray count hold the junction and bridge entries
        ' appended below. StripAr is redimensioned without Preserve, so every SectArray station
        ' starts as Nothing, and the tests below treat Nothing as code 0.
        ReDim Preserve SectH(nsectH + 2 + 18)
        ReDim Preserve ysect(nsectH + 2 + 18)
        ReDim StripAr(nsectH + 2 + 18)
        ' The shared progress percentage starts from zero for this run; the area pass and each
        ' table loop add to it.
        AcadFunctions.percent = 0
        ew.ProgressBar.Visible = True

        RoadRbt.StripList.Items.Clear()
        ' File 8 supplies the main table heading lines, file 9 the stripping table headings and
        ' file 10 the ditch table headings. ParamC.lang 1 opens the lang 1 set and sets local lang
        ' to 1. Every other value sets lang 2, and value 3 uses the SP-prefixed files for 8 and 9.
        ' Each FileClose before FileOpen frees a number an earlier run may have left open.
        If ParamC.lang = 1 Then
            lang = 1
            FileClose(8)
            FileOpen(8, AppPath & "\ROADSEW.PRT", OpenMode.Input)
            '
            'notes
            '
            FileClose(9)
            FileOpen(9, AppPath & "\ROADSEW2.PRT", OpenMode.Input)
            'end notes
            '
            'help ditch
            FileClose(10)
            FileOpen(10, AppPath & "\roadsDitchHeb.prt", OpenMode.Input)
        ElseIf ParamC.lang = 3 Then
            lang = 2
            FileClose(8)
            FileOpen(8, AppPath & "\SPROADSEW5.PRT", OpenMode.Input)
            FileClose(9)
            FileOpen(9, AppPath & "\SPROADSEW6.PRT", OpenMode.Input)
            FileClose(10)
            FileOpen(10, AppPath & "\roadsDitch.prt", OpenMode.Input)
            'end help ditch
        Else
            lang = 2
            FileClose(8)
            FileOpen(8, AppPath & "\ROADSEW5.PRT", OpenMode.Input)
            '
            'notes
            '
            FileClose(9)
            FileOpen(9, AppPath & "\ROADSEW6.PRT", OpenMode.Input)
            'end notes
            '
            'help ditch
            FileClose(10)
            FileOpen(10, AppPath & "\roadsDitch.prt", OpenMode.Input)
            'end help ditch
        End If
        'Report ditches separately choice
        Dim ExcDitch As Short = ParamC.ExcludeDitch
        'open report file
        '
        FileClose(7)
        ' Output mode truncates the project's .rd3 file, so each run rewrites the whole report;
        ' file 7 stays open until the routine ends.
        FileOpen(7, project & ".rd3", OpenMode.Output)
        '
        PrintLine(7, Today)
        '
        PrintLine(7)
        '
        If ParamC.lang = 1 Then
            PrintLine(7, "טבלת ריכוז נפחים ")
            PrintLine(7, Roadindid(Road) & " - " & "טבלת חישובי עבודות עפר")
            If ParamC.Include11 <> 0 Then
                PrintLine(7, "הכמויות מחושבות לאחר חישוף בעומק: " & RoadRbt.stfill.Text & " מטר-במלוי  " & RoadRbt.stcut.Text & " מטר-בחפירה")
            Else
                PrintLine(7, "הכמויות מחושבות ללא " & "חישוף")
            End If
            If ExcDitch <> 0 Then PrintLine(7, "עבודות עפר בתעלות מובאות בנפרד")
            '
        Else
            If ParamC.Include11 <> 0 Then
                PrintLine(7, convertstring("The volumes are after stripping", ParamC.lang) & "  " & RoadRbt.stfill.Text & "m - in fill  " & RoadRbt.stcut.Text & "m - in cut")
            Else
                PrintLine(7, convertstring("The volumes are without stripping", ParamC.lang))
            End If
            If ParamC.RptStructure = 2 Then
                PrintLine(7, convertstring("Note: Volumes computations are between the structure and the designed level", ParamC.lang))
            End If
            If ExcDitch <> 0 Then
                PrintLine(7, ("Earthworks in ditches are shown separately"))
                PrintLine(7)
            End If
            ' The leading Chr(10) puts an extra line break before the road's name.
            PrintLine(7, Chr(10) & Trim(Roadindid(Road)))
        End If
        'end report file
        'Print Headings
        text = LineInput(8)
        PrintLine(7, text)
        '
        pj1 = LineInput(8)
        PrintLine(7, pj1)
        pj1 = LineInput(8)
        PrintLine(7, pj1)
        pj1 = LineInput(8)
        PrintLine(7, pj1)
        PrintLine(7, text)
        '
        yfromJ = ParamC.DistCro
        sf = nsectH
        ' Column width in characters: column k of a table starts at TAB(k*CP1+1), so with 11 the
        ' nine main columns start at positions 12, 23 and so on up to 100.
        CP1 = 11
        '
        With RoadJunctions.RJunctions(CType(Mid(Road, 2), Integer))
            Dim njBB As Short = .JuncNum
            ' OldY carries the previous junction's end so overlapping ranges are clipped. If one
            ' junction ends at 150 and the next returns yst 145, the next one's range starts at
            ' 150.
            For j1 = 1 To njBB
                OldY = yend
                RoadJunctions.JuncRange(.Jdata(j1), EndChain, yst, yend)
                If yst <= OldY Then
                    yst = OldY
                End If
                ' In the main pass, the names of connecting roads are collected for the note above
                ' the table, and stations strictly inside the junction are removed; stations
                ' exactly at yst or yend survive.
                If junctH = 0 Then
                    With .Jdata(j1)
                        If .LeftRoad <> "" Then
                            Lnks = Lnks & RoadUserName(.LeftRoad) & ", "
                        End If
                        If (.RightRoad <> "") And (.RightRoad <> .LeftRoad) Then
                            Lnks = Lnks & RoadUserName(.RightRoad) & " ,"
                        End If
                        '
                        For IDX = 1 To nsectH
                            If ysect(IDX) > yst And ysect(IDX) < yend Then
                                ysect(IDX) = -1
                            End If
                        Next
                        'Junction Header
                        For wid = Int(yst + 6) To yend - 2 Step 5
                            nsectH = nsectH + 1
                            ysect(nsectH) = wid
                            StripAr(nsectH) = 1
                            If lang = 1 Then
                                SectH(nsectH) = "צומת"
                            Else
                                SectH(nsectH) = "  Jct."
                            End If
                        Next
                    End With
                End If
                ' The junction's start is always added as a code 4 entry labelled with
                ' RoadLayout.ns1 for this junction, and its end follows as code 5.
                nsectH = nsectH + 1
                ysect(nsectH) = yst
                ' In the ditch pass, the new entry takes its left and right ditch areas from
                ' RoadLongt.OnLong, which is given the original chainages Y and the per-station
                ' values; the value is stored only when OnLong returns True.
                If junctH <> 0 Then
                    If RoadLongt.OnLong(Y, wJ, nguide, yst, Wd) = True Then
                        wJ(nsectH) = Wd
                    End If
                    If RoadLongt.OnLong(Y, Wd1, nguide, yst, Wd) = True Then
                        Wd1(nsectH) = Wd
                    End If
                End If
                StripAr(nsectH) = 4
                If lang = 1 Then
                    SectH(nsectH) = "צומת[" & RoadLayout.ns1(j1) & "]"
                Else
                    SectH(nsectH) = "Jct.[" & RoadLayout.ns1(j1) & "]"
                End If
                'end junction top
                nsectH = nsectH + 1
                ysect(nsectH) = yend
                If junctH <> 0 Then
                    If RoadLongt.OnLong(Y, wJ, nguide, yend, Wd) = True Then
                        wJ(nsectH) = Wd
                    End If
                    If RoadLongt.OnLong(Y, Wd1, nguide, yend, Wd) = True Then
                        Wd1(nsectH) = Wd
                    End If
                End If
                StripAr(nsectH) = 5
                If lang = 1 Then
                    SectH(nsectH) = "קצה צומת"
                Else
                    SectH(nsectH) = "Jct. End"
                End If
            Next
            '
            If junctH <> 0 Then
                ' The second walk over junctions runs only in the ditch pass. yend is reset to 0
                ' so the first junction's clip against OldY starts from zero, exactly as in the
                ' first walk.
                yend = 0
                Dim njBBB As Short = .JuncNum
                For j1 = 1 To njBBB
                    OldY = yend
                    RoadJunctions.JuncRange(.Jdata(j1), EndChain, yst, yend)
                    If yst <= OldY Then
                        yst = OldY
                    End If
                    ' A two-sided junction marks its start row -3 and removes its interior
                    ' stations. A left-only junction keeps its interior stations but codes them
                    ' -1, and a right-only junction codes them -2. The ditch loop later zeroes the
                    ' matching side's volume for intervals touching those codes.
                    If (.Jdata(j1).LeftRoad <> "") And (.Jdata(j1).RightRoad <> "") Then
                        For IDX = 1 To nsectH
                            If ysect(IDX) = yst Then
                                StripAr(IDX) = -3
                            End If
                            '
                            If ysect(IDX) > yst And ysect(IDX) < yend Then
                                ysect(IDX) = -1
                            End If
                        Next
                    ElseIf .Jdata(j1).LeftRoad <> "" Then
                        For IDX = 1 To nsectH
                            If ysect(IDX) > yst And ysect(IDX) < yend Then
                                StripAr(IDX) = -1
                            End If
                        Next
                    ElseIf .Jdata(j1).RightRoad <> "" Then
                        For IDX = 1 To nsectH
                            If ysect(IDX) > yst And ysect(IDX) < yend Then
                                StripAr(IDX) = -2
                            End If
                        Next
                    End If
                Next
            End If
        End With
        '
        'bridges
        Dim BB As Short = RoadBridges.nBridges
        ' Each bridge or tunnel adds a start entry with code 6 and an end entry with code 3,
        ' labelled with its type. Lang 2 prints .type as it is; lang 1 picks one of two labels
        ' depending on whether .type equals "Bridge".
        For j1 = 1 To BB
            With RoadBridges.BridgesR(j1)
                yst = .Fromst
                yend = .Tost
                nsectH = nsectH + 1
                ysect(nsectH) = yst
                '
                StripAr(nsectH) = 6
                '
                If lang = 2 Then
                    SectH(nsectH) = .type
                ElseIf .type = "Bridge" Then
                    SectH(nsectH) = " גשר "
                Else
                    SectH(nsectH) = " מנהרה "
                End If
                '
                If junctH <> 0 Then
                    If RoadLongt.OnLong(Y, wJ, nguide, yst, Wd) = True Then
                        wJ(nsectH) = Wd
                    End If
                    If RoadLongt.OnLong(Y, Wd1, nguide, yst, Wd) = True Then
                        Wd1(nsectH) = Wd
                    End If
                End If
                '
                nsectH = nsectH + 1
                ysect(nsectH) = yend
                StripAr(nsectH) = 3
                If lang = 2 Then
                    SectH(nsectH) = .type
                ElseIf .type = "Bridge" Then
                    SectH(nsectH) = " גשר "
                Else
                    SectH(nsectH) = " מנהרה "
                End If
                '
                For IDX = 1 To nsectH
                    Select Case ysect(IDX)
                        Case yst + 1 To yend - 1
                            ysect(IDX) = -1
                    End Select
                Next
                '
                If junctH <> 0 Then
                    If RoadLongt.OnLong(Y, wJ, nguide, yend, Wd) = True Then
                        wJ(nsectH) = Wd
                    End If
                    If RoadLongt.OnLong(Y, Wd1, nguide, yend, Wd) = True Then
                        Wd1(nsectH) = Wd
                    End If
                End If
            End With
        Next
        'sorting
        For j1 = 2 To nsectH
            For IDX = j1 To 2 Step -1
                If ysect(IDX) < ysect(IDX - 1) Then
                    Call SWAP(ysect(IDX), ysect(IDX - 1))
                    Call SWAP(SectH(IDX), SectH(IDX - 1))
                    Call SWAP(StripAr(IDX), StripAr(IDX - 1))
                    If junctH <> 0 Then
                        Call SWAP(wJ(IDX), wJ(IDX - 1))
                        Call SWAP(Wd1(IDX), Wd1(IDX - 1))
                    End If
                Else
                    Exit For
                End If
            Next
        Next
        '
        'Set start section
        '
        sf = 1
        While ysect(sf) = -1
            sf = sf + 1
        End While
        ' When a code 0 station lies less than 1 unit from its next neighbour, one of the two is
        ' removed. If the first is code 0 it goes; otherwise the second, which is then the code 0
        ' one, goes. For example, a station at 100.0 next to a junction start at 100.4 is marked
        ' -1, and the boundary entry stays.
        For j1 = sf To nsectH - 1
            If StripAr(j1) = 0 Or StripAr(j1 + 1) = 0 Then
                If ysect(j1 + 1) - ysect(j1) < 1 Then 'if sections duplicate
                    If StripAr(j1) = 0 Then
                        ysect(j1) = -1
                    Else
                        ysect(j1 + 1) = -1
                    End If
                End If
            End If
        Next

        'sort again
        For j1 = 2 To nsectH
            For IDX = j1 To 2 Step -1
                If ysect(IDX) < ysect(IDX - 1) Then
                    Call SWAP(ysect(IDX), ysect(IDX - 1))
                    Call SWAP(SectH(IDX), SectH(IDX - 1))
                    Call SWAP(StripAr(IDX), StripAr(IDX - 1))
                    If junctH <> 0 Then
                        Call SWAP(wJ(IDX), wJ(IDX - 1))
                        Call SWAP(Wd1(IDX), Wd1(IDX - 1))
                    End If
                Else
                    Exit For
                End If
            Next
        Next
        '
        sf = 1
        While ysect(sf) = -1
            sf = sf + 1
        End While

        ' The last two characters trim the trailing separator from the collected names. The
        ' closing | at column 100 is printed only when the names are shorter than 9*CP1 = 99
        ' characters; longer lists simply end the line.
        If Lnks <> "" Then
            Lnks = Left(Lnks, Len(Lnks) - 2)
            If lang = 1 Then
                PrintLine(7, "|עבודות עפר בצמתים כלולות גם בכבישים: ", TAB(9 * CP1 + 1), "|")
            ElseIf lang = 2 Then
                PrintLine(7, "|Earthworks within junctions are included also in roads: ", TAB(9 * CP1 + 1), "|")
            End If

            Print(7, "|  " & Lnks)
            If VB.Len(Lnks) < 9 * CP1 Then
                PrintLine(7, TAB(9 * CP1 + 1), "|")
            Else
                PrintLine(7)
            End If
        End If
        '
        ReDim VJunct(80)
        ReDim HJunct(80)
        ReDim wW(80)
        ReDim wC(80)
        ReDim sAreaC(nsectH + 2 + 18)
        ReDim sAreaF(nsectH + 2 + 18)
        ReDim StripC(nsectH + 2 + 18)
        ReDim StripF(nsectH + 2 + 18)
        ReDim wCode(80)
        '
        Horz = ParamC.Horz11
        IncludePrm = ParamC.Include11
        Sfill = ParamC.Sfill
        Scut = ParamC.Scut
        '
        Call GEtRoadData(FG, Xp, Yp, Rp, Lp, Ap, nElem, Road, False, "")
        Call RoadSect.RoadRange(pjW1, pjW2, Road)
        ew.ProgressBar.Value = 5
        'section areas
        For j1 = sf To nsectH
            ' A code 0 station fetches its full section data. A code 1 heading row fetches
            ' nothing, so the data arrays still hold the previous station's values. Every other
            ' code takes the Else branch, which clears VJunct and HJunct.
            If StripAr(j1) = 0 Then
                Call GetSectallData(Road, ysect(j1), VJunct, HJunct, wW, wC, wCode, VolDet, db, vold, uditches, 0)
            ElseIf StripAr(j1) = 1 Then 'skip if junction heading
            Else
                ' These calls give two points at the station's chainage: one at offset 0 and one
                ' at offset -pjW2, which define the cross line that the offsets below step along.
                Call RoadCenterLine.OnCenterLine(Xp, Yp, Rp, Lp, Ap, nElem, ysect(j1), 0, x1c, y1c, gp)
                Call RoadCenterLine.OnCenterLine(Xp, Yp, Rp, Lp, Ap, nElem, ysect(j1), -pjW2, x2c, y2c, gp)
                '
                Array.Clear(VJunct, 0, VJunct.Length)
                Array.Clear(HJunct, 0, HJunct.Length)
                ' The offset step is the span divided into 80 parts once the span exceeds 80, and
                ' 2 otherwise. For pjW1 -60 and pjW2 60 the span of 120 gives a step of 1.5, and a
                ' span of 50 steps by 2.
                If pjW2 - pjW1 > 80 Then
                    dist = (pjW2 - pjW1) / 80
                Else
                    dist = (2)
                End If
                For current = pjW1 To pjW2 Step dist
                    Call geom.PointOnLine(dirv, x1c, y1c, x2c, y2c, current, vat, azim)
                    IDX = current / dist
                Next
                '
            End If
            'exclude narrow ditches
            If ExcDitch <> 0 Then
                If wW(14) <> 0 Then
                    If wW(14) - wW(13) <= ParamC.MaxDitchwidth Then
                        For IDX = 12 To 16
                            wW(IDX) = 0
                            wC(IDX) = 0
                        Next
                    End If
                End If
                If wW(66) <> 0 Then
                    If wW(67) - wW(66) <= ParamC.MaxDitchwidth Then
                        For IDX = 64 To 68
                            wW(IDX) = 0
                            wC(IDX) = 0
                        Next
                    End If
                End If
            End If
            '
            nSectD = RoadSect.SectArea2(Include, Scut, Sfill, Horz, VJunct, HJunct, wW, wC, wCode, Util, sAreaC(j1), sAreaF(j1), StripC(j1), StripF(j1), 0, False)
            'Zero vol
            If nSectD = 1 Then
                sAreaC(j1) = 0
                sAreaF(j1) = 0
                StripC(j1) = 0
                StripF(j1) = 0
            End If
        Next
        '
        ew.ProgressBar.Value = 30
        ' PG is a Short, so the per-interval progress step is rounded. With 40 stations, 90/40 =
        ' 2.25 becomes 2. With more than 180 stations it becomes 0, and the bar then jumps only in
        ' the final fill.
        PG = 90 / nsectH
        For j1 = sf To nsectH - 1
            '
            AcadFunctions.percent = AcadFunctions.percent + PG
            If AcadFunctions.percent > 100 Then
                AcadFunctions.percent = 100
            End If
            ew.ProgressBar.Value = CInt(AcadFunctions.percent)
            ' Each interval takes two report rows. This first row carries the station label, its
            ' chainage, the fill area and the cut area.
            Print(7, "|" & SectH(j1), TAB(CP1 + 1), "|" & makestring(ysect(j1), False), TAB(2 * CP1 + 1), "|")
            Print(7, TAB(3 * CP1 + 1), "|" & makestring(sAreaF(j1), False), TAB(4 * CP1 + 1), "|", TAB(5 * CP1 + 1))
            Print(7, "|", TAB(6 * CP1 + 1), "|" & makestring(sAreaC(j1), False), TAB(7 * CP1 + 1), "|")
            PrintLine(7, TAB(8 * CP1 + 1), "|", TAB(9 * CP1 + 1), "|")
            ' Volumes use average end areas. Fill areas of 10 and 14 with dl 20 give
            ' ((10+14)/2)*20 = 240, which is added to the running fill total printed beside it.
            dl = ysect(j1 + 1) - ysect(j1)
            Print(7, "|", TAB(CP1 + 1), "|", TAB(2 * CP1 + 1), "|" & makestring(dl, False), TAB(3 * CP1 + 1), "|")
            hdcp = ((sAreaF(j1) + sAreaF(j1 + 1)) / 2) * dl
            h = ((sAreaC(j1) + sAreaC(j1 + 1)) / 2) * dl
            ' An interval that starts at a bridge or tunnel start counts no earthwork. Since the
            ' interior stations were removed, it usually runs up to the structure's end entry.
            If StripAr(j1) = 6 Then 'bridge or tunnel
                hdcp = 0
                h = 0
            End If
            TotalVolF = TotalVolF + hdcp
            TotalVolC = TotalVolC + h
            Print(7, TAB(4 * CP1 + 1), "|" & makestring(hdcp, False), TAB(5 * CP1 + 1), "|" & makestring(TotalVolF, False))
            Print(7, TAB(6 * CP1 + 1), "|", TAB(7 * CP1 + 1), "|" & makestring(h, False))
            Print(7, TAB(8 * CP1 + 1), "|" & makestring(TotalVolC, False))
            PrintLine(7, TAB(9 * CP1 + 1), "|")
        Next
        ' After the loop, j1 equals nsectH, so this prints the last station's areas on a row with
        ' no volume.
        Print(7, "|" & SectH(j1), TAB(CP1 + 1), "|" & makestring(ysect(j1), False), TAB(2 * CP1 + 1), "|")
        Print(7, TAB(3 * CP1 + 1), "|" & makestring(sAreaF(j1), False))
        Print(7, TAB(4 * CP1 + 1), "|", TAB(5 * CP1 + 1), "|", TAB(6 * CP1 + 1), "|" & makestring(sAreaC(j1), False))
        PrintLine(7, TAB(7 * CP1 + 1), "|", TAB(8 * CP1 + 1), "|", TAB(9 * CP1 + 1), "|")

        PrintLine(7, text)

        ' The closing row carries only the two running totals, under the fill and cut total
        ' columns.
        Print(7, "|", TAB(CP1 + 1), "|", TAB(2 * CP1 + 1), "|", TAB(3 * CP1 + 1), "|")
        Print(7, TAB(4 * CP1 + 1), "|", TAB(5 * CP1 + 1), "|" & makestring(TotalVolF, False), TAB(6 * CP1 + 1), "|", TAB(7 * CP1 + 1), "|")
        PrintLine(7, TAB(8 * CP1 + 1), "|" & makestring(TotalVolC, False), TAB(9 * CP1 + 1), "|")
        PrintLine(7, text)
        PrintLine(7, "***")
        PrintLine(7)
        PrintLine(7)
        'table 2 - stripping
        If ParamC.STRIP <> 0 Then
            FileClose(1)
            FileOpen(1, AppPath & "\temp", OpenMode.Output)
            ' The lang 1 title line goes straight into the report file, while the other languages'
            ' title goes into temp with the rest of the table.
            If lang = 1 Then
                PrintLine(7, "טבלת ריכוז שטחי חישוף")
                If ParamC.Horz11 = 0 Then
                    PrintLine(1, "(החישוף חושב בהיטל אופקי)")
                Else
                    PrintLine(1, "(החישוף חושב כאורך אמיתי ולא כהיטל אופקי)")
                End If
            Else
                PrintLine(1, convertstring("Stripping areas table", ParamC.lang))
                If ParamC.Horz11 = 0 Then
                    PrintLine(1, "Stripping has been computed in Horz. projection")
                Else
                    PrintLine(1, "Stripping has been computed in real length not in Horz. projection")
                End If
            End If
            'Print Headings
            text = LineInput(9)
            PrintLine(1, text)
            pj1 = LineInput(9)
            PrintLine(1, pj1)
            pj1 = LineInput(9)
            PrintLine(1, pj1)
            pj1 = LineInput(9)
            PrintLine(1, pj1)
            PrintLine(1, text)

            ' Templates 8 and 9 are no longer needed here; the final FileClose names them again.
            FileClose(9)
            FileClose(8)
            '
            Sfill = ParamC.Sfill
            Scut = ParamC.Scut
            '
            TotalVolF = 0
            TotalVolC = 0
            '
            For j1 = sf To nsectH - 1
                AcadFunctions.percent = AcadFunctions.percent + PG
                If AcadFunctions.percent > 100 Then
                    AcadFunctions.percent = 100
                End If
                ew.ProgressBar.Value = CInt(AcadFunctions.percent)
                Print(1, "|" & SectH(j1), TAB(CP1 + 1), "|" & makestring(ysect(j1), False), TAB(2 * CP1 + 1), "|")
                Print(1, TAB(3 * CP1 + 1), "|" & makestring(StripF(j1), False), TAB(4 * CP1 + 1), "|", TAB(5 * CP1 + 1), "|")
                ' The fill and cut strip depths are repeated on every station row through
                ' makestring2.
                Print(1, TAB(6 * CP1 + 1), "|" & makestring2(Sfill), TAB(7 * CP1 + 1), "|" & makestring(StripC(j1), False))
                Print(1, TAB(8 * CP1 + 1), "|", TAB(9 * CP1 + 1), "|")
                PrintLine(1, TAB(10 * CP1 + 1), "|" & makestring2(Scut), TAB(11 * CP1 + 1), "|")
                '
                dl = ysect(j1 + 1) - ysect(j1)
                ' Here the chainage gap is rounded to two decimals before use, unlike the volume
                ' table. A gap of 19.996 becomes 20.
                dl = Round(dl, 2)
                ' Fill strip areas of 3 and 5 over dl 20 give ((3+5)/2)*20 = 80.
                vm = ((StripF(j1) + StripF(j1 + 1)) / 2) * dl
                vmh = ((StripC(j1) + StripC(j1 + 1)) / 2) * dl
                Print(1, "|", TAB(CP1 + 1), "|", TAB(2 * CP1 + 1), "|" & makestring(dl, False), TAB(3 * CP1 + 1), "|")
                If StripAr(j1) = 6 Then
                    vm = 0
                    vmh = 0
                End If
                TotalVolF = TotalVolF + vm
                TotalVolC = TotalVolC + vmh
                Print(1, TAB(4 * CP1 + 1), "|" & makestring(vm, False), TAB(5 * CP1 + 1), "|" & makestring(TotalVolF, False))
                Print(1, TAB(6 * CP1 + 1), "|", TAB(7 * CP1 + 1), "|", TAB(8 * CP1 + 1), "|" & makestring(vmh, False))
                PrintLine(1, TAB(9 * CP1 + 1), "|" & makestring(TotalVolC, False), TAB(10 * CP1 + 1), "|", TAB(11 * CP1 + 1), "|")
            Next
            Print(1, "|" & SectH(j1), TAB(CP1 + 1), "|" & makestring(ysect(j1), False), TAB(2 * CP1 + 1), "|")
            Print(1, TAB(3 * CP1 + 1), "|" & makestring(StripF(j1), False), TAB(4 * CP1 + 1), "|", TAB(5 * CP1 + 1), "|")
            Print(1, TAB(6 * CP1 + 1), "|" & makestring2(Sfill), TAB(7 * CP1 + 1), "|" & makestring(StripC(j1), False))
            Print(1, TAB(8 * CP1 + 1), "|", TAB(9 * CP1 + 1), "|")
            PrintLine(1, TAB(10 * CP1 + 1), "|" & makestring2(Scut), TAB(11 * CP1 + 1), "|")
            PrintLine(1, text)
            Print(1, "|", TAB(CP1 + 1), "|", TAB(2 * CP1 + 1), "|", TAB(3 * CP1 + 1), "|")
            Print(1, TAB(4 * CP1 + 1), "|", TAB(5 * CP1 + 1), "|" & makestring(TotalVolF, False), TAB(6 * CP1 + 1), "|", TAB(7 * CP1 + 1), "|")
            PrintLine(1, TAB(8 * CP1 + 1), "|", TAB(9 * CP1 + 1), "|" & makestring(TotalVolC, False), TAB(10 * CP1 + 1), "|", TAB(11 * CP1 + 1), "|")
            PrintLine(1, text)
            PrintLine(1, "***")
            FileClose(1)
            ' temp is reread line by line, and each line is appended to the report and to
            ' StripList. Selecting the last item keeps the newest line in view.
            FileOpen(1, AppPath & "\temp", OpenMode.Input)
            STRE7 = ""
            STRE8 = ""
            STRE9 = ""
            While Not (EOF(1) = True)
                stre6 = LineInput(1)
                PrintLine(7, stre6)
                RoadRbt.StripList.Items.Add(stre6)
                RoadRbt.StripList.SelectedIndex = RoadRbt.StripList.Items.Count - 1
            End While
            '
            FileClose(1)
        End If
        '
        ReDim STH(9)
        SectL.Initialize()
        SectH1.Initialize()
        SectH2.Initialize()
        SectR.Initialize()
        'ditches table
        If ExcDitch <> 0 Then
            ' From here on, the shared junction and bridge code attaches ditch areas to appended
            ' entries, and err_ grows wJ and Wd1 as well.
            junctH = 1
            '
            SectArray(Road, SectH, ysect, nsectH, False)
            '
            ReDim Preserve SectH(nsectH + 2 + 18)
            ReDim Preserve ysect(nsectH + 2 + 18)
            ReDim StripAr(nsectH + 2 + 18)
            yend = 0
            sf = 1
            ' Y keeps the chainages of the stations that carry ditch areas, before the junction
            ' and bridge entries are appended and the list is sorted.
            Y = Microsoft.VisualBasic.Compatibility.VB6.Support.CopyArray(ysect)
            nguide = nsectH
            ' wJ and Wd1 start with indices 0 to 20, so storing into station 21 or later raises
            ' error 9. err_, with junctH now 1, grows them, and Resume repeats the call.
            For j1 = 1 To nsectH
                Call GetSectallData(Road, ysect(j1), VJunct, HJunct, wW, wC, wCode, VolDet, db, vold, uditches, 0)
                ' wJ and Wd1 take the section's left and right ditch areas, the ditches no wider
                ' than MaxDitchwidth that the main table left out.
                Call DitchEarthBySection(ysect(j1), VJunct, HJunct, wW, wC, wJ(j1), Wd1(j1), dwL, dwR, ParamC.MaxDitchwidth, lcut, rcut)
                ' onv and onh record whether any station has a left or a right ditch area; they
                ' decide whether the table is printed and which junction sides are reported.
                If wJ(j1) > 0 Then onv = 1
                If Wd1(j1) > 0 Then onh = 1
            Next
            ' This walk and the bridge walk below repeat the main pass on the reloaded list. With
            ' junctH 1, appended entries get ditch values and junction interiors are classified.
            With RoadJunctions.RJunctions(CType(Mid(Road, 2), Integer))
                Dim mm As Short = .JuncNum
                For j1 = 1 To mm
                    OldY = yend
                    RoadJunctions.JuncRange(.Jdata(j1), EndChain, yst, yend)
                    If yst <= OldY Then
                        yst = OldY
                    End If
                    If junctH = 0 Then
                        With .Jdata(j1)
                            If .LeftRoad <> "" Then
                                Lnks = Lnks & RoadUserName(.LeftRoad) & ", "
                            End If
                            If (.RightRoad <> "") And (.RightRoad <> .LeftRoad) Then
                                Lnks = Lnks & RoadUserName(.RightRoad) & " ,"
                            End If
                            '
                            For IDX = 1 To nsectH
                                If ysect(IDX) > yst And ysect(IDX) < yend Then
                                    ysect(IDX) = -1
                                End If
                            Next
                            'Junction Header
                            For wid = Int(yst + 6) To yend - 2 Step 5
                                nsectH = nsectH + 1
                                ysect(nsectH) = wid
                                StripAr(nsectH) = 1
                                If lang = 1 Then
                                    SectH(nsectH) = "צומת"
                                Else
                                    SectH(nsectH) = "  Jct."
                                End If
                            Next
                        End With
                    End If
                    nsectH = nsectH + 1
                    ysect(nsectH) = yst
                    If junctH <> 0 Then
                        If RoadLongt.OnLong(Y, wJ, nguide, yst, Wd) = True Then
                            wJ(nsectH) = Wd
                        End If
                        If RoadLongt.OnLong(Y, Wd1, nguide, yst, Wd) = True Then
                            Wd1(nsectH) = Wd
                        End If
                    End If
                    StripAr(nsectH) = 4
                    If lang = 1 Then
                        SectH(nsectH) = "צומת[" & RoadLayout.ns1(j1) & "]"
                    Else
                        SectH(nsectH) = "Jct.[" & RoadLayout.ns1(j1) & "]"
                    End If
                    'end junction top
                    nsectH = nsectH + 1
                    ysect(nsectH) = yend
                    If junctH <> 0 Then
                        If RoadLongt.OnLong(Y, wJ, nguide, yend, Wd) = True Then
                            wJ(nsectH) = Wd
                        End If
                        If RoadLongt.OnLong(Y, Wd1, nguide, yend, Wd) = True Then
                            Wd1(nsectH) = Wd
                        End If
                    End If
                    StripAr(nsectH) = 5
                    If lang = 1 Then
                        SectH(nsectH) = "קצה צומת"
                    Else
                        SectH(nsectH) = "Jct. End"
                    End If
                Next
                '
                If junctH <> 0 Then
                    yend = 0
                    Dim nms As Short = .JuncNum
                    For j1 = 1 To nms
                        OldY = yend
                        RoadJunctions.JuncRange(.Jdata(j1), EndChain, yst, yend)
                        If yst <= OldY Then
                            yst = OldY
                        End If
                        If (.Jdata(j1).LeftRoad <> "") And (.Jdata(j1).RightRoad <> "") Then
                            For IDX = 1 To nsectH
                                If ysect(IDX) = yst Then
                                    StripAr(IDX) = -3
                                End If
                                '
                                If ysect(IDX) > yst And ysect(IDX) < yend Then
                                    ysect(IDX) = -1
                                End If
                            Next
                        ElseIf .Jdata(j1).LeftRoad <> "" Then
                            For IDX = 1 To nsectH
                                If ysect(IDX) > yst And ysect(IDX) < yend Then
                                    StripAr(IDX) = -1
                                End If
                            Next
                        ElseIf .Jdata(j1).RightRoad <> "" Then
                            For IDX = 1 To nsectH
                                If ysect(IDX) > yst And ysect(IDX) < yend Then
                                    StripAr(IDX) = -2
                                End If
                            Next
                        End If
                    Next
                End If
            End With
            '
            'bridges
            Dim nc As Short = RoadBridges.nBridges
            For j1 = 1 To nc
                With RoadBridges.BridgesR(j1)
                    yst = .Fromst
                    yend = .Tost
                    nsectH = nsectH + 1
                    ysect(nsectH) = yst
                    '
                    StripAr(nsectH) = 6
                    '
                    If lang = 2 Then
                        SectH(nsectH) = .type
                    ElseIf .type = "Bridge" Then
                        SectH(nsectH) = " גשר "
                    Else
                        SectH(nsectH) = " מנהרה "
                    End If
                    '
                    If junctH <> 0 Then
                        If RoadLongt.OnLong(Y, wJ, nguide, yst, Wd) = True Then
                            wJ(nsectH) = Wd
                        End If
                        If RoadLongt.OnLong(Y, Wd1, nguide, yst, Wd) = True Then
                            Wd1(nsectH) = Wd
                        End If
                    End If
                    '
                    nsectH = nsectH + 1
                    ysect(nsectH) = yend
                    StripAr(nsectH) = 3
                    If lang = 2 Then
                        SectH(nsectH) = .type
                    ElseIf .type = "Bridge" Then
                        SectH(nsectH) = " גשר "
                    Else
                        SectH(nsectH) = " מנהרה "
                    End If
                    '
                    For IDX = 1 To nsectH
                        Select Case ysect(IDX)
                            Case yst + 1 To yend - 1
                                ysect(IDX) = -1
                        End Select
                    Next
                    '
                    If junctH <> 0 Then
                        If RoadLongt.OnLong(Y, wJ, nguide, yend, Wd) = True Then
                            wJ(nsectH) = Wd
                        End If
                        If RoadLongt.OnLong(Y, Wd1, nguide, yend, Wd) = True Then
                            Wd1(nsectH) = Wd
                        End If
                    End If
                End With
            Next
            'sorting
            For j1 = 2 To nsectH
                For IDX = j1 To 2 Step -1
                    If ysect(IDX) < ysect(IDX - 1) Then
                        Call SWAP(ysect(IDX), ysect(IDX - 1))
                        Call SWAP(SectH(IDX), SectH(IDX - 1))
                        Call SWAP(StripAr(IDX), StripAr(IDX - 1))
                        If junctH <> 0 Then
                            Call SWAP(wJ(IDX), wJ(IDX - 1))
                            Call SWAP(Wd1(IDX), Wd1(IDX - 1))
                        End If
                    Else
                        Exit For
                    End If
                Next
            Next
            'Set start section
            sf = 1
            While ysect(sf) = -1
                sf = sf + 1
            End While
            '
            For j1 = sf To nsectH - 1
                If StripAr(j1) = 0 Or StripAr(j1 + 1) = 0 Then
                    If ysect(j1 + 1) - ysect(j1) < 1 Then 'if sections duplicate
                        If StripAr(j1) = 0 Then
                            ysect(j1) = -1
                        Else
                            ysect(j1 + 1) = -1
                        End If
                    End If
                End If
            Next
            'sort again
            For j1 = 2 To nsectH
                For IDX = j1 To 2 Step -1
                    If ysect(IDX) < ysect(IDX - 1) Then
                        Call SWAP(ysect(IDX), ysect(IDX - 1))
                        Call SWAP(SectH(IDX), SectH(IDX - 1))
                        Call SWAP(StripAr(IDX), StripAr(IDX - 1))
                        If junctH <> 0 Then
                            Call SWAP(wJ(IDX), wJ(IDX - 1))
                            Call SWAP(Wd1(IDX), Wd1(IDX - 1))
                        End If
                    Else
                        Exit For
                    End If
                Next
            Next

            sf = 1
            While ysect(sf) = -1
                sf = sf + 1
            End While
            'loop sections
            FileClose(1)
            FileOpen(1, AppPath & "\temp", OpenMode.Output)
            '
            If onv = 0 And onh = 0 Then
                PrintLine(1, "no ditches in road")
            Else
                PrintLine(1)
                PrintLine(1)
                If lang = 1 Then
                    PrintLine(1, "עבודות עפר בתעלות")
                    If (onv Or onh) <> 0 Then PrintLine(1, "עבודות עפר בתחום צמתים מובאות בנפרד")
                Else
                    PrintLine(1, "Ditches earthworks")
                    If (onv Or onh) <> 0 Then PrintLine(1, "Earthworks within junctions are shown separately")
                End If

                ' The first heading line from file 10 is kept in text as the rule, and later as
                ' the template for each junction label row.
                text = LineInput(10)
                PrintLine(1, text)
                pj1 = LineInput(10)
                PrintLine(1, pj1)
                pj1 = LineInput(10)
                PrintLine(1, pj1)
                pj1 = LineInput(10)
                PrintLine(1, pj1)
                PrintLine(1, text)
                FileClose(10)
                '
                TotalVolF = 0
                TotalVolC = 0

                ' The base stops are j*CP1+1, giving 12, 23, 34, 45, 56, 67, 78, 89 and 100.
                ' Columns 7, 8 and 9 then shift to 79, 91 and 102.
                For j1 = 1 To 9
                    STH(j1) = j1 * CP1 + 1
                Next
                STH(7) = STH(7) + 1
                STH(8) = STH(8) + 2
                STH(9) = STH(9) + 2
                ' For lang 1, columns 4 to 9 are moved further right, to 46, 58, 71, 82, 93 and
                ' 106.
                If lang = 1 Then
                    STH(4) = STH(4) + 1
                    STH(5) = STH(5) + 2
                    STH(6) = STH(6) + 4
                    STH(7) = STH(7) + 3
                    STH(8) = STH(8) + 2
                    STH(9) = STH(9) + 4
                End If
                yend = 0
                ' In this loop vm is the left ditch volume from wJ and vmh the right ditch volume
                ' from Wd1. The running totals are kept in the fill and cut total variables.
                For j1 = sf To nsectH - 1
                    AcadFunctions.percent = AcadFunctions.percent + PG
                    If AcadFunctions.percent > 100 Then
                        AcadFunctions.percent = 100
                    End If
                    ew.ProgressBar.Value = CInt(AcadFunctions.percent)
                    Print(1, "|" & SectH(j1), TAB(STH(1)), "|" & makestring(ysect(j1), False), TAB(STH(2)), "|")
                    Print(1, TAB(STH(3)), "|" & makestring(wJ(j1), False), TAB(STH(4)), "|", TAB(STH(5)), "|")
                    Print(1, TAB(STH(6)), "|" & makestring(Wd1(j1), False), TAB(STH(7)), "|")
                    PrintLine(1, TAB(STH(8)), "|", TAB(STH(9)), "|")
                    dl = ysect(j1 + 1) - ysect(j1)
                    dl = Round(dl, 2)
                    vm = ((wJ(j1) + wJ(j1 + 1)) / 2) * dl
                    vmh = ((Wd1(j1) + Wd1(j1 + 1)) / 2) * dl
                    '
                    If StripAr(j1) = -1 Or StripAr(j1 + 1) = -1 Or _
                        StripAr(j1) = -3 Then vm = 0
                    If StripAr(j1) = -2 Or StripAr(j1 + 1) = -2 Or _
                        StripAr(j1) = -3 Then vmh = 0
                    ' An interval starting at a bridge or tunnel start counts no ditch volume on
                    ' either side.
                    If StripAr(j1) = 6 Then
                        vm = 0
                        vmh = 0
                    End If

                    Print(1, "|", TAB(STH(1)), "|", TAB(STH(2)), "|" & makestring(dl, False))

                    TotalVolF = TotalVolF + vm
                    TotalVolC = TotalVolC + vmh
                    Print(1, TAB(STH(3)), "|")

                    ' Volumes and totals in this table are printed through makestring2, while
                    ' areas use makestring.
                    Print(1, TAB(STH(4)), "|" & makestring2(vm), TAB(STH(5)), "|" & makestring2(TotalVolF))
                    Print(1, TAB(STH(6)), "|")
                    Print(1, TAB(STH(7)), "|" & makestring2(vmh), TAB(STH(8)), "|" & makestring2(TotalVolC))
                    PrintLine(1, TAB(STH(9)), "|")
                Next
                'last section
                Print(1, "|" & SectH(j1), TAB(STH(1)), "|" & makestring(ysect(j1), False), TAB(STH(2)), "|")
                Print(1, TAB(STH(3)), "|" & makestring(wJ(j1), False), TAB(STH(4)), "|", TAB(STH(5)), "|")
                Print(1, TAB(STH(6)), "|" & makestring(Wd1(j1), False), TAB(STH(7)), "|")
                PrintLine(1, TAB(STH(8)), "|", TAB(STH(9)), "|")
                'juncs
                yend = 0
                With RoadJunctions.RJunctions(CType(Mid(Road, 2), Integer))
                    If .JuncNum > 0 Then
                        For j1 = 1 To .JuncNum
                            OldY = yend
                            RoadJunctions.JuncRange(.Jdata(j1), EndChain, yst, yend)
                            'junc data
                            With .Jdata(j1)
                                ' A main junction derives its two side sections from GetSideSect;
                                ' any other junction uses the sections stored with it.
                                If .Main Then
                                    Call RoadJunctions.GetSideSect(Road, .RightRoad, .Rdirection, .LeftRoad, .Ldirection, .X, .Y, SectH1, SectH2)
                                Else
                                    SectH1 = .StartSect
                                    SectH2 = .EndSect
                                End If
                                ' A side road with direction 1 takes the first side section and
                                ' any other direction the second; the same rule applies on the
                                ' right.
                                If .LeftRoad <> "" Then
                                    If .Ldirection = 1 Then
                                        SectL = SectH1
                                    Else
                                        SectL = SectH2
                                    End If
                                End If

                                If .RightRoad <> "" Then
                                    If .Rdirection = 1 Then
                                        SectR = SectH1
                                    Else
                                        SectR = SectH2
                                    End If
                                End If

                                If SectL.Valid And onv = 1 Then
                                    With SectL.Junclines(1)
                                        sLen1 = 0
                                        For i = 1 To .num - 1
                                            sLen1 = sLen1 + geom.dist(.points(i).X, .points(i).Y, .points(i + 1).X, .points(i + 1).Y)
                                        Next
                                        With SectL.Junclines(7)
                                            sLen2 = 0
                                            For i = 1 To .num - 1
                                                sLen2 = sLen2 + geom.dist(.points(i).X, .points(i).Y, .points(i + 1).X, .points(i + 1).Y)
                                            Next
                                        End With
                                        'horz lines
                                        horzV = Round((sLen1 + sLen2) / 2, 2)
                                        ' Clearing Valid means a later junction without a left
                                        ' road, which leaves SectL as it was, skips this block.
                                        SectL.Valid = 0
                                    End With
                                End If

                                sLen1 = 0
                                sLen2 = 0
                                'horizontal exist
                                If SectR.Valid And onh = 1 Then
                                    With SectR.Junclines(1)
                                        sLen1 = 0
                                        For i = 1 To .num - 1
                                            sLen1 = sLen1 + geom.dist(.points(i).X, .points(i).Y, .points(i + 1).X, .points(i + 1).Y)
                                        Next
                                        With SectR.Junclines(7)
                                            sLen2 = 0
                                            For i = 1 To .num - 1
                                                sLen2 = sLen2 + geom.dist(.points(i).X, .points(i).Y, .points(i + 1).X, .points(i + 1).Y)
                                            Next
                                        End With
                                        'horz lines
                                        horzH = Round((sLen1 + sLen2) / 2, 2)
                                        SectR.Valid = 0
                                    End With
                                End If
                                'filter small sections
                                If yst < OldY Then
                                    yst = OldY
                                End If
                                LeftName = .LeftRoad
                                RightName = .RightRoad
                                ' JLine is a copy of the rule line. The Mid statement overwrites
                                ' it from position 3*CP1+3 = 36 with the junction label and side
                                ' road names, keeping its length.
                                JLine = text
                                If lang = 1 Then
                                    Jtype = "צומת"
                                Else
                                    Jtype = "Jct."
                                End If
                                '********************************************************************************************
                                'start jct top
                                '********************************************************************************************
                                If LeftName <> "" And RightName <> "" Then
                                    distj = _
                                        Jtype & "[" & RoadLayout.ns1(j1) & "]  L-" & RoadUserName(LeftName) & " R-" & RoadUserName(RightName)
                                    dirt = 2
                                Else
                                    If LeftName <> "" Then
                                        distj = _
                                        Jtype & "[" & RoadLayout.ns1(j1) & "] L-" & RoadUserName(LeftName)
                                        dirt = -1
                                    Else
                                        distj = _
                                        Jtype & "[" & RoadLayout.ns1(j1) & "] R-" & RoadUserName(RightName)
                                        dirt = 1
                                    End If
                                End If
                                Mid(JLine, 3 * CP1 + 3) = distj
                                PrintLine(1, JLine)
                                ' With no left ditches anywhere the left rows are skipped, and
                                ' with no right ditches the right rows are skipped. When only one
                                ' side has ditches, this overrides the road-based choice.
                                If onv = 0 Then dirt = 1
                                If onh = 0 Then dirt = -1
                                ' For the left side, ix1 is the station whose chainage equals the
                                ' junction start exactly, searched from sf. ix2 is the first
                                ' station within 0.2 of the junction end.
                                If dirt = 2 Or dirt = -1 Then
                                    For IDX = sf To nsectH
                                        If ysect(IDX) = yst Then
                                            ix1 = IDX
                                            Exit For
                                        End If
                                    Next
                                    'find first strip or section
                                    If dirt = 2 Then Jtype = "L-" & Jtype
                                    Print(1, "|" & Jtype & "[" & RoadLayout.ns1(j1) & "]", TAB(STH(1)), _
                                          "|" & makestring(.IntersectSt, False), TAB(STH(2)), "|")
                                    Print(1, TAB(STH(3)), "|" & makestring(wJ(ix1), False), TAB(STH(4)), "|", TAB(STH(5)), "|")
                                    For IDX = 1 To nsectH
                                        If Abs(ysect(IDX) - yend) < 0.2 Then
                                            ix2 = IDX
                                            Exit For
                                        End If
                                    Next
                                    Print(1, TAB(STH(6)), "|" & makestring(wJ(ix2), False), TAB(STH(7)), "|")
                                    PrintLine(1, TAB(STH(8)), "|", TAB(STH(9)), "|")
                                    Print(1, "|", TAB(STH(1)), "|", TAB(STH(2)), "|" & makestring(horzV, False))
                                    ' Both left ditch areas are multiplied by the same crossing
                                    ' length. wJ(ix1) 1.5 and horzV 12.72 give 19.08, and the
                                    ' result is added to the running totals.
                                    vm = wJ(ix1) * horzV
                                    vmh = wJ(ix2) * horzV
                                    TotalVolF = TotalVolF + vm
                                    TotalVolC = TotalVolC + vmh
                                    Print(1, TAB(STH(3)), "|")

                                    Print(1, TAB(STH(4)), "|" & makestring2(vm), TAB(STH(5)), "|" & makestring2(TotalVolF))
                                    Print(1, TAB(STH(6)), "|")
                                    Print(1, TAB(STH(7)), "|" & makestring2(vmh), TAB(STH(8)), "|" & makestring2(TotalVolC))
                                    PrintLine(1, TAB(STH(9)), "|")
                                    'next half width
                                    Print(1, "|", TAB(STH(1)), "|+" & horzV, TAB(STH(2)), "|")
                                    Print(1, TAB(STH(3)), "|" & makestring(wJ(ix1), False), TAB(STH(4)), "|", TAB(STH(5)), "|")
                                    Print(1, TAB(STH(6)), "|" & makestring(wJ(ix2), False), TAB(STH(7)), "|")
                                    PrintLine(1, TAB(STH(8)), "|", TAB(STH(9)), "|")
                                End If
                                '********************************************************************************************
                                'end jct top
                                '********************************************************************************************
                                If dirt = 2 Or dirt = 1 Then
                                    If dirt = 2 Then Jtype = "R-" & Right(Jtype, Len(Jtype) - 2)
                                    Print(1, "|" & Jtype & "[" & RoadLayout.ns1(j1) & "]", TAB(STH(1)), _
                                          "|" & makestring(.IntersectSt, False), TAB(STH(2)), "|")
                                    For IDX = 1 To nsectH
                                        If ysect(IDX) = yst Then
                                            ix1 = IDX
                                            Exit For
                                        End If
                                    Next
                                    Print(1, TAB(STH(3)), "|" & makestring(Wd1(ix1), False), TAB(STH(4)), "|", TAB(STH(5)), "|")
                                    'find valid strip or section
                                    For IDX = 1 To nsectH
                                        If Abs(ysect(IDX) - yend) < 0.2 Then
                                            ix2 = IDX
                                            Exit For
                                        End If
                                    Next
                                    Print(1, TAB(STH(6)), "|" & makestring(Wd1(ix2), False), TAB(STH(7)), "|")
                                    PrintLine(1, TAB(STH(8)), "|", TAB(STH(9)), "|")
                                    Print(1, "|", TAB(STH(1)), "|", TAB(STH(2)), "|" & makestring2(horzH))
                                    ' The right side repeats the left computation with Wd1 and
                                    ' horzH. Wd1(ix1) 0.8 and horzH 10 give 8.
                                    vm = Wd1(ix1) * horzH
                                    vmh = Wd1(ix2) * horzH
                                    TotalVolF = TotalVolF + vm
                                    TotalVolC = TotalVolC + vmh

                                    Print(1, TAB(STH(3)), "|")

                                    Print(1, TAB(STH(4)), "|" & makestring2(vm), TAB(STH(5)), "|" & makestring2(TotalVolF))
                                    Print(1, TAB(STH(6)), "|")
                                    Print(1, TAB(STH(7)), "|" & makestring2(vmh), TAB(STH(8)), "|" & makestring2(TotalVolC))
                                    PrintLine(1, TAB(STH(9)), "|")
                                    'half width
                                    Print(1, "|", TAB(STH(1)), "|+" & horzH, TAB(STH(2)), "|")
                                    Print(1, TAB(STH(3)), "|" & makestring(Wd1(ix1), False), TAB(STH(4)), "|", TAB(STH(5)), "|")
                                    Print(1, TAB(STH(6)), "|" & makestring(Wd1(ix2), False), TAB(STH(7)), "|")
                                    PrintLine(1, TAB(STH(8)), "|", TAB(STH(9)), "|")
                                End If
                                '********************************************************************************************
                                'end jct bottom
                                '********************************************************************************************
                            End With
                        Next
                    End If
                End With
                '
                PrintLine(1, text)
                Print(1, "|", TAB(STH(1)), "|", TAB(STH(2)), "|", TAB(STH(3)), "|")
                Print(1, TAB(STH(4)), "|", TAB(STH(5)), "|" & makestring(TotalVolF, False), TAB(STH(6)), "|", TAB(STH(7)), "|")
                PrintLine(1, TAB(STH(8)), "|" & makestring(TotalVolC, False), TAB(STH(9)), "|")
                PrintLine(1, text)
            End If
            '
            PrintLine(1, "***")
            FileClose(1)
            ' temp is copied into the report and into StripList, with the last line selected.
            FileOpen(1, AppPath & "\temp", OpenMode.Input)
            STRE7 = ""
            STRE8 = ""
            STRE9 = ""

            While Not (EOF(1) = True)
                stre6 = LineInput(1)
                PrintLine(7, stre6)
                RoadRbt.StripList.Items.Add(stre6)
                RoadRbt.StripList.SelectedIndex = RoadRbt.StripList.Items.Count - 1
            End While
            FileClose(1)
        End If
        '
        If ew.ProgressBar.Value < 100 Then
            dist = 100 - ew.ProgressBar.Value
            '
            For m7 = 1 To dist
                ew.ProgressBar.Value = ew.ProgressBar.Value + 1
                Call ProgressBarFinish()
                Sleep(10)
            Next

        End If
        Call ProgressBarFinish()
        '
        AcadFunctions.percent = 0
        ' Closing file 7 completes the .rd3 report; the template numbers are closed here whatever
        ' branches ran.
        FileClose(7, 8, 9, 10)
        loader = 11
        Exit Sub
' Error 9 is a subscript out of range. The section arrays carry 20 spare slots. When appended
' junction or bridge sections run past them, this handler grows the arrays by the same margin and
' Resume repeats the failing statement. With junctH 0 the main-table arrays grow; in the ditch
' pass the section arrays, wJ and Wd1 grow. Any other error is shown in a message and ends the
' procedure here; it is not raised again.
err_:
        If Err.Number = 9 Then
            If junctH = 0 Then
                ReDim Preserve SectH(nsectH + 2 + 18)
                ReDim Preserve ysect(nsectH + 2 + 18)
                ReDim Preserve StripAr(nsectH + 2 + 18)
                ReDim Preserve sAreaC(nsectH + 2 + 18)
                ReDim Preserve sAreaF(nsectH + 2 + 18)
                ReDim Preserve StripC(nsectH + 2 + 18)
                ReDim Preserve StripF(nsectH + 2 + 18)
                Resume
            End If
            ReDim Preserve SectH(nsectH + 2 + 18)
            ReDim Preserve ysect(nsectH + 2 + 18)
            ReDim Preserve StripAr(nsectH + 2 + 18)
            ReDim Preserve wJ(nsectH + 2 + 18)
            ReDim Preserve Wd1(nsectH + 2 + 18)
            Resume
        End If
        ' The report and temp files are closed before the message box appears, so the lines
        ' written before the error are kept in them.
        FileClose(1, 7, 8, 9, 10)
        MsgBox(Err.Description)
        ErrCode = 0
    End Sub
End Module
