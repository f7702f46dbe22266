' Reads back the polylines the user has edited on the VerEdit layer of the active AutoCAD drawing
' and writes their vertex stations and levels into the manhole grid or the pipe design grid.
' SelectLine2 collects every entity on that layer and turns each polyline's vertices into station
' and drawing-Y pairs. It converts each Y to a level using hfactor and Gmin. It then updates the
' matching grid rows, inserts rows for new stations, or stops with a message when an existing
' manhole station has moved sideways. For the pipe grid it also looks up ground from the design or
' topography surfaces to fill the last column, and CheckBorderStation clamps every station into
' the range 0 to RangeTo before it is matched.
Partial Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    Public Function SelectLine2(ByRef nry As Short, ByVal typePipe As Short, ByVal PipeId As Integer, ByVal RangeTo As Single) As Boolean

        ' PARAM is used here only to pick the language of the warning messages.
        Dim PARAM As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PARAM)
        ' By default the result is failure and nry stays 0, and the early exits below return
        ' exactly these values.
        SelectLine2 = False
        nry = 0
        Dim GrTypes(4) As Short
        Dim GrCodes(4) As Object

        Dim SS1 As Object, z As Single
        Dim SLi As Short
        Dim nrGround As Short, Ground() As Single, vary() As Single, KK As Short, KD As Short, Dif As Double, fix As Short
        Dim gr2 As SDFGrid.SDFlexGrid

        Dim Name1 As String, i As Short, ctr As Single
        Dim p1 As Object, p2 As Object, j As Short, SComb As Short, j2 As Object
        Dim PHor() As Single, PVert() As Single
        Dim ChainAge As List(Of GlobalStructures.PolylineEntity)

        Dim x As Short
        Dim TT As Short
        Dim nrx As Short, SORO As Object, RR2 As Short
        Dim dr As Single
        Dim KH As Single
        Dim SRx As Short, nrTopo As Short
        Dim X1 As Single, SNG As String
        Dim SP As Short
        Dim FoundFirstCorrdinate As Boolean = False
        Dim nr0corrdinates As Short
        Dim isDoubleType As Boolean = False
        '
        GetdatGround(pipesdb, PipeId, nrGround, Ground, vary, SurfacesType.Topography)
        '
        Select Case typePipe
            Case PipeObjType.Manhole
                gr2 = listmanholes
            Case PipeObjType.Pipe
                gr2 = listdesign

        End Select
        '
        '
        ctr = 1.0#
        ' The corner points are placeholders only, because selection mode 5 used below does not
        ' read them.
        Dim pt1() As Object = {0, 0, 0}, pt2() As Double = {0, 0, 0}

        ArrayCopy(pt1, p1)
        ArrayCopy(pt2, p2)

        ' The filter works as paired group codes and values: -4 opens and closes logical groups,
        ' and 8 is the DXF layer-name code. As a result, only entities on layer VerEdit pass.
        Name1 = "VerEdit"
        GrTypes(0) = -4
        GrCodes(0) = "<or"
        GrTypes(1) = -4
        GrCodes(1) = "<and"
        GrTypes(2) = 8
        GrCodes(2) = Name1
        GrTypes(3) = -4
        GrCodes(3) = "and>"
        GrTypes(4) = -4
        GrCodes(4) = "or>"
        ' Gets a selection set in three steps: first the document's active set, then a new set
        ' named currentselectionset, and, if adding fails because that name already exists, the
        ' existing set of that name.
        Try
            SS1 = acadAppPS.ActiveDocument.ActiveSelectionSet
        Catch ex1 As Exception
            Try
                SS1 = acadAppPS.ActiveDocument.SelectionSets.Add("currentselectionset")

            Catch ex2 As Exception

                SS1 = acadAppPS.ActiveDocument.SelectionSets("currentselectionset")
            End Try
        End Try
        ' Cleared so that entities from an earlier call do not mix with this selection.
        SS1.Clear()


        ' Mode 5 selects every entity in the drawing that passes the VerEdit layer filter.
        SS1.Select(5, p1, p2, GrTypes, GrCodes)
        SS1 = acadAppPS.ActiveDocument.ActiveSelectionSet
        ' dr is the offset added to every converted Y, and with ctr fixed at 1 it equals Gmin.
        dr = Gmin * ctr

        If typePipe = PipeObjType.Pipe Then
            ' The pipe grid needs at least one data row under the header before rows can be
            ' addressed or inserted.
            If gr2.Rows = 1 Then gr2.Rows = 2
            gr2.row = 1
        End If
        TT = 1

        ' When acadVersion is false, nothing is read from the drawing and the function returns
        ' False.
        If acadVersion Then
            SLi = -1

            SLi = SS1.count - 1
            ' An empty selection exits with False before GetDropAndRadiusFromDBforExistStations is
            ' reached.
            If SLi >= 0 Then
                ' The first entity's length is only checked for NaN, and a NaN length aborts the
                ' whole read.
                Dif = SS1.Item(0).Length : If Double.IsNaN(Dif) Then Return False
                If typePipe = PipeObjType.Pipe Then
                    ' For pipes the surfaces are reloaded for the pipeline chosen in
                    ' cmbPipelineName. Design points go into PHor/PVert with count SRx, and
                    ' topography replaces the Ground/vary data loaded earlier for PipeId.
                    SP = GetpipesID(pipesdb, cmbPipelineName.Text, False)
                    '
                    GetdatGround(pipesdb, SP, SRx, PHor, PVert, SurfacesType.Design)
                    GetdatGround(pipesdb, SP, nrTopo, Ground, vary, SurfacesType.Topography)
                Else

                End If

            Else
                Exit Function
            End If
            TT = 1
            '
            For j = 0 To SLi
                ' This is set for each entity processed, so the result is True as soon as at least
                ' one selected entity has been read.
                FoundFirstCorrdinate = True
                j2 = SS1.Item(j)
                SORO = j2.coordinates
                x = 0
                RR2 = 1
                ' KD is the stride through the flat coordinate array: 2D and 3D heavy polylines
                ' give x,y,z triples, while lightweight polylines give x,y pairs.
                Select Case UCase(SS1(j).EntityName)
                    Case UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE")
                        KD = 3

                    Case UCase("ACDBPOLYLINE")
                        KD = 2

                End Select
                If SORO.length > 0 Then

                    ' Each vertex becomes a PolylineEntity whose X is used as the station and
                    ' whose Y is the drawing height. For example, a lightweight polyline with
                    ' coordinates 0,50,20,55 gives the pairs (0,50) and (20,55).
                    ChainAge = New List(Of GlobalStructures.PolylineEntity)
                    '
                    For i = 0 To SORO.length - 1 Step KD
                        ChainAge.Add(New GlobalStructures.PolylineEntity With {.X = SORO(i), .Y = SORO(i + 1)})
                    Next
                End If
                Select Case typePipe
                    Case PipeObjType.Manhole
                        ' SComb counts manhole rows with a numeric station in column 2. Comparing
                        ' it with the vertex count chooses between a one-to-one update and
                        ' matching by station.
                        SComb = 0
                        For i = 1 To gr2.Rows - 1
                            'count the manholes with X coordinate
                            If gr2.TextMatrix(i, 2) <> "" AndAlso IsNumeric(gr2.TextMatrix(i, 2)) Then SComb = SComb + 1
                        Next
                        ' When the counts are equal, vertex i is paired with data row i+1, so the
                        ' vertex order must follow the row order.
                        If SComb = ChainAge.Count Then
                            '
                            For i = 0 To gr2.Rows - 2
                                '
                                If gr2.TextMatrix(i + 1, 2) <> "" AndAlso Math.Abs(gr2.TextMatrix(i + 1, 2).ToSingle() - ChainAge(i).X) > 0.01 Then
                                    MsgBox(convertstring("AlreVan supports vertical shift of existing manhole only. Horizontally moved manhole will remain in place.This project is used by another user!", PARAM.lang), MsgBoxStyle.Information, AppVerName) : Return False
                                End If
                            Next
                            For i = 0 To gr2.Rows - 2
                                If gr2.TextMatrix(i + 1, 2) <> "" Then
                                    z = CheckBorderStation(ChainAge(i).X, RangeTo)
                                    ' The level comes from the drawing Y. For example, Y 50 with
                                    ' hfactor 10 and Gmin 100 gives 105, which is written to
                                    ' column 4 through makeC2.
                                    KH = ChainAge(i).Y / hfactor + dr
                                    '
                                    If gr2.TextMatrix(i + 1, 2) <> "" Then

                                        gr2.TextMatrix(i + 1, 4) = makeC2(KH)
                                    End If
                                    '
                                End If
                            Next

                            FoundFirstCorrdinate = True
                        ElseIf ChainAge.Count > SComb Then

                            ' With more vertices than manholes, every existing station must match
                            ' some vertex within 0.01, while rows with a blank station pass
                            ' automatically. The extra vertices become new manholes.
                            For i = 1 To gr2.Rows - 1
                                isDoubleType = (gr2.TextMatrix(i, 2) = "")

                                For KK = 0 To ChainAge.Count - 1

                                    If gr2.TextMatrix(i, 2) <> "" AndAlso Math.Abs(gr2.TextMatrix(i, 2).ToSingle() - ChainAge(KK).X) < 0.01 Then
                                        isDoubleType = True
                                        Exit For
                                    End If

                                Next
                                If isDoubleType = False Then
                                    MsgBox(convertstring("AlreVan supports vertical shift of existing manhole only. Horizontally moved manhole will remain in place.This project is used by another user!", PARAM.lang), MsgBoxStyle.Information, AppVerName) : Return False
                                End If
                            Next
                            ' The scan restarts at row 1 for every vertex, because nr0corrdinates
                            ' is never advanced.
                            nr0corrdinates = 1

                            For KK = 0 To ChainAge.Count - 1
                                z = CheckBorderStation(ChainAge(KK).X, RangeTo)

                                ' The first row whose station (or the next row's station) matches
                                ' z within 0.01 gets the station, the distance from the previous
                                ' row (0 on row 1) and the level. If there is no match and z lies
                                ' strictly between rows i and i+1, a row is inserted after i. For
                                ' example, rows at 0 and 50 with a vertex at 20 insert a row with
                                ' station 20 and distance 20.
                                For i = nr0corrdinates To gr2.Rows - 2
                                    If gr2.TextMatrix(i, 2) <> "" Then
                                        KH = ChainAge(KK).Y / hfactor + dr
                                        If Math.Abs(gr2.TextMatrix(i, 2).ToSingle() - z) < 0.01 Then
                                            gr2.TextMatrix(i, 2) = makeC2(z)
                                            If i = 1 Then
                                                gr2.TextMatrix(i, 3) = 0.0#
                                            Else
                                                gr2.TextMatrix(i, 3) = makeC2(gr2.TextMatrix(i, 2).ToSingle() - gr2.TextMatrix(i - 1, 2).ToSingle())
                                            End If
                                            gr2.TextMatrix(i, 4) = makeC2(KH)
                                            gr2.col = 4 : gr2.row = i
                                            gr2.row = i + 1
                                            Exit For
                                        ElseIf Math.Abs(gr2.TextMatrix(i + 1, 2).ToSingle() - z) < 0.01 Then
                                            gr2.TextMatrix(i + 1, 2) = makeC2(z)
                                            If i = 1 Then
                                                gr2.TextMatrix(i + 1, 3) = makeC2(gr2.TextMatrix(i + 1, 2).ToSingle() - gr2.TextMatrix(i, 2).ToSingle())
                                            Else
                                                gr2.TextMatrix(i + 1, 3) = makeC2(gr2.TextMatrix(i + 1, 2).ToSingle() - gr2.TextMatrix(i, 2).ToSingle())
                                            End If
                                            gr2.TextMatrix(i + 1, 4) = makeC2(KH)
                                            gr2.col = 4 : gr2.row = i
                                            gr2.row = i + 1
                                            Exit For
                                        ElseIf z > gr2.TextMatrix(i, 2).ToSingle() And z < gr2.TextMatrix(i + 1, 2).ToSingle() Then
                                            ' AddItem shifts the later rows down, so the scans for
                                            ' later vertices see the inserted row and compare
                                            ' against it.
                                            gr2.AddItem("", i + 1)
                                            gr2.TextMatrix(i + 1, 2) = makeC2(z)
                                            gr2.TextMatrix(i + 1, 3) = makeC2(gr2.TextMatrix(i + 1, 2).ToSingle() - gr2.TextMatrix(i, 2).ToSingle())
                                            gr2.TextMatrix(i + 1, 4) = makeC2(KH)
                                            gr2.col = 4 : gr2.row = i
                                            gr2.row = i + 2
                                            Exit For
                                        End If

                                    End If
                                Next

                            Next
                        ElseIf ChainAge.Count < SComb Then

                            ' With fewer vertices than manholes, only rows hit by a vertex are
                            ' updated or added. No sideways-move check is made, and rows without a
                            ' vertex keep their values.
                            nr0corrdinates = 1

                            For KK = 0 To ChainAge.Count - 1
                                z = CheckBorderStation(ChainAge(KK).X, RangeTo)
                                For i = nr0corrdinates To gr2.Rows - 2
                                    If gr2.TextMatrix(i, 2) <> "" Then
                                        KH = ChainAge(KK).Y / hfactor + dr
                                        If Math.Abs(gr2.TextMatrix(i, 2).ToSingle() - z) < 0.01 Then
                                            gr2.TextMatrix(i, 2) = makeC2(z)
                                            If i = 1 Then
                                                gr2.TextMatrix(i, 3) = 0.0#
                                            Else
                                                gr2.TextMatrix(i, 3) = makeC2(gr2.TextMatrix(i, 2).ToSingle() - gr2.TextMatrix(i - 1, 2).ToSingle())
                                            End If
                                            gr2.TextMatrix(i, 4) = makeC2(KH)
                                            gr2.col = 4 : gr2.row = i
                                            gr2.row = i + 1
                                            Exit For
                                        ElseIf Math.Abs(gr2.TextMatrix(i + 1, 2).ToSingle() - z) < 0.01 Then
                                            gr2.TextMatrix(i + 1, 2) = makeC2(z)
                                            If i = 1 Then
                                                gr2.TextMatrix(i + 1, 3) = makeC2(gr2.TextMatrix(i + 1, 2).ToSingle() - gr2.TextMatrix(i, 2).ToSingle())
                                            Else
                                                gr2.TextMatrix(i + 1, 3) = makeC2(gr2.TextMatrix(i + 1, 2).ToSingle() - gr2.TextMatrix(i, 2).ToSingle())
                                            End If
                                            gr2.TextMatrix(i + 1, 4) = makeC2(KH)
                                            gr2.col = 4 : gr2.row = i
                                            gr2.row = i + 1
                                            Exit For
                                        ElseIf z > gr2.TextMatrix(i, 2).ToSingle() And z < gr2.TextMatrix(i + 1, 2).ToSingle() Then
                                            gr2.AddItem("", i + 1)
                                            gr2.TextMatrix(i + 1, 2) = makeC2(z)
                                            gr2.TextMatrix(i + 1, 3) = makeC2(gr2.TextMatrix(i + 1, 2).ToSingle() - gr2.TextMatrix(i, 2).ToSingle())
                                            gr2.TextMatrix(i + 1, 4) = makeC2(KH)
                                            gr2.col = 4 : gr2.row = i
                                            gr2.row = i + 2
                                            Exit For
                                        End If

                                    End If
                                Next
                            Next
                        End If


                    Case PipeObjType.Pipe
                        ' In the pipe grid, column 1 receives the station, column 2 the distance
                        ' to the previous row, column 3 the level and column 4 ground minus level.
                        ' The count here still reads column 2.
                        SComb = 0

                        For i = 1 To gr2.Rows - 1

                            If gr2.TextMatrix(i, 2) <> "" AndAlso IsNumeric(gr2.TextMatrix(i, 2)) Then SComb = SComb + 1
                        Next
                        '
                        If SComb = ChainAge.Count Then
                            '
                            For i = 0 To gr2.Rows - 2
                                If gr2.TextMatrix(i + 1, 2) <> "" Then
                                    ' When the counts are equal, vertex i again maps to data row
                                    ' i+1, and rows with a blank column 1 are skipped.
                                    z = CheckBorderStation(ChainAge(i).X, RangeTo)
                                    KH = ChainAge(i).Y / hfactor + dr

                                    If gr2.TextMatrix(i + 1, 1) <> "" Then

                                        gr2.TextMatrix(i + 1, 1) = makeC2(z)
                                        gr2.TextMatrix(i + 1, 2) = makeC2(gr2.TextMatrix(i + 1, 1).ToSingle() - gr2.TextMatrix(i, 1).ToSingle())
                                        gr2.TextMatrix(i + 1, 3) = makeC2(KH)

                                        ' CalcGround gives the first ground value. If a design
                                        ' surface exists and z is not beyond its last point
                                        ' PHor(SRx), the design surface is passed to OnLong, with
                                        ' topography used instead when X1 then is 0 or less.
                                        ' Otherwise topography is used whenever it has points.
                                        X1 = CalcGround(SP, z)
                                        If SRx > 0 And z <= PHor(SRx) Then
                                            Call OnLong(PHor, PVert, SRx, z, X1)
                                            If X1 <= 0 Then
                                                If z > Ground(nrTopo) Then
                                                    ' Past the last topography point, the station is
                                                    ' pulled back by 0.01 for the lookup only, since the
                                                    ' station cell has already been written.
                                                    z = z - 0.01 : Call OnLong(Ground, vary, nrTopo, z, X1)
                                                Else
                                                    Call OnLong(Ground, vary, nrTopo, z, X1)
                                                End If
                                            End If

                                        Else
                                            If nrTopo > 0 Then Call OnLong(Ground, vary, nrTopo, z, X1)
                                        End If


                                        ' Column 4 is ground minus level. For example, ground
                                        ' 104.5 and level 103 give 1.5, formatted through makeC.
                                        gr2.TextMatrix(i + 1, 4) = makeC(X1 - gr2.TextMatrix(i + 1, 3))


                                    End If


                                End If
                            Next
                            gr2.col = 4 : gr2.col = 6
                            FoundFirstCorrdinate = True
                        Else


                            ' When the counts differ, each vertex is matched against rows 1 to
                            ' Rows-2. A match within 0.01 updates that row in place. Otherwise,
                            ' fix records the row after which the station falls, with more than
                            ' 0.01 clearance on both sides.
                            nr0corrdinates = 1

                            For KK = 0 To ChainAge.Count - 1
                                z = CheckBorderStation(ChainAge(KK).X, RangeTo)
                                KH = ChainAge(KK).Y / hfactor + dr
                                fix = 0
                                For i = 1 To gr2.Rows - 2

                                    If Math.Abs(gr2.TextMatrix(i, 1).ToSingle() - z) < 0.01 Then
                                        gr2.TextMatrix(i, 1) = makeC2(z)
                                        If i = 1 Then
                                            gr2.TextMatrix(i, 2) = 0.0#
                                        Else
                                            gr2.TextMatrix(i, 2) = makeC2(gr2.TextMatrix(i, 1).ToSingle() - gr2.TextMatrix(i - 1, 1).ToSingle())
                                        End If

                                        gr2.TextMatrix(i, 3) = makeC2(KH)

                                        X1 = CalcGround(SP, z)
                                        If SRx > 0 And z <= PHor(SRx) Then
                                            Call OnLong(PHor, PVert, SRx, z, X1)
                                            If X1 <= 0 Then
                                                If z > Ground(nrTopo) Then
                                                    z = z - 0.01 : Call OnLong(Ground, vary, nrTopo, z, X1)
                                                Else
                                                    Call OnLong(Ground, vary, nrTopo, z, X1)
                                                End If
                                            End If

                                        Else
                                            If nrTopo > 0 Then Call OnLong(Ground, vary, nrTopo, z, X1)
                                        End If
                                        gr2.TextMatrix(i, 4) = makeC(X1 - gr2.TextMatrix(i, 3))


                                        Exit For
                                    ElseIf (z - gr2.TextMatrix(i, 1).ToSingle() > 0.01) And (gr2.TextMatrix(i + 1, 1).ToSingle() - z > 0.01) Then
                                        fix = i

                                        Exit For
                                    End If

                                Next
                                ' fix stays 0 when the station matched a row or fell in no gap,
                                ' and in that case nothing is inserted.
                                If fix > 0 Then

                                    gr2.AddItem("", fix + 1)

                                    gr2.TextMatrix(fix + 1, 1) = makeC2(z)
                                    ' i still equals fix here because the scan exited at that row.
                                    ' So row i is the row before the gap and row i+1 is the newly
                                    ' inserted row.
                                    gr2.TextMatrix(fix + 1, 2) = makeC2(gr2.TextMatrix(i + 1, 1).ToSingle() - gr2.TextMatrix(i, 1).ToSingle())
                                    gr2.TextMatrix(fix + 1, 3) = makeC2(KH)
                                    X1 = CalcGround(SP, z)
                                    If SRx > 0 And z <= PHor(SRx) Then
                                        Call OnLong(PHor, PVert, SRx, z, X1)
                                        If X1 <= 0 Then
                                            If z > Ground(nrTopo) Then
                                                z = z - 0.01 : Call OnLong(Ground, vary, nrTopo, z, X1)
                                            Else
                                                Call OnLong(Ground, vary, nrTopo, z, X1)
                                            End If
                                        End If

                                    Else
                                        If nrTopo > 0 Then Call OnLong(Ground, vary, nrTopo, z, X1)

                                    End If
                                    ' Row i+1 is the inserted row, so its column 4 gets ground
                                    ' minus the level that was just written.
                                    gr2.TextMatrix(i + 1, 4) = makeC(X1 - gr2.TextMatrix(i + 1, 3))

                                End If
                            Next
                            gr2.row = 2 : gr2.col = 2
                            gr2.col = 4

                        End If
                End Select
                ' After each entity the selection covers every data row in column 4, and the
                ' grid's LeaveCell handler is called directly so that its processing runs over the
                ' edited rows.
                gr2.col = 4
                gr2.row = 1
                gr2.RowSel = gr2.Rows - 1

                Select Case typePipe
                    Case PipeObjType.Manhole
                        listmanholes_LeaveCell(listmanholes, New System.EventArgs)
                    Case PipeObjType.Pipe
                        listdesign_LeaveCell(listdesign, New System.EventArgs)
                End Select

            Next j
            ' nry returns the final row count of the grid, including header row 0.
            nry = gr2.Rows
            '
        End If


        ' Runs once after all entities have been applied, on the same grid with the given PipeId,
        ' and also when acadVersion is false.
        GetDropAndRadiusFromDBforExistStations(gr2, PipeId)

        gr2.col = 0


        ' True only if at least one selected entity went through the loop without an early return.
        SelectLine2 = FoundFirstCorrdinate

    End Function

    ''' <summary>
    ''' Clamps a station into the range 0 to rangeTo, and a rangeTo of 0 or less sets no upper
    ''' limit. For example, -3 gives 0, 120 with rangeTo 100 gives 100, and 40 stays 40.
    ''' </summary>
    Private Function CheckBorderStation(ByVal coorX As Single, ByVal rangeTo As Single) As Single
        Try
            If coorX < 0 Then
                Return 0
            ElseIf rangeTo > 0 AndAlso coorX > rangeTo Then
                Return rangeTo
            End If
            Return coorX
        Catch
        End Try
    End Function
End Class
