' Switches the road-section grids between showing heights as relative steps (dH) and as absolute
' elevations, and relabels each grid's column 2 header to match. ArrangeEle picks the direction
' and, for each of the six grids, sets the header and then calls a converter. Basin and Structure
' go through DHtoAB or ABtoDH; the four insert grids go through DHToAbsolute or AbsoluteToDH.
' DHtoAB reads columns 1 and 2 outward from row 41 in both directions, turns each chain of steps
' into running totals, and writes them back with the reference elevation from
' RoadSection.Elevation1 added. Option Strict Off allows the late-bound calls on grids passed as
' Object.
Option Strict Off
Option Explicit On

Imports SDFGrid

Partial Module ROADS
    ''' <summary>
    ''' EleDH 0 converts to elevations and 1 converts to dH; any other value changes nothing. The
    ''' parameters are read before the error handler is set, so a failure there does not reach ERH.
    ''' </summary>
    Public Function ArrangeEle(ByRef EleDH As Short)
        Dim parameters As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(parameters)
        On Error GoTo Err_Renamed
        Select Case EleDH
            Case 0
                With RoadSection.Basin
                    .row = 0
                    .col = 2
                    ' The elevation label is translated through convertstring for the current
                    ' language, while the "dH" label in the other branch is a fixed string.
                    .Text = convertstring("Elevation", parameters.lang)
                End With
                DHtoAB(RoadSection.Basin)
                With RoadSection.Structure_Renamed
                    .row = 0
                    .col = 2
                    .Text = convertstring("Elevation", parameters.lang)
                End With
                DHtoAB(RoadSection.Structure_Renamed)
                With RoadSection.DesInsert
                    .row = 0
                    .col = 2
                    .Text = convertstring("Elevation", parameters.lang)
                End With
                DHToAbsolute(RoadSection.DesInsert)
                With RoadSection.StructInsert
                    .row = 0
                    .col = 2
                    .Text = convertstring("Elevation", parameters.lang)
                End With
                DHToAbsolute(RoadSection.StructInsert)
                With RoadSection.DesInsertR
                    .row = 0
                    .col = 2
                    .Text = convertstring("Elevation", parameters.lang)
                End With
                DHToAbsolute(RoadSection.DesInsertR)
                With RoadSection.StructInsertR
                    .row = 0
                    .col = 2
                    .Text = convertstring("Elevation", parameters.lang)
                End With
                DHToAbsolute(RoadSection.StructInsertR)
            Case 1
                With RoadSection.Basin
                    .row = 0
                    .col = 2
                    .Text = "dH"
                End With
                ABtoDH(RoadSection.Basin)
                With RoadSection.Structure_Renamed
                    .row = 0
                    .col = 2
                    .Text = "dH"
                End With
                ABtoDH(RoadSection.Structure_Renamed)
                With RoadSection.StructInsert
                    .row = 0
                    .col = 2
                    .Text = "dH"
                End With
                AbsoluteToDH(RoadSection.StructInsert)
                With RoadSection.DesInsert
                    .row = 0
                    .col = 2
                    .Text = "dH"
                End With
                AbsoluteToDH(RoadSection.DesInsert)
                With RoadSection.StructInsertR
                    .row = 0
                    .col = 2
                    .Text = "dH"
                End With
                AbsoluteToDH(RoadSection.StructInsertR)
                With RoadSection.DesInsertR
                    .row = 0
                    .col = 2
                    .Text = "dH"
                End With
                AbsoluteToDH(RoadSection.DesInsertR)
        End Select
        Exit Function
Err_Renamed:
        ERH(Err)
    End Function
    ''' <summary>
    ''' Works in two passes: it reads and accumulates every value first, and only then writes cells
    ''' back.
    ''' </summary>
    Public Function DHtoAB(ByRef ob1 As Object) As Object
        On Error GoTo Err_Renamed
        Dim r As Short
        Dim rOrigine As Short
        Dim ss As Short
        rOrigine = ob1.row
        ' Turning redraw off stops the grid repainting on each cell move. Both the normal exit and
        ' the error exit turn it back on.
        ob1.Redraw = False
        Dim sel(), dH(), selB(), dhB() As Single
        Dim rr(), rrb(), rx, ry As Short
        Dim col(), colb() As String
        Dim s As Short, DH_Renamed As Single
        Dim S1 As Object
        s = 1
        ' Scans upward from row 41 to row 1 and keeps only rows with text in column 1, so sel(1)
        ' is the filled row nearest row 41. The arrays are 1-based and leave index 0 unused.
        For r = 41 To 1 Step -1
            ob1.row = r
            ob1.Col = 1
            If ob1.Text <> "" Then
                ReDim Preserve sel(s)
                ReDim Preserve dH(s)
                ReDim Preserve col(s)
                ReDim Preserve rr(s)
                rr(s) = ob1.row
                ' CSng throws on non-numeric text. Because nothing is written until both scans
                ' finish, such an error leaves the grid values unchanged.
                sel(s) = CSng(ob1.Text)
                ob1.Col = 2
                dH(s) = CSng(ob1.Text)
                ob1.Col = 4
                If Left(Trim(ob1.Text), 1) <> "" Then col(s) = Left(Trim(ob1.Text), 1)
                s = s + 1
            End If
        Next r
        ' Column 1 becomes a running total; for example, values 5, 3, 2 become 5, 8, 10.
        If s > 1 Then
            DH_Renamed = sel(1)
            ' The dH total is seeded with the first step only when the first two steps differ. For
            ' example, 0.5, 0.2, 0.1 become 0.5, 0.7, 0.8, while 0.2, 0.2, 0.1 become 0.2, 0.2,
            ' 0.3. A single entry stays as it is.
            If UBound(dH) > 1 Then
                If Not (dH(1) = dH(2)) Then
                    S1 = dH(1)
                Else
                    S1 = 0
                End If
            Else
                S1 = 0
            End If
            For r = 2 To UBound(sel)
                sel(r) = DH_Renamed + sel(r)
                DH_Renamed = sel(r)
                dH(r) = S1 + dH(r)
                S1 = dH(r)
            Next r
        End If
        ss = 1
        ' Scans downward from row 41 to the last row. A filled row 41 therefore starts both
        ' chains, and each chain accumulates from it.
        For r = 41 To ob1.rows - 1
            ob1.row = r
            ob1.Col = 1
            If ob1.Text <> "" Then
                ReDim Preserve selB(ss)
                ReDim Preserve dhB(ss)
                ReDim Preserve colb(ss)
                ReDim Preserve rrb(ss)
                rrb(ss) = ob1.row
                selB(ss) = CSng(ob1.Text)
                ob1.Col = 2
                dhB(ss) = CSng(ob1.Text)
                ob1.Col = 4
                If Left(Trim(ob1.Text), 1) <> "" Then colb(ss) = Left(Trim(ob1.Text), 1)
                ss = ss + 1
            End If
        Next r

        ' Applies the same seeding and accumulation to the lower chain.
        If ss > 1 Then
            DH_Renamed = selB(1)
            If UBound(dhB) > 1 Then
                If dhB(1) <> dhB(2) Then
                    S1 = dhB(1)
                Else
                    S1 = 0
                End If
            Else
                S1 = 0
            End If
            For r = 2 To UBound(selB)
                selB(r) = DH_Renamed + selB(r)
                DH_Renamed = selB(r)
                dhB(r) = S1 + dhB(r)
                S1 = dhB(r)
            Next r
        End If
        ' Values go back to the rows they came from, with column 2 set to the accumulated dH plus
        ' Elevation1. A shared row 41 receives the same unchanged first values from both chains.
        If s > 1 Then
            For r = 1 To UBound(sel)
                If rr(r) <> 0 Then
                    ob1.row = rr(r)
                    ob1.Col = 1
                    ob1.Text = sel(r)
                    ob1.Col = 2
                    ob1.Text = makeC(dH(r) + MyCsng(RoadSection.Elevation1.Text))
                End If
            Next r
        End If
        If ss > 1 Then
            For r = 1 To UBound(selB)
                If rrb(r) <> 0 Then
                    ob1.row = rrb(r)
                    ob1.Col = 1
                    ob1.Text = selB(r)
                    ob1.Col = 2
                    ob1.Text = makeC(dhB(r) + MyCsng(RoadSection.Elevation1.Text))
                End If
            Next r
        End If
        ob1.Redraw = True
        Exit Function
Err_Renamed:
        ' Redraw is restored before the error is reported, so the grid is not left frozen.
        ob1.Redraw = True
        ERH(Err)
    End Function
End Module
