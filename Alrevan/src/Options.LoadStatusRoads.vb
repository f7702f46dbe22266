' Fills the two road option pages of the Options form: pageOptionsRoadsHorizontal for
' horizontal-alignment settings and pageOptionsRoads for cross-section settings. Most values come
' from the general parameters read into p. When a road is selected, some values also come from
' that road's row in the roadslist table. Zero or unrecognised stored values are replaced by
' defaults or mapped to one radio choice. From the On Error statement onward, any failing
' statement is skipped and loading goes on, so one missing or bad field does not stop the rest of
' the page from loading. One path writes back to the database: when the current road's "dese"
' field is null, it is filled from the parameters.
#Region "Imports"

Imports ACCCOMPONENTSLib
Imports ACCOREMGD
Imports acSAD2000
Imports AcsaddatacarrierX
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Customization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AutoCADCtl
Imports CAGELib
Imports DAO
Imports DELAUNAYTRIANGLESLib
Imports DXFINPro51
Imports IGCSLib
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing
Imports ZOOM460Lib

#End Region

Partial Public Class Options
    Inherits System.Windows.Forms.Form

    Private Sub Load_Status_Roads()

        ' Slot 4 of Save_Status is set as soon as loading starts, before any control is filled.
        Save_Status(4) = True

        Dim p As New GeneralParameters.Parameters
        Dim rsq As DAO.Recordset
        ' Fills p with the stored general parameters. Nearly every control below is set from a
        ' field of p, and a zero value usually means the field was never set, so a default is
        ' used.
        GlobalParams.generalParam.readparameters(p)
        Dim i As Short

        i = ROADS.CurrentRoad + 1

        If RoadHoriz Then
            ' Looks up the road whose name comes from ROADS.RoadNames, keyed by the road combo's
            ' text. Single quotes are doubled so the name stays inside the SQL literal; for
            ' example O'Hara becomes O''Hara.
            rsq = ROADS.db.OpenRecordset("select distinct * from roadslist WHERE roadname='" & Replace(Trim(ROADS.RoadNames(MODULE11.center.Roadselect.Text)), "'", "''") & "'", RecordsetTypeEnum.dbOpenDynaset)


            ' A stored Ipnum for this road takes priority; when it is null, the general start
            ' value p.start1 is shown instead.
            If Not IsDBNull(rsq.Fields("Ipnum").Value) Then
                pageOptionsRoadsHorizontal.IPStart.Text = rsq.Fields("Ipnum").Value
            Else
                pageOptionsRoadsHorizontal.IPStart.Text = p.start1
            End If

            rsq.Close()
            rsq = Nothing
        Else
            ' Without horizontal road data, the IP controls are disabled, and IPStart keeps
            ' whatever text it already had.
            pageOptionsRoadsHorizontal.Label38.Enabled = False
            pageOptionsRoadsHorizontal.Label39.Enabled = False
            pageOptionsRoadsHorizontal.Label40.Enabled = False
            pageOptionsRoadsHorizontal.ToolOption.Enabled = False
            pageOptionsRoadsHorizontal.countbox.Enabled = False
            pageOptionsRoadsHorizontal.IPStart.Enabled = False
        End If

        ' A zero segment length counts as unset and shows 1. Other values are trimmed to at most
        ' two decimals: 2.5 shows "2.5", 3 shows "3" and 1.256 shows "1.26".
        If p.SegmentsLenght = 0 Then
            pageOptionsRoadsHorizontal.SegmentLen.Text = 1
        Else
            pageOptionsRoadsHorizontal.SegmentLen.Text = Format(p.SegmentsLenght, "0.##")


        End If
        ' A zero pick distance counts as unset and shows 20.
        If p.MaxPickDist = 0 Then
            pageOptionsRoadsHorizontal.maxdist.Text = 20
        Else
            pageOptionsRoadsHorizontal.maxdist.Text = p.MaxPickDist
        End If

        ' Only 0 and 1 are handled. Any other value leaves both gunits radios as the designer set
        ' them.
        Select Case p.gunits
            Case 0
                pageOptionsRoadsHorizontal.gunits.Checked = True
            Case 1
                pageOptionsRoadsHorizontal.gunits.Checked = False
                pageOptionsRoadsHorizontal.gunits2.Checked = True
        End Select

        ' Transition values 0 and 1 both mean clothoid, and 0 is set to 1 in the local p only.
        ' Values 2 and 3 both choose cubic parabola; 2 measures by true length and 3 by horizontal
        ' projection.
        Select Case p.Transition
            Case 0, 1
                pageOptionsRoadsHorizontal.opbClothoid.Checked = True
                If p.Transition = 0 Then p.Transition = 1
            Case 2
                pageOptionsRoadsHorizontal.opbCubicParabola.Checked = True
                pageOptionsRoadsHorizontal.opbTrueLength.Checked = True
            Case 3
                pageOptionsRoadsHorizontal.opbCubicParabola.Checked = True
                pageOptionsRoadsHorizontal.opbHorizProjection.Checked = True
        End Select

        ' The stored numbers are used directly as list positions, so they must match the order of
        ' the items in ScalesRoads and XY.
        pageOptionsRoadsHorizontal.ScalesRoads.SelectedIndex = p.ScaTA

        pageOptionsRoadsHorizontal.XY.SelectedIndex = p.XyFlag
        Dim h As Object

        ' The IP count is shown whether or not the IP controls were disabled above.
        pageOptionsRoadsHorizontal.countbox.Text = ROADS.IPCount

        ' The logic is inverted: ShowSlopes = 1 leaves Comb unchecked, and any other value checks
        ' it.
        If p.ShowSlopes = 1 Then
            pageOptionsRoadsHorizontal.Comb.CheckState = CheckState.Unchecked
        Else
            pageOptionsRoadsHorizontal.Comb.CheckState = CheckState.Checked
        End If

        ' The integer is cast to a CheckState: 0 is unchecked, 1 is checked and 2 is
        ' indeterminate.
        pageOptionsRoadsHorizontal.CENT.CheckState = p.ShowCenSlopes


        h = 1


        pageOptionsRoadsHorizontal.Display.CheckState = p.DispTan

        pageOptionsRoadsHorizontal.D2.Checked = p.D2

        pageOptionsRoadsHorizontal.D3.Checked = p.D3

        ' At least one display mode must be chosen, so D2 is used when neither stored flag is set.
        If pageOptionsRoadsHorizontal.D2.Checked = False And pageOptionsRoadsHorizontal.D3.Checked = False Then
            pageOptionsRoadsHorizontal.D2.Checked = True

        End If
        pageOptionsRoadsHorizontal.BlockM.Checked = p.IPBlockMOde

        ' BlockM and Stand form a pair, so Stand is chosen when block mode is off.
        If pageOptionsRoadsHorizontal.BlockM.Checked = False Then
            pageOptionsRoadsHorizontal.Stand.Checked = True

        End If

        pageOptionsRoadsHorizontal.Only1.Checked = p.ShowOnlyCoor

        pageOptionsRoadsHorizontal.Outside.Checked = p.OutSideLayout


        ' Inside is chosen whenever the stored layout is not outside, so one of the pair is always
        ' selected.
        If pageOptionsRoadsHorizontal.Outside.Checked = False Then
            pageOptionsRoadsHorizontal.Inside.Checked = True

        End If

        Dim g As Object

        ' Check1 is a control array used at positions 1 to 7. The flag is inverted: a stat value
        ' of 0 checks the box and any other value clears it.
        For g = 1 To 7
            If p.stat(g) = 0 Then
                pageOptionsRoadsHorizontal.Check1(g).CheckState = CheckState.Checked
            Else
                pageOptionsRoadsHorizontal.Check1(g).CheckState = CheckState.Unchecked

            End If

        Next

        ' This runs after CENT was loaded from p.ShowCenSlopes, so the inside layout overrides
        ' that stored state with unchecked and disabled. CENT is editable only with the outside
        ' layout.
        If pageOptionsRoadsHorizontal.Inside.Checked = True Then
            pageOptionsRoadsHorizontal.CENT.CheckState = CheckState.Unchecked
            pageOptionsRoadsHorizontal.CENT.Enabled = False
        Else
            pageOptionsRoadsHorizontal.CENT.Enabled = True
        End If

        If pageOptionsRoadsHorizontal.Outside.Checked = True Then
            pageOptionsRoadsHorizontal.CENT.Enabled = True
        End If

        ' Horz and Vir are offered only when Format2 is nonzero and the layout is inside.
        ' Otherwise both are cleared and disabled. When they are offered, Vir = 1 picks Vir and
        ' any other value picks Horz.
        If p.Format2 = 0 Or pageOptionsRoadsHorizontal.Outside.Checked = True Then
            pageOptionsRoadsHorizontal.Horz.Checked = False
            pageOptionsRoadsHorizontal.Vir.Checked = False
            pageOptionsRoadsHorizontal.Horz.Enabled = False
            pageOptionsRoadsHorizontal.Vir.Enabled = False
        Else
            pageOptionsRoadsHorizontal.Horz.Enabled = True
            pageOptionsRoadsHorizontal.Vir.Enabled = True
            If p.Vir = 1 Then
                pageOptionsRoadsHorizontal.Horz.Checked = False
                pageOptionsRoadsHorizontal.Vir.Checked = True
            Else
                pageOptionsRoadsHorizontal.Horz.Checked = True
                pageOptionsRoadsHorizontal.Vir.Checked = False
            End If
        End If

        ' 0 means variable, 1 means right and -1 means left. Any other value leaves the three
        ' radios as they were.
        Select Case p.RoadTextPos
            Case 0
                pageOptionsRoadsHorizontal.rbRoadTextPosVar.Checked = True
                pageOptionsRoadsHorizontal.rbRoadTextPosR.Checked = False
                pageOptionsRoadsHorizontal.rbRoadTextPosL.Checked = False
            Case 1
                pageOptionsRoadsHorizontal.rbRoadTextPosVar.Checked = False
                pageOptionsRoadsHorizontal.rbRoadTextPosR.Checked = True
                pageOptionsRoadsHorizontal.rbRoadTextPosL.Checked = False
            Case -1
                pageOptionsRoadsHorizontal.rbRoadTextPosVar.Checked = False
                pageOptionsRoadsHorizontal.rbRoadTextPosR.Checked = False
                pageOptionsRoadsHorizontal.rbRoadTextPosL.Checked = True
        End Select

        ' The culvert width box and its label are editable only when the watershed culvert option
        ' is on.
        If p.Road_Culverts_Watershed = True Then
            pageOptionsRoadsHorizontal.culv.CheckState = CheckState.Checked
            pageOptionsRoadsHorizontal.Road_culv_width.Enabled = True
            pageOptionsRoadsHorizontal.Label31.Enabled = True
        Else
            pageOptionsRoadsHorizontal.culv.CheckState = CheckState.Unchecked
            pageOptionsRoadsHorizontal.Road_culv_width.Enabled = False
            pageOptionsRoadsHorizontal.Label31.Enabled = False
        End If

        ' A zero culvert width counts as unset and shows 30.
        If p.Road_culv_width = 0 Then
            pageOptionsRoadsHorizontal.Road_culv_width.Text = 30
        Else
            pageOptionsRoadsHorizontal.Road_culv_width.Text = p.Road_culv_width
        End If

        If p.RoadHorizontalCutFillDisplay = True Then
            pageOptionsRoadsHorizontal.CutFillZone.CheckState = CheckState.Checked
        Else
            pageOptionsRoadsHorizontal.CutFillZone.CheckState = CheckState.Unchecked
        End If

        ' Only some item positions are mapped: List1 skips 3 and 7, and item 0 is always checked
        ' regardless of p. The mapping is not in order, so SectR3 goes to item 4 and SectR6 to
        ' item 8.
        pageOptionsRoads.List1.SetItemChecked(1, p.SectR1)
        pageOptionsRoads.List1.SetItemChecked(2, p.SectR2)
        pageOptionsRoads.List1.SetItemChecked(4, p.SectR3)
        pageOptionsRoads.List1.SetItemChecked(5, p.SectR4)
        pageOptionsRoads.List1.SetItemChecked(6, p.SectR5)
        pageOptionsRoads.List1.SetItemChecked(8, p.SectR6)
        pageOptionsRoads.List1.SetItemChecked(9, p.SectR7)
        pageOptionsRoads.List1.SetItemChecked(10, p.SectR8)
        pageOptionsRoads.List1.SetItemChecked(0, True)


        ' List2 leaves item 5 unmapped. SectR111 and SectR141 sit between the plain numbered
        ' fields at items 4 and 9, and item 0 is again always checked.
        pageOptionsRoads.List2.SetItemChecked(1, p.SectR9)
        pageOptionsRoads.List2.SetItemChecked(2, p.SectR10)
        pageOptionsRoads.List2.SetItemChecked(3, p.SectR11)
        pageOptionsRoads.List2.SetItemChecked(4, p.SectR111)
        pageOptionsRoads.List2.SetItemChecked(6, p.SectR12)
        pageOptionsRoads.List2.SetItemChecked(7, p.SectR13)
        pageOptionsRoads.List2.SetItemChecked(8, p.SectR14)
        pageOptionsRoads.List2.SetItemChecked(9, p.SectR141)

        pageOptionsRoads.List2.SetItemChecked(0, True)

        ' ACCUR = 1 picks Acc3. Any other value falls through to ACC2 on the next line, so exactly
        ' one accuracy option ends up selected.
        If p.ACCUR = 1 Then

            pageOptionsRoads.Acc3.Checked = True
        Else
            pageOptionsRoads.Acc3.Checked = False

        End If
        If pageOptionsRoads.Acc3.Checked = False Then pageOptionsRoads.ACC2.Checked = True
        ' Horz11 = 1 means vertical, and any other value means horizontal.
        If p.Horz11 = 1 Then

            pageOptionsRoads.Vertical1.Checked = True
            pageOptionsRoads.Horz1.Checked = False

        Else

            pageOptionsRoads.Vertical1.Checked = False
            pageOptionsRoads.Horz1.Checked = True
        End If

        ' RptStructure 0 and 1 both choose Exi, 2 chooses Struc, and any other value chooses
        ' Estruc.
        If p.RptStructure = 0 Or p.RptStructure = 1 Then
            pageOptionsRoads.Exi.Checked = True
        Else
            If p.RptStructure = 2 Then
                pageOptionsRoads.Struc.Checked = True
            Else
                pageOptionsRoads.Estruc.Checked = True
            End If
        End If


        ' Loads the road's section layers first. GetStripDepth then fills Sdepth, and
        ' Sdepth.numLayerExist is used below as a position in RoadSect.AllLayers.
        RoadSectLayers.GetLayersRoad(ROADS.Globalvalue)

        RoadSectLayers.GetStripDepth(Sdepth.Cdepth, Sdepth.Fdepth, Sdepth.numLayerExist)

        ' When existing layers are present, every visible layer except "Stripping" is listed,
        ' scanning from position 1 of AllLayers. SelectedIndex is reset to 0 after each add, so
        ' the first listed layer ends up selected. With no existing layers, the only entry is
        ' "Existing G.L.".
        If RoadSectLayers.ExistLayersRoad(ROADS.Globalvalue, 0) Then
            Dim f As Object

            For f = 1 To UBound(RoadSect.AllLayers)
                If RoadSect.AllLayers(f).Visible = True And RoadSect.AllLayers(f).LayerName <> "Stripping" Then
                    pageOptionsRoads.cmbLayerStrip.Items.Add(RoadSect.AllLayers(f).LayerName)
                    pageOptionsRoads.cmbLayerStrip.SelectedIndex = 0
                End If
            Next
        Else
            pageOptionsRoads.cmbLayerStrip.Items.Add("Existing G.L.")
            pageOptionsRoads.cmbLayerStrip.SelectedIndex = 0
        End If

        ' A value of 0 means stripping from design. Otherwise the combo item whose text matches
        ' the layer at Sdepth.numLayerExist is selected. When nothing matches, the first item
        ' stays selected.
        If p.StrippingDesOrExist = 0 Then
            pageOptionsRoads.DesinOp.Checked = True
        Else
            pageOptionsRoads.ExistLayer.Checked = True
            Dim e As Object

            For e = 0 To pageOptionsRoads.cmbLayerStrip.Items.Count() - 1
                If VB6.GetItemString(pageOptionsRoads.cmbLayerStrip, e) = RoadSect.AllLayers(Sdepth.numLayerExist).LayerName Then
                    pageOptionsRoads.cmbLayerStrip.SelectedIndex = e
                    Exit For
                End If
            Next
        End If

        pageOptionsRoads.ShowLayers(ROADS.Globalvalue)

        ' The logic is inverted: roadsublayers = True leaves Cmbsub unchecked.
        If p.roadsublayers = True Then
            pageOptionsRoads.Cmbsub.CheckState = CheckState.Unchecked
        Else
            pageOptionsRoads.Cmbsub.CheckState = CheckState.Checked
        End If
        If p.sublayersadd = 0 Then
            pageOptionsRoads.addto.Checked = True
        Else
            pageOptionsRoads.notadd.Checked = True
        End If

        pageOptionsRoads.DisplayAllData.CheckState = p.DiplayEntire

        ' The interval comes from dx when it is nonzero, otherwise from DistCro, otherwise 0. For
        ' example, dx = 0 and DistCro = 25 shows 25.
        If p.dx <> 0 Then
            pageOptionsRoads.Interval20.Text = p.dx
        Else
            If p.DistCro <> 0 Then
                pageOptionsRoads.Interval20.Text = p.DistCro
            Else
                pageOptionsRoads.Interval20.Text = 0
            End If

        End If

        pageOptionsRoads.Part1.CheckState = p.Prtial1

        If p.VerDH Then
            pageOptionsRoads.AddCutFill.CheckState = CheckState.Checked
        Else
            pageOptionsRoads.AddCutFill.CheckState = CheckState.Unchecked
        End If
        ' Kfactor 1 picks Kfactor, 2 picks mfactor, and any other value picks knone. All three
        ' radios are set explicitly in each branch.
        If p.Kfactor = 1 Then
            pageOptionsRoads.Kfactor.Checked = True
            pageOptionsRoads.knone.Checked = False
            pageOptionsRoads.mfactor.Checked = False
        Else
            If p.Kfactor = 2 Then
                pageOptionsRoads.mfactor.Checked = True
                pageOptionsRoads.Kfactor.Checked = False
                pageOptionsRoads.knone.Checked = False
            Else
                pageOptionsRoads.knone.Checked = True
                pageOptionsRoads.mfactor.Checked = False
                pageOptionsRoads.Kfactor.Checked = False
            End If
        End If

        ' The mapping is 1 to opscaF2, 0 to opscaF1 and 3 to OpscaF4. Any other value, such as 2,
        ' goes to opscaF3.
        If p.SlopeFormatVer = 1 Then
            pageOptionsRoads.opscaF2.Checked = True
        Else
            If p.SlopeFormatVer = 0 Then
                pageOptionsRoads.opscaF1.Checked = True
            Else
                If p.SlopeFormatVer = 3 Then
                    pageOptionsRoads.OpscaF4.Checked = True
                Else
                    pageOptionsRoads.opscaF3.Checked = True
                End If
            End If
        End If

        ' Value 2 also checks the elevation option. Values 0 and 1 leave optSREvelavion as it was.
        Select Case p.ShowNearbyRoadsVer
            Case 0
                pageOptionsRoads.optSRoads.CheckState = CheckState.Unchecked
            Case 1
                pageOptionsRoads.optSRoads.CheckState = CheckState.Checked
            Case 2
                pageOptionsRoads.optSRoads.CheckState = CheckState.Checked
                pageOptionsRoads.optSREvelavion.CheckState = CheckState.Checked
        End Select

        ' A zero range counts as unset and shows 20.
        If p.RangeForNearbyRoads = 0 Then
            pageOptionsRoads.rtxtRangeSR.Text = 20
        Else
            pageOptionsRoads.rtxtRangeSR.Text = p.RangeForNearbyRoads
        End If

        ' One precision setting drives both pages: 0 chooses the "2" options and any other value
        ' chooses the "3" options.
        If p.OffElevPrecision = 0 Then
            pageOptionsRoads.opt2Ver.Checked = True
            pageOptionsRoadsHorizontal.opt2Horiz.Checked = True
        Else
            pageOptionsRoads.opt3Ver.Checked = True
            pageOptionsRoadsHorizontal.opt3Horiz.Checked = True
        End If

        ' In gas mode, the gas index boxes, edge option, precision and angle frames are shown, and
        ' AddCutFill and Picture16 are hidden. Outside gas mode, only chbGasShowEdges is hidden
        ' here, and the other gas controls keep their current visibility.
        If RGas.GlobalGas = 1 Then
            pageOptionsRoads.Label2.Visible = True
            pageOptionsRoads.GasTitle.Visible = True
            pageOptionsRoads.Label2.Visible = True
            pageOptionsRoads.Label3.Visible = True
            pageOptionsRoads.Label4.Visible = True
            pageOptionsRoads.GasIndexE.Visible = True
            pageOptionsRoads.GasIndexC.Visible = True
            pageOptionsRoads.GasIndexH.Visible = True
            pageOptionsRoads.GasIndexE.Text = p.GasE
            pageOptionsRoads.GasIndexC.Text = p.GasC
            pageOptionsRoads.GasIndexH.Text = p.GasH
            pageOptionsRoads.AddCutFill.Visible = False
            pageOptionsRoads.Picture16.Visible = False
            pageOptionsRoads.chbGasShowEdges.Visible = True


            If p.GasShowEdges Then
                pageOptionsRoads.chbGasShowEdges.CheckState = CheckState.Checked
            Else
                pageOptionsRoads.chbGasShowEdges.CheckState = CheckState.Unchecked
            End If
            pageOptionsRoads.FramePrecision.Visible = True
            pageOptionsRoads.Text7.Visible = True
            pageOptionsRoads.Frame8.Visible = True
            pageOptionsRoads.FrameAngleDisplay.Visible = True
            pageOptionsRoads.Text8.Visible = True
            pageOptionsRoads.Frame6.Visible = True
            ' GasPrecision 0 means minutes and any other value means seconds. GasAngle 0 means
            ' above only and any other value means all angles.
            If p.GasPrecision = 0 Then
                pageOptionsRoads.OptMinute.Checked = True
            Else
                pageOptionsRoads.OptSecond.Checked = True
            End If

            If p.GasAngle = 0 Then
                pageOptionsRoads.OptAbove.Checked = True
            Else
                pageOptionsRoads.OptAllAngles.Checked = True
            End If
        Else

            pageOptionsRoads.chbGasShowEdges.Visible = False
        End If

        ' Zero falls back to position 1, the same as a ruler of 10. Slopes 8, 10 and 12 map to
        ' positions 0, 1 and 2, and any other nonzero value leaves the selection unchanged.
        If p.MaxSlopeRuler = 0 Then

            pageOptionsRoads.MaxSlope.SelectedIndex = 1
        Else

            Select Case p.MaxSlopeRuler
                Case 8
                    pageOptionsRoads.MaxSlope.SelectedIndex = 0
                Case 10
                    pageOptionsRoads.MaxSlope.SelectedIndex = 1
                Case 12
                    pageOptionsRoads.MaxSlope.SelectedIndex = 2

            End Select

        End If


        pageOptionsRoads.ScalesRoadsCoor.SelectedIndex = p.ScaCCopm
        ' Formats 1 to 3 map to their radios. Any other value selects optFormat1 and resets the
        ' local p.formato to 1.
        If p.formato = 1 Then
            pageOptionsRoads.optFormat1.Checked = True
        Else
            If p.formato = 2 Then
                pageOptionsRoads.optFormat2.Checked = True
            Else
                If p.formato = 3 Then
                    pageOptionsRoads.optFormat3.Checked = True
                Else
                    pageOptionsRoads.optFormat1.Checked = True
                    p.formato = 1
                End If
            End If
        End If
        ' From here to Exit Sub, a runtime error jumps to line1. The handler clears the error and
        ' resumes at the statement after the one that failed.
        On Error GoTo line1

        ' The same OffElevPrecision rule is applied to the cross-section pair.
        If p.OffElevPrecision = 0 Then
            pageOptionsRoads.opt2CS.Checked = True
        Else
            pageOptionsRoads.opt3CS.Checked = True
        End If
        Dim username As String
        ' An empty name means there is no current road, and then the whole per-road block is
        ' skipped.
        username = ROADS.RoadUserName("")
        If username <> "" Then

            ROADS.AddTosmooth()


            ' The parameters are read again after AddTosmooth, so the checks below use this second
            ' read rather than the values adjusted earlier in p.
            GlobalParams.generalParam.readparameters(p)
            If p.ShowLayers = 0 Then
                pageOptionsRoads.ckShowLayers.CheckState = CheckState.Unchecked
            Else
                pageOptionsRoads.ckShowLayers.CheckState = CheckState.Checked
            End If

            Dim qdk As Object

            ' A QueryDef with a zero-length name is temporary in DAO and is not saved to the
            ' database. It can be closed as soon as the recordset is open.
            qdk = ROADS.db.CreateQueryDef("", "select distinct * from roadslist WHERE roadname='" & Replace(Trim(username), "'", "''") & "'")
            rsq = qdk.OpenRecordset()
            qdk.Close()
            qdk = Nothing


            ' Fields 3 and 4 here, and field 2 further down, are read by position, so they depend
            ' on the column order of roadslist.
            pageOptionsRoads.RichR1.Text = rsq.Fields(3).Value


            pageOptionsRoads.RichL1.Text = rsq.Fields(4).Value


            If Not IsDBNull(rsq.Fields("center").Value) Then
                pageOptionsRoads.Cl.CheckState = rsq.Fields("center").Value
            End If


            ' A null or zero Bylayer leaves the box unchecked, and any other value checks it.
            If IsDBNull(rsq.Fields("Bylayer").Value) Or rsq.Fields("Bylayer").Value = 0 Then
                pageOptionsRoads.Bylayer.CheckState = CheckState.Unchecked


            Else
                pageOptionsRoads.Bylayer.CheckState = CheckState.Checked

            End If


            If Not IsDBNull(rsq.Fields("Layer").Value) Then
                pageOptionsRoads.Layer.Text = rsq.Fields("Layer").Value
            Else
                pageOptionsRoads.Layer.Text = "None"


            End If

            ' The layer name box and the first toolbar button are editable only when Bylayer is
            ' checked.
            If pageOptionsRoads.Bylayer.CheckState = CheckState.Checked Then

                pageOptionsRoads.Layer.Enabled = True
                pageOptionsRoads.Toolbar3.Items(0).Enabled = True
            Else
                pageOptionsRoads.Layer.Enabled = False
                pageOptionsRoads.Toolbar3.Items(0).Enabled = False

            End If

            ' A null depth leaves the box with its current text.
            If Not IsDBNull(rsq.Fields("Mindepth").Value) Then
                pageOptionsRoads.Mindepth.Text = rsq.Fields("Mindepth").Value
            End If


            If Not IsDBNull(rsq.Fields("Maxdepth").Value) Then
                pageOptionsRoads.Maxdepth.Text = rsq.Fields("Maxdepth").Value
            End If

            ' The elevation option wins if either the global setting or this road's field 2 is
            ' zero. dH is chosen only when both are nonzero.
            If p.ElevationOrdH = 0 Or rsq.Fields(2).Value = 0 Then
                pageOptionsRoads.OptElevation.Checked = True
            Else
                pageOptionsRoads.OptdH.Checked = True
            End If


            Dim m As Short, n As String

            Dim q As Short, s As Short

            n = ""
            ' GetSmoot returns its results through m, n, q and s. Here n is text and is converted
            ' to Single, and zero is shown as "None". For example, "1.5" shows 1.5 and "0" shows
            ' None.
            ROADS.GetSmoot(m, n, q, s, "")
            pageOptionsRoads.MinmAX.Text = CSng(n)
            If CSng(n) = 0 Then
                pageOptionsRoads.MinmAX.Text = "None"
            End If


            ' s and q are integers cast directly to check states.
            pageOptionsRoads.DesignOnlySegments.CheckState = s

            pageOptionsRoads.Ch.CheckState = q

            If p.DesOrE = 0 Then
                pageOptionsRoads.OptDesign.Checked = True
            Else
                pageOptionsRoads.OptEarthworks.Checked = True

            End If


            ' A non-null dese is left alone. A null one is filled in the stored road row with the
            ' current p.DesOrE, so later reads of this road find a value.
            If Not IsDBNull(rsq.Fields("dese").Value) Then


            Else
                rsq.Edit()


                rsq.Fields("dese").Value = p.DesOrE
                rsq.Update(1, 0)


            End If

            If p.SectEW = True Then
                pageOptionsRoads.ckbAddEarth.CheckState = CheckState.Checked
            Else
                pageOptionsRoads.ckbAddEarth.CheckState = CheckState.Unchecked

            End If
            ' The first three characters of Tab each hold one check state digit. For example,
            ' "101" checks ch1, clears Ch2 and checks Ch3. A null Tab checks ch1 and Ch2 and
            ' leaves Ch3 unchanged.
            If Not IsDBNull(rsq.Fields("Tab").Value) Then
                pageOptionsRoads.ch1.CheckState = CSng(Strings.Left(rsq.Fields("Tab").Value, 1))
                pageOptionsRoads.Ch2.CheckState = CSng(Mid(rsq.Fields("Tab").Value, 2, 1))
                pageOptionsRoads.Ch3.CheckState = CSng(Mid(rsq.Fields("Tab").Value, 3, 1))
            Else
                pageOptionsRoads.ch1.CheckState = CheckState.Checked
                pageOptionsRoads.Ch2.CheckState = CheckState.Checked
            End If
            If p.CloseDesignToExOrStruct = 1 Then
                pageOptionsRoads.CloseEx.Checked = True
            Else
                pageOptionsRoads.CloseEx.Checked = False
            End If


            If rsq.Fields("EnableGuardRails").Value = True Then
                pageOptionsRoads.EnableGuardRails.CheckState = CheckState.Checked
            Else
                pageOptionsRoads.EnableGuardRails.CheckState = CheckState.Unchecked
            End If

            ' CloseSt is always set to the opposite of CloseEx.
            If pageOptionsRoads.CloseEx.Checked = True Then
                pageOptionsRoads.CloseSt.Checked = False
            Else
                pageOptionsRoads.CloseSt.Checked = True
            End If

            ' This is the last use of the road row. The remaining settings come only from p.
            rsq.Close()
            rsq = Nothing
            If p.CrossSlopStrip = True Then
                pageOptionsRoads.chbDevoteExist.CheckState = CheckState.Checked
            End If

            If p.DevoteExist = True Then
                pageOptionsRoads.chbDevoteExist.CheckState = CheckState.Checked
            Else
                pageOptionsRoads.chbDevoteExist.CheckState = CheckState.Unchecked
            End If

            ' A zero p.MinIntervalOffset falls back to MinIntervalOffset, not the field of p.
            ' Values below 1 keep at most two decimals, so 0.256 shows "0.26". Values of 1 or more
            ' go through MODULE11.MyCsng.
            If p.MinIntervalOffset = 0 Then

                pageOptionsRoads.txtMinIntervalOffset.Text = Format(Trim(CStr(MinIntervalOffset)), "0.##")

            Else
                If p.MinIntervalOffset < 1 Then
                    pageOptionsRoads.txtMinIntervalOffset.Text = Format(Trim(CStr(p.MinIntervalOffset)), "0.##")
                Else
                    pageOptionsRoads.txtMinIntervalOffset.Text = Trim(CStr(MODULE11.MyCsng(p.MinIntervalOffset)))

                End If


            End If


            ' Only positive structure scales are shown. Zero or negative values show 0.
            If CSng(p.StructureElevationScale) > 0 Then

                pageOptionsRoads.txtStructureElevationScale.Text = CSng(p.StructureElevationScale)
            Else
                pageOptionsRoads.txtStructureElevationScale.Text = 0

            End If

            ' The design elevation scale follows the same rule: positive values are shown, and
            ' anything else shows 0.
            If CSng(p.StructureDesignElevationScale) > 0 Then

                pageOptionsRoads.txtStructureDesignElevationScale.Text = CSng(p.StructureDesignElevationScale)
            Else
                pageOptionsRoads.txtStructureDesignElevationScale.Text = 0

            End If

        End If
        ' Ends the normal path here so the handler below runs only after an error.
        Exit Sub
line1:

        ' Resume Next returns to the statement after the one that failed, so the remaining
        ' controls are still loaded.
        Err.Clear()
        Resume Next
    End Sub

End Class
