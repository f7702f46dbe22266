' Collects height values from text and from block attributes on a chosen layer into the shared
' ZListArr, and offers lookups of points by proximity. ScanZ fills ZListArr from the active
' selection set, using one of two object models chosen by BricscadVersion. FindPointsHeight later
' searches that array, and FindPointName does the same over KlonesArr. Both lookups rely on each
' array's upper bound being one past its last filled entry, which ScanZ produces with its final
' ReDim Preserve. ChangeParameters zeroes one group of stored parameters, and
' CheckPolyPointsDistance tests whether two points are at least a minimum distance apart.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module GeneralFiltering
    ''' <summary>
    ''' Rebuilds ZListArr from the selection: each qualifying entity adds at most one entry, holding
    ''' its cleaned numeric label and its insertion point. Entities can be picked by window or taken
    ''' from the whole drawing.
    ''' </summary>
    Public Sub ScanZ()
        On Error GoTo error_Renamed
        Dim perStr As Object
        Dim ratio As Object
        Dim g As Double
        Dim tmp As Object
        Dim curent As Object
        Dim LowerLeft(2) As Double
        Dim UpperRight(2) As Double
        Dim TypesArr(0) As Short
        Dim ValuesArr(0) As Object
        Dim Blocki As Object
        Dim LayerSt As String
        Dim n As Short
        Dim lastn As Short = 0
        LayerSt = VB.Trim(lstHeightsSt)
        ' Group code 8 is the DXF layer-name filter, so the selection keeps only entities on the
        ' layer held in ValuesArr(0).
        TypesArr(0) = 8
        ValuesArr(0) = LayerSt
        LowerLeft(0) = 0
        LowerLeft(1) = 0
        LowerLeft(2) = 0
        UpperRight(0) = 0
        UpperRight(1) = 0
        UpperRight(2) = 0

        ' When the second item of type1 is selected and Htype2St is true, the layer text from the
        ' filter form replaces lstHeightsSt as the filter value.
        If MODULE11.EditFilt.type1.GetSelected(1) And Htype2St Then ValuesArr(0) = MODULE11.EditFilt.LayesList.Text

        ' Only the selection set for the active branch is fetched and cleared, so the other Object
        ' stays Nothing for the rest of the sub.
        If BricscadVersion Then
            Call ACAD_GetActiveSelectionSet(tmp)
            tmp.Clear()
        Else
            Call ACAD_GetActiveSelectionSet(curent)
            curent.Clear()
        End If

        Dim totalxexe As Short
        Dim Xci As Short
        Dim ERName As String
        Dim Rname As String
        Dim aaa1 As Short
        Dim valstr1 As String
        Dim As1 As Object

        Select Case BricscadVersion
            Case True
                If ByWindow Then
                    LowerLeft(0) = WinPoint1(0)
                    LowerLeft(1) = WinPoint1(1)
                    UpperRight(0) = WinPoint2(0)
                    UpperRight(1) = WinPoint2(1)
                    tmp.Select(CShort(8), LowerLeft, UpperRight, TypesArr, ValuesArr)
                Else
                    tmp.Select(CShort(11), LowerLeft, UpperRight, TypesArr, ValuesArr)
                End If
                totalxexe = tmp.count
                ' This collection is indexed from 1 and the other from 0. Xci records the base, so
                ' the loop below visits count items either way.
                Xci = 1
            Case Else
                If ByWindow Then
                    LowerLeft(0) = WinPoint1(0)
                    LowerLeft(1) = WinPoint1(1)
                    UpperRight(0) = WinPoint2(0)
                    UpperRight(1) = WinPoint2(1)
                    ' Mode 1 selects objects crossing the window corners. Mode 5 ignores the
                    ' corners and takes everything that matches the filter.
                    curent.Select(1, LowerLeft, UpperRight, TypesArr, ValuesArr)
                Else
                    curent.Select(5, LowerLeft, UpperRight, TypesArr, ValuesArr)
                End If
                totalxexe = curent.count
                Xci = 0
        End Select
        ' ReDim gives totalxexe + 1 slots. Each entity adds at most one entry, so lastn cannot run
        ' past the end.
        ReDim ZListArr(totalxexe)
        ew.ProgressBar.Visible = True
        ew.ProgressBar.Value = 0
        g = 0
        For n = Xci To totalxexe - 1 + Xci
            ' With 4 items the 0-based branch shows 0, 25, 50 and 75, and the 1-based branch shows
            ' 25 up to 100.
            ratio = (n) / (totalxexe)
            g = (100) * ratio
            perStr = Int(g)
            ew.ProgressBar.Value = CInt(g)

            Select Case BricscadVersion
                Case True
                    Blocki = tmp.Item(n)
                    If Blocki.EntityName = "Text" Or Blocki.EntityName = "Mtext" Then
                        perStr = Blocki.insertionPoint
                        valstr1 = Blocki.TextString
                        valstr1 = VB.Trim(valstr1)
                        valstr1 = Replace(valstr1, "(", " ")
                        valstr1 = Replace(valstr1, ")", " ")
                        valstr1 = VB.Trim(valstr1)

                        If VB.Trim(valstr1) <> "" Then

                            ' The first inner space becomes a decimal point, so "12 50" becomes
                            ' "12.50". A label such as "(12)" arrives here already reduced to
                            ' "12".
                            aaa1 = InStr(1, VB.Trim(valstr1), " ")
                            If aaa1 > 1 Then Mid(valstr1, aaa1, 1) = "."
                            ' Drops one leading non-digit, for example "+5.2" becomes "5.2". A
                            ' leading minus is kept.
                            If Not IsNumeric(Left(valstr1, 1)) And Left(valstr1, 1) <> "-" Then valstr1 = Mid(valstr1, 2, Len(valstr1) - 1)
                            ' Drops one trailing non-digit, so "5.2m" becomes "5.2".
                            If (Not IsNumeric(Right(valstr1, 1))) Then valstr1 = Mid(valstr1, 1, Len(valstr1) - 1)

                            If IsNumeric(valstr1) Then
                                ' Only numeric labels whose PortVal is not zero are kept. lastn
                                ' counts the filled entries.
                                If PortVal(valstr1) <> 0 Then
                                    ZListArr(lastn).Name = valstr1
                                    ' This insertion point exposes X and Y properties, while the
                                    ' other branch indexes it as an array.
                                    ZListArr(lastn).DesignX = perStr.X
                                    ZListArr(lastn).DesignY = perStr.Y
                                    lastn = CShort(lastn + 1)
                                End If
                            End If
                        End If
                    End If

                Case Else

                    Blocki = curent.Item(n)
                    If Blocki.EntityName = "AcDbText" Or Blocki.EntityName = "AcDbMText" Then
                        perStr = Blocki.insertionPoint
                        valstr1 = Blocki.TextString
                        valstr1 = VB.Trim(valstr1)
                        valstr1 = Replace(valstr1, "(", " ")
                        valstr1 = Replace(valstr1, ")", " ")
                        valstr1 = VB.Trim(valstr1)

                        If VB.Trim(valstr1) <> "" Then

                            aaa1 = InStr(1, VB.Trim(valstr1), " ")
                            If aaa1 > 1 Then Mid(valstr1, aaa1, 1) = "."
                            If Not IsNumeric(Left(valstr1, 1)) And Left(valstr1, 1) <> "-" Then valstr1 = Mid(valstr1, 2, Len(valstr1) - 1)
                            If (Not IsNumeric(Right(valstr1, 1))) Then valstr1 = Mid(valstr1, 1, Len(valstr1) - 1)

                            If IsNumeric(valstr1) Then
                                If PortVal(valstr1) <> 0 Then
                                    ZListArr(lastn).Name = valstr1
                                    ZListArr(lastn).DesignX = perStr(0)
                                    ZListArr(lastn).DesignY = perStr(1)
                                    lastn = CShort(lastn + 1)
                                End If
                            End If
                        End If
                    End If
            End Select
            ' Runs for every entity, text included. Only block references are searched for an
            ' attribute on the heights layer.
            Select Case BricscadVersion
                Case True
                    If Blocki.EntityName = "BlockInsert" Then
                        As1 = Blocki.GetAttributes
                        ' Reusing Xci here does not disturb the outer loop, because its bounds
                        ' were fixed when For n began.
                        For Xci = 1 To As1.count
                            ERName = As1.Item(Xci).TextString
                            Rname = As1.Item(Xci).Layer
                            ' In this branch attributes are matched against lstHeightsSt, as in
                            ' the other branch.
                            If Rname = lstHeightsSt Then
                                perStr = Blocki.insertionPoint
                                valstr1 = ERName
                                ' Trims one leading and one trailing non-digit. Unlike the text
                                ' path, a leading minus is dropped too.
                                If Not IsNumeric(Left(valstr1, 1)) Then valstr1 = Mid(valstr1, 2, Len(valstr1) - 1)
                                If Not IsNumeric(Right(valstr1, 1)) Then valstr1 = Mid(valstr1, 1, Len(valstr1) - 1)
                                If IsNumeric(valstr1) Then
                                    If PortVal(valstr1) <> 0 Then
                                        ZListArr(lastn).Name = valstr1
                                        ZListArr(lastn).DesignX = perStr.X
                                        ZListArr(lastn).DesignY = perStr.Y
                                        lastn = CShort(lastn + 1)
                                    End If
                                End If
                                ' The first attribute on the heights layer ends the search in this
                                ' block, whether or not it gave a number.
                                Exit Select
                            End If
                        Next Xci
                    End If
                Case Else
                    If Blocki.EntityName = "AcDbBlockReference" Then
                        As1 = Blocki.GetAttributes
                        For Xci = 0 To UBound(As1)
                            ERName = As1(Xci).TextString
                            Rname = As1(Xci).Layer
                            If Rname = lstHeightsSt Then
                                perStr = Blocki.insertionPoint
                                valstr1 = ERName
                                If valstr1 <> "" Then
                                    If Not IsNumeric(Left(valstr1, 1)) Then valstr1 = Mid(valstr1, 2, Len(valstr1) - 1)
                                    If Not IsNumeric(Right(valstr1, 1)) Then valstr1 = Mid(valstr1, 1, Len(valstr1) - 1)
                                End If
                                If IsNumeric(valstr1) Then
                                    If PortVal(valstr1) <> 0 Then
                                        ZListArr(lastn).Name = valstr1
                                        ZListArr(lastn).DesignX = perStr(0)
                                        ZListArr(lastn).DesignY = perStr(1)
                                        lastn = CShort(lastn + 1)
                                    End If
                                    ' Here the search ends only after a numeric attribute. A
                                    ' non-numeric one lets the loop try the next attribute.
                                    Exit Select
                                End If
                            End If
                        Next Xci
                    End If
            End Select

        Next n
        ProgressBarFinish()
        ' Leaves lastn + 1 slots with the last one unused. FindPointsHeight stops at UBound - 1,
        ' so it reads only filled entries.
        ReDim Preserve ZListArr(lastn)
        Exit Sub
error_Renamed:
        ' Error 5 resumes at the next statement. Any other error ends the scan without the final
        ' trim of ZListArr.
        If Err.Number = 5 Then Resume Next
        ProgressBarFinish()
        MsgBox("error in function scanHeights(editFilter)")
    End Sub
    ''' <summary>
    ''' Returns the name of the first KlonesArr entry lying strictly closer to center than the
    ''' absolute value of txtRadiusSt. It returns an empty string on no match or on any exception.
    ''' </summary>
    Public Function FindPointName(ByVal center() As Double) As String
        Try
            Dim Dsize As Short
            Dim xc As Short
            Dim mycenter As Double
            Dim myearea As Double

            Dim TestX As Double
            Dim TestY As Double
            Dim Maxdist As Single
            Dim Winer As Double

            Maxdist = CSng(Math.Abs(PortVal(txtRadiusSt)))
            Dsize = UBound(KlonesArr)
            TestX = center(0)
            TestY = center(1)
            For xc = 0 To Dsize - 1
                mycenter = KlonesArr(xc).DesignX
                myearea = KlonesArr(xc).DesignY
                Winer = Math.Sqrt(((TestX - mycenter) ^ 2) + ((TestY - myearea) ^ 2))
                ' With a radius of 0.5, an entry at (10,10) and a center at (10.3,10.4), the
                ' distance is exactly 0.5, so this test fails and the search goes on.
                If Winer < Maxdist Then
                    ' The matched entry is moved to the queried point, so later calls measure
                    ' against its new position.
                    KlonesArr(xc).DesignX = center(0)
                    KlonesArr(xc).DesignY = center(1)
                    FindPointName = KlonesArr(xc).Name
                    Exit Function
                End If
            Next
            FindPointName = ""
        Catch ex As Exception
            FindPointName = ""
        End Try
    End Function
    ''' <summary>
    ''' Same nearest-first search as FindPointName, but over ZListArr with the txtZreadiusSt radius,
    ''' and it leaves the entries unchanged.
    ''' </summary>
    Public Function FindPointsHeight(ByVal center As Object) As String
        On Error GoTo error_Renamed
        Dim Dsize As Short
        Dim xc As Short
        Dim mycenter As Double
        Dim myearea As Double

        Dim TestX As Double
        Dim TestY As Double
        Dim Maxdist As Single
        Dim Winer As Double

        Maxdist = CSng(Math.Abs(PortVal(txtZreadiusSt)))
        Dsize = UBound(ZListArr)
        TestX = center(0)
        TestY = center(1)
        For xc = 0 To Dsize - 1
            mycenter = ZListArr(xc).DesignX
            myearea = ZListArr(xc).DesignY
            Winer = Math.Sqrt(((TestX - mycenter) ^ 2) + ((TestY - myearea) ^ 2))
            If Winer < Maxdist Then
                FindPointsHeight = ZListArr(xc).Name
                Exit Function
            End If
        Next xc
' A miss falls out of the loop into this label, so a miss and an error both return an empty
' string.
error_Renamed:
        FindPointsHeight = ""
    End Function
    Public Sub ChangeParameters()
        Dim current As Object
        Dim params As GeneralParameters.Parameters

        ' The branch depends on Err.Number as it stands on entry. A negative number raises error
        ' 5, 1 does nothing, and any other value, including 0, runs the read-modify-write.
        Select Case Err.Number
            Case Is < 0
                Error 5
            Case 1
            Case Else
                ' Parameters are read before writing so only one group is zeroed. The T fields are
                ' zeroed when the filter's Topography option is checked, and the D fields when not.
                GlobalParams.generalParam.readparameters(params)
                current = EditFilt.Op1
                Select Case current.Checked
                    Case True
                        params.tpn = 0
                        params.tpe = 0
                        params.tpc = 0
                        params.Tpcode = 0
                        params.Tpcr = 0
                        params.Tmillim = 0
                    Case False
                        params.dpn = 0
                        params.dpe = 0
                        params.dpc = 0
                        params.Dpcode = 0
                        params.Dpcr = 0
                        params.Dmillim = 0
                End Select
                GlobalParams.generalParam.writeparameters(params)
        End Select
    End Sub
    ''' <summary>
    ''' Returns True when the points are at least Radius apart, so a distance of 1.4 against a
    ''' Radius of 2 gives False. A Maxdist of 0 falls back to txtPolyMinDistanceSt.
    ''' </summary>
    Public Function CheckPolyPointsDistance(ByRef curX As Double, ByRef curY As Double, ByRef lastx As Double, ByRef lasty As Double, Optional ByRef Maxdist As Single = 0) As Boolean
        On Error GoTo error_Renamed
        Dim Radius As Single
        Dim tmp As Double
        If Maxdist = 0 Then
            Radius = CSng(PortVal(txtPolyMinDistanceSt))
        Else
            Radius = Maxdist
        End If
        tmp = dist(curX, curY, lastx, lasty)

        If tmp < Radius Then
            CheckPolyPointsDistance = False
        Else
            CheckPolyPointsDistance = True
        End If

        Exit Function
' On error the function returns False, the default Boolean value.
error_Renamed:
    End Function
End Module
