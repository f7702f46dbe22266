' Copies the choices on the two road option pages, pageOptionsRoadsHorizontal and
' pageOptionsRoads, into a GeneralParameters.Parameters structure and into the current road's row
' of the roadslist table. The parameters are read once at the start, changed field by field, and
' written back once near the end, so any field the code leaves alone keeps its stored value. The
' per-road table edits and the redraw of RoadSection happen between those two steps, and the
' redraw only runs when LoadSection is set. An error handler clears each error and resumes with
' the next statement, so a failed conversion or database call skips only that step.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports log4net

Partial Public Class Options
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in a fixed order: read parameters, copy horizontal-page settings, copy road-page
    ''' settings, edit the roadslist row, redraw sections, write parameters, then close the road
    ''' options page.
    ''' </summary>
    Private Sub Save_Status_Roads()
        Dim i As Object
        Dim g As Object
        On Error GoTo errh
        Dim Params As GeneralParameters.Parameters
        ' Params must be filled from the stored values before any field is changed, because
        ' writeparameters later saves the whole structure, including fields this method never
        ' touches.
        GlobalParams.generalParam.readparameters(Params)
        Dim blnapply As Boolean = True

        Dim Ret As Short


        Dim RoadNum As Short
        ' RoadNum is one-based, so the scale slot below works out to RoadsLayer + CurrentRoad *
        ' Rod_Lr. For example, with CurrentRoad 2 and Rod_Lr 5, RoadNum is 3 and the offset is 15
        ' - 5 = 10.
        RoadNum = ROADS.CurrentRoad + 1
        ' A list with nothing selected (-1) leaves the layer's scale slot as it was, but ScaTA on
        ' the next line still receives -1.
        If pageOptionsRoadsHorizontal.ScalesRoads.SelectedIndex <> -1 Then
            layersScaleIndex(RoadsLayer + ((RoadNum * Rod_Lr) - Rod_Lr)) = pageOptionsRoadsHorizontal.ScalesRoads.SelectedIndex
        End If
        Params.ScaTA = pageOptionsRoadsHorizontal.ScalesRoads.SelectedIndex
        ROADS.IPCount = CShort((ROADS.PortVal(pageOptionsRoadsHorizontal.countbox.Text)))

        ' blnapply is always True here, so Case blnapply acts as Case True. An unchecked box
        ' stores 1 and a checked box stores 0.
        Select Case pageOptionsRoadsHorizontal.gunits.Checked
            Case False
                Params.gunits = 1
            Case blnapply
                Params.gunits = 0
        End Select

        Dim rs1 As DAO.Recordset
        ' For horizontal roads, the row is found by the road name that RoadNames maps from the
        ' selected text. Single quotes in the name are doubled so the SQL string literal stays
        ' intact, and then the start number from IPStart is saved in Ipnum.
        If RoadHoriz = True Then
            rs1 = ROADS.db.OpenRecordset("select  * from roadslist WHERE roadname='" & Replace(Trim(ROADS.RoadNames((center.Roadselect.Text))), "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            rs1.Edit()
            rs1.Fields("Ipnum").Value = ROADS.PortVal(pageOptionsRoadsHorizontal.IPStart.Text)
            rs1.Update()
            rs1.Close()
            rs1 = Nothing
        End If

        If pageOptionsRoadsHorizontal.XY.SelectedIndex <> -1 Then
            Params.XyFlag = CShort(pageOptionsRoadsHorizontal.XY.SelectedIndex)
        End If
        ' A segment length that converts to zero is replaced with 1, so a zero length is never
        ' stored. Any other text is stored as a Single.
        If pageOptionsRoadsHorizontal.SegmentLen.Text = 0 Then
            Params.SegmentsLenght = 1
        Else
            Params.SegmentsLenght = CSng(pageOptionsRoadsHorizontal.SegmentLen.Text)
        End If
        ' The mapping is inverted: a checked box stores 0 and an unchecked box stores 1. The stat
        ' loop further down does the same.
        If pageOptionsRoadsHorizontal.Comb.CheckState = System.Windows.Forms.CheckState.Checked Then
            Params.ShowSlopes = 0
        Else
            Params.ShowSlopes = 1
        End If

        Params.ShowCenSlopes = pageOptionsRoadsHorizontal.CENT.CheckState

        Params.D2 = pageOptionsRoadsHorizontal.D2.Checked
        Params.D3 = pageOptionsRoadsHorizontal.D3.Checked
        Params.MaxPickDist = CShort(pageOptionsRoadsHorizontal.maxdist.Text)

        If pageOptionsRoadsHorizontal.opbClothoid.Checked = True Then
            Params.Transition = 1
        ElseIf pageOptionsRoadsHorizontal.opbTrueLength.Checked = True Then
            Params.Transition = 2
        Else
            Params.Transition = 3
        End If
        Params.DispTan = pageOptionsRoadsHorizontal.Display.CheckState
        ' start1 is saved only when the open project path matches AppPath & "\prototype", compared
        ' case-insensitively.
        If UCase(trueproject) = UCase(AppPath & "\prototype") Then
            Params.start1 = ROADS.PortVal(pageOptionsRoadsHorizontal.IPStart.Text)
        End If
        If pageOptionsRoadsHorizontal.Vir.Checked = True Then
            Params.Vir = 1
        Else
            Params.Vir = 0
        End If

        ' Check1 items 1 through 7 map to stat(1) through stat(7). Checked stores 0 and unchecked
        ' stores 1.
        For g = 1 To 7
            If pageOptionsRoadsHorizontal.Check1(g).CheckState = System.Windows.Forms.CheckState.Checked Then
                Params.stat(g) = 0
            Else
                Params.stat(g) = 1
            End If
        Next g

        For g = 1 To 7
            If pageOptionsRoadsHorizontal.Check1(g).CheckState = System.Windows.Forms.CheckState.Checked Then
                Params.stat(g) = 0
            Else
                Params.stat(g) = 1
            End If
        Next g
        Params.IPBlockMOde = pageOptionsRoadsHorizontal.BlockM.Checked
        Params.ShowOnlyCoor = pageOptionsRoadsHorizontal.Only1.Checked
        Params.OutSideLayout = pageOptionsRoadsHorizontal.Outside.Checked
        checker(43) = 0
        If pageOptionsRoadsHorizontal.rbRoadTextPosVar.Checked Then
            Params.RoadTextPos = 0
        ElseIf pageOptionsRoadsHorizontal.rbRoadTextPosR.Checked Then
            Params.RoadTextPos = 1
        ElseIf pageOptionsRoadsHorizontal.rbRoadTextPosL.Checked Then
            Params.RoadTextPos = -1
        End If
        ' Any non-zero CheckState, whether Checked or Indeterminate, counts as enabled.
        Params.Road_Culverts_Watershed = Not (pageOptionsRoadsHorizontal.culv.CheckState = 0)
        Params.Road_culv_width = pageOptionsRoadsHorizontal.Road_culv_width.Text
        ' The list indices are not consecutive. List1 items 0, 3 and 7 and List2 items 0 and 5 are
        ' never read into a SectR field.
        Params.SectR1 = pageOptionsRoads.List1.GetItemChecked(1)
        Params.SectR2 = pageOptionsRoads.List1.GetItemChecked(2)
        Params.SectR3 = pageOptionsRoads.List1.GetItemChecked(4)
        Params.SectR4 = pageOptionsRoads.List1.GetItemChecked(5)
        Params.SectR5 = pageOptionsRoads.List1.GetItemChecked(6)
        Params.SectR6 = pageOptionsRoads.List1.GetItemChecked(8)
        Params.SectR7 = pageOptionsRoads.List1.GetItemChecked(9)
        Params.SectR8 = pageOptionsRoads.List1.GetItemChecked(10)
        Params.SectR9 = pageOptionsRoads.List2.GetItemChecked(1)
        Params.SectR10 = pageOptionsRoads.List2.GetItemChecked(2)
        Params.SectR11 = pageOptionsRoads.List2.GetItemChecked(3)
        Params.SectR111 = pageOptionsRoads.List2.GetItemChecked(4)
        Params.SectR12 = pageOptionsRoads.List2.GetItemChecked(6)
        Params.SectR13 = pageOptionsRoads.List2.GetItemChecked(7)
        Params.SectR14 = pageOptionsRoads.List2.GetItemChecked(8)
        Params.SectR141 = pageOptionsRoads.List2.GetItemChecked(9)
        If pageOptionsRoads.Acc3.Checked = True Then
            Params.ACCUR = 1
        Else
            Params.ACCUR = 0
        End If
        If pageOptionsRoads.Vertical1.Checked Then
            Params.Horz11 = 1
        Else
            Params.Horz11 = 0
        End If
        If pageOptionsRoads.Exi.Checked Then
            Params.RptStructure = 1
        ElseIf pageOptionsRoads.Struc.Checked Then
            Params.RptStructure = 2
        ElseIf pageOptionsRoads.Estruc.Checked Then
            Params.RptStructure = 3
        End If
        ' This is inverted: checking Cmbsub turns roadsublayers off.
        If pageOptionsRoads.Cmbsub.CheckState = System.Windows.Forms.CheckState.Checked Then
            Params.roadsublayers = False
        Else
            Params.roadsublayers = True
        End If
        If pageOptionsRoads.addto.Checked Then
            Params.sublayersadd = 0
        Else
            Params.sublayersadd = 1
        End If

        If pageOptionsRoadsHorizontal.CutFillZone.CheckState = System.Windows.Forms.CheckState.Checked Then
            Params.RoadHorizontalCutFillDisplay = True
        Else
            Params.RoadHorizontalCutFillDisplay = False
        End If

        ' For an existing layer, the code searches AllLayers 0 to 10 for the first name equal to
        ' the selected strip-layer item. If none matches, numLayerExist keeps its earlier value.
        ' The design option passes -1 to UpdateStripDepth and resets numLayerExist to -1 to match.
        If pageOptionsRoads.ExistLayer.Checked = True Then
            For i = 0 To 10
                If AllLayers(i).LayerName = VB6.GetItemString(pageOptionsRoads.cmbLayerStrip, pageOptionsRoads.cmbLayerStrip.SelectedIndex) Then Sdepth.numLayerExist = i : Exit For
            Next i
            Params.StrippingDesOrExist = 1
            RoadSectLayers.UpdateStripDepth(Sdepth.Cdepth, Sdepth.Fdepth, Sdepth.numLayerExist)
        ElseIf pageOptionsRoads.DesinOp.Checked = True Then
            Params.StrippingDesOrExist = 0
            RoadSectLayers.UpdateStripDepth(Sdepth.Cdepth, Sdepth.Fdepth, -1)
            Sdepth.numLayerExist = -1
        End If

        ' SaveSelectLayers on the page runs before the remaining page values are read.
        pageOptionsRoads.SaveSelectLayers()
        Params.dx = ROADS.PortVal(pageOptionsRoads.Interval20.Text)
        Params.Prtial1 = pageOptionsRoads.Part1.CheckState
        Params.DiplayEntire = pageOptionsRoads.DisplayAllData.CheckState
        Params.VerDH = pageOptionsRoads.AddCutFill.CheckState
        If pageOptionsRoads.Kfactor.Checked = True Then
            Params.Kfactor = 1
        ElseIf pageOptionsRoads.mfactor.Checked = True Then
            Params.Kfactor = 2
        Else
            Params.Kfactor = 0
        End If
        If pageOptionsRoads.opscaF1.Checked = True Then
            Params.SlopeFormatVer = 0
        ElseIf pageOptionsRoads.opscaF2.Checked = True Then
            Params.SlopeFormatVer = 1
        ElseIf pageOptionsRoads.OpscaF4.Checked = True Then
            Params.SlopeFormatVer = 3
        Else
            Params.SlopeFormatVer = 2
        End If
        ' A range that converts to 0 falls back to 20.
        If CShort(MyCsng(pageOptionsRoads.rtxtRangeSR.Text)) <> 0 Then
            Params.RangeForNearbyRoads = CShort(MyCsng(pageOptionsRoads.rtxtRangeSR.Text))
        Else
            Params.RangeForNearbyRoads = 20
        End If
        ' The two boxes give three states: 0 when the nearby-roads box is off, 1 when it is on
        ' without elevation, and 2 when it is on with elevation. An Indeterminate state matches
        ' none of these, and the stored value stays unchanged.
        If pageOptionsRoads.optSRoads.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Params.ShowNearbyRoadsVer = 0
        ElseIf pageOptionsRoads.optSRoads.CheckState = System.Windows.Forms.CheckState.Checked And pageOptionsRoads.optSREvelavion.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Params.ShowNearbyRoadsVer = 1
        ElseIf (pageOptionsRoads.optSRoads.CheckState = System.Windows.Forms.CheckState.Checked And pageOptionsRoads.optSREvelavion.CheckState = System.Windows.Forms.CheckState.Checked) Then
            Params.ShowNearbyRoadsVer = 2
        End If
        ' OffElevPrecision is assigned from three different buttons in turn. The opt2CS assignment
        ' further down runs last, so it decides the value that gets saved.
        If pageOptionsRoads.opt2Ver.Checked Then
            Params.OffElevPrecision = 0
        Else
            Params.OffElevPrecision = 1
        End If
        If pageOptionsRoadsHorizontal.opt2Horiz.Checked Then
            Params.OffElevPrecision = 0
        Else
            Params.OffElevPrecision = 1
        End If

        ' The gas index, edge and angle settings are saved only when GlobalGas is 1. Otherwise the
        ' values read at the start are kept.
        If GlobalGas = 1 Then
            Params.GasE = CShort((ROADS.PortVal(pageOptionsRoads.GasIndexE.Text)))
            Params.GasC = CShort((ROADS.PortVal(pageOptionsRoads.GasIndexC.Text)))
            Params.GasH = CShort((ROADS.PortVal(pageOptionsRoads.GasIndexH.Text)))
            If pageOptionsRoads.chbGasShowEdges.CheckState = System.Windows.Forms.CheckState.Checked Then
                Params.GasShowEdges = True
            Else
                Params.GasShowEdges = False
            End If
            If pageOptionsRoads.OptMinute.Checked Then
                Params.GasPrecision = 0
            Else
                Params.GasPrecision = 1
            End If
            If pageOptionsRoads.OptAbove.Checked Then
                Params.GasAngle = 0
            Else
                Params.GasAngle = 1
            End If
        End If

        ' Indices 0, 1 and 2 map to 8, 10 and 12. Any other index, including -1 for no selection,
        ' leaves MaxSlopeRuler unchanged.
        Select Case pageOptionsRoads.MaxSlope.SelectedIndex
            Case 0
                Params.MaxSlopeRuler = 8
            Case 1
                Params.MaxSlopeRuler = 10
            Case 2
                Params.MaxSlopeRuler = 12
        End Select
        If pageOptionsRoads.ScalesRoadsCoor.SelectedIndex <> -1 Then
            layersScaleIndex(RoadsLayer + ((RoadNum * Rod_Lr) - Rod_Lr)) = pageOptionsRoads.ScalesRoadsCoor.SelectedIndex
        End If
        Params.ScaCCopm = pageOptionsRoads.ScalesRoadsCoor.SelectedIndex
        Out5 = 5
        Dim Name As String
        ' When no road name comes back, the whole block of roadslist edits and section redraws
        ' below is skipped, and only the format and scale settings are saved.
        Name = ROADS.RoadUserName("")
        If pageOptionsRoads.opt2CS.Checked Then
            Params.OffElevPrecision = 0
        Else
            Params.OffElevPrecision = 1
        End If
        If Name <> "" Then
            If pageOptionsRoads.chbDevoteExist.CheckState = System.Windows.Forms.CheckState.Checked Then
                Params.DevoteExist = True
                DevoteEXI = True
            Else
                Params.DevoteExist = False
                DevoteEXI = False
            End If

            'Cross Sections show layers
            If pageOptionsRoads.ckShowLayers.CheckState Then
                Params.ShowLayers = 1
            Else
                Params.ShowLayers = 0
            End If

            'Road Section Minimum Interval Between Offsets
            Params.MinIntervalOffset = Val(pageOptionsRoads.txtMinIntervalOffset.Text)

            'Road Section Add Earth W. to Fill W.
            Params.SectEW = pageOptionsRoads.ckbAddEarth.CheckState
            ' The table is scanned from the first row. The scan stops at the first row whose
            ' trimmed RoadName equals the trimmed name, and every edit below applies to the row it
            ' stops on.
            rs1 = ROADS.db.OpenRecordset("roadslist", DAO.RecordsetTypeEnum.dbOpenTable)
            rs1.MoveFirst()
            Dim j As Short

            For j = 0 To (rs1.RecordCount - 1)
                If Trim(rs1.Fields("RoadName").Value) = Trim(Name) Then Exit For
                rs1.MoveNext()
            Next j

            rs1.Edit()
            ' RELATE and field 7 both receive the same number. Non-numeric text leaves both fields
            ' untouched.
            If IsNumeric(pageOptionsRoads.MinmAX.Text) Then
                rs1.Fields("RELATE").Value = CSng(pageOptionsRoads.MinmAX.Text)
                rs1.Fields(7).Value = CSng(pageOptionsRoads.MinmAX.Text)
            End If

            ' The old elevation mode is kept so that, after Update, ArrangeEle only runs when the
            ' mode actually changed.
            Dim HEleDH As Short
            HEleDH = ROADS.EleDH
            ' Field 2 holds "0" for the elevation option and "1" otherwise, and ElevationOrdH
            ' mirrors it.
            If pageOptionsRoads.OptElevation.Checked Then
                rs1.Fields(2).Value = "0"
                Params.ElevationOrdH = 0
            Else
                rs1.Fields(2).Value = "1"
                Params.ElevationOrdH = 1
            End If
            rs1.Fields("Edge").Value = pageOptionsRoads.Ch.CheckState
            rs1.Fields("DesignSegments").Value = pageOptionsRoads.DesignOnlySegments.CheckState
            rs1.Fields("center").Value = pageOptionsRoads.Cl.CheckState

            rs1.Fields("dese").Value = pageOptionsRoads.OptEarthworks.Checked

            If (pageOptionsRoads.OptEarthworks.Checked = True) Then
                Params.DesOrE = 1
            Else
                Params.DesOrE = 0
            End If
            ' The new entries are compared with the stored limits before they are overwritten. A
            ' right limit below the stored one, or a left limit above it, shows a warning, but the
            ' save continues.
            If CSng(pageOptionsRoads.RichR1.Text) < rs1.Fields(3).Value Or CSng(pageOptionsRoads.RichL1.Text) > rs1.Fields(4).Value Then
                MsgBox(convertstring("You have entered a smaller range in Cross Sections, which might cause problems in wider Cross Sections.", Params.lang), MsgBoxStyle.Critical, AppVerName)
            End If
            rs1.Fields(3).Value = CSng(pageOptionsRoads.RichR1.Text)
            rs1.Fields(4).Value = CSng(pageOptionsRoads.RichL1.Text)
            If pageOptionsRoads.Bylayer.CheckState = System.Windows.Forms.CheckState.Checked Then
                rs1.Fields("Bylayer").Value = 1
                If pageOptionsRoads.Layer.Text <> "None" Then rs1.Fields("Layer").Value = pageOptionsRoads.Layer.Text
            Else
                rs1.Fields("Bylayer").Value = 0
            End If
            If pageOptionsRoads.Mindepth.Text <> "" Then rs1.Fields("Mindepth").Value = pageOptionsRoads.Mindepth.Text Else rs1.Fields("Mindepth").Value = 0
            If pageOptionsRoads.Maxdepth.Text <> "" Then rs1.Fields("Maxdepth").Value = pageOptionsRoads.Maxdepth.Text Else rs1.Fields("Maxdepth").Value = 0
            ' Tab is built by joining the three CheckState values. For example, Checked, Unchecked
            ' and Checked give "101", and an Indeterminate box adds a "2".
            rs1.Fields("Tab").Value = Trim(CStr(pageOptionsRoads.ch1.CheckState) & CStr(pageOptionsRoads.Ch2.CheckState) & CStr(pageOptionsRoads.Ch3.CheckState))

            ' Closure settings are applied only when dosntload("RoadSection") returns False.
            If Not dosntload("RoadSection") Then
                Select Case pageOptionsRoads.CloseEx.Checked
                    Case False
                        rs1.Fields("closeto").Value = 0
                        Params.CloseDesignToExOrStruct = 0
                        ' UpdateClosure runs once per pending change and then clears
                        ' CommonClosureFlag. When either side selector is at index 1, the closure
                        ' boxes are unlocked and cleared for "not closed", or locked and checked
                        ' for "closed".
                        If CommonClosureFlag = True Then
                            UpdateClosure(0, Globalvalue)
                            CommonClosureFlag = False

                            If RoadSection.RightT.SelectedIndex = 1 Or RoadSection.LeftT.SelectedIndex = 1 Then
                                RoadSection.Closure.Enabled = True
                                RoadSection.ClosureR.Enabled = True
                                ' Assigning False converts to 0, which is CheckState.Unchecked.
                                RoadSection.Closure.CheckState = False
                                RoadSection.ClosureR.CheckState = False
                            End If
                        End If
                    Case blnapply
                        rs1.Fields("closeto").Value = 1
                        Params.CloseDesignToExOrStruct = 1
                        If CommonClosureFlag = True Then
                            UpdateClosure(1, Globalvalue)
                            CommonClosureFlag = False

                            If RoadSection.RightT.SelectedIndex = 1 Or RoadSection.LeftT.SelectedIndex = 1 Then
                                RoadSection.Closure.Enabled = False
                                RoadSection.ClosureR.Enabled = False
                                RoadSection.Closure.CheckState = System.Windows.Forms.CheckState.Checked
                                RoadSection.ClosureR.CheckState = System.Windows.Forms.CheckState.Checked
                            End If
                        End If
                End Select
            End If

            'EnableGuardRails
            If pageOptionsRoads.EnableGuardRails.CheckState = 1 Then
                rs1.Fields("EnableGuardRails").Value = True
            Else
                rs1.Fields("EnableGuardRails").Value = False
            End If
            rs1.Update()
            ' EleDH is read back from the saved "0" or "1" string and converted to Short, then
            ' compared with the value kept before the edit.
            ROADS.EleDH = rs1.Fields(2).Value
            If LoadSection Then

                If HEleDH <> ROADS.EleDH Then

                    ArrangeEle(ROADS.EleDH)
                End If
                ' The structure and basin grids are reloaded from their tables after the row is
                ' saved, so they reflect the new settings.
                RoadSection.DesInsert.Redraw = True
                FillAllTbls(db, "structure1", RoadSection.Structure_Renamed)
                FillAllTbls(db, "basin1", RoadSection.Basin)
            End If
            If rs1.RecordCount <> 0 Then

                If rs1.Fields(3).Value > CSng(pageOptionsRoads.RichR1.Text) Or rs1.Fields(4).Value < CSng(pageOptionsRoads.RichL1.Text) Then
                    Ret = (MsgBox(convertstring("You'v chosen smaller range ,data out of the range may be lost.", Params.lang), MsgBoxStyle.Critical, AppVerName))

                End If
            End If
            ' If the right limit is below the left, for example right 10 and left 15, the record,
            ' both text boxes, and r1 and l1 are all reset to 20 and -20. Otherwise the entered
            ' values are stored in both the record and Params.
            If CSng(pageOptionsRoads.RichR1.Text) < CSng(pageOptionsRoads.RichL1.Text) Then
                Ret = (MsgBox(convertstring("You'v chosen left range bigger than right range.", Params.lang), MsgBoxStyle.Critical, AppVerName))
                rs1.Edit()
                rs1.Fields(3).Value = 20
                rs1.Fields(4).Value = -20

                pageOptionsRoads.RichR1.Text = 20
                pageOptionsRoads.RichL1.Text = -20

                Params.r1 = 20
                Params.l1 = -20

                rs1.Update()
            Else
                rs1.Edit()
                rs1.Fields(3).Value = CSng(pageOptionsRoads.RichR1.Text)
                rs1.Fields(4).Value = CSng(pageOptionsRoads.RichL1.Text)

                Params.r1 = CSng(pageOptionsRoads.RichR1.Text)
                Params.l1 = CSng(pageOptionsRoads.RichL1.Text)

                rs1.Update()
            End If
            ' The drawing routine depends on dese. A stored 0 gives Drawsect. A missing dese is
            ' first filled from DesOrE, and then -1 draws with the Tab string, 0 draws plainly,
            ' and other values draw nothing. Any other stored value draws with Tab, and "110" is
            ' written first if Tab is empty.
            If Not IsDBNull(rs1.Fields("dese").Value) AndAlso rs1.Fields("dese").Value = 0 Then
                If LoadSection Then Drawsect()
            Else
                If IsDBNull(rs1.Fields("dese").Value) Then
                    rs1.Edit()
                    rs1.Fields("dese").Value = Params.DesOrE
                    rs1.Update()
                    If LoadSection Then

                        Select Case Params.DesOrE
                            Case -1
                                DrawsectE(rs1.Fields("Tab").Value)
                            Case 0
                                Drawsect()
                        End Select
                    End If
                Else

                    If Not IsDBNull(rs1.Fields("Tab").Value) Then
                        If LoadSection Then DrawsectE(rs1.Fields("Tab").Value)
                    Else
                        rs1.Edit()
                        rs1.Fields("Tab").Value = "110"
                        rs1.Update()
                        If LoadSection Then DrawsectE("110")
                    End If
                End If

            End If
            rs1.Close()
            rs1 = Nothing
            ' The open section form gets the saved range. Its grids are flagged for redraw and
            ' refreshed so the new limits show immediately.
            If LoadSection Then
                RoadSection.Right5.Text = pageOptionsRoads.RichR1.Text
                RoadSection.Left5.Text = pageOptionsRoads.RichL1.Text
                RoadSection.Basin.Redraw = True
                RoadSection.Structure_Renamed.Redraw = True

                RoadSection.Basin.Refresh()
                RoadSection.Structure_Renamed.Refresh()
                RoadSection.Refresh()
            End If
        End If
        ' If no format button is selected, the first one is selected and format 1 is saved.
        If pageOptionsRoads.optFormat1.Checked Then
            Params.formato = 1
        ElseIf pageOptionsRoads.optFormat2.Checked Then
            Params.formato = 2
        ElseIf pageOptionsRoads.optFormat3.Checked Then
            Params.formato = 3
        Else
            pageOptionsRoads.optFormat1.Checked = True
            Params.formato = 1
        End If

        ' An empty scale box stores 0 rather than failing the conversion.
        If pageOptionsRoads.txtStructureElevationScale.Text <> "" Then Params.StructureElevationScale = CSng(pageOptionsRoads.txtStructureElevationScale.Text) Else Params.StructureElevationScale = 0
        If pageOptionsRoads.txtStructureDesignElevationScale.Text <> "" Then Params.StructureDesignElevationScale = CSng(pageOptionsRoads.txtStructureDesignElevationScale.Text) Else Params.StructureDesignElevationScale = 0
        ' Writing the parameters must come after every field is set. Closing the page afterwards
        ' ends the options session for this road.
        GlobalParams.generalParam.writeparameters(Params)
        pageOptionsRoads.Close()

        Exit Sub
' Each error is cleared, and execution resumes at the statement after the one that failed. A bad
' conversion or a missing record therefore skips only that statement, and the rest of the save
' still runs.
errh:
        Err.Clear()
        Resume Next
    End Sub
End Class
