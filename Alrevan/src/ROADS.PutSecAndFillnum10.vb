' Loads one stored road cross-section record into the RoadSection form and grids, then numbers
' grid rows. PutSec picks a path from Senders, EleDH, the record's NewFormat flag and FLG. When
' Senders = 1 it fills only TpDes and TpStruc and returns. Otherwise it fills Basin and
' Structure_Renamed when FLG = 4, copies slopes, ditch values and four side tables into form
' controls, and then calls writetoDB. Fillnum10new and Fillnum10 write running numbers into column
' 0 below the header row. They keep the caller's cursor position and Redraw setting.
Partial Module ROADS

    ''' <summary>
    ''' PutSec never assigns its return value. FLG matters only when it equals 4; any other value
    ''' skips every control assignment but still reaches writetoDB.
    ''' </summary>
    Public Function PutSec(ByRef SecData As SectAll2, ByRef newsecdata As NewSectAll2, ByRef FLG As Short)

        Dim i As Object

        On Error GoTo ErrCheck

        ' On this path neither the side tables nor writetoDB are touched. Old-format records go
        ' through PutRelate and new-format ones through PutDes, with index 0 for the design grid
        ' and 1 for the structure grid.
        If Senders = 1 Then
            If SecData.NewFormat = False Then
                PutRelate(0, RoadSection.TpDes, SecData, newsecdata)
                PutRelate(1, RoadSection.TpStruc, SecData, newsecdata)

            Else
                PutDes(0, SecData, newsecdata, RoadSection.TpDes, RoadSection)
                PutDes(1, SecData, newsecdata, RoadSection.TpStruc, RoadSection)
            End If
            Exit Function
        End If

        ' An old-format record with EleDH = 1 and a visible Elevation1 gets the same PutRelate
        ' calls as an old-format record in the Else branch. Both need FLG = 4.
        If EleDH = 1 And RoadSection.Elevation1.Visible = True And SecData.NewFormat = False Then
            If FLG = 4 Then

                PutRelate(0, RoadSection.Basin, SecData, newsecdata)
                PutRelate(1, RoadSection.Structure_Renamed, SecData, newsecdata)

            End If
        Else

            If FLG = 4 Then
                If SecData.NewFormat = False Then
                    PutRelate(0, RoadSection.Basin, SecData, newsecdata)
                    PutRelate(1, RoadSection.Structure_Renamed, SecData, newsecdata)
                Else
                    ' For new-format records, EleDH decides whether PutDes is called with its
                    ' extra True argument.
                    If EleDH = 1 Then
                        PutDes(0, SecData, newsecdata, RoadSection.Basin, RoadSection)
                        PutDes(1, SecData, newsecdata, RoadSection.Structure_Renamed, RoadSection)
                    Else
                        ' Both grids are filled first and only then passed to DHToAbsolute, so
                        ' each conversion works on data PutDes has just written.
                        PutDes(0, SecData, newsecdata, RoadSection.Basin, RoadSection, True)
                        PutDes(1, SecData, newsecdata, RoadSection.Structure_Renamed, RoadSection, True)
                        RoadSectLayers.DHToAbsolute(RoadSection.Basin)
                        RoadSectLayers.DHToAbsolute(RoadSection.Structure_Renamed)
                    End If
                End If

            End If
        End If
        Dim ZZT As Object
        If FLG = 4 Then
            ' ZZT comes from the CurrentRow text box and sets the SectionsList cursor row.
            ' Stepping .Col from 4 to 11 only moves the cursor. Each text box takes its value from
            ' SecData, not from a grid cell, and the cursor is left at column 11.
            ZZT = MyCsng(RoadSection.CurrentRow.Text)
            With RoadSection.SectionsList
                ' Old-format records keep slopes in Des and Struc, new-format ones in Dest and
                ' struct. Slope indices 0 to 3 go to the cut-left, fill-left, cut-right and
                ' fill-right boxes of each group.
                If SecData.NewFormat = False Then
                    .row = ZZT : .Col = 4 : RoadSection.CutLeft1.Text = SecData.Des.Slope(0)
                    .Col = 5 : RoadSection.FillLeft1.Text = SecData.Des.Slope(1)
                    .Col = 6 : RoadSection.CutRight1.Text = SecData.Des.Slope(2)
                    .Col = 7 : RoadSection.FillRight1.Text = SecData.Des.Slope(3)

                    .Col = 8 : RoadSection.CutLeft2.Text = SecData.Struc.Slope(0)
                    .Col = 9 : RoadSection.FillLeft2.Text = SecData.Struc.Slope(1)
                    .Col = 10 : RoadSection.CutRight2.Text = SecData.Struc.Slope(2)
                    .Col = 11 : RoadSection.FillRight2.Text = SecData.Struc.Slope(3)
                Else
                    .row = ZZT : .Col = 4 : RoadSection.CutLeft1.Text = SecData.Dest.Slope(0)
                    .Col = 5 : RoadSection.FillLeft1.Text = SecData.Dest.Slope(1)
                    .Col = 6 : RoadSection.CutRight1.Text = SecData.Dest.Slope(2)
                    .Col = 7 : RoadSection.FillRight1.Text = SecData.Dest.Slope(3)

                    .Col = 8 : RoadSection.CutLeft2.Text = SecData.struct.Slope(0)
                    .Col = 9 : RoadSection.FillLeft2.Text = SecData.struct.Slope(1)
                    .Col = 10 : RoadSection.CutRight2.Text = SecData.struct.Slope(2)
                    .Col = 11 : RoadSection.FillRight2.Text = SecData.struct.Slope(3)
                End If
            End With

            ' The left ditch comes from DITL and the right ditch from DITR. The extra distances
            ' DITLDis1 and DITRdis1 are separate fields of SecData rather than members of those
            ' structures.
            RoadSection.LL.Text = SecData.DITL.sl
            RoadSection.LR.Text = SecData.DITL.SR
            RoadSection.DisL.Text = SecData.DITL.dis
            RoadSection.DisLF.Text = SecData.DITL.disF
            RoadSection.WidL.Text = SecData.DITL.Bot

            RoadSection.DepthLF.Text = SecData.DITL.DepF
            RoadSection.DepthLC.Text = SecData.DITL.DepC

            RoadSection.DisL1.Text = SecData.DITLDis1

            RoadSection.RL.Text = SecData.DITR.sl
            RoadSection.RR.Text = SecData.DITR.SR
            RoadSection.DisR.Text = SecData.DITR.dis

            RoadSection.DisRF.Text = SecData.DITR.disF
            RoadSection.WidR.Text = SecData.DITR.Bot

            RoadSection.DepthRF.Text = SecData.DITR.DepF
            RoadSection.DepthRC.Text = SecData.DITR.DepC
            RoadSection.DisR1.Text = SecData.DITRdis1

            ' The first Berm index 0 to 3 maps to grid rows 2, 3, 5 and 6, so row 4 is never
            ' written. EdgeSlopes and Beside1 below use the same row mapping, and Beside1 has a
            ' fourth column.
            With RoadSection.Berma1
                .row = 2 : .Col = 1 : .Text = SecData.Berm(0, 0)
                .row = 2 : .Col = 2 : .Text = SecData.Berm(0, 1)
                .row = 2 : .Col = 3 : .Text = SecData.Berm(0, 2)

                .row = 3 : .Col = 1 : .Text = SecData.Berm(1, 0)
                .row = 3 : .Col = 2 : .Text = SecData.Berm(1, 1)
                .row = 3 : .Col = 3 : .Text = SecData.Berm(1, 2)

                .row = 5 : .Col = 1 : .Text = SecData.Berm(2, 0)
                .row = 5 : .Col = 2 : .Text = SecData.Berm(2, 1)
                .row = 5 : .Col = 3 : .Text = SecData.Berm(2, 2)

                .row = 6 : .Col = 1 : .Text = SecData.Berm(3, 0)
                .row = 6 : .Col = 2 : .Text = SecData.Berm(3, 1)
                .row = 6 : .Col = 3 : .Text = SecData.Berm(3, 2)
            End With

            With RoadSection.EdgeSlopes
                .row = 2 : .Col = 1 : .Text = SecData.ChangeSideSlopes(0, 0)
                .row = 2 : .Col = 2 : .Text = SecData.ChangeSideSlopes(0, 1)
                .row = 2 : .Col = 3 : .Text = SecData.ChangeSideSlopes(0, 2)

                .row = 3 : .Col = 1 : .Text = SecData.ChangeSideSlopes(1, 0)
                .row = 3 : .Col = 2 : .Text = SecData.ChangeSideSlopes(1, 1)
                .row = 3 : .Col = 3 : .Text = SecData.ChangeSideSlopes(1, 2)

                .row = 5 : .Col = 1 : .Text = SecData.ChangeSideSlopes(2, 0)
                .row = 5 : .Col = 2 : .Text = SecData.ChangeSideSlopes(2, 1)
                .row = 5 : .Col = 3 : .Text = SecData.ChangeSideSlopes(2, 2)

                .row = 6 : .Col = 1 : .Text = SecData.ChangeSideSlopes(3, 0)
                .row = 6 : .Col = 2 : .Text = SecData.ChangeSideSlopes(3, 1)
                .row = 6 : .Col = 3 : .Text = SecData.ChangeSideSlopes(3, 2)
            End With

            With RoadSection.Beside1
                .row = 2 : .Col = 1 : .Text = SecData.BesideRoad(0, 0)
                .row = 2 : .Col = 2 : .Text = SecData.BesideRoad(0, 1)
                .row = 2 : .Col = 3 : .Text = SecData.BesideRoad(0, 2)
                .row = 2 : .Col = 4 : .Text = SecData.BesideRoad(0, 3)

                .row = 3 : .Col = 1 : .Text = SecData.BesideRoad(1, 0)
                .row = 3 : .Col = 2 : .Text = SecData.BesideRoad(1, 1)
                .row = 3 : .Col = 3 : .Text = SecData.BesideRoad(1, 2)
                .row = 3 : .Col = 4 : .Text = SecData.BesideRoad(1, 3)

                .row = 5 : .Col = 1 : .Text = SecData.BesideRoad(2, 0)
                .row = 5 : .Col = 2 : .Text = SecData.BesideRoad(2, 1)
                .row = 5 : .Col = 3 : .Text = SecData.BesideRoad(2, 2)
                .row = 5 : .Col = 4 : .Text = SecData.BesideRoad(2, 3)

                .row = 6 : .Col = 1 : .Text = SecData.BesideRoad(3, 0)
                .row = 6 : .Col = 2 : .Text = SecData.BesideRoad(3, 1)
                .row = 6 : .Col = 3 : .Text = SecData.BesideRoad(3, 2)
                .row = 6 : .Col = 4 : .Text = SecData.BesideRoad(3, 3)
            End With

            ' SideSlope is filled as a full 5 by 5 block. SlopesByRoad(r, c) goes to grid row r +
            ' 1, column c; for example, SlopesByRoad(2, 4) lands in row 3, column 4.
            With RoadSection.SideSlope
                .row = 1 : .Col = 0 : .Text = SecData.SlopesByRoad(0, 0)
                .row = 1 : .Col = 1 : .Text = SecData.SlopesByRoad(0, 1)
                .row = 1 : .Col = 2 : .Text = SecData.SlopesByRoad(0, 2)
                .row = 1 : .Col = 3 : .Text = SecData.SlopesByRoad(0, 3)
                .row = 1 : .Col = 4 : .Text = SecData.SlopesByRoad(0, 4)

                .row = 2 : .Col = 0 : .Text = SecData.SlopesByRoad(1, 0)
                .row = 2 : .Col = 1 : .Text = SecData.SlopesByRoad(1, 1)
                .row = 2 : .Col = 2 : .Text = SecData.SlopesByRoad(1, 2)
                .row = 2 : .Col = 3 : .Text = SecData.SlopesByRoad(1, 3)
                .row = 2 : .Col = 4 : .Text = SecData.SlopesByRoad(1, 4)

                .row = 3 : .Col = 0 : .Text = SecData.SlopesByRoad(2, 0)
                .row = 3 : .Col = 1 : .Text = SecData.SlopesByRoad(2, 1)
                .row = 3 : .Col = 2 : .Text = SecData.SlopesByRoad(2, 2)
                .row = 3 : .Col = 3 : .Text = SecData.SlopesByRoad(2, 3)
                .row = 3 : .Col = 4 : .Text = SecData.SlopesByRoad(2, 4)


                .row = 4 : .Col = 0 : .Text = SecData.SlopesByRoad(3, 0)
                .row = 4 : .Col = 1 : .Text = SecData.SlopesByRoad(3, 1)
                .row = 4 : .Col = 2 : .Text = SecData.SlopesByRoad(3, 2)
                .row = 4 : .Col = 3 : .Text = SecData.SlopesByRoad(3, 3)
                .row = 4 : .Col = 4 : .Text = SecData.SlopesByRoad(3, 4)

                .row = 5 : .Col = 0 : .Text = SecData.SlopesByRoad(4, 0)
                .row = 5 : .Col = 1 : .Text = SecData.SlopesByRoad(4, 1)
                .row = 5 : .Col = 2 : .Text = SecData.SlopesByRoad(4, 2)
                .row = 5 : .Col = 3 : .Text = SecData.SlopesByRoad(4, 3)
                .row = 5 : .Col = 4 : .Text = SecData.SlopesByRoad(4, 4)
            End With
        End If
        ' writetoDB runs on every path except Senders = 1, whether or not FLG was 4.
        writetoDB()

        Exit Function
' Any error ends the load partway through. Fields set before it keep their values, writetoDB is
' not called, and the error is raised again to the caller.
ErrCheck:
        i = 0
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function

    ''' <summary>
    ''' This is the late-bound version for any grid-like object. It writes cells through Textmatrix
    ''' instead of the cursor's Text. Any error, such as migz passing the Short limit of 32767,
    ''' stops numbering at that row and returns quietly. On that path Redraw and the saved cursor
    ''' are not restored.
    ''' </summary>
    Function Fillnum10new(ByRef ob1 As Object) As Object
        On Error GoTo ErrCheck
        Dim rr As Short
        Dim loc1 As Object
        Dim tit2 As Short
        Dim i, j As Short
        Dim migz As Short = 1
        ' For the Design grid on LONGTDU with GlobalGas = 1, numbering starts at Longtdu.Gasstart,
        ' and a Gasstart of 0 is first changed to 1. For example, Gasstart = 5 on a grid with Rows
        ' = 4 numbers rows 1, 2 and 3 as 5, 6 and 7.
        If UCase(ob1.Name) = UCase("Design") And GlobalGas = 1 And
            LCase(ob1.ParentForm.Name) = LCase("LONGTDU") Then
            If Longtdu.Gasstart = 0 Then Longtdu.Gasstart = 1
            migz = Longtdu.Gasstart
        End If
        ' loc1 records whether Redraw was already off, so drawing is turned back on only for
        ' callers that had it on.
        If ob1.Redraw = False Then
            loc1 = 1
        Else
            loc1 = 0
        End If
        ob1.Redraw = False
        i = ob1.row : j = ob1.Col
        With ob1
            rr = .row : .row = 1 : .Col = 0
            rr = .rows - 1
            ' Row 0 is the header and is skipped. With Rows = 1, rr is 0 and the loop writes
            ' nothing.
            For tit2 = 1 To rr
                .row = tit2
                .Textmatrix(tit2, 0) = migz
                migz += 1
            Next
            .row = i : .Col = j
        End With
        If loc1 = 0 Then ob1.Redraw = True
        Exit Function
ErrCheck:
        Err.Clear()
    End Function

    ''' <summary>
    ''' This is the typed SDFlexGrid version. It works like Fillnum10new but writes each number by
    ''' moving the cursor to column 0 of each row and setting Text, so the cursor has to be restored
    ''' afterwards.
    ''' </summary>
    Function Fillnum10(ByRef ob1 As SDFGrid.SDFlexGrid) As Object
        On Error GoTo ErrCheck
        Dim rr As Short
        Dim loc1 As Object
        Dim tit2 As Short
        Dim i, j As Short
        Dim migz As Short = 1
        If UCase(ob1.Name) = UCase("Design") And GlobalGas = 1 And
            LCase(ob1.ParentForm.Name) = LCase("LONGTDU") Then
            If Longtdu.Gasstart = 0 Then Longtdu.Gasstart = 1
            migz = Longtdu.Gasstart
        End If
        If ob1.Redraw = False Then
            loc1 = 1
        Else
            loc1 = 0
        End If
        ob1.Redraw = False
        i = ob1.row : j = ob1.Col
        ob1.Col = 0
        rr = ob1.Rows - 1
        ' Each row from 1 to Rows − 1 gets the next value of migz. On a Short overflow the error
        ' handler ends the loop.
        For tit2 = 1 To rr
            ob1.row = tit2
            ob1.Text = migz
            migz += 1
        Next
        ' Putting the row and column back means the caller's selected cell is unchanged after
        ' numbering.
        ob1.row = i : ob1.Col = j
        If loc1 = 0 Then ob1.Redraw = True
        Exit Function
ErrCheck:
        Err.Clear()
    End Function

End Module
