' Reads the stored general topography parameters, overwrites them with the current state of the
' topography options page, and writes them back, so any setting the page leaves alone keeps its
' stored value. Plane settings are applied only when View_Option_Selectes is 302, and breakline
' edits only when it is 302's sibling 303. Point-label settings are compared with their stored
' values, and any change flags the Topopointsnames layer in cil. Coordinate systems read from the
' table are handed to TopographySurface before the parameters are saved and the page is closed.
Partial Public Class Options
    Inherits System.Windows.Forms.Form

#Region "Private Members"
#End Region
    ''' <summary>
    ''' Must run while pageOptionsTopo is still open, because every value is read from its controls
    ''' and the page is closed only at the end.
    ''' </summary>
    Public Sub Save_Status_Topography()
        Dim answer
        Dim i, j, ii
        Dim generallparam As generalparameters.Parameters
        Dim Ddimens As Single
        Dim NeedRegen As Boolean
        Dim Coords() As String
        Dim Northing(), Easting() As Double
        Dim iLength As Int16
        ' Fills generallparam from storage first, which makes the sub a read-modify-write: fields
        ' not assigned below are saved back unchanged.
        generalParam.readparameters(generallparam)
        ' From here on, a statement that raises an error is skipped and execution continues, so
        ' one bad control value or index does not stop the parameters from being saved.
        On Error Resume Next

        ' A SelectedIndex of -1 means nothing is selected, and the layer keeps its existing scale
        ' index; the same guard is used for the other combo boxes below.
        If pageOptionsTopo.ScalesTContours.SelectedIndex <> -1 Then
            layersScaleIndex(LayersName("Topocontours0")) = pageOptionsTopo.ScalesTContours.SelectedIndex
        End If
        generallparam.tce = pageOptionsTopo.Elevations.CheckState
        generallparam.tcb = pageOptionsTopo.Barracks.CheckState
        generallparam.Tnf = pageOptionsTopo.nformat.CheckState
        ' Copies five entries, indices 0 to 4, of the locallayer and Elevv arrays into the
        ' parameter record.
        For i = 0 To 4
            generallparam.Tcla(i) = locallayer(i)
            generallparam.Televations(i) = Elevv(i)
        Next i

        ' When the default box is checked, 0 is stored. Otherwise a typed interval of 0 also
        ' stores 0, anything that rounds below 10 is raised to 10, and the rest is rounded by
        ' CShort. For example, 7.4 stores 10 and 12.6 stores 13.
        If pageOptionsTopo.interdef.CheckState = CheckState.Checked Then
            generallparam.DistanceReshet = 0
        Else
            Ddimens = PortVal(pageOptionsTopo.Gridinterval.Text)
            If Ddimens = 0 Then
                generallparam.DistanceReshet = 0
            Else
                If CShort(Ddimens) < 10 Then
                    generallparam.DistanceReshet = 10
                Else
                    generallparam.DistanceReshet = CShort(Ddimens)
                End If
            End If
        End If
        If pageOptionsTopo.BestElev.SelectedIndex <> -1 Then
            generallparam.BestElevation = pageOptionsTopo.BestElev.SelectedIndex
        End If
        generallparam.TopoAddDirection = pageOptionsTopo.chlDirection.CheckState
        generallparam.TopoStreamBeds = pageOptionsTopo.Chlstream.CheckState
        generallparam.TopoPaint = pageOptionsTopo.Chlpaint.CheckState
        If pageOptionsTopo.AddDisplay.CheckState = CheckState.Checked Then
            generallparam.SaveAddTopoHeights = True
        Else
            generallparam.SaveAddTopoHeights = False
        End If
        ' Plane settings from the page are copied onto every plane whose entry is selected in
        ' Tplanes.Planeslist, using the list position as the index into Planes.
        If View_Option_Selectes = 302 Then
            For i = 0 To Tplanes.Planeslist.Items.Count - 1
                If (Tplanes.Planeslist.GetSelected(i) = True) Then
                    If pageOptionsTopo.ScalesTPlanes.SelectedIndex <> -1 Then
                        Planes(i).plane_scale = pageOptionsTopo.ScalesTPlanes.SelectedIndex
                    End If
                    Planes(i).Fill = ColorTranslator.ToWin32(pageOptionsTopo.Fcolor.BackColor)
                    Planes(i).Contours = pageOptionsTopo.Contours.CheckState
                    Planes(i).Names = pageOptionsTopo.Names.CheckState
                    Planes(i).area = pageOptionsTopo.Area.CheckState
                    Planes(i).Perimeter = pageOptionsTopo.Perimeter.CheckState
                    Planes(i).Distances = pageOptionsTopo.Distances.CheckState
                    Planes(i).Bearings = pageOptionsTopo.Bearings.CheckState
                    Planes(i).coor_names = pageOptionsTopo.coor_names.CheckState
                    Planes(i).Coor_elevations = pageOptionsTopo.Coor_elevations.CheckState
                    Planes(i).Coor_circled = pageOptionsTopo.Coor_circled.CheckState
                    Planes(i).Coor_border = pageOptionsTopo.Coor_border.CheckState
                    ' Each combo index is shifted up by one, so index 2 stores 3. An index outside
                    ' the listed cases, including -1 for no selection, leaves the plane's stored
                    ' value unchanged.
                    Select Case pageOptionsTopo.DistState.SelectedIndex
                        Case 0
                            Planes(i).DistanceLocation = 1
                        Case 1
                            Planes(i).DistanceLocation = 2
                        Case 2
                            Planes(i).DistanceLocation = 3
                        Case 3
                            Planes(i).DistanceLocation = 4
                    End Select
                    Select Case pageOptionsTopo.BearStat1.SelectedIndex
                        Case 0
                            Planes(i).BearingsLocation = 1
                        Case 1
                            Planes(i).BearingsLocation = 2
                    End Select
                    Select Case pageOptionsTopo.BearStat2.SelectedIndex
                        Case 0
                            Planes(i).BearingsStatus = 1
                        Case 1
                            Planes(i).BearingsStatus = 2
                    End Select
                    Select Case pageOptionsTopo.BorderStat.SelectedIndex
                        Case 0
                            Planes(i).BorderNamesLocation = 1
                        Case 1
                            Planes(i).BorderNamesLocation = 2
                        Case 2
                            Planes(i).BorderNamesLocation = 3
                    End Select
                    Select Case pageOptionsTopo.CircStat.SelectedIndex
                        Case 0
                            Planes(i).CircleTrimm = 1
                        Case 1
                            Planes(i).CircleTrimm = 2
                    End Select
                    Select Case pageOptionsTopo.CircRect.SelectedIndex
                        Case 0
                            Planes(i).BorderFrame = 1
                        Case 1
                            Planes(i).BorderFrame = 2
                    End Select
                    Planes(i).ShowPointinCircle = pageOptionsTopo.ShowPoint.CheckState
                    ' Stores 0 when option Ha(11) is checked and 1 for any other state.
                    If pageOptionsTopo.Ha(11).Checked = True Then
                        Planes(i).hectdisplay = 0
                    Else
                        Planes(i).hectdisplay = 1
                    End If
                    Planes(i).DoubleBorderLines = pageOptionsTopo.DoubleBorder.CheckState
                    ' The offset is assigned only when the text is non-empty and numeric, so blank
                    ' or non-numeric input keeps the plane's previous offset.
                    If pageOptionsTopo.OffsetBorder.Text <> "" Then
                        If IsNumeric(pageOptionsTopo.OffsetBorder.Text) Then
                            Planes(i).DoubleBorderOffset = pageOptionsTopo.OffsetBorder.Text
                        End If
                    End If
                    ' This is written once for each selected plane, with the same value every
                    ' time. If no plane is selected, it is not written at all.
                    generallparam.PlanesLayoutScale = pageOptionsTopo.LaySca.SelectedIndex
                End If
            Next

            ' The first checked AreaUnits button, from 0 to 5, decides the stored index. If none
            ' is checked, the value read from storage remains.
            For i = 0 To 5
                If pageOptionsTopo.AreaUnits(i).Checked Then
                    generallparam.TAreaDisplay = i
                    Exit For
                End If
            Next i
            'Distance Unit
            For i = 0 To 2
                If pageOptionsTopo.DistanceUnits(i).Checked Then
                    generallparam.TDistanceDisplay = i
                    Exit For
                End If
            Next i

            If pageOptionsTopo.opDataPrecesionTrue.Checked = True Then
                generallparam.TopoPlanesDataPrecesion = True
            Else
                generallparam.TopoPlanesDataPrecesion = False
            End If

            If pageOptionsTopo.OrthoPhotoPath.Text <> "" Then
                generallparam.TopoPlanesRasterPath = pageOptionsTopo.OrthoPhotoPath.Text
            End If

            If pageOptionsTopo.ShowBeacTab.CheckState = CheckState.Checked Then
                generallparam.TopoPlanShowBeaconTable = False
            Else
                generallparam.TopoPlanShowBeaconTable = True
            End If

            ' Stores 0 for None_land, 1 for RC_land, and 2 when neither of those is checked.
            If pageOptionsTopo.None_land.Checked = True Then
                generallparam.TopoPlanesCOFOTDPType = 0
            Else
                If (pageOptionsTopo.RC_land.Checked = True) Then
                    generallparam.TopoPlanesCOFOTDPType = 1
                Else
                    generallparam.TopoPlanesCOFOTDPType = 2
                End If
            End If

            If (pageOptionsTopo.Gov_land.Checked = True) Then
                generallparam.TopoPlanesSurveyType = 0
            Else
                generallparam.TopoPlanesSurveyType = 1
            End If

            ' Pres0 stores precision 1, and any other choice stores 2.
            If (pageOptionsTopo.Pres0.Checked = True) Then
                generallparam.TopoPlanesDistancePrecision = 1
            Else
                generallparam.TopoPlanesDistancePrecision = 2
            End If
        End If
        If View_Option_Selectes = 303 Then
            ' List position i maps to tbreak(i + 1), so the breakline array is addressed from 1.
            For i = 0 To Tbreakline.lineslist.Items.Count - 1
                If (Tbreakline.lineslist.GetSelected(i) = True) Then
                    writetoline(tbreak(i + 1))
                End If
            Next
            answer = writetoline(currbreak)
            If answer Then 'if new line was created> draw polyline from last point to current point.
                ' numberofcoor is the index of the last vertex. The segment is drawn from the
                ' vertex before it to that vertex, and the last point is kept in
                ' tbreak_lastx/tbreak_lasty for the next segment.
                CurrentPolyline(currbreak.Coorx(currbreak.numberofcoor - 1), currbreak.Coory(currbreak.numberofcoor - 1), currbreak.Coorx(currbreak.numberofcoor), currbreak.Coory(currbreak.numberofcoor))
                tbreak_lastx = currbreak.Coorx(currbreak.numberofcoor)
                tbreak_lasty = currbreak.Coory(currbreak.numberofcoor)
                If Tbreakline.CoorGrid.TextMatrix(Tbreakline.CoorGrid.Rows - 2, 0) = "" Then
                    Tbreakline.CoorGrid.RemoveItem((Tbreakline.CoorGrid.Rows))
                End If
                ' Walks downward so that removing a row does not shift rows still to be checked.
                ' Row 0 and the final row are never examined.
                For ii = Tbreakline.CoorGrid.Rows - 2 To 1 Step -1
                    If Tbreakline.CoorGrid.TextMatrix(ii, 0) = "" Then
                        Tbreakline.CoorGrid.RemoveItem(ii)
                    End If
                Next
                ' Inserting at Rows - 1 places a blank row just before the final row. After the
                ' insert, Rows - 2 is that new row, and it receives the first coordinate name.
                Tbreakline.CoorGrid.AddItem("", Tbreakline.CoorGrid.Rows - 1)
                Tbreakline.CoorGrid.TextMatrix(Tbreakline.CoorGrid.Rows - 2, 0) = currbreak.CoorName(1)
            End If
            cil(LayersName("Topobreak")) = True
        End If

        ' NeedRegen records whether any point-label setting below differs from its stored value.
        ' Each comparison also writes the new value only when it differs.
        NeedRegen = False

        If generallparam.tpn <> pageOptionsTopo.NamesCoor.CheckState Then
            generallparam.tpn = pageOptionsTopo.NamesCoor.CheckState
            NeedRegen = True
        End If
        If generallparam.tpe <> pageOptionsTopo.ElevationsCoor.CheckState Then
            generallparam.tpe = pageOptionsTopo.ElevationsCoor.CheckState
            NeedRegen = True
        End If
        If generallparam.tpc <> pageOptionsTopo.Circled.CheckState Then
            generallparam.tpc = pageOptionsTopo.Circled.CheckState
            NeedRegen = True
        End If
        If generallparam.Tpcode <> pageOptionsTopo.Codesin.CheckState Then
            generallparam.Tpcode = pageOptionsTopo.Codesin.CheckState
            NeedRegen = True
        End If
        If generallparam.Tpcr <> pageOptionsTopo.Crosses.CheckState Then
            generallparam.Tpcr = pageOptionsTopo.Crosses.CheckState
            NeedRegen = True
        End If
        If generallparam.Tmillim <> pageOptionsTopo.millim.CheckState Then
            generallparam.Tmillim = pageOptionsTopo.millim.CheckState
            NeedRegen = True
        End If
        If pageOptionsTopo.BarracksCoor.SelectedIndex <> -1 Then
            If generallparam.Tpba <> pageOptionsTopo.BarracksCoor.SelectedIndex Then
                generallparam.Tpba = pageOptionsTopo.BarracksCoor.SelectedIndex
                NeedRegen = True
            End If
        End If
        If pageOptionsTopo.format_Renamed.SelectedIndex <> -1 Then
            If generallparam.Tpoformat <> pageOptionsTopo.format_Renamed.SelectedIndex Then
                generallparam.Tpoformat = pageOptionsTopo.format_Renamed.SelectedIndex
                NeedRegen = True
            End If
        End If
        If pageOptionsTopo.ScaleCoor.SelectedIndex <> -1 Then
            If layersScaleIndex(LayersName("Topopointsnames")) <> pageOptionsTopo.ScaleCoor.SelectedIndex Then
                layersScaleIndex(LayersName("Topopointsnames")) = pageOptionsTopo.ScaleCoor.SelectedIndex
                NeedRegen = True
            End If
        End If
        ' The new mode stored below is the opposite of StMode.Checked, so the stored value changes
        ' exactly when it currently equals the checkbox.
        If (generallparam.Topo_Blocks_Mode = pageOptionsTopo.StMode.Checked) Then
            NeedRegen = True
        End If
        If NeedRegen Then
            cil(LayersName("Topopointsnames")) = True
        End If

        ' Tpoformat has already been updated above, so FilterNames is enabled only in StMode with
        ' the newly chosen format 1. In every other case it is disabled.
        If pageOptionsTopo.StMode.Checked Then
            generallparam.Topo_Blocks_Mode = False
            If generallparam.Tpoformat = 1 Then
                surfaceFrm.ToolbarTopo.Items("FilterNames").Enabled = True
            Else
                surfaceFrm.ToolbarTopo.Items("FilterNames").Enabled = False
            End If
        Else
            generallparam.Topo_Blocks_Mode = True
            surfaceFrm.ToolbarTopo.Items("FilterNames").Enabled = False
        End If

        generallparam.BlockAttributesShowName = CBool(IIf(pageOptionsTopo.cbBlockNames.CheckState = CheckState.Checked, 0, 1))
        generallparam.BlockAttributesShowElevation = CBool(IIf(pageOptionsTopo.cbBlockElevations.CheckState = CheckState.Checked, 0, 1))
        generallparam.BlockAttributesShowAdditionalData = CBool(IIf(pageOptionsTopo.cbBlockAdditionalData.CheckState = CheckState.Checked, 0, 1))

        ' The two CheckState values are stored directly and are not converted to Booleans.
        generallparam.AutoFreezeExceptTopoPoints = pageOptionsTopo.AutoFreeze.CheckState
        generallparam.ClipIntersectionArea = pageOptionsTopo.ClipIntersection.CheckState
        ' Fills the three arrays and iLength from the coordinate system table. They are passed on
        ' only when at least one entry was read, so an empty table leaves TopographySurface's
        ' coordinate systems as they were.
        ReadFromCoordSystemTable(Coords, Northing, Easting, iLength)
        If iLength > 0 Then
            TopographySurface.SetCoordSystems(Coords, Northing, Easting, iLength)
        End If
        ' Persists the whole record, including the fields changed in the branches above, before
        ' the page is closed.
        generalParam.writeparameters(generallparam)
        pageOptionsTopo.Close()
    End Sub
End Class
