' Fills the Design, Earthworks and General pages of the Options form from the stored general
' parameters. Each loader reads a fresh Parameters structure through
' GlobalParams.generalParam.readparameters, sets its own Save_Status slot (1, 2 or 3) and copies
' the fields into that page's controls. Scale combos are not taken from the structure: they come
' from layersScaleIndex, looked up by layer name in LayersName. The Design loader also branches on
' View_Option_Selectes, filling plane settings from deplanes (402) or line settings from tbreak
' (403). The General loader can then override the frame scale and steps with the border that is
' selected in FrmBorMaker.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class Options
	Inherits System.Windows.Forms.Form
#Region "Automatically Generated"
#End Region

#Region "autolisp Options"
    ''' <summary>
    ''' Reads the current selections of dplanes.Planeslist and Tbreakline.lineslist, so those lists
    ''' and the design page must already exist when this runs.
    ''' </summary>
    Public Sub Load_Status_Design()
        Dim paramread As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(paramread)

        ' From here on a failing assignment, such as a stored index beyond a combo's item count,
        ' is skipped and the remaining controls still load. The readparameters call above is not
        ' covered by this handler.
        On Error Resume Next
        Save_Status(1) = True
        With paramread
            'DESIGN
            pageOptionsDesign.DScalesTContours.SelectedIndex = layersScaleIndex(LayersName.Item("Designcontours0")) 'read inverse
            ' Numeric fields go into CheckState through Option Strict Off conversion: 0 is
            ' Unchecked, 1 is Checked and 2 is Indeterminate.
            pageOptionsDesign.DElevations.CheckState = .dce
            pageOptionsDesign.DBarracks.CheckState = .dcb
            pageOptionsDesign.Dnformat.CheckState = .Dnf
            Dim i As Object
            ' Copies five entries, indexes 0 to 4, from Dcla and Delevations into the form-level
            ' arrays. The Object variable i is reused by the width loop further down.
            For i = 0 To 4
                Dlocallayer(i) = .Dcla(i)
                DElev(i) = .Delevations(i) 'a6-
            Next
            ' A stored grid distance of 0 means the default: the box is checked and the text reads
            ' "Default". Any other value, such as 12.5, becomes " 12.5" through Str, and Trim
            ' turns it into "12.5".
            If .DistanceReshet = 0 Then
                pageOptionsDesign.Dinterdef.CheckState = CheckState.Checked
                pageOptionsDesign.DGridinterval.Text = "Default"
            Else
                pageOptionsDesign.Dinterdef.CheckState = CheckState.Unchecked
                pageOptionsDesign.DGridinterval.Text = Trim(Str(.DistanceReshet))
            End If
            ' Only 0 and 1 are valid indexes for this combo. Any other stored value, such as 5,
            ' selects index 0.
            If .BestElevation <> 0 And .BestElevation <> 1 Then
                pageOptionsDesign.DBestElev.SelectedIndex = 0 'otan de pernei kautehpotehta apo
            Else
                pageOptionsDesign.DBestElev.SelectedIndex = .BestElevation 'auto mporei na mhn einai pia swsto
            End If
            ' A zero interval shows "Default". Otherwise the number is converted to text
            ' implicitly.
            If .dci <> 0 Then
                pageOptionsDesign.DintervalContours.Text = .dci
            Else
                pageOptionsDesign.DintervalContours.Text = "Default"
            End If
            ' Selects the first layer and passes that index to showlayerDesign, so the page opens
            ' with layer 0's settings shown.
            pageOptionsDesign.Dlayerslist.SelectedIndex = 0
            pageOptionsDesign.showlayerDesign(pageOptionsDesign.Dlayerslist.SelectedIndex)
            checker(43) = 0
            If .SaveAddDesHeights = True Then
                pageOptionsDesign.AddDisplay.CheckState = CheckState.Checked
            Else
                pageOptionsDesign.AddDisplay.CheckState = CheckState.Unchecked
            End If
            'DESIGN PLANE
            If View_Option_Selectes = 402 Then
                ' The per-plane controls load only when a plane is selected (index above -1). The
                ' area and distance unit choices below load either way.
                Dim designPlaneIndex As Object = dplanes.Planeslist.SelectedIndex
                If designPlaneIndex > -1 Then
                    pageOptionsDesign.DScalesTPlanes.SelectedIndex = deplanes(designPlaneIndex).plane_scale
                    pageOptionsDesign.DFcolor.BackColor = System.Drawing.ColorTranslator.FromOle(deplanes(designPlaneIndex).Fill)
                    pageOptionsDesign.DContours.CheckState = deplanes(designPlaneIndex).Contours
                    pageOptionsDesign.DNames.CheckState = deplanes(designPlaneIndex).Names
                    pageOptionsDesign.DCutvol.CheckState = deplanes(designPlaneIndex).CutVol
                    pageOptionsDesign.DFillvol.CheckState = deplanes(designPlaneIndex).FillVol
                    pageOptionsDesign.DArea.CheckState = deplanes(designPlaneIndex).area
                    pageOptionsDesign.DPerimeter.CheckState = deplanes(designPlaneIndex).Perimeter
                    pageOptionsDesign.DDistances.CheckState = deplanes(designPlaneIndex).Distances
                    pageOptionsDesign.DBearings.CheckState = deplanes(designPlaneIndex).Bearings
                    Dim LDeselectC As Object
                    LDeselectC.value = deplanes(designPlaneIndex).Contours
                    pageOptionsDesign.Dcoor_names.CheckState = deplanes(designPlaneIndex).coor_names
                    pageOptionsDesign.DCoor_elevations.CheckState = deplanes(designPlaneIndex).Coor_elevations
                    pageOptionsDesign.DCoor_circled.CheckState = deplanes(designPlaneIndex).Coor_circled
                    pageOptionsDesign.DCoor_border.CheckState = deplanes(designPlaneIndex).Coor_border
                    pageOptionsDesign.DCoor_topo.CheckState = deplanes(designPlaneIndex).Coor_topo
                    pageOptionsDesign.DCoor_Hintervals.CheckState = deplanes(designPlaneIndex).Coor_Hintervals
                    pageOptionsDesign.DshowContours.CheckState = deplanes(designPlaneIndex).showContours
                    ' Normalises the stored location: 0 and -20 become 0, -19 becomes 1, and any
                    ' other value is kept. The result is written back into deplanes and used as
                    ' the combo index. For example, a stored -19 is saved as 1 and selects item 1.
                    If deplanes(designPlaneIndex).Coor_location = 0 Or deplanes(designPlaneIndex).Coor_location = -20 Then
                        deplanes(designPlaneIndex).Coor_location = 0
                    ElseIf deplanes(designPlaneIndex).Coor_location = -19 Then
                        deplanes(designPlaneIndex).Coor_location = 1
                    End If
                    pageOptionsDesign.Dlocation.SelectedIndex = deplanes(designPlaneIndex).Coor_location
                End If
                ' DAreaUnits takes indexes 0 to 5. An out-of-range value, such as 7, checks unit 1
                ' instead.
                If .DAreaDisplay >= 0 And .DAreaDisplay < 6 Then
                    pageOptionsDesign.DAreaUnits(.DAreaDisplay).Checked = True
                Else
                    pageOptionsDesign.DAreaUnits(1).Checked = True
                End If
                ' DDistanceUnits takes indexes 0 to 2. Any other value checks unit 1.
                If .DDistanceDisplay >= 0 And .DDistanceDisplay < 3 Then
                    pageOptionsDesign.DDistanceUnits(.DDistanceDisplay).Checked = True
                Else
                    pageOptionsDesign.DDistanceUnits(1).Checked = True
                End If
            End If
            'DESIGN LINES
            If View_Option_Selectes = 403 Then
                ' The order of these items defines what a stored Linetype means: 0 is None, 1 is
                ' Continuous and so on up to 7, which is Distances.
                pageOptionsDesign.DLinetype.Items.Add("None")
                pageOptionsDesign.DLinetype.Items.Add("Continuous")
                pageOptionsDesign.DLinetype.Items.Add("Fence")
                pageOptionsDesign.DLinetype.Items.Add("Left cliff")
                pageOptionsDesign.DLinetype.Items.Add("Right cliff")
                pageOptionsDesign.DLinetype.Items.Add("Left slope")
                pageOptionsDesign.DLinetype.Items.Add("Right slope")
                pageOptionsDesign.DLinetype.Items.Add("Distances")
                ' Adds the widths "1" to "10" at indexes 0 to 9, so a stored Linewidth of 0 stands
                ' for width 1.
                For i = 1 To 10
                    pageOptionsDesign.DLinewidth.Items.Add(Trim(Str(i)))
                Next
                ' These items map a stored Linelayer from 0 (Breaklines) to 6 (Slopes).
                pageOptionsDesign.DLinelayer.Items.Add("Breaklines")
                pageOptionsDesign.DLinelayer.Items.Add("Roads")
                pageOptionsDesign.DLinelayer.Items.Add("Buildings")
                pageOptionsDesign.DLinelayer.Items.Add("Sidewalks")
                pageOptionsDesign.DLinelayer.Items.Add("Fences")
                pageOptionsDesign.DLinelayer.Items.Add("Cliffs")
                pageOptionsDesign.DLinelayer.Items.Add("Slopes")
                Dim lselect As Object
                ' Uses SelectedIndex when it is set. Otherwise it scans GetSelected for the first
                ' selected line, and if none is found it keeps 0.
                If Tbreakline.lineslist.SelectedIndex > -1 Then
                    lselect = Tbreakline.lineslist.SelectedIndex
                Else
                    lselect = 0
                    Dim lineIndex As Object
                    For lineIndex = 0 To Tbreakline.lineslist.Items.Count - 1
                        If Tbreakline.lineslist.GetSelected(lineIndex) Then
                            lselect = lineIndex 'auto xreiazomai gia ton arithmo thesis
                            Exit For
                        End If
                    Next
                End If
                ' tbreak is read one position past the list index, so list position 2 reads
                ' tbreak(3).
                pageOptionsDesign.DLinetype.SelectedIndex = tbreak(lselect + 1).Linetype
                pageOptionsDesign.DLinelayer.SelectedIndex = tbreak(lselect + 1).Linelayer
                pageOptionsDesign.DLinewidth.SelectedIndex = tbreak(lselect + 1).Linewidth
                pageOptionsDesign.Dclosed.CheckState = tbreak(lselect + 1).closed
                pageOptionsDesign.DBreak.CheckState = tbreak(lselect + 1).BreakLine
            End If ' end design option =3
            'DESIGN BLOCKS
            If .Design_Blocks_Mode Then
                pageOptionsDesign.BlMode.Checked = True
                pageOptionsDesign.DNamesCoor.Enabled = False
                pageOptionsDesign.DElevationsCoor.Enabled = False
                pageOptionsDesign.DCodesin.Enabled = False
                pageOptionsDesign.DCircled.Enabled = False
                pageOptionsDesign.DCrosses.Enabled = False
                pageOptionsDesign.DBarracksCoor.Enabled = False
                pageOptionsDesign.Dformat.Enabled = False
                pageOptionsDesign.Dmillim.Enabled = False
            Else
                pageOptionsDesign.StMode.Checked = True
                pageOptionsDesign.DNamesCoor.Enabled = True
                pageOptionsDesign.DElevationsCoor.Enabled = True
                pageOptionsDesign.DCodesin.Enabled = True
                pageOptionsDesign.DCircled.Enabled = True
                pageOptionsDesign.DCrosses.Enabled = True
                pageOptionsDesign.DBarracksCoor.Enabled = True
                pageOptionsDesign.Dformat.Enabled = True
                pageOptionsDesign.Dmillim.Enabled = True
            End If
            ' The point scale comes from the "Designpointsnames" layer entry.
            pageOptionsDesign.DScaleCoor.SelectedIndex = layersScaleIndex(LayersName.Item("Designpointsnames"))
            pageOptionsDesign.DNamesCoor.CheckState = .dpn
            pageOptionsDesign.DElevationsCoor.CheckState = .dpe
            pageOptionsDesign.DCodesin.CheckState = .Dpcode
            pageOptionsDesign.DCircled.CheckState = .dpc
            pageOptionsDesign.DCrosses.CheckState = .Dpcr
            ' Dpba and Dpoformat are used directly as combo indexes.
            pageOptionsDesign.DBarracksCoor.SelectedIndex = .Dpba
            pageOptionsDesign.Dformat.SelectedIndex = .Dpoformat
            pageOptionsDesign.Dmillim.CheckState = .Dmillim
            'auto checked edw
            pageOptionsDesign.AutoFreeze.CheckState = .AutoFreezeExceptDesignPoints
            'Design slope-bearing-ibb  and Spearmann
            pageOptionsDesign.Dibb.CheckState = .sdibb
            pageOptionsDesign.turn.CheckState = .sturn
            pageOptionsDesign.Steps.Text = .ssteps
            pageOptionsDesign.slopes.SelectedIndex = .Sslopes
        End With
    End Sub

    ''' <summary>
    ''' Has no error handler, so an exception from any assignment here goes back to the caller, and
    ''' the controls after it stay unset.
    ''' </summary>
    Private Sub Load_Status_Earthworks()
        Dim paramread As GeneralParameters.Parameters

        Save_Status(2) = True 'gia na min epanafortwsei xwris logo to status
        GlobalParams.generalParam.readparameters(paramread)
        pageOptionsEarthworks.Gdesign.CheckState = paramread.ewgnde
        pageOptionsEarthworks.Gtopo.CheckState = paramread.ewgnte
        pageOptionsEarthworks.Gintervals.CheckState = paramread.ewgnhi
        pageOptionsEarthworks.Volumes.CheckState = paramread.ewgnvo
        pageOptionsEarthworks.BarracksEarthworksGen.CheckState = paramread.ewgnba
        pageOptionsEarthworks.Tbarracks.CheckState = paramread.ewgntba
        ' A method value of 0 selects the grid method. Any other value selects triangulation.
        If paramread.GeneralGridMethod = 0 Then
            pageOptionsEarthworks.GenGridMethod.Checked = True
        Else
            pageOptionsEarthworks.GenTrianMethod.Checked = True
        End If
        ' Each earthworks section has its own layer scale: GeneralEW, TrianglesEW and GridEW.
        pageOptionsEarthworks.ScalesEarthGeneral.SelectedIndex = layersScaleIndex(LayersName.Item("GeneralEW"))
        pageOptionsEarthworks.Tridesign.CheckState = paramread.Trides
        pageOptionsEarthworks.Tritopo.CheckState = paramread.Tritopo
        pageOptionsEarthworks.Trintervals.CheckState = paramread.Trihi
        pageOptionsEarthworks.BarracksEarthworksTrian.CheckState = paramread.Tridesba
        pageOptionsEarthworks.TbarracksTrian.CheckState = paramread.Tritopoba
        pageOptionsEarthworks.ScalesEarthTriangles.SelectedIndex = layersScaleIndex(LayersName.Item("TrianglesEW"))
        ' True selects the opt3Tri option. False selects opt2Tri.
        If paramread.TrianglPresicion = True Then
            pageOptionsEarthworks.opt3Tri.Checked = True
        Else
            pageOptionsEarthworks.opt2Tri.Checked = True
        End If
        pageOptionsEarthworks.VolumesGrid.CheckState = paramread.Gvolumes
        pageOptionsEarthworks.GdesignGrid.CheckState = paramread.ewgrde
        pageOptionsEarthworks.GtopoGrid.CheckState = paramread.ewgrte
        pageOptionsEarthworks.GintervalsGrid.CheckState = paramread.ewgrhi
        pageOptionsEarthworks.BarracksEarthworksGrid.CheckState = paramread.ewgrba
        pageOptionsEarthworks.TbarracksGrid.CheckState = paramread.ewgrtba
        pageOptionsEarthworks.ScalesEarthGrid.SelectedIndex = layersScaleIndex(LayersName.Item("GridEW"))
        If paramread.GridGridMethod = 0 Then
            pageOptionsEarthworks.GridGridMethod.Checked = True
        Else
            pageOptionsEarthworks.GridTrianMethod.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' On an error, control jumps to err and the sub ends quietly. Controls that were set before
    ''' the failure keep their values.
    ''' </summary>
    Private Sub Load_Status_General()
        Dim paramread As GeneralParameters.Parameters

        Save_Status(3) = True
        On Error GoTo err
        GlobalParams.generalParam.readparameters(paramread)
        pageOptionsGeneral.ScalesFrameMaker.SelectedIndex = layersScaleIndex(LayersName.Item("Frame"))
        ' frames is used directly as the steps combo index. It may be replaced further down by a
        ' selected border's steps.
        pageOptionsGeneral.StepsFrameMaker.SelectedIndex = paramread.frames
        ' A Framemode of 0 means left, 1 means right, and any other value means no logo.
        If paramread.Framemode = 0 Then
            pageOptionsGeneral.optleft.Checked = True
        ElseIf paramread.Framemode = 1 Then
            pageOptionsGeneral.optright.Checked = True
        Else
            pageOptionsGeneral.optNologo.Checked = True
        End If

        ' Mode 0 means a single page and 1 means multiple pages. Any other value changes neither
        ' option.
        If paramread.FramesMakerPaperPageMode = 0 Then
            pageOptionsGeneral.optFramesMakerSinglePage.Checked = True
        ElseIf paramread.FramesMakerPaperPageMode = 1 Then
            pageOptionsGeneral.optFramesMakerMultiplePages.Checked = True
        End If
        'border flag
        pageOptionsGeneral.txtArrowBlock.Text = Border.ArrowBlockName
        pageOptionsGeneral.txtTableBlock.Text = Border.TableBlockName

        ' Valid page frame types are 0 to 6. Anything outside that range selects index 0.
        If paramread.TypePageFrame < 0 Or paramread.TypePageFrame > 6 Then
            pageOptionsGeneral.FramePageCombo.SelectedIndex = 0
        Else
            pageOptionsGeneral.FramePageCombo.SelectedIndex = paramread.TypePageFrame
        End If
        pageOptionsGeneral.txtPageWidth.Text = GlobalParams.FramesMakerPageWidth.ToString
        pageOptionsGeneral.txtPageHeigh.Text = GlobalParams.FramesMakerPageHeight.ToString

        Dim Value As Object
        Dim SelectedCount As Short
        Dim J As Short
        Dim K As Short
        Dim KK As Short


        SelectedCount = 0
        ' Counts the selected borders in borlist, and KK keeps the index of the last selected one.
        For K = 0 To CShort(FrmBorMaker.borlist.Items.Count - 1)
            If FrmBorMaker.borlist.GetSelected(K) Then
                SelectedCount = SelectedCount + 1
                KK = K
            End If
        Next

        ' Only exactly one selected border overrides the scale and steps set above. With none or
        ' several selected, the parameter values stay.
        If SelectedCount = 1 Then 'if one value selected then load listboxes
            For J = 0 To pageOptionsGeneral.ScalesFrameMaker.Items.Count - 1
                ' Border.CustomScale holds four slots per border, so border KK's scale is at KK *
                ' 4; border 2, for example, reads CustomScale(8). The first item whose text,
                ' converted by CShort, equals that value is selected. If no item matches, the
                ' earlier selection stays. Item text that is not numeric raises an error and jumps
                ' to err.
                If CShort(VB6.GetItemString(pageOptionsGeneral.ScalesFrameMaker, J)) = ROADS.PortVal(Border.CustomScale(KK * 4)) Then
                    pageOptionsGeneral.ScalesFrameMaker.SelectedIndex = J
                    Exit For
                End If
            Next

            ' Matches the steps the same way through CustomSteps(KK * 4).
            For J = 0 To pageOptionsGeneral.StepsFrameMaker.Items.Count - 1
                If CShort(VB6.GetItemString(pageOptionsGeneral.StepsFrameMaker, J)) = ROADS.PortVal(Border.CustomSteps(KK * 4)) Then
                    pageOptionsGeneral.StepsFrameMaker.SelectedIndex = J
                    Exit For
                End If
            Next
        End If
        ' Keeps the normal path from falling into the error handler below.
        Exit Sub
err:
        Value = 0 'an exei epilegei aphs
    End Sub
#End Region

End Class
