Option Strict Off
Option Explicit On

Partial Public Class Options
    Inherits System.Windows.Forms.Form

    'variable indicates the according key select in the options form
    'indicates also which source code is responsible for the load of
    'options variable stataus

    Public Sub Load_Status_Topography()
        Dim i, g As Object
        Dim stats As GeneralParameters.Parameters

        ' This call comes before the On Error statement, so a failure while reading the parameters
        ' is not caught by errgot and leaves the method.
        GlobalParams.generalParam.readparameters(stats)
        ' From here on, a statement that fails is skipped and loading continues with the next one,
        ' so one bad stored value leaves its control unchanged without stopping the other
        ' settings.
        On Error GoTo errgot
        Save_Status(0) = True

        ' Loading Begins

        ' TOPOGRAPHY COMMON OPTIONS
        '-------------------------------------------
        ' scale to layer
        pageOptionsTopo.ScalesTContours.SelectedIndex = layersScaleIndex(LayersName.Item("Topocontours0"))
        ' elevation show or not
        pageOptionsTopo.Elevations.CheckState = stats.tce
        'depict contour snake
        pageOptionsTopo.Barracks.CheckState = stats.tcb
        ' Nodes' table in insert blocks
        pageOptionsTopo.nformat.CheckState = stats.Tnf
        ' retrieve layer selection for contours
        For g = 0 To 4
            ' Indexes 0 to 4 cover the five contour codes, each with its own layer and elevation.
            locallayer(g) = stats.Tcla(g)
            'layer elevation for each contour code
            Elevv(g) = stats.Televations(g)
        Next g
        ' contour interval
        If stats.DistanceReshet = 0 Then
            ' A stored interval of 0 means the default interval, shown as the word "Default".
            pageOptionsTopo.interdef.CheckState = CheckState.Checked
            pageOptionsTopo.Gridinterval.Text = "Default"
        Else
            pageOptionsTopo.interdef.CheckState = CheckState.Unchecked
            ' Str$ puts a leading space before non-negative numbers, which Trim$ removes: 5 gives
            ' " 5", then "5".
            pageOptionsTopo.Gridinterval.Text = Trim$(Str$(stats.DistanceReshet))
        End If
        ' best elevation
        If stats.BestElevation <> 0 And stats.BestElevation <> 1 Then
            ' Only 0 and 1 are valid stored values; anything else falls back to the first entry.
            pageOptionsTopo.BestElev.SelectedIndex = 0
        Else
            pageOptionsTopo.BestElev.SelectedIndex = stats.BestElevation
        End If
        'restore the layer corespondent with index selected
        pageOptionsTopo.layerslist.SelectedIndex = 0
        pageOptionsTopo.showlayer(pageOptionsTopo.layerslist.SelectedIndex)
        checker(43) = 0

        'add direction nodes
        pageOptionsTopo.chlDirection.CheckState = stats.TopoAddDirection
        'add Stream Beds  block
        pageOptionsTopo.Chlstream.CheckState = stats.TopoStreamBeds
        'inserts painting block
        pageOptionsTopo.Chlpaint.CheckState = stats.TopoPaint
        'prtojection heights node as elevation and additional top points type node
        If stats.SaveAddTopoHeights = True Then
            pageOptionsTopo.AddDisplay.CheckState = CheckState.Checked
        Else
            pageOptionsTopo.AddDisplay.CheckState = CheckState.Unchecked
        End If


        ' TOPOGRAPHY PLANES OPTIONS
        '-------------------------------------------
        'option values for topography planes
        If View_Option_Selectes = 302 Then
            ' When no plane is selected, SelectedIndex is -1 and the per-plane controls are
            ' skipped, but the unit and sheet settings below still load.
            Dim indx As Object = Tplanes.Planeslist.SelectedIndex
            If indx > -1 Then
                'scale to plane layer
                pageOptionsTopo.ScalesTPlanes.SelectedIndex = Planes(indx).plane_scale
                'plane fill color
                pageOptionsTopo.Fcolor.BackColor = ColorTranslator.FromOle(Planes(indx).Fill)
                ' plane name and area display
                pageOptionsTopo.Contours.CheckState = Planes(indx).Contours
                pageOptionsTopo.Names.CheckState = Planes(indx).Names
                pageOptionsTopo.Area.CheckState = Planes(indx).area
                ' plane perimeter and segments orientation and length display
                pageOptionsTopo.Perimeter.CheckState = Planes(indx).Perimeter
                pageOptionsTopo.Distances.CheckState = Planes(indx).Distances
                ' Each dependent control is enabled only while its parent box is checked, so this
                ' must follow the assignment of that box.
                If pageOptionsTopo.Distances.CheckState = CheckState.Checked Then
                    pageOptionsTopo.DistState.Enabled = True
                Else
                    pageOptionsTopo.DistState.Enabled = False
                End If
                pageOptionsTopo.Bearings.CheckState = Planes(indx).Bearings
                If pageOptionsTopo.Bearings.CheckState = CheckState.Checked Then
                    pageOptionsTopo.BearStat1.Enabled = True
                    pageOptionsTopo.BearStat2.Enabled = True
                Else
                    pageOptionsTopo.BearStat1.Enabled = False
                    pageOptionsTopo.BearStat2.Enabled = False
                End If
                'plane points elevation in block insert and coordonates and circle in this coordonates
                pageOptionsTopo.Contours.CheckState = Planes(indx).Contours
                pageOptionsTopo.coor_names.CheckState = Planes(indx).coor_names
                If pageOptionsTopo.coor_names.CheckState = CheckState.Checked Then
                    pageOptionsTopo.BorderStat.Enabled = True
                Else
                    pageOptionsTopo.BorderStat.Enabled = False
                End If
                pageOptionsTopo.Coor_elevations.CheckState = Planes(indx).Coor_elevations
                pageOptionsTopo.Coor_circled.CheckState = Planes(indx).Coor_circled
                If pageOptionsTopo.Coor_circled.CheckState = CheckState.Checked Then
                    pageOptionsTopo.CircStat.Enabled = True
                    pageOptionsTopo.ShowPoint.Enabled = True
                    pageOptionsTopo.CircRect.Enabled = True
                Else
                    pageOptionsTopo.CircStat.Enabled = False
                    pageOptionsTopo.ShowPoint.Enabled = False
                    pageOptionsTopo.CircRect.Enabled = False
                End If
                pageOptionsTopo.Coor_border.CheckState = Planes(indx).Coor_border
                ' border area border display type (dashed or solid) is one of the following
                Select Case Planes(indx).BorderFrame
                    Case 0, 1
                        pageOptionsTopo.CircRect.SelectedIndex = 0
                    Case 2
                        pageOptionsTopo.CircRect.SelectedIndex = 1
                End Select
                ' distances displayed as to left or in the midle or to the right
                Select Case Planes(indx).DistanceLocation
                    Case 1
                        pageOptionsTopo.DistState.SelectedIndex = 0
                    Case 2
                        pageOptionsTopo.DistState.SelectedIndex = 1
                    Case 3, 0
                        pageOptionsTopo.DistState.SelectedIndex = 2
                    Case 4
                        pageOptionsTopo.DistState.SelectedIndex = 3
                End Select
                ' bearings(segments azimuth) as to left or in the midle or to the right
                Select Case Planes(indx).BearingsLocation
                    Case 0, 1
                        pageOptionsTopo.BearStat1.SelectedIndex = 0
                    Case 2
                        pageOptionsTopo.BearStat1.SelectedIndex = 1
                End Select
                ' bearings(segments azimuth) displayed in polar units or as azimuth
                Select Case Planes(indx).BearingsStatus
                    Case 0, 1
                        pageOptionsTopo.BearStat2.SelectedIndex = 0
                    Case 2
                        pageOptionsTopo.BearStat2.SelectedIndex = 1
                End Select
                'names locations as Up-left, up and up-right toward Bearing or Distance
                Select Case Planes(indx).BorderNamesLocation
                    Case 0, 1
                        pageOptionsTopo.BorderStat.SelectedIndex = 0
                    Case 2
                        pageOptionsTopo.BorderStat.SelectedIndex = 1
                    Case 3
                        pageOptionsTopo.BorderStat.SelectedIndex = 2
                End Select
                ' Stored values 0 and 2 both select entry 1, and 1 selects entry 0.
                Select Case Planes(indx).CircleTrimm
                    Case 0
                        pageOptionsTopo.CircStat.SelectedIndex = 1
                    Case 2
                        pageOptionsTopo.CircStat.SelectedIndex = 1
                    Case 1
                        pageOptionsTopo.CircStat.SelectedIndex = 0
                End Select
                'flag that match if the coordinate point should be displayed in the circle
                pageOptionsTopo.ShowPoint.CheckState = Planes(indx).ShowPointinCircle
                'square or metters
                If Planes(indx).hectdisplay = 1 Then
                    pageOptionsTopo.Ha.Item(11).Checked = False
                    pageOptionsTopo.HECT.Item(6).Checked = True
                Else
                    pageOptionsTopo.Ha.Item(11).Checked = True
                    pageOptionsTopo.HECT.Item(5).Checked = True
                End If
                If Planes(indx).DoubleBorderLines = 1 Then
                    'double border lines flag check/uncheck
                    pageOptionsTopo.DoubleBorder.CheckState = CheckState.Checked
                    pageOptionsTopo.OffsetBorder.Enabled = True
                Else
                    pageOptionsTopo.DoubleBorder.CheckState = CheckState.Unchecked
                    pageOptionsTopo.OffsetBorder.Enabled = False
                End If
                'offset border
                pageOptionsTopo.OffsetBorder.Text = Planes(indx).DoubleBorderOffset.Format("0.0")
                ' topograohy planes scale to layer
                pageOptionsTopo.LaySca.SelectedIndex = stats.PlanesLayoutScale
            End If
            ' area units for plane display in options
            ' area unit first check list  validation
            If stats.TAreaDisplay >= 0 And stats.TAreaDisplay < 6 Then
                pageOptionsTopo.AreaUnits.Item(stats.TAreaDisplay).Checked = True
            Else
                pageOptionsTopo.AreaUnits.Item(1).Checked = True
            End If
            'Square metters ore hectars
            If pageOptionsTopo.AreaUnits.Item(5).Checked Then
                pageOptionsTopo.Ha.Item(11).Enabled = True
                pageOptionsTopo.HECT.Item(6).Enabled = True
            Else
                pageOptionsTopo.Ha.Item(11).Enabled = False
                pageOptionsTopo.HECT.Item(6).Enabled = False
            End If
            ' distance units for plane display in options
            If stats.TDistanceDisplay >= 0 And stats.TDistanceDisplay < 3 Then
                pageOptionsTopo.DistanceUnits.Item(stats.TDistanceDisplay).Checked = True
            Else
                pageOptionsTopo.DistanceUnits.Item(1).Checked = True
            End If
            ' Orthophotoplan path
            If Asc(stats.TopoPlanesRasterPath) <> 0 Then
                pageOptionsTopo.OrthoPhotoPath.Text = stats.TopoPlanesRasterPath
            Else
                ' The text is the folder of trueproject without its trailing backslash, so
                ' "D:\Jobs\site.dwg" gives "D:\Jobs\Situation_Map.jpg". Dir$ returns an empty
                ' string when the file is not there, and the box is then left unchanged.
                If Dir$(Mid$(trueproject, 1, InStrRev(trueproject, "\") - 1) & "\Situation_Map.jpg") <> "" Then
                    pageOptionsTopo.OrthoPhotoPath.Text = Mid$(trueproject, 1, InStrRev(trueproject, "\") - 1) & "\Situation_Map.jpg"
                End If
            End If
            ' Beacons' table settings value
            If stats.TopoPlanShowBeaconTable = True Then
                pageOptionsTopo.ShowBeacTab.CheckState = CheckState.Unchecked
            Else
                pageOptionsTopo.ShowBeacTab.CheckState = CheckState.Checked
            End If
            'sheet type and size setting value
            If stats.PlanesModeInt = 3 Then
                pageOptionsTopo.Picturesurvey1.Visible = True
                pageOptionsTopo.PictureSurvey2.Visible = True
            Else
                pageOptionsTopo.Picturesurvey1.Visible = False
                pageOptionsTopo.PictureSurvey2.Visible = False
            End If
            ' CF-OCOT-DP type setting value
            Select Case stats.TopoPlanesCOFOTDPType
                Case 0
                    pageOptionsTopo.None_land.Checked = True
                Case 1
                    pageOptionsTopo.RC_land.Checked = True
                Case 2
                    pageOptionsTopo.RG_land.Checked = True
            End Select
            ' Type od survey (private/State survey)
            If stats.TopoPlanesSurveyType = 0 Then
                pageOptionsTopo.Gov_land.Checked = True
            Else
                pageOptionsTopo.Priv_land.Checked = True
            End If
            ' distance numeric values presision 1 or 2 decimal digits
            If stats.TopoPlanesDistancePrecision = 1 Then
                pageOptionsTopo.Pres0.Checked = True
            Else
                pageOptionsTopo.Pres00.Checked = True
            End If
        End If

        ' TOPOGRAPHY POLYLINES OPTIONS
        '-------------------------------------------

        'TOPOPOLYLINES
        '-------------------------
        If View_Option_Selectes = 303 Then
            'add line types items in line type combo
            pageOptionsTopo.Linetype.Items.Add("None")
            ' The order of these items gives the indexes stored in tbreak Linetype, so an insert
            ' or reorder here changes how saved line types are read.
            pageOptionsTopo.Linetype.Items.Add("Continuous")
            pageOptionsTopo.Linetype.Items.Add("Fence")
            pageOptionsTopo.Linetype.Items.Add("Left cliff")
            pageOptionsTopo.Linetype.Items.Add("Right cliff")
            pageOptionsTopo.Linetype.Items.Add("Left slope")
            pageOptionsTopo.Linetype.Items.Add("Right slope")
            pageOptionsTopo.Linetype.Items.Add("Distances")
            'add line width items in line width combo
            For i = 1 To 10
                ' The widths are "1" to "10", so the stored index 0 means width 1.
                pageOptionsTopo.Linewidth.Items.Add(Trim$(Str$(i)))
            Next i
            ' As with the line types, the item order must match the indexes stored in tbreak
            ' Linelayer.
            pageOptionsTopo.Linelayer.Items.Add("Breaklines")
            pageOptionsTopo.Linelayer.Items.Add("Roads")
            pageOptionsTopo.Linelayer.Items.Add("Buildings")
            pageOptionsTopo.Linelayer.Items.Add("Sidewalks")
            pageOptionsTopo.Linelayer.Items.Add("Fences")
            pageOptionsTopo.Linelayer.Items.Add("Cliffs")
            pageOptionsTopo.Linelayer.Items.Add("Slopes")
            If Tbreakline.lineslist.SelectedIndex > -1 Then
                g = Tbreakline.lineslist.SelectedIndex
            Else
                ' if selected index = -1 means that the list as selected Items
                g = 0
                ' The first selected item is used; if none is selected, g stays 0.
                For i = 0 To Tbreakline.lineslist.Items.Count - 1
                    If Tbreakline.lineslist.GetSelected(i) = True Then
                        g = i
                        Exit For
                    End If
                Next i
            End If
            ' retrieve the linequivalent line style
            ' line type retrieve
            pageOptionsTopo.Linetype.SelectedIndex = tbreak(g + 1).Linetype
            'line layer retrieve
            pageOptionsTopo.Linelayer.SelectedIndex = tbreak(g + 1).Linelayer
            ' line width retrieve
            pageOptionsTopo.Linewidth.SelectedIndex = tbreak(g + 1).Linewidth
            ' line closed flag retrieve
            pageOptionsTopo.closed_Renamed.CheckState = tbreak(g + 1).closed
            ' line breakline flag retrieve
            pageOptionsTopo.Break.CheckState = tbreak(g + 1).BreakLine
        End If
        'TOPOPOINTS
        '-------------------------
        'scale to layer
        pageOptionsTopo.ScaleCoor.SelectedIndex = layersScaleIndex(LayersName.Item("Topopointsnames"))
        ' points name and elevation int the symbol insert (block)
        pageOptionsTopo.NamesCoor.CheckState = stats.tpn
        pageOptionsTopo.ElevationsCoor.CheckState = stats.tpe
        ' code as dissabled text near coordinate point location
        pageOptionsTopo.Codesin.CheckState = stats.Tpcode
        ' point display as circled 
        pageOptionsTopo.Circled.CheckState = stats.tpc
        ' point display as crosses 
        pageOptionsTopo.Crosses.CheckState = stats.Tpcr
        'display beacons' table
        pageOptionsTopo.BarracksCoor.SelectedIndex = stats.Tpba
        'node display fromat in insert block (NULL)(0,00)(0.00)
        pageOptionsTopo.format_Renamed.SelectedIndex = stats.Tpoformat
        'flag HECTOMETERS
        pageOptionsTopo.millim.CheckState = stats.Tmillim
        ' display insert blocks as points features or blocks
        If stats.Topo_Blocks_Mode = False Then
            ' In point feature mode the per-point display controls are enabled; in block mode all
            ' of them are disabled.
            pageOptionsTopo.StMode.Checked = True
            pageOptionsTopo.NamesCoor.Enabled = True
            pageOptionsTopo.ElevationsCoor.Enabled = True
            pageOptionsTopo.Codesin.Enabled = True
            pageOptionsTopo.Circled.Enabled = True
            pageOptionsTopo.Crosses.Enabled = True
            pageOptionsTopo.millim.Enabled = True
            pageOptionsTopo.BarracksCoor.Enabled = True
            pageOptionsTopo.format_Renamed.Enabled = True
        Else
            pageOptionsTopo.BlMode.Checked = True
            pageOptionsTopo.NamesCoor.Enabled = False
            pageOptionsTopo.ElevationsCoor.Enabled = False
            pageOptionsTopo.Codesin.Enabled = False
            pageOptionsTopo.Circled.Enabled = False
            pageOptionsTopo.Crosses.Enabled = False
            pageOptionsTopo.millim.Enabled = False
            pageOptionsTopo.BarracksCoor.Enabled = False
            pageOptionsTopo.format_Renamed.Enabled = False
        End If
        ' display point name or elevation attached as block parameter
        If stats.BlockAttributesShowName = True Then
            ' The stored flag maps inversely: True shows the box unchecked.
            pageOptionsTopo.cbBlockNames.CheckState = CheckState.Unchecked
        Else
            pageOptionsTopo.cbBlockNames.CheckState = CheckState.Checked
        End If
        If stats.BlockAttributesShowElevation = True Then
            ' The stored flag maps inversely: True shows the box unchecked.
            pageOptionsTopo.cbBlockElevations.CheckState = CheckState.Unchecked
        Else
            pageOptionsTopo.cbBlockElevations.CheckState = CheckState.Checked
        End If
        ' display additional data attached as block parameter
        If stats.BlockAttributesShowAdditionalData = True Then
            ' The stored flag maps inversely: True shows the box unchecked.
            pageOptionsTopo.cbBlockAdditionalData.CheckState = CheckState.Unchecked
        Else
            pageOptionsTopo.cbBlockAdditionalData.CheckState = CheckState.Checked
        End If

        ' autofreeze all layers except wireframes and point features block layers
        pageOptionsTopo.AutoFreeze.CheckState = stats.AutoFreezeExceptTopoPoints
        ' setting clip intersection layer to maintain the layerbelow clip layer above
        pageOptionsTopo.ClipIntersection.CheckState = stats.ClipIntersectionArea

        ' coordinate systems
        Dim tmp_coord_name() As String
        Dim tmp_coord_xr() As Double
        Dim tmp_coord_yr() As Double
        Dim tmp_coord_defined As Short
        ' The four arguments are filled by this call, and the table is filled only when at least
        ' one system is defined.
        TopographySurface.GetCoordSystems(tmp_coord_name, tmp_coord_xr, tmp_coord_yr, tmp_coord_defined)
        If tmp_coord_defined > 0 Then FillCoordSystemTable(tmp_coord_name, tmp_coord_xr, tmp_coord_yr, tmp_coord_defined)
        ' Without this, execution would fall into errgot, and Resume Next with no active error
        ' raises a run-time error.
        Exit Sub
errgot:
        ' This resumes at the statement after the one that failed.
        Resume Next
    End Sub
End Class
