' Recomputes a manhole profile grid when the user leaves a cell, keeping chainage, spacing, invert
' level, step, depth below ground and percent slope consistent with each other. The edited column
' picks the calculation: selected rows are walked in order and the dependent columns of each row
' and its neighbours are derived from values already in the grid, so results depend on what
' earlier iterations wrote. When the Keep setting for the current pipe type is on, edits are
' instead carried to every later row by their difference from cellSelectedValue at row cellselect,
' and the rest is left to pipes.RecalcManholes. Both cellselect and cellSelectedValue are cleared
' on a normal exit, so the Keep branches only act when both have been set again before the next
' cell is left.
Imports System
Imports System.Math
Imports System.Data.OleDb
Imports GmpCoordEng
Imports Alrevan.My.Resources
Imports System.IO.Path
Imports Alrevan.ExternalFunctions
Imports System.Runtime.InteropServices.Marshal
Imports Alrevan.AcadFunctions
Imports Alrevan.Drawing2d
Imports netDxf
Imports netDxf.Entities
Imports Alrevan.Functions

Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form
#Region "Events launched by grid listmanholes"
    ''' <summary>
    ''' Handles LeaveCell for the manhole grid. Columns used by position: 2 chainage, 3 distance to
    ''' the previous row, 4 invert level, 5 a step added to a row's invert where the next pipe
    ''' leaves it, 6 depth below ground, 7 slope in percent, 13 the key passed to
    ''' pipes.GetManholeSize and 15 ground level. Most steps test the cells they read with IsNumeric
    ''' and skip when a cell is empty or not a number.
    ''' </summary>
    Private Sub listmanholes_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
        Handles listmanholes.LeaveCell
        Dim r As Integer
        Dim alignment As String
        Dim drainageAlignmentName, alignmentName As String
        Dim recalcPipesType As Boolean
        Dim prevPozDiam As Short
        Dim pipeType As Short
        Dim [type] As String
        Dim param As GeneralParameters.Parameters

        ' pozIniFine is the downstream invert of a segment and pozIniPrevFine the upstream invert
        ' plus that row's step; the progr values are the two chainages; nuovaPendenza is the
        ' resulting percent slope and dislivello the level difference along the segment.
        Dim pozIniFine, pozIniPrevFine, pozIniCorr, pendenza, nuovaPendenza, distanzaDallaGround As Single
        ' recoverValue is the manhole size subtracted from the segment length whenever pipeType is
        ' not 0.
        Dim recoverValue As Single
        Dim progrIniFine, progrIniPrevFine, dislivello As Single
        Dim startRecalcRow As Short
        ' recalc and prevPozDiam carry a pending RecalcManholes call from the Keep depth branch to
        ' the call that follows it.
        Dim recalc As Boolean = False
        ' Every branch reads a row above or below the edited one, so grids with fewer than three
        ' rows are left alone.
        If Not listmanholes.Rows > 2 Then Exit Sub
        Err.Clear()
        On Error GoTo err_listmannholes_LeaveCell
        ' param supplies Keep and KeepDrainage, which choose between local recalculation inside
        ' the loop and the shift-and-RecalcManholes path after it.
        GlobalParams.generalParam.readparameters(param)
        Dim db As DAO.Database = pipes.pipesdb
        Dim drainageRim As Boolean = True
        ' pipeType as it stands after this call decides below whether a segment's length is the
        ' plain chainage difference (0) or that difference minus the manhole size.
        pipes.Getdatproject(db, alignment, drainageAlignmentName, alignmentName, pipeType, [type], drainageRim, CurPipeType)

        ' Keepslope is set before any row is processed; in every step lookup below it decides
        ' whether a zero step on an inner row is replaced by that row's slope divided by 100.
        If recalcPipesType Then
            Keepslope = True
        Else
            Keepslope = False
        End If
        ' search the last manhole
        Dim maxpiperow As Integer
        ' maxpiperow is the lowest row with a numeric chainage; rows 1 and maxpiperow count as
        ' ends, where the Keepslope substitution is not applied. If no row qualifies it stays 0.
        For r = listmanholes.Rows - 1 To 1 Step -1
            If listmanholes.get_TextMatrix(r, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 2)) Then ' row for ground
                maxpiperow = r
                Exit For
            End If
        Next r

        ' Rows from Row to RowSel are processed in turn; if RowSel is above Row the body never
        ' runs. Values written for one row are read back by the next iteration, so order matters.
        For r = listmanholes.Row To listmanholes.RowSel
            ' Only for invert level
            If listmanholes.Col = 4 Then ' coloumn for invert level
                ' Invert edited: the slope of the segment ending at row r is rebuilt from the two
                ' inverts, which needs both chainage and invert on r-1 and on r.
                If listmanholes.get_TextMatrix(r, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 4)) And
                    listmanholes.get_TextMatrix(r - 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r - 1, 4)) And
                    listmanholes.get_TextMatrix(r - 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r - 1, 2)) And
                    listmanholes.get_TextMatrix(r, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 2)) Then
                    pozIniFine = listmanholes.get_TextMatrix(r, 4).ToSingle3
                    If Keepslope Then
                        ' With Keepslope, an inner upstream row whose step is 0 uses its own
                        ' slope/100 as the step; the first row and maxpiperow always use column 5
                        ' as written.
                        If listmanholes.get_TextMatrix(r - 1, 5).ToSingle3 = 0 And
                            r - 1 > 1 And r - 1 < maxpiperow Then
                            pendenza = listmanholes.get_TextMatrix(r - 1, 7).ToSingle3 / 100
                        Else
                            pendenza = listmanholes.get_TextMatrix(r - 1, 5).ToSingle3
                        End If
                    Else
                        pendenza = listmanholes.get_TextMatrix(r - 1, 5).ToSingle3
                    End If
                    ' The segment starts at the upstream invert raised by that row's step, not at
                    ' the bare invert.
                    pozIniPrevFine = listmanholes.get_TextMatrix(r - 1, 4).ToSingle3 + pendenza
                    progrIniPrevFine = listmanholes.get_TextMatrix(r - 1, 2).ToSingle3
                    progrIniFine = listmanholes.get_TextMatrix(r, 2).ToSingle3
                    ' get the diameter
                    recoverValue = pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)) ' recover 13 column for the diameter
                    ' A size lookup of -1 is replaced by 1 before it is subtracted from the
                    ' segment length.
                    If recoverValue = -1 Then recoverValue = 1
                    '''' calcolo la nuova pendenza
                    If (progrIniFine - progrIniPrevFine) = 0 Then GoTo skipDivzeroS
                    If pipeType = 0 Then
                        ' Example: upstream invert 100.00 with step 0.05, downstream invert 99.55,
                        ' chainages 0 and 50 give (99.55 - 100.05) / 50 * 100 = -1.0 percent; with
                        ' a non-zero pipeType and size 1 the divisor is 49, about -1.02.
                        nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine)) * 100
                    Else
                        nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine - recoverValue)) * 100
                    End If
                    listmanholes.set_TextMatrix(r, 7, nuovaPendenza)
                End If
skipDivzeroS:
                ' Depth for row r is ground minus invert, e.g. 102.30 - 99.55 = 2.75; this runs
                ' even when the slope step above was skipped.
                If listmanholes.get_TextMatrix(r, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 4)) And
                    listmanholes.get_TextMatrix(r, 15) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 15)) Then
                    ' get the ground level
                    ' get the distance from the ground surface
                    ' check if keep Slope 
                    If Keepslope Then
                        If listmanholes.get_TextMatrix(r, 5).ToSingle3 = 0 And
                            r > 1 And r < maxpiperow Then
                            pendenza = listmanholes.get_TextMatrix(r, 7).ToSingle3 / 100
                        Else
                            pendenza = listmanholes.get_TextMatrix(r, 5).ToSingle3
                        End If
                    Else
                        pendenza = listmanholes.get_TextMatrix(r, 5).ToSingle3
                    End If
                    listmanholes.set_TextMatrix(r, 6, listmanholes.get_TextMatrix(r, 15).ToSingle3 - listmanholes.get_TextMatrix(r, 4).ToSingle3)
                End If
                ' Recalc The next cell
                If (CurPipeType = 1 And Not param.KeepDrainage) Or (CurPipeType = 0 And Not param.Keep) Then
                    ' Only when Keep for the current pipe type is off: the new invert at r is also
                    ' the upstream end of the segment to r+1, so that slope is rebuilt and written
                    ' to row r+1. The last row has no next segment.
                    If r < listmanholes.Rows - 1 Then
                        If listmanholes.get_TextMatrix(r, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 4)) And
                            listmanholes.get_TextMatrix(r, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 2)) And
                            listmanholes.get_TextMatrix(r + 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r + 1, 4)) And
                            listmanholes.get_TextMatrix(r + 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r + 1, 2)) Then
                            pozIniFine = listmanholes.get_TextMatrix(r + 1, 4).ToSingle3
                            ' Row r is now the upstream end, so its own step is looked up with the
                            ' same Keepslope rule used for r-1 above.
                            If Keepslope Then
                                If CSng(listmanholes.get_TextMatrix(r, 5)) = 0 And
                        r > 1 And r < maxpiperow Then
                                    pendenza = listmanholes.get_TextMatrix(r, 7).ToSingle3 / 100
                                Else
                                    pendenza = listmanholes.get_TextMatrix(r, 5).ToSingle3
                                End If
                            Else
                                pendenza = listmanholes.get_TextMatrix(r, 5).ToSingle3
                            End If
                            pozIniPrevFine = listmanholes.get_TextMatrix(r, 4).ToSingle3 + pendenza
                            progrIniPrevFine = listmanholes.get_TextMatrix(r, 2).ToSingle3
                            progrIniFine = listmanholes.get_TextMatrix(r + 1, 2).ToSingle3
                            ' get the diameter
                            recoverValue = pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)) ' recover 13 column for the diameter
                            If recoverValue = -1 Then recoverValue = 1
                            '''' calcolo la nuova pendenza
                            If (progrIniFine - progrIniPrevFine) = 0 Then GoTo skipDivzeroS1
                            If pipeType = 0 Then
                                nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine)) * 100
                            Else
                                nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine - recoverValue)) * 100
                            End If
                            listmanholes.set_TextMatrix(r + 1, 7, nuovaPendenza)
                        End If
                    End If
                End If
skipDivzeroS1:
            ElseIf listmanholes.Col = 5 Then ' col slope cadastral
                ' Step edited: the step at r only moves where the next pipe starts, so no invert
                ' changes here and only the slope of row r+1 can be rebuilt.
                If listmanholes.get_TextMatrix(r, 5) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 5)) Then
                    listmanholes.set_TextMatrix(r, 5, listmanholes.get_TextMatrix(r, 5))
                End If

                ' Same Keep gate as the invert branch; with Keep on, a step change is handled
                ' after the loop by shifting later depths instead.
                If (CurPipeType = 1 And Not param.KeepDrainage) Or (CurPipeType = 0 And Not param.Keep) Then
                    If r < listmanholes.Rows - 1 Then
                        If listmanholes.get_TextMatrix(r, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 4)) And
                            listmanholes.get_TextMatrix(r, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 2)) And
                            listmanholes.get_TextMatrix(r + 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r + 1, 4)) And
                            listmanholes.get_TextMatrix(r + 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r + 1, 2)) Then
                            'Inferiore invert level of the manhole 
                            pozIniFine = listmanholes.get_TextMatrix(r + 1, 4).ToSingle3
                            If Keepslope Then
                                If CSng(listmanholes.get_TextMatrix(r, 5)) = 0 And
                                             r > 1 And r < maxpiperow Then
                                    pendenza = CSng(listmanholes.get_TextMatrix(r, 7)) / 100
                                Else
                                    ' An empty step is taken as 0 rather than converted.
                                    If listmanholes.get_TextMatrix(r, 5) = "" Then
                                        pendenza = 0
                                    Else
                                        pendenza = CSng(listmanholes.get_TextMatrix(r, 5))
                                    End If
                                End If
                            Else
                                If listmanholes.get_TextMatrix(r, 5) = "" Then
                                    pendenza = 0
                                Else
                                    pendenza = listmanholes.get_TextMatrix(r, 5).ToSingle3
                                End If
                            End If
                            pozIniPrevFine = listmanholes.get_TextMatrix(r, 4).ToSingle3 + pendenza ' invert level + slope
                            progrIniPrevFine = listmanholes.get_TextMatrix(r, 2).ToSingle3 ' distance form the origin
                            progrIniFine = listmanholes.get_TextMatrix(r + 1, 2).ToSingle3 ' distance form the origin
                            ' get the diameter
                            recoverValue = pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)) ' recover 13 column for the diameter
                            If recoverValue = -1 Then recoverValue = 1
                            '''' calcolo la nuova pendenza
                            If (progrIniFine - progrIniPrevFine) = 0 Then GoTo skipDivzeroS2

                            If pipeType = 0 Then
                                nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine)) * 100
                            Else
                                nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine - recoverValue)) * 100
                            End If
                            listmanholes.set_TextMatrix(r + 1, 7, nuovaPendenza)
                        End If
                    End If
                End If
skipDivzeroS2:
            ElseIf listmanholes.Col = 7 Then   ' calc slop to use the new slope
                ' Slope edited: the invert of row r is derived forward from row r-1, the reverse
                ' of the invert branch; nothing is divided, so no zero-length guard is needed.
                If listmanholes.get_TextMatrix(r, 7) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 7)) Then
                    listmanholes.set_TextMatrix(r, 7, listmanholes.get_TextMatrix(r, 7))
                End If
                If listmanholes.get_TextMatrix(r - 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r - 1, 2)) And
                    listmanholes.get_TextMatrix(r, 7) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 7)) And listmanholes.get_TextMatrix(r, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 2)) And
                    listmanholes.get_TextMatrix(r - 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r - 1, 4)) Then
                    progrIniPrevFine = listmanholes.get_TextMatrix(r - 1, 2).ToSingle3
                    progrIniFine = listmanholes.get_TextMatrix(r, 2).ToSingle3
                    If Keepslope Then
                        If CSng(listmanholes.get_TextMatrix(r - 1, 5)) = 0 And
                            r - 1 > 1 And r - 1 < maxpiperow Then
                            pendenza = CSng(listmanholes.get_TextMatrix(r - 1, 7)) / 100
                        Else
                            pendenza = CSng(listmanholes.get_TextMatrix(r - 1, 5))
                        End If
                    Else
                        If listmanholes.get_TextMatrix(r - 1, 5) = "" Then
                            pendenza = 0
                        Else
                            pendenza = listmanholes.get_TextMatrix(r - 1, 5).ToSingle3
                        End If
                    End If
                    ' The upstream start is the invert of r-1 plus its step, the same point used
                    ' when slopes are derived, so both directions give matching results.
                    pozIniPrevFine = listmanholes.get_TextMatrix(r - 1, 4).ToSingle3 + pendenza
                    nuovaPendenza = listmanholes.get_TextMatrix(r, 7).ToSingle3
                    ' get the diameter
                    recoverValue = pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)) ' recover 13 column for the diameter
                    If recoverValue = -1 Then recoverValue = 1
                    If pipeType = 0 Then
                        ' Example: -1 percent over a length of 50 gives dislivello -0.50; with
                        ' upstream invert 100.00 and step 0.05 the new invert is 99.55.
                        dislivello = nuovaPendenza * (progrIniFine - progrIniPrevFine) / 100
                    Else
                        dislivello = nuovaPendenza * (progrIniFine - progrIniPrevFine - recoverValue) / 100
                    End If
                    pozIniFine = dislivello + pozIniPrevFine
                    listmanholes.set_TextMatrix(r, 4, pozIniFine) ' invert level
                    ' Depth is refreshed from the invert that was just written to column 4.
                    If listmanholes.get_TextMatrix(r, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 4)) And
                    listmanholes.get_TextMatrix(r, 15) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 15)) Then
                        pendenza = 0
                        If Keepslope Then
                            If CSng(listmanholes.get_TextMatrix(r, 5)) = 0 And
                                                r > 1 And r < maxpiperow Then
                                pendenza = CSng(listmanholes.get_TextMatrix(r, 7)) / 100
                            End If
                        Else
                            If listmanholes.get_TextMatrix(r, 5) = "" Then
                                pendenza = 0
                            Else
                                pendenza = listmanholes.get_TextMatrix(r, 5).ToSingle3
                            End If
                        End If
                        ' get the ground level
                        listmanholes.set_TextMatrix(r, 6, listmanholes.get_TextMatrix(r, 15).ToSingle3 - listmanholes.get_TextMatrix(r, 4).ToSingle3)
                    End If
                End If
            ElseIf listmanholes.Col = 6 Then ' Calc from Dist from surface
                ' Depth edited: row r's invert becomes ground minus depth, then the slope from r-1
                ' is rebuilt as in the invert branch. Ground is not declared in this method and is
                ' overwritten here with this row's ground level.
                If listmanholes.get_TextMatrix(r, 6) <> "" And
                IsNumeric(listmanholes.get_TextMatrix(r, 6)) And
                listmanholes.get_TextMatrix(r, 15) <> "" And
                IsNumeric(listmanholes.get_TextMatrix(r, 15)) Then
                    listmanholes.set_TextMatrix(r, 6, listmanholes.get_TextMatrix(r, 6))
                    ' if the distance from the rim change the invert level change
                    ' Get the ground level
                    Ground = listmanholes.get_TextMatrix(r, 15) ' get old the ground level
                    distanzaDallaGround = listmanholes.get_TextMatrix(r, 6).ToSingle3
                    '' get the slope
                    If Keepslope Then
                        If CSng(listmanholes.get_TextMatrix(r, 5)) = 0 And
                                                r > 1 And r < maxpiperow Then
                            pendenza = CSng(listmanholes.get_TextMatrix(r, 7)) / 100
                        Else
                            pendenza = CSng(listmanholes.get_TextMatrix(r, 5))
                        End If
                    Else
                        If listmanholes.get_TextMatrix(r, 5) = "" Then
                            pendenza = 0
                        Else
                            pendenza = listmanholes.get_TextMatrix(r, 5).ToSingle3
                        End If
                    End If

                    ' get the invert level
                    pozIniFine = Ground.ToSingle3 - distanzaDallaGround
                    ' Example: ground 102.30 and depth 2.75 give invert 99.55.
                    listmanholes.set_TextMatrix(r, 4, pozIniFine) ' invert level
                    ' get the gradient from r-1 to r
                    If Keepslope Then
                        If CSng(listmanholes.get_TextMatrix(r - 1, 5)) = 0 And
                                                r - 1 > 1 And r - 1 < maxpiperow Then
                            pendenza = CSng(listmanholes.get_TextMatrix(r - 1, 7)) / 100
                        Else
                            pendenza = listmanholes.get_TextMatrix(r - 1, 5).ToSingle3
                        End If
                    Else
                        If listmanholes.get_TextMatrix(r - 1, 5) = "" Then
                            pendenza = 0
                        Else
                            pendenza = listmanholes.get_TextMatrix(r - 1, 5).ToSingle3
                        End If
                    End If
                    ' Upstream start for the r-1 to r segment, found as in the invert branch; an
                    ' empty step counts as 0.
                    pozIniPrevFine = listmanholes.get_TextMatrix(r - 1, 4).ToSingle3 + pendenza
                    progrIniPrevFine = listmanholes.get_TextMatrix(r - 1, 2).ToSingle3
                    progrIniFine = listmanholes.get_TextMatrix(r, 2).ToSingle3
                    ' get the diameter
                    recoverValue = pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)) ' recover 13 column for the diameter
                    If recoverValue = -1 Then recoverValue = 1
                    '''' calcolo la nuova pendenza
                    If (progrIniFine - progrIniPrevFine) = 0 Then GoTo skipDivzeroS3
                    ' get the slope form r-1 to r
                    If pipeType = 0 Then
                        nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine)) * 100

                    Else
                        nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine - recoverValue)) * 100
                    End If
                    listmanholes.set_TextMatrix(r, 7, nuovaPendenza.ToString)
                End If
skipDivzeroS3:
                ' RECHECK FOR NEXT CELL
                If listmanholes.get_TextMatrix(r - 1, 6) = "" And
                    listmanholes.get_TextMatrix(r, 6) <> "" And
                    IsNumeric(listmanholes.get_TextMatrix(r, 6)) Then
                    ' When row r holds the first depth after an empty one above it, CalcRange is
                    ' called from r; startRecalcRow only records r.
                    startRecalcRow = r
                    CalcRange(r)
                End If
                ' recalc the next one
                If r < listmanholes.Rows - 1 Then
                    ' Unlike the invert and step branches, the slope of row r+1 is rebuilt here
                    ' whatever the Keep settings are.
                    If listmanholes.get_TextMatrix(r, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 4)) And
                                listmanholes.get_TextMatrix(r, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 2)) And
                                listmanholes.get_TextMatrix(r + 1, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r + 1, 4)) And
                                listmanholes.get_TextMatrix(r + 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r + 1, 2)) Then
                        ' invert level
                        pozIniFine = CDbl(listmanholes.get_TextMatrix(r + 1, 4))
                        If Keepslope Then
                            If CSng(listmanholes.get_TextMatrix(r, 5)) = 0 And
                                r > 1 And r < maxpiperow Then
                                pendenza = CSng(listmanholes.get_TextMatrix(r, 7)) / 100
                            Else
                                pendenza = CSng(listmanholes.get_TextMatrix(r, 5))
                            End If
                        Else
                            If listmanholes.get_TextMatrix(r, 5) = "" Then
                                pendenza = 0
                            Else
                                pendenza = listmanholes.get_TextMatrix(r, 5).ToSingle3
                            End If
                        End If
                        ' Row r's new invert plus its step becomes the upstream point for the
                        ' slope of row r+1.
                        pozIniPrevFine = listmanholes.get_TextMatrix(r, 4).ToSingle3 + pendenza
                        progrIniPrevFine = listmanholes.get_TextMatrix(r, 2).ToSingle3
                        progrIniFine = listmanholes.get_TextMatrix(r + 1, 2).ToSingle3
                        ' get the diameter
                        recoverValue = pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)) ' recover 13 column for the diameter
                        If recoverValue = -1 Then recoverValue = 1
                        '''' calcolo la nuova pendenza
                        If (progrIniFine - progrIniPrevFine) = 0 Then GoTo skipDivzeroS4
                        If pipeType = 0 Then
                            nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine)) * 100
                        Else
                            nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine - recoverValue)) * 100
                        End If
                        listmanholes.set_TextMatrix(r + 1, 7, nuovaPendenza)
                    End If
                End If
            End If
skipDivzeroS4:
            ' After an invert edit on row 3 or below, rows above r that have no invert are
            ' bridged; the search climbs to the nearest row with both a numeric invert and a
            ' numeric chainage.
            If listmanholes.Col = 4 And listmanholes.get_TextMatrix(r, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 4)) And r - 1 > 1 Then ' adjust slope cadastral

                ' get the previus manholes
                ' search the valid manholes
                Dim r2, prevManhole, breaks As Integer
                ' -1 means no such row was found, and then nothing is bridged.
                prevManhole = -1
                For r2 = r - 1 To 1 Step -1
                    ' verify if break
                    If listmanholes.get_TextMatrix(r2, 4) = "" And listmanholes.get_TextMatrix(r2, 7) <> "" Then
                        breaks = r2
                    End If
                    If listmanholes.get_TextMatrix(r2, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r2, 4)) _
                        And listmanholes.get_TextMatrix(r2, 2) <> "" And
                        IsNumeric(listmanholes.get_TextMatrix(r2, 2)) Then
                        prevManhole = r2
                        Exit For
                    End If
                Next
                ' Runs only when blank rows lie between prevManhole and r, since a direct
                ' neighbour was already handled above. The size from row r's column 13 is used for
                ' every segment in the bridge.
                If prevManhole <> r - 1 And prevManhole <> -1 Then
                    ' recalc the new gradient
                    pozIniFine = listmanholes.get_TextMatrix(r, 4).ToSingle3
                    progrIniFine = listmanholes.get_TextMatrix(r, 2).ToSingle3
                    pendenza = 0
                    ' The Keepslope substitution is skipped when prevManhole is row 1 or
                    ' maxpiperow.
                    If Keepslope And prevManhole <> maxpiperow And prevManhole <> 1 Then
                        If CSng(listmanholes.get_TextMatrix(prevManhole, 5)) = 0 Then
                            pendenza = CSng(listmanholes.get_TextMatrix(prevManhole, 7)) / 100
                        Else
                            pendenza = CSng(listmanholes.get_TextMatrix(prevManhole, 5))
                        End If
                    Else
                        If listmanholes.get_TextMatrix(prevManhole, 5) = "" Then
                            pendenza = 0
                        Else
                            pendenza = listmanholes.get_TextMatrix(prevManhole, 5).ToSingle3
                        End If
                    End If
                    pozIniPrevFine = listmanholes.get_TextMatrix(prevManhole, 4).ToSingle3 + pendenza
                    progrIniPrevFine = listmanholes.get_TextMatrix(prevManhole, 2).ToSingle3
                    recoverValue = pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)) ' recover 13 column for the diameter
                    If recoverValue = -1 Then recoverValue = 1
                    If pipeType = 0 Then
                        ' One slope is computed across the whole span and then applied row by row
                        ' to fill the blank inverts.
                        nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine)) * 100
                    Else
                        nuovaPendenza = ((pozIniFine - pozIniPrevFine) / (progrIniFine - progrIniPrevFine - recoverValue)) * 100
                    End If
                    ' Example with pipeType 0 and zero steps: prevManhole invert 100.00 at
                    ' chainage 0, row r invert 99.40 at chainage 60 give -1 percent; a blank row
                    ' at chainage 20 gets 100.00 - 0.20 = 99.80, and row r gets 99.80 - 0.40 =
                    ' 99.40 again.
                    For r2 = prevManhole + 1 To r
                        ' Each row first receives the span slope; it is replaced below when the
                        ' row has a chainage.
                        listmanholes.set_TextMatrix(r2, 7, nuovaPendenza)
                        ' get the distance from ground level
                        If listmanholes.get_TextMatrix(r2, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r2, 2)) Then
                            progrIniFine = listmanholes.get_TextMatrix(r2, 2).ToSingle3
                            recoverValue = pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)) ' recover 13 column for the diameter
                            If recoverValue = -1 Then recoverValue = 1
                            If pipeType = 0 Then
                                pozIniCorr = nuovaPendenza / 100 * (progrIniFine - progrIniPrevFine) + pozIniPrevFine
                            Else
                                pozIniCorr = nuovaPendenza / 100 * (progrIniFine - progrIniPrevFine - recoverValue) + pozIniPrevFine
                            End If
                            listmanholes.set_TextMatrix(r2, 4, pozIniCorr)
                            recoverValue = pipes.GetManholeSize(listmanholes.get_TextMatrix(r, 13)) ' recover 13 column for the diameter
                            If recoverValue = -1 Then recoverValue = 1
                            If pipeType = 0 Then
                                If (progrIniFine - progrIniPrevFine) <> 0 Then
                                    ' The per-row slope is recomputed from the interpolated invert
                                    ' and the running upstream point, guarded against a zero
                                    ' length.
                                    listmanholes.set_TextMatrix(r2, 7, (((pozIniCorr - pozIniPrevFine) / (progrIniFine - progrIniPrevFine)) * 100).ToString)
                                End If
                            Else
                                If (progrIniFine - progrIniPrevFine - recoverValue) <> 0 Then
                                    listmanholes.set_TextMatrix(r2, 7, (((pozIniCorr - pozIniPrevFine) / (progrIniFine - progrIniPrevFine - recoverValue)) * 100).ToString)
                                End If
                            End If
                            pendenza = 0
                            If Keepslope Then
                                ' Inside the bridge the Keepslope substitution applies to every
                                ' row, without the inner-row test used elsewhere.
                                If CSng(listmanholes.get_TextMatrix(r2, 5)) = 0 Then
                                    pendenza = CSng(listmanholes.get_TextMatrix(r2, 7)) / 100
                                Else
                                    pendenza = CSng(listmanholes.get_TextMatrix(r2, 5))
                                End If
                            Else
                                If listmanholes.get_TextMatrix(r2, 5) = "" Then
                                    pendenza = 0
                                Else
                                    pendenza = listmanholes.get_TextMatrix(r2, 5).ToSingle3
                                End If
                            End If
                            If listmanholes.get_TextMatrix(r2, 4) <> "" And IsNumeric(listmanholes.get_TextMatrix(r2, 4)) And
                            listmanholes.get_TextMatrix(r2, 15) <> "" And IsNumeric(listmanholes.get_TextMatrix(r2, 15)) Then
                                listmanholes.set_TextMatrix(r2, 6, listmanholes.get_TextMatrix(r2, 15).ToSingle3 - listmanholes.get_TextMatrix(r2, 4).ToSingle3)
                            End If
                            ' The next segment starts at this row's invert plus its step, so a
                            ' non-zero step shifts the running upstream point before the next
                            ' interpolated invert.
                            pozIniPrevFine = pozIniCorr + pendenza
                            progrIniPrevFine = listmanholes.get_TextMatrix(r2, 2).ToSingle3
                        End If
                    Next r2
                End If
            End If
        Next r

        ' update vertical
        If listmanholes.row > 0 And IsNumeric(listmanholes.get_TextMatrix(listmanholes.row - 1, 2)) Then
            ' Chainage and spacing are updated only for the current row, not the whole selection,
            ' and only when the row above has a numeric chainage. Spacing edited: chainage becomes
            ' previous chainage plus spacing, e.g. 120 + 35 = 155, and the next row's spacing is
            ' rebuilt, e.g. 190 - 155 = 35.
            If listmanholes.Col = 3 And listmanholes.get_TextMatrix(listmanholes.row, 3) <> "" And IsNumeric(listmanholes.get_TextMatrix(listmanholes.row, 3)) Then ' col interdistance
                listmanholes.set_TextMatrix(listmanholes.row, 3, listmanholes.get_TextMatrix(listmanholes.row, 3))
                listmanholes.set_TextMatrix(listmanholes.row, 2, listmanholes.get_TextMatrix(listmanholes.row - 1, 2).ToSingle3 + listmanholes.get_TextMatrix(listmanholes.row, 3).ToSingle3)
                If listmanholes.row <> listmanholes.Rows - 1 Then
                    r = listmanholes.row + 1
                    If listmanholes.get_TextMatrix(r, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 2)) And
                        listmanholes.get_TextMatrix(r - 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r - 1, 2)) Then
                        listmanholes.set_TextMatrix(r, 3, listmanholes.get_TextMatrix(r, 2).ToSingle3 - listmanholes.get_TextMatrix(r - 1, 2).ToSingle3)
                    End If
                End If
            ElseIf listmanholes.Col = 2 And listmanholes.get_TextMatrix(listmanholes.row, 2) <> "" And
                IsNumeric(listmanholes.get_TextMatrix(listmanholes.row, 2)) And
                IsNumeric(listmanholes.get_TextMatrix(listmanholes.row - 1, 2)) Then
                ' Chainage edited: this row's spacing and the next row's spacing are both rebuilt
                ' from the chainages, so later chainages stay where they are.
                listmanholes.set_TextMatrix(listmanholes.row, 2, listmanholes.get_TextMatrix(listmanholes.row, 2))
                listmanholes.set_TextMatrix(listmanholes.row, 3, listmanholes.get_TextMatrix(listmanholes.row, 2).ToSingle3 - listmanholes.get_TextMatrix(listmanholes.row - 1, 2).ToSingle3)
                If listmanholes.row <> listmanholes.Rows - 1 Then
                    r = listmanholes.row + 1
                    If listmanholes.get_TextMatrix(r, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r, 2)) And
                        listmanholes.get_TextMatrix(r - 1, 2) <> "" And IsNumeric(listmanholes.get_TextMatrix(r - 1, 2)) Then
                        listmanholes.set_TextMatrix(r, 3, listmanholes.get_TextMatrix(r, 2).ToSingle3 - listmanholes.get_TextMatrix(r - 1, 2).ToSingle3)
                    End If
                End If
            End If
        End If
        ' Keep mode: a depth that differs from cellSelectedValue is carried to every later row
        ' that has a depth, e.g. 2.00 raised to 2.30 adds 0.30 to each.
        If ((CurPipeType = 1 And param.KeepDrainage) Or (CurPipeType = 0 And param.Keep)) And cellselect <> Nothing And
            listmanholes.get_TextMatrix(cellselect, 6) <> "" And listmanholes.get_TextMatrix(cellselect, 4) <> "" Then
            If listmanholes.get_TextMatrix(cellselect, 6).ToSingle3 <> cellSelectedValue Then
                If listmanholes.Col = 6 Then ' if change the dist from surface and is the keep drainage keep
                    For r = cellselect To listmanholes.Rows - 2
                        If listmanholes.get_TextMatrix(r + 1, 6) <> "" Then
                            listmanholes.set_TextMatrix(r + 1, 6, listmanholes.get_TextMatrix(r + 1, 6).ToSingle3 + listmanholes.get_TextMatrix(cellselect, 6).ToSingle3 - cellSelectedValue)
                        End If
                    Next r
                    recalc = True
                    ' prevPozDiam keeps the edited row for the RecalcManholes call below, because
                    ' cellselect is cleared here.
                    prevPozDiam = cellselect
                    cellselect = Nothing
                End If
            End If
            ' An invert change is carried the same way: each later non-empty invert moves by the
            ' same amount and its depth is recomputed from ground, e.g. 98.00 lowered to 97.80
            ' lowers every later invert by 0.20.
            If listmanholes.get_TextMatrix(cellselect, 4).ToSingle3 <> cellSelectedValue Then
                If listmanholes.Col = 4 Then ' if Change invert level keepdrainage
                    For r = cellselect To listmanholes.Rows - 2
                        If listmanholes.get_TextMatrix(r + 1, 4) <> "" Then
                            listmanholes.set_TextMatrix(r + 1, 4, listmanholes.get_TextMatrix(r + 1, 4).ToSingle3 + listmanholes.get_TextMatrix(cellselect, 4).ToSingle3 - cellSelectedValue)
                            listmanholes.set_TextMatrix(r + 1, 6, listmanholes.get_TextMatrix(r + 1, 15).ToSingle3 - listmanholes.get_TextMatrix(r + 1, 4).ToSingle3)
                        End If
                    Next r
                End If
            End If
        End If
        ' Runs only after the Keep depth branch set recalc; RecalcManholes starts from the edited
        ' row with arguments 6 and 2.
        If ((CurPipeType = 1 And param.KeepDrainage) Or (CurPipeType = 0 And param.Keep)) And recalc And prevPozDiam <> Nothing Then
            pipes.RecalcManholes(prevPozDiam, listmanholes.Rows, 6, 2, pipes.Currentpipe)
            prevPozDiam = Nothing
        End If
        ' In Keep mode a slope change is not applied locally; RecalcManholes is called from the
        ' edited row with arguments 7 and 0.
        If ((CurPipeType = 1 And param.KeepDrainage) Or (CurPipeType = 0 And param.Keep)) And cellselect <> Nothing And
            listmanholes.get_TextMatrix(cellselect, 7) <> "" Then
            If listmanholes.get_TextMatrix(cellselect, 7).ToSingle3 <> cellSelectedValue Then
                If listmanholes.Col = 7 Then
                    recalc = True
                    prevPozDiam = cellselect
                    cellselect = Nothing
                    pipes.RecalcManholes(prevPozDiam, listmanholes.Rows, 7, 0, pipes.Currentpipe)
                End If
            End If
        End If
        ' Step changed in Keep mode: raising a step by 0.10 lowers every later non-empty depth by
        ' 0.10, then RecalcManholes runs from row 2.
        If listmanholes.Col = 5 Then ' Change cadastral slope
            If ((CurPipeType = 1 And param.KeepDrainage) Or (CurPipeType = 0 And param.Keep)) And cellselect <> Nothing Then
                If listmanholes.get_TextMatrix(cellselect, 5) = "" Then
                    pendenza = 0
                Else
                    pendenza = listmanholes.get_TextMatrix(cellselect, 5).ToSingle3
                End If
                If pendenza <> cellSelectedValue Then
                    For r = cellselect To listmanholes.Rows - 2
                        If listmanholes.get_TextMatrix(r + 1, 6) <> "" Then
                            listmanholes.set_TextMatrix(r + 1, 6, listmanholes.get_TextMatrix(r + 1, 6).ToSingle3 - (pendenza - cellSelectedValue))
                        End If
                    Next r
                    recalc = True
                    prevPozDiam = cellselect
                    cellselect = Nothing
                    pipes.RecalcManholes(2, listmanholes.Rows, 7, 0, pipes.Currentpipe)
                End If
                ' If cellselect still points at the last row, RecalcManholes from row 2 runs as
                ' well.
                If cellselect = listmanholes.Rows - 1 Then
                    cellselect = Nothing
                    pipes.RecalcManholes(2, listmanholes.Rows, 7, 0, pipes.Currentpipe)
                End If
            End If
        End If
        ' Both fields are cleared so the Keep branches only act on values set again before the
        ' next cell is left.
        cellSelectedValue = Nothing
        cellselect = Nothing

        Exit Sub
' Any runtime error above lands here; cells already written stay changed, since nothing is rolled
' back.
err_listmannholes_LeaveCell:
        Err()
    End Sub

#End Region
End Class
