' Moves road cross-section data between grid controls and the DAO database db, using table names
' built by prefixing the shared string Globalvalue. UpdateRelateTYP and GetSec return at once when
' that prefix is empty. UpdateRelateTYP replaces every stored row of one station (the st column)
' with the filled rows of a grid. CheckGround reports whether table exist1 holds any row for a
' station. GetSec fills SecData and newsecdata from the RoadSection form, with Senders choosing
' which grids it reads and language choosing how CheckGround matches station text.
Imports stdole
Imports Alrevan.ROADS
Imports Alrevan.MODULE6
Imports DAO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.Windows.Forms
Imports SDFGrid
Partial Module ROADS
    ''' <summary>
    ''' Rewrites the rows for station St1 in table Globalvalue &amp; TABL3 from grid ob1. It deletes
    ''' the existing rows first, then adds one record per grid row whose column 1 or column 2 has
    ''' text. ob1 is late-bound, so a member it lacks raises a run-time error that the handler below
    ''' deals with.
    ''' </summary>
    Sub UpdateRelateTYP(ByRef ob1 As Object, ByRef TABL3 As String, ByRef St1 As String)
        On Error GoTo Err_
        If Globalvalue = "" Then Exit Sub
        Dim F As DAO.Recordset
        Dim l As String
        Dim se As Short
        Dim rw As Short
        ' The cursor row is saved here and restored at both exits, because the loop moves ob1.row
        ' to read each cell through Text.
        rw = ob1.row
        ' Redraw stays off while the loop moves the cursor, so the grid does not repaint on every
        ' cell read.
        ob1.Redraw = False
        l = Globalvalue & TABL3
        ' Deleting first makes the save a full replace, so a grid row emptied since the last save
        ' leaves no record behind. Single quotes in St1 are doubled so the SQL literal stays
        ' closed, and both sides are trimmed so padded station text still matches.
        db.Execute("delete * from  " & l & " where trim(st)=trim('" & Replace(St1, "'", "''") & "') ;")
        F = db.OpenRecordset(l, DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Row 0 is never stored; for a grid with rows = 4, se runs 1, 2, 3.
        For se = 1 To ob1.rows - 1
            ob1.row = se
            ob1.Col = 1
            ' Column 1 is read through ob1.Text, since row se and col 1 were just set, while
            ' column 2 is read through TextMatrix, so a row with only column 2 filled is still
            ' stored.
            If ob1.Text <> "" Or ob1.TextMatrix(ob1.row, 2) <> "" Then
                F.AddNew()
                F(0).Value = 0
                ' This runs even when column 1 is empty and only column 2 made the row qualify;
                ' any error it raises is passed over by Resume Next.
                F(1).Value = ConvertPoint(ob1.Text)
                F("st").Value = St1
                ob1.Col = 2
                If ob1.Text <> "" Then
                    F(2).Value = ConvertPoint(ob1.Text)
                Else
                End If
                ' Field 3 stores the grid row number, so stored rows keep grid order; with a blank
                ' row between filled ones the numbers have a gap, e.g. grid rows 1 and 3 are
                ' stored as 1 and 3.
                F(3).Value = ob1.row
                ob1.Col = 3
                If ob1.Text <> "" Then
                    F("Slope").Value = ob1.Text
                Else
                End If
                ob1.Col = 4
                If ob1.Text <> "" Then
                    ' Only the first character of the trimmed text is stored, so a cell holding "
                    ' ab " is saved as "a".
                    F("Cover").Value = Left(Trim(ob1.Text), 1)
                Else
                End If
                ob1.Col = 5
                If ob1.Text <> "" Then
                    F("wallblock").Value = Trim(ob1.Text)
                Else
                End If


                ' Columns 6 and 7 are never read, and column 8 is written to field 8 only when the
                ' table is Tstructure1.
                If TABL3 = "Tstructure1" Then
                    ob1.Col = 8
                    If ob1.Text <> "" Then
                        F(8).Value = Trim(ob1.Text)
                    End If
                End If
                ' Each Update commits one record on its own, so records written before a later
                ' failure stay in the table.
                F.Update()
            End If
        Next
        F.Close()
        F = Nothing
        ob1.row = rw
        ob1.Redraw = True
        Exit Sub
Err_:
        ' Error 9 (subscript out of range) ends the save with the same cleanup as the normal exit;
        ' records already added stay stored and the earlier delete is not undone.
        Select Case Err.Number
            ' Error 9 closes the recordset, restores the cursor row and turns redraw back on,
            ' then leaves.
            Case 9
                If Not F Is Nothing Then F.Close()
                F = Nothing
                ob1.row = rw
                ob1.Redraw = True
                Exit Sub
        End Select
        ' Any other error resumes at the statement after the one that failed, so a bad cell skips
        ' only that assignment and the loop goes on.
        Resume Next
        ob1.Redraw = True
    End Sub
    ''' <summary>
    ''' Returns True when table Globalvalue &amp; exist1 has at least one row for station St5, and
    ''' False when it has none or when the query fails, since the handler sets False.
    ''' </summary>
    Function CheckGround(ByRef St5 As String) As Boolean
        On Error GoTo err_l
        Dim F As DAO.Recordset
        Dim l As String
        l = Globalvalue & "exist1"
        ' With language 2 stations match as trimmed text; otherwise both sides become numbers, so
        ' St5 = "12.50" gives Val 12.5 and Str " 12.5", and rows whose st is "12.5" or "12.500"
        ' match.
        If language = 2 Then
            F = db.OpenRecordset("SELECT distinct *  FROM " & l & " WHERE  trim(st)='" & Replace(Trim(St5), "'", "''") & "'")
        Else
            F = db.OpenRecordset("SELECT distinct *  FROM " & l & " WHERE  val(st)=" & Str(Val(St5)))
        End If
        ' A DAO recordset reports a nonzero RecordCount as soon as it holds any row, even before
        ' MoveLast, so comparing with 0 is enough without an exact count.
        If F.RecordCount <> 0 Then
            F.Close()
            CheckGround = True
            Exit Function
        End If
        ' On this path the function value is never assigned and so keeps its default False.
        F.Close()
        Exit Function
err_l:
        CheckGround = False
    End Function
    ''' <summary>
    ''' Fills SecData and newsecdata from the RoadSection form; each branch calls GetDes with l = 0
    ''' for its first grid and l = 1 for its second.
    ''' </summary>
    Function GetSec(ByRef SecData As SectAll2, ByRef newsecdata As NewSectAll2)
        On Error GoTo Err_5

        If Globalvalue = "" Then Exit Function

        Dim c As Object, l As Short
        Dim rows, Cols As Short
        ' Senders = 1 reads only the TpDes and TpStruc pair; any other value reads Basin and
        ' Structure_Renamed plus the slope, ditch, berm and side-slope controls below.
        If Senders = 1 Then   'tipiki
            ' The TpDes cursor position is saved here and put back after both GetDes calls; the
            ' TpStruc position is not saved.
            rows = RoadSection.TpDes.row
            Cols = RoadSection.TpDes.col
            RoadSection.TpDes.Redraw = False
            RoadSection.TpStruc.Redraw = False
            l = 0
            GetDes(l, SecData, newsecdata, RoadSection.TpDes)
            l = 1
            GetDes(l, SecData, newsecdata, RoadSection.TpStruc)
            RoadSection.TpDes.row = rows
            RoadSection.TpDes.col = Cols
            RoadSection.TpDes.Redraw = True
            RoadSection.TpStruc.Redraw = True
        Else
            rows = RoadSection.Basin.row
            Cols = RoadSection.Basin.col
            RoadSection.Basin.Redraw = False
            RoadSection.Structure_Renamed.Redraw = False
            l = 0
            GetDes(l, SecData, newsecdata, RoadSection.Basin)
            l = 1
            GetDes(l, SecData, newsecdata, RoadSection.Structure_Renamed)
            ' CurrentRow's text, converted by MyCsng, picks the SectionsList row that the column
            ' moves below point at.
            c = MyCsng(RoadSection.CurrentRow.Text)
            With RoadSection.SectionsList
                .row = c
                .col = 4
                ' Each slope comes from its text box, not from the SectionsList cell; the .col
                ' steps only move that grid's current cell, leaving it at row c, column 11.
                ' Indexes 1 to 4 follow cut-left, fill-left, cut-right, fill-right, with Dest
                ' taking the 1-named boxes and struct the 2-named ones.
                SecData.Dest.Slope(1) = MyCsng(RoadSection.CutLeft1.Text)
                .col = 5
                SecData.Dest.Slope(2) = MyCsng(RoadSection.FillLeft1.Text)
                .col = 6
                SecData.Dest.Slope(3) = MyCsng(RoadSection.CutRight1.Text)
                .col = 7
                SecData.Dest.Slope(4) = MyCsng(RoadSection.FillRight1.Text)
                .col = 8
                SecData.struct.Slope(1) = MyCsng(RoadSection.CutLeft2.Text)
                .col = 9
                SecData.struct.Slope(2) = MyCsng(RoadSection.FillLeft2.Text)
                .col = 10
                SecData.struct.Slope(3) = MyCsng(RoadSection.CutRight2.Text)
                .col = 11
                SecData.struct.Slope(4) = MyCsng(RoadSection.FillRight2.Text)
            End With
            ' The left ditch fields take the L-named boxes and the right ditch fields the R-named
            ' boxes, each converted by MyCsng.
            SecData.DITL.sl = MyCsng(RoadSection.LL.Text)
            SecData.DITL.SR = MyCsng(RoadSection.LR.Text)
            SecData.DITL.Dis = MyCsng(RoadSection.DisL.Text)
            SecData.DITL.DisF = MyCsng(RoadSection.DisLF.Text)
            SecData.DITL.Bot = MyCsng(RoadSection.WidL.Text)
            SecData.DITL.DepF = MyCsng(RoadSection.DepthLF.Text)
            SecData.DITL.DepC = MyCsng(RoadSection.DepthLC.Text)
            SecData.DITR.sl = MyCsng(RoadSection.RL.Text)
            SecData.DITR.SR = MyCsng(RoadSection.RR.Text)
            SecData.DITR.Dis = MyCsng(RoadSection.DisR.Text)
            SecData.DITR.DisF = MyCsng(RoadSection.DisRF.Text)
            SecData.DITR.Bot = MyCsng(RoadSection.WidR.Text)
            SecData.DITR.DepF = MyCsng(RoadSection.DepthRF.Text)
            SecData.DITR.DepC = MyCsng(RoadSection.DepthRC.Text)
            ' Grid rows 2, 3, 5 and 6 become Berm rows 1 to 4, and grid row 4 is not read; grid
            ' columns 1 to 3 map straight to the second index.
            With RoadSection.Berma1
                .row = 2
                .col = 1
                SecData.Berm(1, 1) = .Text
                .row = 2
                .col = 2
                SecData.Berm(1, 2) = .Text
                .row = 2
                .col = 3
                SecData.Berm(1, 3) = .Text
                .row = 3
                .col = 1
                SecData.Berm(2, 1) = .Text
                .row = 3
                .col = 2
                SecData.Berm(2, 2) = .Text
                .row = 3
                .col = 3
                SecData.Berm(2, 3) = .Text
                .row = 5
                .col = 1
                SecData.Berm(3, 1) = .Text
                .row = 5
                .col = 2
                SecData.Berm(3, 2) = .Text
                .row = 5
                .col = 3
                SecData.Berm(3, 3) = .Text
                .row = 6
                .col = 1
                SecData.Berm(4, 1) = .Text
                .row = 6
                .col = 2
                SecData.Berm(4, 2) = .Text
                .row = 6
                .col = 3
                SecData.Berm(4, 3) = .Text
            End With
            ' '    Grid From Side Slope(Slope Change)
            With RoadSection.EdgeSlopes
                ' Uses the same row mapping as Berma1: grid rows 2, 3, 5 and 6 become
                ' ChangeSideSlopes rows 1 to 4, with columns 1 to 3.
                .row = 2
                .col = 1
                SecData.ChangeSideSlopes(1, 1) = .Text
                .row = 2
                .col = 2
                SecData.ChangeSideSlopes(1, 2) = .Text
                .row = 2
                .col = 3
                SecData.ChangeSideSlopes(1, 3) = .Text
                .row = 3
                .col = 1
                SecData.ChangeSideSlopes(2, 1) = .Text
                .row = 3
                .col = 2
                SecData.ChangeSideSlopes(2, 2) = .Text
                .row = 3
                .col = 3
                SecData.ChangeSideSlopes(2, 3) = .Text
                .row = 5
                .col = 1
                SecData.ChangeSideSlopes(3, 1) = .Text
                .row = 5
                .col = 2
                SecData.ChangeSideSlopes(3, 2) = .Text
                .row = 5
                .col = 3
                SecData.ChangeSideSlopes(3, 3) = .Text
                .row = 6
                .col = 1
                SecData.ChangeSideSlopes(4, 1) = .Text
                .row = 6
                .col = 2
                SecData.ChangeSideSlopes(4, 2) = .Text
                .row = 6
                .col = 3
                SecData.ChangeSideSlopes(4, 3) = .Text
            End With
            With RoadSection.Beside1
                ' Uses the same row mapping with four columns, filling BesideRoad rows 1 to 4 and
                ' columns 1 to 4.
                .row = 2
                .col = 1
                SecData.BesideRoad(1, 1) = .Text
                .row = 2
                .col = 2
                SecData.BesideRoad(1, 2) = .Text
                .row = 2
                .col = 3
                SecData.BesideRoad(1, 3) = .Text
                .row = 2
                .col = 4
                SecData.BesideRoad(1, 4) = .Text
                .row = 3
                .col = 1
                SecData.BesideRoad(2, 1) = .Text
                .row = 3
                .col = 2
                SecData.BesideRoad(2, 2) = .Text
                .row = 3
                .col = 3
                SecData.BesideRoad(2, 3) = .Text
                .row = 3
                .col = 4
                SecData.BesideRoad(2, 4) = .Text
                .row = 5
                .col = 1
                SecData.BesideRoad(3, 1) = .Text
                .row = 5
                .col = 2
                SecData.BesideRoad(3, 2) = .Text
                .row = 5
                .col = 3
                SecData.BesideRoad(3, 3) = .Text
                .row = 5
                .col = 4
                SecData.BesideRoad(3, 4) = .Text
                .row = 6
                .col = 1
                SecData.BesideRoad(4, 1) = .Text
                .row = 6
                .col = 2
                SecData.BesideRoad(4, 2) = .Text
                .row = 6
                .col = 3
                SecData.BesideRoad(4, 3) = .Text
                .row = 6
                .col = 4
                SecData.BesideRoad(4, 4) = .Text
            End With
            ' '    Grid From Side Slope According Road's
            With RoadSection.SideSlope
                ' SideSlope is read from rows 1 to 5 and from column 0, so the cell at grid (r, c)
                ' lands in SlopesByRoad(r, c + 1); e.g. row 3, col 0 goes to (3, 1).
                .row = 1
                .col = 0
                SecData.SlopesByRoad(1, 1) = .Text
                .row = 1
                .col = 1
                SecData.SlopesByRoad(1, 2) = .Text
                .row = 1
                .col = 2
                SecData.SlopesByRoad(1, 3) = .Text
                .row = 1
                .col = 3
                SecData.SlopesByRoad(1, 4) = .Text
                .row = 1
                .col = 4
                SecData.SlopesByRoad(1, 5) = .Text
                .row = 2
                .col = 0
                SecData.SlopesByRoad(2, 1) = .Text
                .row = 2
                .col = 1
                SecData.SlopesByRoad(2, 2) = .Text
                .row = 2
                .col = 2
                SecData.SlopesByRoad(2, 3) = .Text
                .row = 2
                .col = 3
                SecData.SlopesByRoad(2, 4) = .Text
                .row = 2
                .col = 4
                SecData.SlopesByRoad(2, 5) = .Text
                .row = 3
                .col = 0
                SecData.SlopesByRoad(3, 1) = .Text
                .row = 3
                .col = 1
                SecData.SlopesByRoad(3, 2) = .Text
                .row = 3
                .col = 2
                SecData.SlopesByRoad(3, 3) = .Text
                .row = 3
                .col = 3
                SecData.SlopesByRoad(3, 4) = .Text
                .row = 3
                .col = 4
                SecData.SlopesByRoad(3, 5) = .Text
                .row = 4
                .col = 0
                SecData.SlopesByRoad(4, 1) = .Text
                .row = 4
                .col = 1
                SecData.SlopesByRoad(4, 2) = .Text
                .row = 4
                .col = 2
                SecData.SlopesByRoad(4, 3) = .Text
                .row = 4
                .col = 3
                SecData.SlopesByRoad(4, 4) = .Text
                .row = 4
                .col = 4
                SecData.SlopesByRoad(4, 5) = .Text
                .row = 5
                .col = 0
                SecData.SlopesByRoad(5, 1) = .Text
                .row = 5
                .col = 1
                SecData.SlopesByRoad(5, 2) = .Text
                .row = 5
                .col = 2
                SecData.SlopesByRoad(5, 3) = .Text
                .row = 5
                .col = 3
                SecData.SlopesByRoad(5, 4) = .Text
                .row = 5
                .col = 4
                SecData.SlopesByRoad(5, 5) = .Text
            End With
            ' Turns redraw back on for the two grids that were frozen before the GetDes calls.
            RoadSection.Basin.Redraw = True
            RoadSection.Structure_Renamed.Redraw = True
        End If
        Exit Function
' Any error in GetSec lands here and ends the function with no message, leaving SecData filled
' only up to the statement that failed.
Err_5:
    End Function

End Module
