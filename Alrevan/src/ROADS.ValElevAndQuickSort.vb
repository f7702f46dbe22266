' Computes design elevations for the offset points of road cross sections, working outward one
' index level at a time from a starting index on either side of 41. ValElev reads each level's
' rows from the basin1 or structure1 table and sorts them by station with QuickSort. It fetches
' section descriptions through Getstrdes, fillsl and Findnext, and writes the results into the
' shared vollele array keyed by the station index found in the names table. Each later level
' chains from the elevation the previous level stored in vollele, so the levels must be processed
' in order. The file also holds a parallel-array quicksort for LandXml points, a grid update that
' copies one cut/fill slope text into matching section rows, and a routine that clears road data
' and releases the shared database.
Option Strict Off
Option Explicit On
Imports System
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Runtime.InteropServices
Partial Module ROADS

    ''' <summary>
    ''' str selects the table family ("basin1" uses outdes1, "structure1" uses outdes2) and is
    ''' rewritten ByRef to the prefixed table name. Index is the starting level, and an Index of
    ''' exactly 41 only resets vollele. Slope is a percentage text used on the first level unless
    ''' inherit is 1, in which case slopes come from the section descriptions.
    ''' </summary>
    Public Sub ValElev(ByRef str As String, ByVal Index As Single, ByRef Slope As String, Optional ByRef inherit As Short = 0)
        On Error GoTo OurErrorHandler
        Dim IndexBT1, J As Integer
        Dim I, OldIndex As Short
        Dim VolleT() As vollet
        Dim VolleNext() As vollet
        Dim outdes1() As SectionDes3
        Dim outdes2() As SectionDes3
        Dim RoadNames As DBRoad_Names
        Dim drv As DBRoad_Names

        Dim rs55 As DAO.Recordset
        ' The basin1 and structure1 branches differ only in the table name and in whether outdes1
        ' or outdes2 supplies slopes and neighbours.
        If str = "basin1" Then

            str = Globalvalue & "basin1"
            rs55 = db.OpenRecordset("select  distinct * from  " & Globalvalue & "names order by st")
            ' DAO RecordCount is only complete after MoveLast, so the cursor is moved to the end
            ' before the count is used to size vollele.
            If rs55.RecordCount > 0 Then
                rs55.MoveLast()
                ' vollele gets one slot per names row plus slot 0, and every slot is reset so
                ' elevations from an earlier call cannot leak into this one.
                ReDim vollele(rs55.RecordCount)
                For I = 0 To UBound(vollele)
                    vollele(I).Initialize()
                Next
            End If
            ' OldIndex is a Short copy of the Single Index, so the equality test below identifies
            ' the first pass.
            OldIndex = Index
            If Index < 41 Then
                RoadNames = New DBRoad_Names(db, Globalvalue)
                ' IndexBT1 only caps the walk at 19 levels; the level actually queried is
                ' OldIndex. For example, Index = 38 visits levels 38, 37, … down to 20, unless a
                ' level with no rows ends the walk early through Exit For.
                For IndexBT1 = 41 To 23 Step -1
                    rs55.Close()
                    ' Each pass reopens rs55 for a single level, so only rows whose indexput
                    ' equals the current level are loaded.
                    rs55 = db.OpenRecordset("select  distinct * from  " & str & " where indexput = " & OldIndex & " order by st")
                    If rs55.RecordCount <> 0 Then
                        rs55.MoveLast()
                        ' VolleT is dimensioned to the row count and filled from 1, leaving
                        ' element 0 unused; the same 1-based layout is assumed by QuickSort and by
                        ' the VolleNext(I) pairing below.
                        ReDim VolleT(rs55.RecordCount)
                        rs55.MoveFirst()
                        For I = 1 To UBound(VolleT)
                            ' The station text is looked up in the names table to get the vollele
                            ' slot for this row; the matched row's indexput becomes StationInd.
                            drv = RoadNames.Find(DBRoadNamesFields.st, Trim(rs55.Fields("st").Value))
                            If Not IsNothing(drv) Then VolleT(I).StationInd = CShort(drv.indexput)
                            VolleT(I).Index = CSng(rs55.Fields("INDEXPUT").Value)
                            VolleT(I).Station = CSng(rs55.Fields("st").Value)
                            VolleT(I).Elev = CSng(rs55.Fields("Elevation").Value)
                            VolleT(I).offset = CSng(rs55.Fields("offset").Value)
                            rs55.MoveNext()
                        Next
                    Else : Exit For
                    End If
                    ' Sorting by station makes VolleT(I) line up by position with outdes1(I - 1)
                    ' and VolleNext(I), which are read in the same station order.
                    QuickSort(VolleT, 1, UBound(VolleT))
                    ' Section descriptions are rebuilt on every pass, and fillsl runs before
                    ' Findnext, which reads the filled descriptions to produce the
                    ' neighbouring-level points in VolleNext.
                    Getstrdes(outdes1, outdes2)
                    fillsl(outdes1)
                    Findnext(OldIndex, VolleNext, outdes1)
                    For I = 1 To UBound(VolleT)
                        J = VolleT(I).StationInd

                        ' On the first level the elevation is taken from the neighbouring point's
                        ' elevation. On every later level it is chained from vollele(J).Elev at
                        ' the level handled by the previous pass.
                        If OldIndex = Index Then
                            If inherit = 1 Then
                                ' With inherit = 1, a row is only written when the section
                                ' description has entries at both this level and the one below it;
                                ' otherwise the vollele slot keeps its reset value.
                                If outdes1(I - 1).INDEXPUT(OldIndex - 1) <> 0 And outdes1(I - 1).INDEXPUT(OldIndex) <> 0 Then
                                    vollele(J).Elev(OldIndex) = outdes1(I - 1).SlopeIN(OldIndex) * Abs(VolleT(I).offset - VolleNext(I).offset) + VolleNext(I).Elev
                                    vollele(J).Station = VolleT(I).Station
                                    vollele(J).Index(OldIndex) = VolleT(I).Index
                                End If
                            Else
                                ' Slope is a percentage, hence the division by 100. For example,
                                ' Slope "2" with offsets 15 and 5 gives 2 × 10 / 100 = 0.2, so a
                                ' neighbour at 100.0 yields 100.2.
                                vollele(J).Elev(OldIndex) = CSng(Slope) * Abs(VolleT(I).offset - VolleNext(I).offset) / 100 + VolleNext(I).Elev
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            End If
                        Else

                            ' A zero slope on the neighbouring point means no slope is applied.
                            ' Instead the surveyed height difference between this point and its
                            ' neighbour is added to the chained elevation.
                            If Not VolleNext(I).Slope = 0 Then
                                ' OldIndex + 1 is the level written in the previous pass, because
                                ' this branch walks downward.
                                vollele(J).Elev(OldIndex) = VolleNext(I).Slope * Abs(VolleT(I).offset - VolleNext(I).offset) + vollele(J).Elev(OldIndex + 1)
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            Else
                                vollele(J).Elev(OldIndex) = vollele(J).Elev(OldIndex + 1) + (VolleT(I).Elev - VolleNext(I).Elev)
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            End If
                        End If
                        ' mainind records the starting level on every slot written, so later
                        ' readers can tell which level the chain began from.
                        vollele(J).mainind = Index
                    Next
                    ' This decrement is what moves the walk to the next lower level; IndexBT1
                    ' plays no part in the query.
                    OldIndex = OldIndex - 1
                Next IndexBT1
            ElseIf Index > 41 Then
                RoadNames = New DBRoad_Names(db, Globalvalue)
                For IndexBT1 = 42 To 59 Step 1
                    rs55.Close()
                    rs55 = db.OpenRecordset("select  distinct * from  " & str & " where indexput = " & OldIndex & " order by st")
                    If rs55.RecordCount <> 0 Then
                        rs55.MoveLast()
                        ReDim VolleT(rs55.RecordCount)
                        rs55.MoveFirst()
                        For I = 1 To UBound(VolleT)
                            drv = RoadNames.Find(DBRoadNamesFields.st, Trim(rs55.Fields("st").Value))
                            If Not IsNothing(drv) Then VolleT(I).StationInd = CShort(drv.indexput)
                            VolleT(I).Index = CSng(rs55.Fields("INDEXPUT").Value)
                            VolleT(I).Station = CSng(rs55.Fields("st").Value)
                            VolleT(I).Elev = CSng(rs55.Fields("Elevation").Value)
                            VolleT(I).offset = CSng(rs55.Fields("offset").Value)
                            rs55.MoveNext()
                        Next
                    Else : Exit For
                    End If


                    QuickSort(VolleT, 1, UBound(VolleT))
                    Getstrdes(outdes1, outdes2)
                    fillsl(outdes1)
                    Findnext(OldIndex, VolleNext, outdes1)
                    For I = 1 To UBound(VolleT)
                        J = VolleT(I).StationInd

                        If OldIndex = Index Then
                            If inherit = 1 Then
                                If outdes1(I - 1).INDEXPUT(OldIndex - 1) <> 0 And outdes1(I - 1).INDEXPUT(OldIndex - 2) <> 0 Then
                                    vollele(J).Elev(OldIndex) = outdes1(I - 1).SlopeIN(OldIndex - 2) * Abs(VolleT(I).offset - VolleNext(I).offset) + VolleNext(I).Elev
                                    vollele(J).Station = VolleT(I).Station
                                    vollele(J).Index(OldIndex) = VolleT(I).Index
                                End If
                            Else
                                vollele(J).Elev(OldIndex) = CSng(Slope) * Abs(VolleT(I).offset - VolleNext(I).offset) / 100 + VolleNext(I).Elev
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            End If
                        Else

                            If Not VolleNext(I).Slope = 0 Then
                                vollele(J).Elev(OldIndex) = VolleNext(I).Slope * Abs(VolleT(I).offset - VolleNext(I).offset) + vollele(J).Elev(OldIndex - 1)
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            Else
                                vollele(J).Elev(OldIndex) = vollele(J).Elev(OldIndex - 1) + (VolleT(I).Elev - VolleNext(I).Elev)
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            End If
                        End If
                        vollele(J).mainind = Index
                    Next
                    ' The walk moves up one level per pass, so the next pass chains from the level
                    ' just written.
                    OldIndex = OldIndex + 1
                Next IndexBT1
            End If
        ElseIf str = "structure1" Then

            str = Globalvalue & "structure1"
            rs55 = db.OpenRecordset("select  distinct * from  " & Globalvalue & "names order by st")
            If rs55.RecordCount > 0 Then
                rs55.MoveLast()
                ReDim vollele(rs55.RecordCount)
                For I = 0 To UBound(vollele)
                    vollele(I).Initialize()
                Next
            End If
            OldIndex = Index
            If Index < 41 Then
                RoadNames = New DBRoad_Names(db, Globalvalue)
                For IndexBT1 = 41 To 23 Step -1
                    rs55.Close()
                    rs55 = db.OpenRecordset("select  distinct * from  " & str & " where indexput = " & OldIndex & " order by st")
                    If rs55.RecordCount <> 0 Then
                        rs55.MoveLast()
                        ReDim VolleT(rs55.RecordCount)
                        rs55.MoveFirst()
                        For I = 1 To UBound(VolleT)
                            drv = RoadNames.Find(DBRoadNamesFields.st, Trim(rs55.Fields("st").Value))
                            If Not IsNothing(drv) Then VolleT(I).StationInd = CShort(drv.indexput)
                            VolleT(I).Index = CSng(rs55.Fields("INDEXPUT").Value)
                            VolleT(I).Station = CSng(rs55.Fields("st").Value)
                            VolleT(I).Elev = CSng(rs55.Fields("Elevation").Value)
                            VolleT(I).offset = CSng(rs55.Fields("offset").Value)
                            rs55.MoveNext()
                        Next
                    Else : Exit For
                    End If
                    QuickSort(VolleT, 1, UBound(VolleT))
                    Getstrdes(outdes1, outdes2)
                    ' Structure sections take their slopes and neighbours from the second
                    ' description array rather than the first.
                    fillsl(outdes2)
                    Findnext(OldIndex, VolleNext, outdes2)
                    For I = 1 To UBound(VolleT)
                        J = VolleT(I).StationInd

                        If OldIndex = Index Then
                            If inherit = 1 Then
                                If outdes2(I - 1).INDEXPUT(OldIndex - 1) <> 0 And outdes2(I - 1).INDEXPUT(OldIndex) <> 0 Then
                                    vollele(J).Elev(OldIndex) = outdes2(I - 1).SlopeIN(OldIndex) * Abs(VolleT(I).offset - VolleNext(I).offset) + VolleNext(I).Elev
                                    vollele(J).Station = VolleT(I).Station
                                    vollele(J).Index(OldIndex) = VolleT(I).Index
                                End If
                            Else
                                vollele(J).Elev(OldIndex) = CSng(Slope) * Abs(VolleT(I).offset - VolleNext(I).offset) / 100 + VolleNext(I).Elev
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            End If
                        Else
                            If Not VolleNext(I).Slope = 0 Then
                                vollele(J).Elev(OldIndex) = VolleNext(I).Slope * Abs(VolleT(I).offset - VolleNext(I).offset) + vollele(J).Elev(OldIndex + 1)
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            Else
                                vollele(J).Elev(OldIndex) = vollele(J).Elev(OldIndex + 1) + (VolleT(I).Elev - VolleNext(I).Elev)
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            End If
                        End If
                        vollele(J).mainind = Index
                    Next
                    OldIndex = OldIndex - 1
                Next IndexBT1
            ElseIf Index > 41 Then
                RoadNames = New DBRoad_Names(db, Globalvalue)
                For IndexBT1 = 42 To 59 Step 1
                    rs55.Close()
                    ' The trailing "asc" only spells out the default ascending order used by the
                    ' other queries.
                    rs55 = db.OpenRecordset("select  distinct * from  " & str & " where indexput = " & OldIndex & " order by st asc")
                    If rs55.RecordCount <> 0 Then
                        rs55.MoveLast()
                        ReDim VolleT(rs55.RecordCount)
                        rs55.MoveFirst()
                        For I = 1 To UBound(VolleT)
                            drv = RoadNames.Find(DBRoadNamesFields.st, Trim(rs55.Fields("st").Value))
                            If Not IsNothing(drv) Then VolleT(I).StationInd = CShort(drv.indexput)
                            VolleT(I).Index = CSng(rs55.Fields("INDEXPUT").Value)
                            VolleT(I).Station = CSng(rs55.Fields("st").Value)
                            VolleT(I).Elev = CSng(rs55.Fields("Elevation").Value)
                            VolleT(I).offset = CSng(rs55.Fields("offset").Value)
                            rs55.MoveNext()
                        Next
                    Else : Exit For
                    End If
                    QuickSort(VolleT, 1, UBound(VolleT))
                    Getstrdes(outdes1, outdes2)
                    fillsl(outdes2)
                    Findnext(OldIndex, VolleNext, outdes2)
                    For I = 1 To UBound(VolleT)
                        J = VolleT(I).StationInd

                        If OldIndex = Index Then
                            If inherit = 1 Then
                                If outdes2(I - 1).INDEXPUT(OldIndex - 1) <> 0 And outdes2(I - 1).INDEXPUT(OldIndex - 2) <> 0 Then
                                    vollele(J).Elev(OldIndex) = outdes2(I - 1).SlopeIN(OldIndex - 2) * Abs(VolleT(I).offset - VolleNext(I).offset) + VolleNext(I).Elev
                                    vollele(J).Station = VolleT(I).Station
                                    vollele(J).Index(OldIndex) = VolleT(I).Index
                                End If
                            Else
                                vollele(J).Elev(OldIndex) = CSng(Slope) * Abs(VolleT(I).offset - VolleNext(I).offset) / 100 + VolleNext(I).Elev
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            End If
                        Else
                            If Not VolleNext(I).Slope = 0 Then
                                vollele(J).Elev(OldIndex) = VolleNext(I).Slope * Abs(VolleT(I).offset - VolleNext(I).offset) + vollele(J).Elev(OldIndex - 1)
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            Else
                                vollele(J).Elev(OldIndex) = vollele(J).Elev(OldIndex - 1) + (VolleT(I).Elev - VolleNext(I).Elev)
                                vollele(J).Station = VolleT(I).Station
                                vollele(J).Index(OldIndex) = VolleT(I).Index
                            End If
                        End If
                        vollele(J).mainind = Index
                    Next
                    OldIndex = OldIndex + 1
                Next IndexBT1
            End If
        End If

        Exit Sub
' Re-raises the trapped error number so the caller sees the failure instead of it being silently
' ignored under On Error.
OurErrorHandler:    Err.Raise(Err.Number)
    End Sub

    ''' <summary>
    ''' Sorts list ascending over min..max inclusive and moves points(k) together with list(k), so
    ''' both arrays must cover the same index range.
    ''' </summary>
    Public Sub QuickSortPoints(ByRef list() As Single, ByRef points() As LandXml.PointsTD, ByVal min As Integer, ByVal max As Integer)
        On Error GoTo OurErrorHandler
        Dim P, I, J As Integer
        Dim temp As Single
        Dim tmppoint As LandXml.PointsTD
        ' A range of zero or one element is already sorted, which ends the recursion.
        If min >= max Then Exit Sub
        ' Rnd is in [0, 1), so P lands on a whole index from min to max inclusive. A random pivot
        ' avoids worst-case depth on already-ordered input.
        P = CInt(Int((max - min + 1) * Rnd() + min))
        temp = list(P)
        tmppoint = points(P)
        ' The pivot is held in temp and tmppoint, and its slot takes list(min), so position min
        ' becomes the hole that partitioning fills.
        list(P) = list(min)
        points(P) = points(min)
        Call DoEventsSafetly()
        I = min
        J = max
        Do
            ' Values equal to the pivot are skipped here and so stay on the right-hand side.
            Do While list(J) >= temp
                J = J - 1
                If J <= I Then Exit Do
            Loop
            If J <= I Then
                list(I) = temp
                points(I) = tmppoint
                Exit Do
            Else
                list(I) = list(J)
                points(I) = points(J)
                I = I + 1
            End If
            Do While list(I) < temp
                I = I + 1
                If I >= J Then Exit Do
            Loop
            If I >= J Then
                I = J
                list(J) = temp
                points(J) = tmppoint
                Exit Do
            Else
                list(J) = list(I)
                points(J) = points(I)
            End If
        Loop
        QuickSortPoints(list, points, min, I - 1)
        QuickSortPoints(list, points, I + 1, max)

        Exit Sub
OurErrorHandler:    Err.Raise(Err.Number)
    End Sub

    Public Sub QuickSort(ByRef list() As vollet, ByVal min As Integer, ByVal max As Integer)
        On Error GoTo OurErrorHandler
        ' Only Station, Elev, offset, Index and StationInd are carried with each record; any other
        ' vollet field stays at its old position while these five move.
        Dim temp, temp2, temp3, Temp4, temp5 As Single
        Dim P, I, J As Integer
        If min >= max Then Exit Sub
        ' For example, with Stations 30, 10, 20 at 1..3 and P = 1: position 3 (20) fills hole 1
        ' and J becomes 2. The value 10 is below 30, so J reaches 3 and the pivot lands at 3,
        ' giving 20, 10, 30. Recursion then sorts 1..2.
        P = CInt(Int((max - min + 1) * Rnd() + min))
        temp = list(P).Station
        temp2 = list(P).Elev
        temp3 = list(P).offset
        Temp4 = list(P).Index
        temp5 = list(P).StationInd
        list(P).Station = list(min).Station
        list(P).StationInd = list(min).StationInd
        list(P).Elev = list(min).Elev
        list(P).Index = list(min).Index
        list(P).offset = list(min).offset
        Call DoEventsSafetly()
        J = min
        I = max
        Do
            ' The downward scan keeps stations not below the pivot on the right and stops when it
            ' meets the upward scan.
            Do While list(I).Station >= temp
                I = I - 1
                If I <= J Then Exit Do
            Loop
            If I <= J Then
                list(J).Station = temp
                list(J).StationInd = temp5
                list(J).Elev = temp2
                list(J).offset = temp3
                list(J).Index = Temp4
                Exit Do
            Else
                list(J).Station = list(I).Station
                list(J).StationInd = list(I).StationInd
                list(J).Elev = list(I).Elev
                list(J).Index = list(I).Index
                list(J).offset = list(I).offset
                J = J + 1
            End If

            Do While list(J).Station < temp
                J = J + 1
                If J >= I Then Exit Do
            Loop
            If J >= I Then
                J = I
                list(I).Station = temp
                list(I).StationInd = temp5
                list(I).Elev = temp2
                list(I).offset = temp3
                list(I).Index = Temp4
                Exit Do
            Else
                list(I).Station = list(J).Station
                list(I).StationInd = list(J).StationInd
                list(I).Elev = list(J).Elev
                list(I).Index = list(J).Index
                list(I).offset = list(J).offset
            End If
        Loop
        ' J is the pivot's final slot after the loop, so the two calls sort the ranges on either
        ' side of it.
        QuickSort(list, min, J - 1)
        QuickSort(list, J + 1, max)

        Exit Sub
OurErrorHandler:    Err.Raise(Err.Number)
    End Sub



    ''' <summary>
    ''' ob1 is read late-bound through its Name, so any object with a Name property can be passed.
    ''' Only the eight cut/fill text box names below have an effect, and any other name leaves the
    ''' grid unchanged.
    ''' </summary>
    Public Sub SendForAllSlop(ByRef ob1 As Object)

        colL = ""
        RoadSend.Close()
        ' RoadSend is closed first so that it opens fresh as a modal dialog owned by RoadSection,
        ' and execution waits here until it is dismissed.
        Call VB6.ShowForm(RoadSend, VB6.FormShowConstants.Modal, RoadSection)
        ' Grid rows are only touched when NoCancel is True once the dialog has closed.
        If NoCancel = True Then

            Dim i As Short
            With RoadSection.SectionsList
                ' Row 0 and the last grid row are skipped; rows 1 to Rows - 2 are the section rows
                ' checked.
                For i = 1 To RoadSection.SectionsList.Rows - 2
                    .row = i
                    .col = 2
                    ' A row is updated only when its column-2 text is non-empty, equals ROWS3(i)
                    ' after PortVal conversion, and ROWS4(i) is 2.
                    If PortVal(.Text) = PortVal(ROWS3(i)) And .Text <> "" And ROWS4(i) = 2 Then
                        ' The grid's Text property reads and writes the current cell, so col is
                        ' set before each assignment. Left/right cut/fill for set 1 map to columns
                        ' 4 to 7, and set 2 to columns 8 to 11.
                        Select Case LCase(ob1.Name)
                            Case "cutright1"
                                .col = 6
                                .Text = RoadSection.CutRight1.Text
                            Case "cutleft1"
                                .col = 4
                                .Text = RoadSection.CutLeft1.Text
                            Case "fillright1"
                                .col = 7
                                .Text = RoadSection.FillRight1.Text
                            Case "fillleft1"
                                .col = 5
                                .Text = RoadSection.FillLeft1.Text
                            Case "cutright2"
                                .col = 10
                                .Text = RoadSection.CutRight2.Text
                            Case "cutleft2"
                                .col = 8
                                .Text = RoadSection.CutLeft2.Text
                            Case "fillleft2"
                                .col = 9
                                .Text = RoadSection.FillLeft2.Text
                            Case "fillright2"
                                .col = 11
                                .Text = RoadSection.FillRight2.Text
                        End Select
                    End If
                Next i
            End With
        End If
    End Sub


    ''' <summary>
    ''' Clears road data through delete_all before dropping the module's db reference, so db is
    ''' still set while delete_all runs.
    ''' </summary>
    Public Sub CloseRoad()

        Call delete_all()
        ' After this, db is Nothing until it is assigned again, so routines that open recordsets
        ' through db, such as ValElev, cannot run.
        db = Nothing

    End Sub

End Module
