' Copies the state of the design, earthworks and general option pages back into the program's
' settings. Each routine reads the current parameter record with
' GlobalParams.generalParam.readparameters, overwrites only the fields its page controls, and
' writes the whole record back with writeparameters, so fields it leaves alone keep their stored
' values. Besides the record, the routines update shared state: layersScaleIndex and cil entries
' keyed through LayersName, per-plane and breakline data, a surfaceFrm toolbar button and the
' border settings in bordercor2. The design and general routines close their page after writing,
' but the earthworks routine does not.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Class Options
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' The settings on the design page are always saved, but plane data is written only when
    ''' View_Option_Selectes is 402 and breakline data only when it is 403.
    ''' </summary>
    Sub Save_Status_Design() ' handles the different pages of design options
        Dim i As Short, tbreak_temp As Object, template As Object
        Dim j As Object
        Dim Params As GeneralParameters.Parameters

        ' The record starts from the stored values, so a combo box left at index -1 below keeps
        ' that field's previous value.
        GlobalParams.generalParam.readparameters(Params)

        ' From here on, a statement that raises an error is skipped and the routine carries on, so
        ' the record is still written at the end with that one setting left as it was.
        On Error Resume Next

        'solves the problem with comboboxes
        'that are set to sel=-1
        If pageOptionsDesign.DScalesTContours.SelectedIndex <> -1 Then
            layersScaleIndex(LayersName("Designcontours0")) = pageOptionsDesign.DScalesTContours.
                    SelectedIndex
        End If

        Params.dce = pageOptionsDesign.DElevations.CheckState
        Params.dcb = pageOptionsDesign.DBarracks.CheckState
        Params.Dnf = pageOptionsDesign.Dnformat.CheckState

        ' j runs 0 to 4 inclusive, so five entries each of Dcla and Delevations are copied from
        ' Dlocallayer and DElev.
        For j = 0 To 4
            Params.Dcla(j) = Dlocallayer(j)
            Params.Delevations(j) = DElev(j)
        Next



        ' The grid interval is 0 when the default box is checked. Otherwise the text is parsed
        ' with PortVal: 0 stays 0, anything below 10 is raised to 10 (so "4" and "-5" both give
        ' 10), and "25" stays 25.
        If pageOptionsDesign.Dinterdef.CheckState = System.Windows.Forms.CheckState.Checked Then
            Params.DistanceReshet = 0
        Else
            tbreak_temp = ROADS.PortVal(pageOptionsDesign.DGridinterval.Text)
            If tbreak_temp = 0 Then
                Params.DistanceReshet = 0
            Else
                If tbreak_temp < 10 Then
                    Params.DistanceReshet = 10
                Else
                    Params.DistanceReshet = tbreak_temp
                End If
            End If
        End If
        ' When the text is literally "Default", dci is not written and keeps its stored value.
        If pageOptionsDesign.DintervalContours.Text <> "Default" Then
            Params.dci = ROADS.PortVal(pageOptionsDesign.DintervalContours.Text)
        End If

        If pageOptionsDesign.DBestElev.SelectedIndex <> -1 Then
            Params.BestElevation = pageOptionsDesign.DBestElev.SelectedIndex
        End If


        If pageOptionsDesign.AddDisplay.CheckState = System.Windows.Forms.CheckState.Checked Then
            Params.SaveAddDesHeights = True
        Else
            Params.SaveAddDesHeights = False
        End If

        If View_Option_Selectes = 402 Then

            ' A selected item at index i in Planeslist maps to deplanes(i) at the same index, and
            ' every selected plane receives the same page values; unselected planes are untouched.
            For i = 0 To dplanes.Planeslist.Items.Count - 1 'scan all planes
                If dplanes.Planeslist.GetSelected(i) Then
                    If _
                        pageOptionsDesign.DScalesTPlanes.
                            SelectedIndex <> -1 Then
                        deplanes(i).plane_scale = pageOptionsDesign.DScalesTPlanes.
                            SelectedIndex
                    End If
                    ' ColorTranslator.ToWin32 turns the button's back color into a Win32 color
                    ' integer for storage.
                    deplanes(i).Fill = ColorTranslator.ToWin32(pageOptionsDesign.DFcolor.BackColor)
                    deplanes(i).Contours = pageOptionsDesign.DContours.CheckState
                    deplanes(i).Names = pageOptionsDesign.DNames.CheckState
                    deplanes(i).CutVol = pageOptionsDesign.DCutvol.CheckState
                    deplanes(i).FillVol = pageOptionsDesign.DFillvol.CheckState
                    deplanes(i).area = pageOptionsDesign.DArea.CheckState
                    deplanes(i).Perimeter = pageOptionsDesign.DPerimeter.CheckState
                    deplanes(i).Bearings = pageOptionsDesign.DBearings.CheckState
                    deplanes(i).Distances = pageOptionsDesign.DDistances.CheckState
                    deplanes(i).coor_names = pageOptionsDesign.Dcoor_names.CheckState
                    deplanes(i).Coor_elevations = pageOptionsDesign.DCoor_elevations.CheckState
                    deplanes(i).Coor_circled = pageOptionsDesign.DCoor_circled.CheckState
                    deplanes(i).Coor_border = pageOptionsDesign.DCoor_border.CheckState
                    deplanes(i).Coor_topo = pageOptionsDesign.DCoor_topo.CheckState
                    deplanes(i).Coor_Hintervals = pageOptionsDesign.DCoor_Hintervals.CheckState
                    deplanes(i).Coor_location = pageOptionsDesign.Dlocation.SelectedIndex
                    deplanes(i).showContours = pageOptionsDesign.DshowContours.CheckState
                End If '     end of scaning planes
            Next i

            'select area units
            For i = 0 To 5
                ' The first checked option of the six wins because of Exit For; if none is
                ' checked, DAreaDisplay keeps its stored value.
                If pageOptionsDesign.DAreaUnits(i).Checked Then
                    Params.DAreaDisplay = i
                    Exit For
                End If
            Next

            ' The same rule applies to the three distance unit options and DDistanceDisplay.
            For i = 0 To 2
                If pageOptionsDesign.DDistanceUnits(i).Checked Then
                    Params.DDistanceDisplay = i
                    Exit For
                End If
            Next
        End If

        If (View_Option_Selectes = 403) Then
            ' List index i corresponds to tbreak(i + 1), so the first list item (i = 0) writes
            ' tbreak(1).
            For i = 0 To Tbreakline.lineslist.Items.Count - 1
                If Tbreakline.lineslist.GetSelected(i) Then
                    Call writetolineDesign(tbreak(i + 1))
                End If
            Next

            ' When writetolineDesign returns True for the current breakline, its last segment,
            ' from coordinate numberofcoor - 1 to numberofcoor, is drawn and its end point is kept
            ' in tbreak_lastx and tbreak_lasty.
            If writetolineDesign(currbreak) Then
                With currbreak
                    AcadFunctions.CurrentPolyline(.Coorx(.numberofcoor - 1), .Coory(.numberofcoor - 1),
                                    .Coorx(.numberofcoor), .Coory(.numberofcoor))
                    tbreak_lastx = .Coorx(.numberofcoor)
                    tbreak_lasty = .Coory(.numberofcoor)
                    ' Blank rows are removed first at Rows - 2, then by scanning backwards down to
                    ' row 1, so each removal never shifts a row that is still to be checked.
                    If Tbreakline.CoorGrid.get_TextMatrix(Tbreakline.CoorGrid.Rows - 2, 0) = "" Then _
                        Tbreakline.CoorGrid.RemoveItem(Tbreakline.CoorGrid.Rows - 2)
                    For template = (Tbreakline.CoorGrid.Rows - 2) To 1 Step -1
                        If Tbreakline.CoorGrid.get_TextMatrix(template, 0) = "" Then _
                            Tbreakline.CoorGrid.RemoveItem(template)
                    Next
                    ' After AddItem the new row sits at the new Rows - 2, just before the last
                    ' row, and it receives the name of the first coordinate.
                    Tbreakline.CoorGrid.AddItem("", Tbreakline.CoorGrid.Rows - 1)
                    Tbreakline.CoorGrid.set_TextMatrix(Tbreakline.CoorGrid.Rows - 2, 0, .CoorName(1))
                End With
            End If

            ' The breakline layer is marked in cil whenever the 403 branch runs, even if no line
            ' was selected.
            cil(LayersName("Designbreak")) = True
        End If


        Params.dpn = pageOptionsDesign.DNamesCoor.CheckState
        Params.dpe = pageOptionsDesign.DElevationsCoor.CheckState
        Params.dpc = pageOptionsDesign.DCircled.CheckState
        Params.Dpcode = pageOptionsDesign.DCodesin.CheckState
        Params.Dpcr = pageOptionsDesign.DCrosses.CheckState
        If pageOptionsDesign.DBarracksCoor.SelectedIndex <> -1 Then
            Params.Dpba = pageOptionsDesign.DBarracksCoor.SelectedIndex
        End If
        If pageOptionsDesign.Dformat.SelectedIndex <> -1 Then
            Params.Dpoformat = pageOptionsDesign.Dformat.SelectedIndex
        End If

        Params.Dmillim = pageOptionsDesign.Dmillim.CheckState
        ' With StMode checked, blocks mode is off and the FilterNames button is enabled only when
        ' Dpoformat is 1, whether that value was just set or kept from the record; in blocks mode
        ' the button is always disabled.
        If pageOptionsDesign.StMode.Checked Then
            Params.Design_Blocks_Mode = False
            If Params.Dpoformat = 1 Then
                surfaceFrm.ToolbarTopo.Items("FilterNames").Enabled = True
            Else
                surfaceFrm.ToolbarTopo.Items("FilterNames").Enabled = False
            End If
        Else
            Params.Design_Blocks_Mode = True
            surfaceFrm.ToolbarTopo.Items("FilterNames").Enabled = False
        End If

        ' The layer is marked in cil both before and after its scale index changes.
        cil(LayersName("Designpointsnames")) = True
        If (pageOptionsDesign.DScaleCoor.SelectedIndex <> -1) Then _
            layersScaleIndex(LayersName("Designpointsnames")) = pageOptionsDesign.DScaleCoor.SelectedIndex
        'solves the problem of the cilactive
        cil(LayersName("Designpointsnames")) = True
        Params.AutoFreezeExceptDesignPoints = pageOptionsDesign.AutoFreeze.CheckState
        Params.sdibb = pageOptionsDesign.Dibb.CheckState
        Params.sturn = pageOptionsDesign.turn.CheckState
        Params.ssteps = ROADS.PortVal(pageOptionsDesign.Steps.Text)
        If pageOptionsDesign.slopes.SelectedIndex <> -1 Then
            Params.Sslopes = pageOptionsDesign.slopes.SelectedIndex
        End If

        ' All fields are written in one call before the page is closed.
        GlobalParams.generalParam.writeparameters(Params)
        pageOptionsDesign.Close()
    End Sub

    ''' <summary>
    ''' Saves three groups of earthworks settings (general, triangles and grid), each with its own
    ''' layer scale and flags, and writes the record without closing the page.
    ''' </summary>
    Private Sub Save_Status_Earthworks()
        Dim Params As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(Params)

        If pageOptionsEarthworks.ScalesEarthGeneral.SelectedIndex <> -1 Then
            layersScaleIndex(LayersName("GeneralEW")) = pageOptionsEarthworks.ScalesEarthGeneral.
                    SelectedIndex
        End If
        Params.ewgnde = pageOptionsEarthworks.Gdesign.CheckState
        Params.ewgnte = pageOptionsEarthworks.Gtopo.CheckState
        Params.ewgnhi = pageOptionsEarthworks.Gintervals.CheckState
        Params.ewgnvo = pageOptionsEarthworks.Volumes.CheckState
        Params.ewgnba = pageOptionsEarthworks.BarracksEarthworksGen.CheckState
        Params.ewgntba = pageOptionsEarthworks.Tbarracks.CheckState
        ' The checked radio button selects NearestNeighbor; any other state stores Triangles.
        If pageOptionsEarthworks.GenGridMethod.Checked Then
            Params.GeneralGridMethod = CGrideGrid.NearestNeighbor
        Else
            Params.GeneralGridMethod = CGrideGrid.Triangles
        End If

        ' When dosntload("EwgenA") is False, the computed box on Ewgen is unchecked.
        If Not dosntload("EwgenA") Then Ewgen.computed.CheckState = System.Windows.Forms.CheckState.Unchecked
        Params.Trides = pageOptionsEarthworks.Tridesign.CheckState
        Params.Tritopo = pageOptionsEarthworks.Tritopo.CheckState
        Params.Trihi = pageOptionsEarthworks.Trintervals.CheckState
        Params.Tridesba = pageOptionsEarthworks.BarracksEarthworksTrian.CheckState
        Params.Tritopoba = pageOptionsEarthworks.TbarracksTrian.CheckState
        If pageOptionsEarthworks.ScalesEarthTriangles.SelectedIndex <> -1 Then
            layersScaleIndex(LayersName("TrianglesEW")) = pageOptionsEarthworks.ScalesEarthTriangles.
                    SelectedIndex
        End If
        ' A checked opt2Tri stores False and any other state stores True.
        If pageOptionsEarthworks.opt2Tri.Checked Then Params.TrianglPresicion = False Else Params.TrianglPresicion = True
        Params.ewgrde = pageOptionsEarthworks.GdesignGrid.CheckState
        Params.ewgrte = pageOptionsEarthworks.GtopoGrid.CheckState
        Params.ewgrhi = pageOptionsEarthworks.GintervalsGrid.CheckState
        Params.ewgrba = pageOptionsEarthworks.BarracksEarthworksGrid.CheckState
        Params.ewgrtba = pageOptionsEarthworks.TbarracksGrid.CheckState
        Params.Gvolumes = pageOptionsEarthworks.VolumesGrid.CheckState
        If pageOptionsEarthworks.ScalesEarthGrid.SelectedIndex <> -1 Then
            layersScaleIndex(LayersName("GridEW")) = pageOptionsEarthworks.ScalesEarthGrid.SelectedIndex
        End If

        ' The grid method is chosen independently of the general method, by its own radio button.
        If pageOptionsEarthworks.GridGridMethod.Checked Then
            Params.GridGridMethod = CGrideGrid.NearestNeighbor
        Else
            Params.GridGridMethod = CGrideGrid.Triangles
        End If
        GlobalParams.generalParam.writeparameters(Params)
    End Sub

    Private Sub Save_Status_General()
        Dim Params As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(Params)

        If pageOptionsGeneral.StepsFrameMaker.SelectedIndex <> -1 Then _
            Params.frames = pageOptionsGeneral.StepsFrameMaker.SelectedIndex


        ' Params.frames is either the new selection or, when nothing is selected, the stored
        ' index, so the step text is read at whichever of the two applies.
        bordercor2.Border.Steps = VB6.GetItemString(pageOptionsGeneral.StepsFrameMaker, Params.frames)
        ' Framemode is 0 for left, 1 for right and 2 when neither of those is checked.
        If pageOptionsGeneral.optleft.Checked Then
            Params.Framemode = 0
        ElseIf pageOptionsGeneral.optright.Checked Then
            Params.Framemode = 1
        Else
            Params.Framemode = 2
        End If

        ' If neither page mode is checked, FramesMakerPaperPageMode keeps its stored value.
        If pageOptionsGeneral.optFramesMakerSinglePage.Checked Then
            Params.FramesMakerPaperPageMode = 0
        ElseIf pageOptionsGeneral.optFramesMakerMultiplePages.Checked Then
            Params.FramesMakerPaperPageMode = 1
        End If
        If pageOptionsGeneral.ScalesFrameMaker.SelectedIndex <> -1 Then

            layersScaleIndex(LayersName("Frame")) = pageOptionsGeneral.ScalesFrameMaker.SelectedIndex
            bordercor2.Border.sscale = pageOptionsGeneral.ScalesFrameMaker.Text.ToSingle()
            If Not dosntload("FrmBorMakerA") Then

                Dim j As Short, temp As Double
                ' Each selected border j owns four consecutive slots in CustomScale and
                ' CustomSteps; for example j = 2 writes slots 8 to 11 with the same value.
                For j = 0 To FrmBorMaker.borlist.Items.Count - 1
                    If FrmBorMaker.borlist.GetSelected(j) Then
                        temp = ROADS.PortVal(VB6.GetItemString(pageOptionsGeneral.ScalesFrameMaker,
                                                         pageOptionsGeneral.ScalesFrameMaker.SelectedIndex))
                        bordercor2.Border.CustomScale(j * 4) = temp
                        bordercor2.Border.CustomScale(j * 4 + 1) = temp
                        bordercor2.Border.CustomScale(j * 4 + 2) = temp
                        bordercor2.Border.CustomScale(j * 4 + 3) = temp
                        ' Steps are copied only when a step entry is selected, so the scale can
                        ' change without touching the steps.
                        If pageOptionsGeneral.StepsFrameMaker.SelectedIndex <> -1 Then
                            temp = ROADS.PortVal(VB6.GetItemString(pageOptionsGeneral.StepsFrameMaker,
                                                             pageOptionsGeneral.StepsFrameMaker.SelectedIndex))
                            bordercor2.Border.CustomSteps(j * 4) = temp
                            bordercor2.Border.CustomSteps(j * 4 + 1) = temp
                            bordercor2.Border.CustomSteps(j * 4 + 2) = temp
                            bordercor2.Border.CustomSteps(j * 4 + 3) = temp

                        End If
                    End If
                Next
            End If

        End If

        bordercor2.Border.ArrowBlockName = pageOptionsGeneral.txtArrowBlock.Text
        bordercor2.Border.TableBlockName = pageOptionsGeneral.txtTableBlock.Text
        ' The index is stored without a -1 check, unlike the other combo boxes on this page.
        Params.TypePageFrame = pageOptionsGeneral.FramePageCombo.SelectedIndex
        ' Custom page dimensions are read only for "Other..."; Single.TryParse sets the target to
        ' 0 when the text does not parse.
        If pageOptionsGeneral.FramePageCombo.Text = "Other..." Then
            Single.TryParse(pageOptionsGeneral.txtPageWidth.Text, GlobalParams.FramesMakerPageWidth)
            Single.TryParse(pageOptionsGeneral.txtPageHeigh.Text, GlobalParams.FramesMakerPageHeight)
        End If
        ' The border values in bordercor2 are set directly and are not part of this record.
        GlobalParams.generalParam.writeparameters(Params)

        pageOptionsGeneral.Close()
    End Sub
End Class
