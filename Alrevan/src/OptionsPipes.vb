''' <summary>
''' Pipelines page of the Options dialog: layout (menu 901), crossings (902) and sections (903)
''' frames. Load_Status_Pipes fills the layout and crossings frames; the sections frame is filled
''' here, from the settings of the pipeline's type and its row of pipes_types, in the shape that
''' Save_Status_Pipes writes them.
''' </summary>
Friend Class OptionsPipes

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub Initcontrols(ByVal menu As Short)
        Dim p As GeneralParameters.Parameters
        Dim qd As DAO.QueryDef, rs As DAO.Recordset
        Dim pipeType As Short
        Dim typeNames() As String = {"Sewage", "Drainage", "Water Supply", "Cables"}
        If menu <> 903 Then Exit Sub
        On Error GoTo Err_
        generalParam.readparameters(p)
        pipeType = p.Piptype
        qd = pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text(255); select * from pipes_list where pipes_name =[pname]")
        qd.Parameters("pname").Value = PipesSectionsAcad_frm.cmbPipelineName.Text
        rs = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.RecordCount > 0 Then
            If Not IsDBNull(rs.Fields("pipes_type").Value) Then pipeType = rs.Fields("pipes_type").Value
        End If
        rs.Close()
        qd = pipesdb.CreateQueryDef("", "PARAMETERS [ptype] Text(255); select * from pipes_types where pipes_type =[ptype]")
        qd.Parameters("ptype").Value = typeNames(pipeType)
        rs = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.RecordCount > 0 Then
            Text1.Text = Trim(rs.Fields("cover").Value & "")
            Text2.Text = Trim(rs.Fields("pipe_cover").Value & "")
            If Not IsDBNull(rs.Fields("slope_calculation").Value) Then Combo1.SelectedIndex = rs.Fields("slope_calculation").Value
            Text3.Text = Trim(rs.Fields("external_drop").Value & "")
        End If
        rs.Close()
        ' The ShowCross settings hold the opposite of their boxes.
        Select Case pipeType
            Case 0
                SetSection(p.ShowCrossStation, p.ShowCrossType, p.ShowCrossDiameter, p.ShowCrossIL, p.ShowCrossingPipe, p.GetAllwaysExistingGroundlevel, p.Slopes_precision, p.CheckDrop, p.CheckCross)
            Case 1
                SetSection(p.ShowCrossStationDrainage, p.ShowCrossTypeDrainage, p.ShowCrossDiameterDrainage, p.ShowCrossILDrainage, p.ShowCrossingPipeDrainage, p.GetAllwaysExistingGroundlevelDrain, p.Slopes_precisionDrainage, p.CheckDropDrainage, p.CheckCrossDrainage)
            Case Else
                SetSection(p.ShowCrossStationW, p.ShowCrossTypeW, p.ShowCrossDiameterW, p.ShowCrossILW, p.ShowCrossingPipeW, p.GetAllwaysExistingGroundlevelWater, p.Slopes_precisionW, p.CheckDropW, p.CheckCrossW)
        End Select
        chbForceAllData.Checked = p.PipesSectionForceAllData
        panelWater.Visible = (pipeType = 2)
        chbAirValve.Checked = (p.pipesCompupeAirValve <> 0)
        txtMinDistBetValve.Text = CStr(p.pipesMinDistanceBetweenValve)
        txtMaxDistBetValve.Text = CStr(p.pipesMaxDistanceBetweenValve)
        checkFlags.Checked = p.Show_Water_flags
        ChRapture.Checked = (p.pipesCheckFullRapture = 1)
        chbDisplayBreaksDesignGL.CheckState = p.PipeLinesDisplayBreaksDesignGL
        txtDisplayBreaksDesignGL.Text = CStr(p.PipeLinesDisplayBreaksDesignGLValue)
        Exit Sub
Err_:
        ' A pipeline that is not found leaves the frame as designed.
    End Sub

    Private Sub SetSection(ByVal station As Boolean, ByVal type As Boolean, ByVal diameter As Boolean, ByVal il As Boolean, ByVal crossing As Boolean, ByVal exist As Boolean, ByVal precision As Short, ByVal drop As Boolean, ByVal cross As Boolean)
        cbShowCrossStation.Checked = Not station
        cbShowCrossType.Checked = Not type
        cbShowCrossDiameter.Checked = Not diameter
        cbShowCrossIL.Checked = Not il
        cbCrossingPipe.Checked = Not crossing
        DisplayExist.Checked = exist
        optPrecision1.Checked = (precision = 1)
        optPrecision2.Checked = (precision <> 1)
        CheckDrop.Checked = drop
        checkcrossing.Checked = cross
    End Sub

    Private Sub BlockP_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles BlockP.CheckedChanged
        DisplayAngle.Visible = BlockP.Checked
    End Sub

    ''' <summary>The manhole profile shape is the global tchek, which the layout panel's table follows.</summary>
    Private Sub optRectangle1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles optRectangle1.CheckedChanged
        tchek = optRectangle1.Checked
    End Sub
End Class
