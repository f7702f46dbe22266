' Copies the pipe options pages into the shared general parameters and, for the sections page,
' into the pipes_types table of the pipes database. Save_Status_Pipes reads the stored parameters
' and applies the controls of the page chosen by View_Option_Selectes (901, 902 or 903). It also
' applies a set of layout settings taken on every call, then writes the parameters back at the
' end. The pipe type code picks which layer scale, which pipes_types row and which set of suffixed
' parameter fields receive the values. For a water-supply pipeline the sections branch also
' refreshes design title, manhole and ground data on the sections form, and a runtime error jumps
' to a handler that skips the final write.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class Options
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Needs the options page controls, Pipes_horizontal and, for page 903, PipesSectionsAcad_frm
    ''' to be loaded, and the pipes database open, because every branch reads them directly without
    ''' checks.
    ''' </summary>
    Private Sub Save_Status_Pipes()
        Dim i As Short, slopes() As Double, bellin() As Double, bellout() As Double, b() As Single, curPipeType As Short
        Dim pipesid As Integer, index As Short, rsgr As Object, pipelen() As Double, DrainageLen() As Double, r() As Single
        Dim pipesadd() As Single, num1 As Short
        Dim excav() As Single, displaygr As Short, excav2() As Single, rcount As Short, pipesgradd() As Double, PipeName As String
        Dim increaseAmount As Short, nnnn As Short, PipeInterval As Single, j As Short
        Dim pipesaddgr1 As Double, pipesaddgr2 As Double
        Dim num2 As Short, option1 As Short
        Dim strtmp() As String, names() As String, comments() As String
        Dim param As GeneralParameters.Parameters
        ' param starts from the stored values, so any field the current page does not touch is
        ' written back unchanged by writeparameters at the end.
        GlobalParams.generalParam.readparameters(param)
        ' Indices 0 to 3 match the pipe type codes, and the names serve as the pipes_types key on
        ' the sections page.
        Dim strPipeTypes(3) As String
        On Error GoTo ErrHandler

        ' Plan page: the pipe type comes from the Pipes_list row whose name is selected in
        ' Pipes_horizontal.Combo1.
        If View_Option_Selectes = 901 Then
            ' Single quotes in the name are doubled so they stay inside the SQL literal, for
            ' example Line 'A' becomes Line ''A''.
            rsgr = pipes.pipesdb.OpenRecordset("select * from Pipes_list where pipes_name ='" & _
                   Replace(VB6.GetItemString(Pipes_horizontal.Combo1, Pipes_horizontal.Combo1.SelectedIndex), "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' With no matching row PipeType keeps whatever value it already held; a null
            ' pipes_type falls back to the default type in param.
            If rsgr.RecordCount > 0 Then
                If Not (IsDBNull(rsgr.fields("pipes_type").Value)) Then
                    PipeType = rsgr.fields("pipes_type").Value
                Else
                    PipeType = param.Piptype
                End If
            End If
            rsgr.Close()
            rsgr = Nothing
            ' The selected scale index is stored against the layer of the current pipe type, 0 to
            ' 3. Any other type code, or no selection (-1), leaves every layer scale as it was.
            If pageOptionsPipes.Pipescombo.SelectedIndex <> -1 Then
                If PipeType = 0 Then
                    layersScaleIndex(LayersName("Sewage_layout")) = pageOptionsPipes.Pipescombo.SelectedIndex
                ElseIf PipeType = 1 Then
                    layersScaleIndex(LayersName("Drainage_layout")) = pageOptionsPipes.Pipescombo.SelectedIndex
                ElseIf PipeType = 2 Then
                    layersScaleIndex(LayersName("Water_layout")) = pageOptionsPipes.Pipescombo.SelectedIndex
                ElseIf PipeType = 3 Then
                    layersScaleIndex(LayersName("Cables_layout")) = pageOptionsPipes.Pipescombo.SelectedIndex
                End If
            End If
            ' An empty counter box stores 0. Other text is converted implicitly because Option
            ' Strict is Off, and text that is not a number raises an error that goes to the
            ' handler, so nothing is saved.
            If pageOptionsPipes.countboxPipes.Text = "" Then
                param.Pipescounter = 0%
            Else
                param.Pipescounter = pageOptionsPipes.countboxPipes.Text
            End If
            ' Same implicit conversion as the counter; an empty or non-numeric width also ends in
            ' the handler.
            param.PipeWidth = pageOptionsPipes.plwidth.Text
            ' Stores 0 when StandP is selected and 1 for the other choice.
            If pageOptionsPipes.StandP.Checked Then
                param.PipeDataDisplay = 0%
            Else
                param.PipeDataDisplay = 1%
            End If

            If pageOptionsPipes.DisplayAngle.CheckState = System.Windows.Forms.CheckState.Checked Then
                param.DisplayPipeAngle = True
            Else
                param.DisplayPipeAngle = False
            End If
            If pageOptionsPipes.ShowType.CheckState = System.Windows.Forms.CheckState.Checked Then
                param.ShowPipetypeonLayout = True
            Else
                param.ShowPipetypeonLayout = False
            End If

            ' Stores 1 when the first precision option is chosen and 2 otherwise.
            If pageOptionsPipes.optPrecisionHoriz1.Checked Then
                param.PipeLinesSlopesPrecisionHorizontal = 1
            Else
                param.PipeLinesSlopesPrecisionHorizontal = 2
            End If
        End If

        If pageOptionsPipes.chbLayoutForceAllData.CheckState = System.Windows.Forms.CheckState.Checked Then
            param.PipesLayoutForceAllData = True
        Else
            param.PipesLayoutForceAllData = False
        End If

        ' CBool of a CheckState gives False only for Unchecked; Checked and Indeterminate both
        ' give True.
        param.PipesLayoutUsePrefixWaterSupply = CBool(pageOptionsPipes.chbUsePrefix.CheckState)
        ' The prefix box is enabled before SetWSPrefixTextToForm is called, and this happens on
        ' every call regardless of the checkbox.
        Pipes_horizontal.txtPtrefix.Enabled = True
        Pipes_horizontal.SetWSPrefixTextToForm()

        With param.PipesLayoutWSDisplayAttribute
            .Name = pageOptionsPipes.chbName.Checked
            .TurnNumber = pageOptionsPipes.chbTurn.Checked
            .CoorX = pageOptionsPipes.chbCoorX.Checked
            .CoorY = pageOptionsPipes.chbCoorY.Checked
            .Angle = pageOptionsPipes.chbAngle.Checked
            .Station = pageOptionsPipes.chbStation.Checked
        End With

        ' Sections page: values go into the pipes_types rows of the current pipeline's type and
        ' into the type-specific parameter fields.
        If View_Option_Selectes = 903 Then

            strPipeTypes(0) = "Sewage"
            strPipeTypes(1) = "Drainage"
            strPipeTypes(2) = "Water Supply"
            strPipeTypes(3) = "Cables"

            Dim rs As DAO.Recordset

            GlobalParams.generalParam.readparameters(param)
            ' The pipeline is named by the text of cmbPipelineName, with quotes doubled as on the
            ' plan page.
            rs = pipes.pipesdb.OpenRecordset("select * from pipes_list where pipes_name ='" & _
            Replace(PipesSectionsAcad_frm.cmbPipelineName.Text, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' With no row for the pipeline, or a null type, the default type in param is used. A
            ' code outside 0 to 3 makes strPipeTypes(curPipeType) fail with an index error that
            ' goes to the handler.
            If rs.RecordCount > 0 Then
                If Not (IsDBNull(rs.Fields("pipes_type").Value)) Then
                    curPipeType = rs.Fields("pipes_type").Value
                Else
                    curPipeType = param.Piptype
                End If
            Else
                curPipeType = param.Piptype
            End If


            rs.Close()
            rs = Nothing

            ' The pipes_types row for the type name is created on demand: when none exists, a row
            ' holding only the name is added through the table and the query is opened again. This
            ' lets the loop below find it.
            rsgr = pipes.pipesdb.OpenRecordset("select * from pipes_types where pipes_type ='" & strPipeTypes(curPipeType) & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If rsgr.RecordCount = 0 Then
                rsgr.Close()
                rsgr = pipes.pipesdb.OpenRecordset("pipes_types", DAO.RecordsetTypeEnum.dbOpenTable)
                rsgr.AddNew()
                rsgr.Fields("pipes_type").Value = strPipeTypes(curPipeType)
                rsgr.Update()
                rsgr.Close()
                rsgr = pipes.pipesdb.OpenRecordset("select * from pipes_types where pipes_type ='" & strPipeTypes(curPipeType) & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            End If
            ' The else branch runs only when the query still returns no rows. It adds a row
            ' through the open dynaset with the same values the loop writes, but without a
            ' pipes_type value.
            If rsgr.RecordCount <> 0 Then
                ' A DAO dynaset's RecordCount counts only rows visited so far; moving to the last
                ' row first makes the count cover every match, so the loop edits all of them.
                rsgr.MoveLast()
                rsgr.MoveFirst()
                ' Every row with this type name gets the same values, so duplicate rows stay
                ' identical.
                For strPipeTypesRecordCount As Short = 1 To rsgr.RecordCount
                    rsgr.Edit()
                    ' -1 is the DAO True value, so keep_slopes is always set on save.
                    rsgr.Fields("keep_slopes").Value = -1
                    ' A blank cover box is stored as a single space rather than an empty string;
                    ' otherwise the trimmed text is stored. pipe_cover below follows the same
                    ' rule.
                    If Trim(pageOptionsPipes.Text1.Text) = "" Then
                        rsgr.Fields("cover").Value = " "
                    Else
                        rsgr.Fields("cover").Value = Trim(pageOptionsPipes.Text1.Text)
                    End If
                    If Trim(pageOptionsPipes.Text2.Text) = "" Then
                        rsgr.Fields("pipe_cover").Value = " "
                    Else
                        rsgr.Fields("pipe_cover").Value = Trim(pageOptionsPipes.Text2.Text)
                    End If
                    ' Stores the combo's index directly, which is -1 when nothing is selected.
                    rsgr.Fields("slope_calculation").Value = pageOptionsPipes.Combo1.SelectedIndex
                    ' external_drop is written only when the box has text, so clearing the box
                    ' keeps the value already stored.
                    If Trim(pageOptionsPipes.Text3.Text) <> "" Then
                        rsgr.Fields("external_drop").Value = makestring(pageOptionsPipes.Text3.Text, False)
                    End If
                    rsgr.Update()
                    rsgr.MoveNext()
                Next
            Else
                rsgr.AddNew()
                rsgr.Fields("keep_slopes").Value = -1
                If Trim(pageOptionsPipes.Text1.Text) = "" Then
                    rsgr.Fields("cover").Value = " "
                Else
                    rsgr.Fields("cover").Value = Trim(pageOptionsPipes.Text1.Text)
                End If
                If Trim(pageOptionsPipes.Text2.Text) = "" Then
                    rsgr.Fields("pipe_cover").Value = " "
                Else
                    rsgr.Fields("pipe_cover").Value = Trim(pageOptionsPipes.Text2.Text)
                End If
                rsgr.Fields("slope_calculation").Value = pageOptionsPipes.Combo1.SelectedIndex
                If Trim(pageOptionsPipes.Text3.Text) <> "" Then
                    rsgr.Fields("external_drop").Value = makestring(pageOptionsPipes.Text3.Text, False)
                End If
                rsgr.Update()
            End If

            ' Type 0 writes the unsuffixed fields, type 1 the Drainage fields, and every other
            ' type (2 or 3) the W fields. The three branches are otherwise identical, so a new
            ' option must be added to all of them.
            If curPipeType = 0 Then

                ' The crossing display flags are inverted: a checked box stores False. For
                ' example, checking cbShowCrossStation on a drainage pipeline sets
                ' ShowCrossStationDrainage to False.
                If pageOptionsPipes.cbShowCrossStation.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossStation = False
                Else
                    param.ShowCrossStation = True
                End If
                If pageOptionsPipes.cbShowCrossType.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossType = False
                Else
                    param.ShowCrossType = True
                End If
                If pageOptionsPipes.cbShowCrossDiameter.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossDiameter = False
                Else
                    param.ShowCrossDiameter = True
                End If
                If pageOptionsPipes.cbShowCrossIL.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossIL = False
                Else
                    param.ShowCrossIL = True
                End If
                If pageOptionsPipes.cbCrossingPipe.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossingPipe = False
                Else
                    param.ShowCrossingPipe = True
                End If

                ' Unlike the crossing flags, DisplayExist is stored as checked equals True.
                If pageOptionsPipes.DisplayExist.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.GetAllwaysExistingGroundlevel = True
                Else
                    param.GetAllwaysExistingGroundlevel = False
                End If

                ' Slope precision is stored as 1 when the first option is chosen and 2 otherwise,
                ' in the field of the current type.
                If pageOptionsPipes.optPrecision1.Checked Then
                    param.Slopes_precision = 1
                Else
                    param.Slopes_precision = 2
                End If

            ElseIf curPipeType = 1 Then

                If pageOptionsPipes.cbShowCrossStation.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossStationDrainage = False
                Else
                    param.ShowCrossStationDrainage = True
                End If
                If pageOptionsPipes.cbShowCrossType.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossTypeDrainage = False
                Else
                    param.ShowCrossTypeDrainage = True
                End If
                If pageOptionsPipes.cbShowCrossDiameter.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossDiameterDrainage = False
                Else
                    param.ShowCrossDiameterDrainage = True
                End If
                If pageOptionsPipes.cbShowCrossIL.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossILDrainage = False
                Else
                    param.ShowCrossILDrainage = True
                End If
                If pageOptionsPipes.cbCrossingPipe.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossingPipeDrainage = False
                Else
                    param.ShowCrossingPipeDrainage = True
                End If

                If pageOptionsPipes.DisplayExist.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.GetAllwaysExistingGroundlevelDrain = True
                Else
                    param.GetAllwaysExistingGroundlevelDrain = False
                End If

                If pageOptionsPipes.optPrecision1.Checked Then
                    param.Slopes_precisionDrainage = 1
                Else
                    param.Slopes_precisionDrainage = 2
                End If

            Else
                If pageOptionsPipes.cbShowCrossStation.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossStationW = False
                Else
                    param.ShowCrossStationW = True
                End If
                If pageOptionsPipes.cbShowCrossType.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossTypeW = False
                Else
                    param.ShowCrossTypeW = True
                End If
                If pageOptionsPipes.cbShowCrossDiameter.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossDiameterW = False
                Else
                    param.ShowCrossDiameterW = True
                End If
                If pageOptionsPipes.cbShowCrossIL.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossILW = False
                Else
                    param.ShowCrossILW = True
                End If
                If pageOptionsPipes.cbCrossingPipe.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.ShowCrossingPipeW = False
                Else
                    param.ShowCrossingPipeW = True
                End If

                If pageOptionsPipes.DisplayExist.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.GetAllwaysExistingGroundlevelWater = True
                Else
                    param.GetAllwaysExistingGroundlevelWater = False
                End If

                If pageOptionsPipes.optPrecision1.Checked Then
                    param.Slopes_precisionW = 1
                Else
                    param.Slopes_precisionW = 2
                End If
            End If

            ' Applies to every pipe type, unlike the per-type fields above.
            If pageOptionsPipes.chbForceAllData.CheckState = System.Windows.Forms.CheckState.Checked Then
                param.PipesSectionForceAllData = True
            Else
                param.PipesSectionForceAllData = False
            End If

            ' This test uses the shared PipeType, not curPipeType read above, so the water-supply
            ' work below follows whatever PipeType holds when this method runs.
            If PipeType <> 2 Then
                ' For other types only the current cell of the manholes grid is moved; it ends at
                ' row 1, column 7.
                PipesSectionsAcad_frm.listmanholes.row = 1%
                PipesSectionsAcad_frm.listmanholes.col = 4%
                PipesSectionsAcad_frm.listmanholes.col = 7%
            Else
                If PipeType = 2 Then
                    ' Unchecked stores 0; Checked and Indeterminate both store 1.
                    If pageOptionsPipes.chbAirValve.CheckState = System.Windows.Forms.CheckState.Unchecked Then
                        param.pipesCompupeAirValve = 0
                    Else
                        param.pipesCompupeAirValve = 1
                    End If
                    ' Numeric text is stored as a Single. Otherwise a default is chosen from
                    ' MetricSystem: 50 when it is 0 and 15 for any other value.
                    If IsNumeric(pageOptionsPipes.txtMinDistBetValve.Text) Then
                        param.pipesMinDistanceBetweenValve = MyCsng(makestring(pageOptionsPipes.txtMinDistBetValve.Text, False))
                    Else
                        If param.MetricSystem = 0 Then
                            param.pipesMinDistanceBetweenValve = 50#
                        Else
                            param.pipesMinDistanceBetweenValve = 15#
                        End If
                    End If
                    ' Same rule as the minimum distance, with defaults of 600 when MetricSystem is
                    ' 0 and 180 otherwise.
                    If IsNumeric(pageOptionsPipes.txtMaxDistBetValve.Text) Then
                        param.pipesMaxDistanceBetweenValve = MyCsng(makestring(pageOptionsPipes.txtMaxDistBetValve.Text, False))
                    Else
                        If param.MetricSystem = 0 Then
                            param.pipesMaxDistanceBetweenValve = 600#
                        Else
                            param.pipesMaxDistanceBetweenValve = 180#
                        End If
                    End If

                    ' PipesCadVersion chooses which form builds the design table title. Both
                    ' receive the air valve CheckState converted to a Short, so 0, 1 or 2.
                    If PipesCadVersion Then
                        PipesSections.DesignTableTitle(CShort(pageOptionsPipes.chbAirValve.CheckState), param.lang, param.MetricSystem, a14)
                    Else
                        PipesSectionsAcad_frm.ListDesignTitle(CShort(pageOptionsPipes.chbAirValve.CheckState), a14)
                    End If

                    If pageOptionsPipes.checkFlags.CheckState = System.Windows.Forms.CheckState.Checked Then
                        param.Show_Water_flags = True
                    Else
                        param.Show_Water_flags = False
                    End If

                    If pageOptionsPipes.ChRapture.CheckState = System.Windows.Forms.CheckState.Checked Then
                        param.pipesCheckFullRapture = 1
                    Else
                        param.pipesCheckFullRapture = 0
                    End If

                    ' Manhole details and ground data are refreshed only when the design grid has
                    ' more than two rows.
                    If PipesSectionsAcad_frm.listdesign.Rows > 2 Then
                        With PipesSectionsAcad_frm.cmbPipelineName
                            UpdatemanholesDetails(pipesdb, .Text, PipesCadVersion)
                        End With
                        UpdateGround(pipesdb, PipesSectionsAcad_frm.cmbPipelineName.Text, 0, PipesCadVersion)
                    End If
                    ' The pipeline's id is looked up by name, and getdat3 is then called with it;
                    ' displaygr, tested next, is one of the values passed to it.
                    pipesid = GetpipesID(pipesdb, PipesSectionsAcad_frm.cmbPipelineName.Text, False)
                    getdat3(pipesdb, pipesid, pipelen, DrainageLen, b, PipeName, excav, displaygr)
                    ' Ground data is read only when displaygr is 0, and option1 then selects how
                    ' the design grid is filled.
                    If displaygr = 0 Then
                        GetdatGround(pipesdb, pipesid, index, pipesadd, excav2, GlobalEnums.SurfacesType.Topography)
                        If option1 = 0 Then
                        ElseIf option1 = 1 Then
                            GetDat1(pipesdb, pipesid, strtmp, slopes, b, bellin, bellout, rcount, names, r, comments)
                            ' Each breakpoint goes to column 1 of the design grid, and from the
                            ' second row on column 2 holds the gap to the previous one. For
                            ' example, breakpoints 0, 25 and 60 give gaps 25 and 35.
                            If rcount > 0 Then
                                PipesSectionsAcad_frm.listdesign.Rows = rcount + 1
                                For i = 0 To rcount - 1
                                    PipesSectionsAcad_frm.listdesign.set_TextMatrix(i + 1, 1, makestring(slopes(i), False))
                                    If i > 0 Then PipesSectionsAcad_frm.listdesign.set_TextMatrix(i + 1, 2, makestring(slopes(i) - slopes(i - 1), False))
                                Next
                                If PipesSectionsAcad_frm.listdesign.Rows - 1 < i + 1 Then
                                    PipesSectionsAcad_frm.listdesign.AddItem("", 0)
                                End If
                            End If
                        ElseIf option1 = 2 Then
                            ' Stations are laid out from 0 at PipeInterval steps up to the total
                            ' in pipesadd(index), with column 2 holding the interval for every row
                            ' after the first. With a total of 100 and an interval of 30, the rows
                            ' are 0, 30, 60 and 90. The loop ends with i at 120, and since 120 -
                            ' 30 is not 100, an extra row holds 100 with a gap of 10.
                            If index <> 0 Then
                                PipesSectionsAcad_frm.listdesign.Rows = pipesadd(index) / PipeInterval + 2
                                nnnn = CShort(pipesadd(index))
                                increaseAmount = CShort(PipeInterval)
                                For i = 0 To nnnn Step increaseAmount
                                    j = j + 1
                                    PipesSectionsAcad_frm.listdesign.set_TextMatrix(j, 1, makestring(i, False))
                                    If i > 1 Then PipesSectionsAcad_frm.listdesign.set_TextMatrix(j, 2, makestring(PipeInterval, False))
                                Next
                                If i - PipeInterval <> pipesadd(index) Then
                                    If PipesSectionsAcad_frm.listdesign.Rows <= j + 1 Then
                                        PipesSectionsAcad_frm.listdesign.AddItem("", 0)
                                    End If
                                    PipesSectionsAcad_frm.listdesign.set_TextMatrix(j + 1, 1, makestring(pipesadd(index), False))
                                    If j > 0 Then PipesSectionsAcad_frm.listdesign.set_TextMatrix(j + 1, 2, makestring(pipesadd(index) - PortVal(PipesSectionsAcad_frm.listdesign.get_TextMatrix(j, 1)), False))
                                    PipesSectionsAcad_frm.listdesign.AddItem("", 0)
                                End If
                            End If
                        ElseIf option1 = 3 Then
                            GetDat1(pipesdb, pipesid, strtmp, slopes, b, bellin, bellout, rcount, names, r, comments)
                            If rcount > 0 Then
                                ' Interval stations are built from the first breakpoint plus
                                ' PipeInterval up to the last breakpoint. Then, after each
                                ' breakpoint, the stations lying strictly between it and the next
                                ' one are inserted, giving pipesgradd in station order. For
                                ' example, breakpoints 0 and 25 with an interval of 20 start the
                                ' list as 0, 20, 25.
                                pipesaddgr1 = slopes(0)
                                pipesaddgr2 = slopes(rcount - 1)
                                num1 = 0
                                For i = pipesaddgr1 + PipeInterval To pipesaddgr2 Step PipeInterval
                                    num1 = num1 + 1
                                    ReDim Preserve pipelen(num1)
                                    pipelen(num1) = i
                                Next
                                For i = 0 To rcount - 1
                                    num2 = num2 + 1
                                    ReDim Preserve pipesgradd(num2)
                                    pipesgradd(num2) = slopes(i)
                                    For j = 1 To num1
                                        If i < rcount Then
                                            If pipelen(j) > slopes(i) And pipelen(j) < slopes(i + 1) Then
                                                num2 = num2 + 1
                                                ReDim Preserve pipesgradd(num2)
                                                pipesgradd(num2) = pipelen(j)
                                            End If
                                        End If
                                    Next
                                Next
                                ' Column 2 holds the gap to the previous merged station, so row 1
                                ' has none.
                                For i = 1 To num2
                                    PipesSectionsAcad_frm.listdesign.Rows = num2 + 1
                                    PipesSectionsAcad_frm.listdesign.set_TextMatrix(i, 1, makestring(pipesgradd(i), False))
                                    If i - 1 > 0 Then PipesSectionsAcad_frm.listdesign.set_TextMatrix(i, 2, makestring(pipesgradd(i) - pipesgradd(i - 1), False))
                                Next
                                PipesSectionsAcad_frm.listdesign.AddItem("", 0)
                            End If
                        End If
                    End If
                    ' Called for every water-supply save on this page, whatever displaygr was.
                    FillWaterGround(pipesdb, PipesCadVersion)
                End If
            End If
            ' CheckDrop receives the raw CheckState through implicit conversion, so 0, 1 or 2,
            ' while the crossing check is stored as a Boolean. The suffix follows the same type
            ' split as above.
            If curPipeType = 0 Then
                param.CheckDrop = (pageOptionsPipes.CheckDrop.CheckState)
                If pageOptionsPipes.checkcrossing.CheckState = System.Windows.Forms.CheckState.Checked Then
                    param.CheckCross = True
                Else
                    param.CheckCross = False
                End If
            Else
                If curPipeType = 1 Then
                    param.CheckDropDrainage = (pageOptionsPipes.CheckDrop.CheckState)
                    If pageOptionsPipes.checkcrossing.CheckState = System.Windows.Forms.CheckState.Checked Then
                        param.CheckCrossDrainage = True
                    Else
                        param.CheckCrossDrainage = False
                    End If
                Else
                    param.CheckDropW = (pageOptionsPipes.CheckDrop.CheckState)
                    If pageOptionsPipes.checkcrossing.CheckState = System.Windows.Forms.CheckState.Checked Then
                        param.CheckCrossW = True
                    Else
                        param.CheckCrossW = False
                    End If
                End If
            End If
            ' rsgr is closed here for this page. The plan page closes its own recordset after
            ' reading the pipe type.
            rsgr.Close()
            rsgr = Nothing
            ' The checkbox state is stored through implicit conversion; an empty value box stores
            ' 0. Non-numeric text makes CSng raise an error that goes to the handler, so nothing
            ' is saved.
            param.PipeLinesDisplayBreaksDesignGL = pageOptionsPipes.chbDisplayBreaksDesignGL.CheckState
            If pageOptionsPipes.txtDisplayBreaksDesignGL.Text = "" Then
                param.PipeLinesDisplayBreaksDesignGLValue = 0
            Else
                param.PipeLinesDisplayBreaksDesignGLValue = CSng(pageOptionsPipes.txtDisplayBreaksDesignGL.Text)
            End If
        End If

        ' Crossing page: stores the scan limitation flag and value with the same empty-means-0
        ' rule.
        If View_Option_Selectes = 902 Then
            param.CrossingScanLimitaiton = pageOptionsPipes.chbScanLimitaiton.CheckState
            If pageOptionsPipes.txtScanLimitaitonValue.Text = "" Then
                param.CrossingScanLimitaitonValue = 0
            Else
                param.CrossingScanLimitaitonValue = CSng(pageOptionsPipes.txtScanLimitaitonValue.Text)
            End If
        End If

        ' This single call stores every value gathered above; no earlier step persists anything in
        ' the parameters.
        GlobalParams.generalParam.writeparameters(param)
        ' Leaving here keeps normal flow from falling into the handler and showing an empty
        ' message.
        Exit Sub
ErrHandler:
        ' The error is shown to the user, then the description is cleared and the method exits;
        ' the stored parameters keep their earlier values.
        MsgBox(Err.Description)
        Err.Description = ""

    End Sub

End Class
