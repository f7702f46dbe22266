' Handles the combo boxes and grids of the pipe section form: the valve type combo, the design
' grid `listdesign` and the ground profile grid `listtopo`. A valve type chosen in `cmType` is
' committed when the user presses Enter or leaves the combo. It goes to `AddValveToList` with the
' station and index that `FindClosedStation` gives for `Pickedst`. The device and material combos
' are filled from `pipes.pipesdb`, and columns 9 and 7 of `listdesign` can be cleared in bulk or
' by name. Changing the ground combo first saves the previous choice held in `groundind`, then
' rebuilds `listtopo` from the existing or designed ground table of the selected pipeline.
Option Strict Off
Option Explicit On

Imports System.Math
Imports DAO
Imports System.Runtime.InteropServices

Imports VB = Microsoft.VisualBasic
Imports Alrevan.ConvertUtility


Imports Alrevan.AcadUtility
Imports Alrevan.AcadElevation
Imports Alrevan.ElevationEntity
Imports Alrevan.FilterUtility
Imports Alrevan.PipelineEntity

Imports Alrevan.ROADS
Imports Alrevan.PipeEntity

Partial Friend Class PipesSectionsAcad_frm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Declared WithEvents so that `Handles` clauses in this class can bind to these controls'
	''' events.
	''' </summary>
	Public WithEvents polyline As System.Windows.Forms.ToolStripButton
	Public WithEvents btnPipeDivision As System.Windows.Forms.ToolStripButton
	Public WithEvents SmoothAll As System.Windows.Forms.CheckBox
	Public WithEvents Valvesmanual As System.Windows.Forms.CheckBox
	Public WithEvents Picture3 As System.Windows.Forms.Panel
	Public WithEvents btnExit As System.Windows.Forms.Button
	Public WithEvents btnOk As System.Windows.Forms.Button
	Public WithEvents Picture2 As System.Windows.Forms.Panel
	Public WithEvents Option1 As System.Windows.Forms.RadioButton
	Public WithEvents Option2 As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.Panel
	Public WithEvents Dist As ExtensionsUI.TextBoxEx
	Public WithEvents Frame5 As System.Windows.Forms.Panel
	Public WithEvents cmbPipelineName As System.Windows.Forms.ComboBox
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label

    ''' <summary>
    ''' Changing the selection only updates `AddValve`; the valve is not added to the list until
    ''' Enter or `Leave`.
    ''' </summary>
    Private Sub cmType_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmType.SelectedIndexChanged
        On Error GoTo L0
        AddValve = cmType.Text
        Exit Sub
L0:
        Err()
    End Sub

    Private Sub cmType_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles cmType.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim stationEx As Single
        Dim indexEx As Short
        On Error GoTo L0
        ' Key code 13 is Enter, so only Enter commits the valve; every other key is ignored.
        If KeyCode = 13 Then
            ' Resolves `Pickedst` to the station and index that the valve is stored against,
            ' before the combo is hidden and its text copied.
            FindClosedStation(Pickedst, stationEx, indexEx)
            cmType.Visible = False
            AddValve = cmType.Text
            AddValveToList(AddValve, stationEx, indexEx)
        End If
        Exit Sub
L0:
        Err()
    End Sub

    ''' <summary>
    ''' Commits the valve the same way as Enter, so clicking away from the combo also adds the typed
    ''' or chosen type.
    ''' </summary>
    Private Sub cmType_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmType.Leave
        Dim indexEx As Short
        Dim stationEx As Single

        On Error GoTo L0
        FindClosedStation(Pickedst, stationEx, indexEx)
        cmType.Visible = False
        AddValve = cmType.Text
        AddValveToList(AddValve, stationEx, indexEx)
        Exit Sub
L0:
        Err()
    End Sub

    ''' <summary>
    ''' Starts at row 1 because row 0 is the header row; a grid with only the header row loops zero
    ''' times.
    ''' </summary>
    Public Sub DeleteAllColumnDevices()
        Dim i As Object
        For i = 1 To listdesign.Rows - 1
            listdesign.set_TextMatrix(i, 9, "")
        Next
    End Sub

    ''' <summary>
    ''' Same as `DeleteAllColumnDevices`, but for column 7, the material column.
    ''' </summary>
    Public Sub DeleteAllColumnMaterial()
        Dim i As Object
        For i = 1 To listdesign.Rows - 1
            listdesign.set_TextMatrix(i, 7, "")
        Next
    End Sub

    ''' <summary>
    ''' Clears every row whose device cell matches `DevName` exactly, so duplicates are all removed
    ''' and a name not present changes nothing.
    ''' </summary>
    Public Sub DeleteDevice(ByVal DevName As String)

        Dim i As Object

        For i = 1 To listdesign.Rows - 1
            If listdesign.get_TextMatrix(i, 9) = DevName Then
                listdesign.set_TextMatrix(i, 9, "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clears every column-7 material cell equal to `MatName`; matching is on the full text, so
    ''' partial names do not match.
    ''' </summary>
    Public Sub deleteMaterial(ByVal MatName As String)
        Dim i As Object

        For i = 1 To listdesign.Rows - 1
            If listdesign.get_TextMatrix(i, 7) = MatName Then
                listdesign.set_TextMatrix(i, 7, "")
            End If
        Next
    End Sub

    ''' <summary>
    ''' `GetNameDevices` fills `deviceName` and `cont`, and only indices 1 to `cont` are read, so
    ''' element 0 is never added; a `cont` of 0 leaves the combo empty.
    ''' </summary>
    Public Sub fillListDevice()
        cmbDevice.Items.Clear()
        Dim i As Object
        Dim deviceName() As String = Nothing
        Dim cont As Short

        pipeAir.GetNameDevices(pipes.pipesdb, deviceName, cont)

        For i = 1 To cont
            cmbDevice.Items.Add((deviceName(i)))
        Next i
    End Sub

    ''' <summary>
    ''' Works like `fillListDevice`, but passes `pipe_type` on so the material names come back for
    ''' that pipe type only.
    ''' </summary>
    Public Sub fillListMaterials(ByRef pipe_type As Short)

        cmbMaterials.Items.Clear()
        Dim i As Object
        Dim materialName() As String = Nothing
        Dim cont As Short

        pipeAir.GetNameMaterials(pipes.pipesdb, materialName, cont, pipe_type)
        For i = 1 To cont
            cmbMaterials.Items.Add((materialName(i)))
        Next i
    End Sub

    ''' <summary>
    ''' Sets column widths as percentages of `listdesignColsWidth` and, outside mode 1, writes the
    ''' header texts. Errors jump to `L0` and leave the method with no report.
    ''' </summary>
    Public Sub ListDesignTitle(ByVal optCompA As Short, ByVal acad As Boolean)
        Dim GeneralParam As GeneralParameters.Parameters

        On Error GoTo L0
        GlobalParams.generalParam.readparameters(GeneralParam)

        ' * Diametri in pollici se richiesto
        Dim strDiamUni As String = Pipes.GetDiamUnitByPipeType(GlobalEnums.PipelineType.WaterSupply, GlobalEnums.UnitType.PipeDiameter)
        If strDiamUni = "Inches" Then strDiamUni = "In."

        ' Hiding the grid and turning off `Redraw` during the many width and text changes avoids
        ' repainting after each one; both are turned back on below.
        listdesign.Visible = False
        listdesign.Redraw = False
        ' In mode 1 the thirteen visible columns add up to 100 percent; for example, with
        ' `listdesignColsWidth` at 5000, column 10 gets 5000 * 11 / 100 = 550. Headers are not
        ' rewritten in this branch.
        If optCompA = 1 Then
            listdesign.set_ColWidth(0, listdesignColsWidth * 2 / 100)
            listdesign.set_ColWidth(1, listdesignColsWidth * 7 / 100)
            listdesign.set_ColWidth(2, listdesignColsWidth * 7 / 100)
            listdesign.set_ColWidth(3, listdesignColsWidth * 8 / 100)
            listdesign.set_ColWidth(4, listdesignColsWidth * 8 / 100)

            listdesign.set_ColWidth(5, listdesignColsWidth * 8 / 100)        'progressive slope
            listdesign.set_ColWidth(6, listdesignColsWidth * 8 / 100)        'diameter
            listdesign.set_ColWidth(7, listdesignColsWidth * 8 / 100)        'material
            listdesign.set_ColWidth(8, listdesignColsWidth * 10 / 100)
            listdesign.set_ColWidth(9, listdesignColsWidth * 8 / 100)
            listdesign.set_ColWidth(10, listdesignColsWidth * 11 / 100)      'ground station
            listdesign.set_ColWidth(11, listdesignColsWidth * 7 / 100)       'ground elevation
            listdesign.set_ColWidth(12, listdesignColsWidth * 8 / 100)       'ground slope
            ' Columns 13 and 14 get width 0 in both modes, so they stay in the grid but are never
            ' seen.
            listdesign.set_ColWidth(13, 0)
            listdesign.set_ColWidth(14, 0)

        Else
            listdesign.set_ColWidth(0, listdesignColsWidth * 2 / 100)
            listdesign.set_ColWidth(1, listdesignColsWidth * 10 / 100)
            listdesign.set_ColWidth(2, listdesignColsWidth * 12 / 100)
            listdesign.set_ColWidth(3, listdesignColsWidth * 12 / 100)
            listdesign.set_ColWidth(4, listdesignColsWidth * 10 / 100)

            listdesign.set_ColWidth(5, listdesignColsWidth * 11 / 100)        'progressive slope
            listdesign.set_ColWidth(6, listdesignColsWidth * 12 / 100)        'diameter
            listdesign.set_ColWidth(7, listdesignColsWidth * 11 / 100)        'material
            ' Columns 8 to 10 are hidden in this mode, so they also get empty header texts below.
            listdesign.set_ColWidth(8, 0)
            listdesign.set_ColWidth(9, 0)
            listdesign.set_ColWidth(10, 0)      'ground station
            listdesign.set_ColWidth(11, listdesignColsWidth * 11 / 100)       'ground elevation
            listdesign.set_ColWidth(12, listdesignColsWidth * 13 / 100)       'ground slope
            listdesign.set_ColWidth(13, 0)
            listdesign.set_ColWidth(14, 0)

            listdesign.set_TextMatrix(0, 1, "St.")
            listdesign.set_TextMatrix(0, 2, "Distance")
            listdesign.set_TextMatrix(0, 3, "Elevation")
            listdesign.set_TextMatrix(0, 4, "Depth")
            listdesign.set_TextMatrix(0, 5, "Slope(%)")
            If strDiamUni <> "" Then
                listdesign.set_TextMatrix(0, 6, "Diameter [" & strDiamUni & "]")
            Else
                listdesign.set_TextMatrix(0, 6, "Diameter")
            End If
            listdesign.set_TextMatrix(0, 7, "Material")
            listdesign.set_TextMatrix(0, 8, "")
            listdesign.set_TextMatrix(0, 9, "")
            listdesign.set_TextMatrix(0, 10, "")
            listdesign.set_TextMatrix(0, 11, "Ground")
            listdesign.set_TextMatrix(0, 12, "Gr. Sl.(%)")
        End If
        listdesign.Visible = True
        listdesign.Redraw = True
        listdesign.Refresh()
        ' The valve toolbar item and the manual-valves check box are shown only in mode 1 inside
        ' AutoCAD; the check state is loaded from the parameters in both cases, so it stays
        ' current while hidden.
        If optCompA = 1 And acad = True Then
            Tool_VerticalLeft.Items(6).Visible = True
            Valvesmanual.Visible = True
            Valvesmanual.CheckState = GeneralParam.PipesManualValves
        Else
            Tool_VerticalLeft.Items(6).Visible = False
            Valvesmanual.Visible = False
            Valvesmanual.CheckState = GeneralParam.PipesManualValves
        End If
        Exit Sub
L0:
    End Sub

    Private Sub combo_topo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles combo_topo.SelectedIndexChanged
        Dim PipeName As String
        Err.Clear()
        ' With Resume Next, any failing statement is skipped and the method goes on, so a missing
        ' pipeline record leaves the grid partly filled rather than stopping.
        On Error Resume Next

        Dim Izero As Short
        Dim rs As DAO.Recordset
        Dim rs1 As DAO.Recordset
        Dim qdf3 As Object
        Dim IdPipeline As Integer

        Dim qdf1 As Object
        Dim I3 As Object

        'SAVE THE PROGRESSIVE TOPOGRAPHICAL SURFACE RELATIVE TO PREVIOUS PIPELINE NAME
        PipeName = cmbPipelineName.Text
        If PipeName = "" Then
            Exit Sub
        End If

        ' Saves the ground choice still held in `groundind` before it is replaced at the end of
        ' this method; reversing the order would store the new selection under the old one.
        pipes.UpdateGround(pipes.pipesdb, PipeName, groundind, pipes.PipesCadVersion)

        'ERASE THE OLD TOPOGRAPHICAL PROFILE
        listtopo.Rows = 2
        listtopo.set_TextMatrix(1, 0, "")
        listtopo.set_TextMatrix(1, 1, "")
        listtopo.set_TextMatrix(1, 2, "")
        listtopo.Refresh()

        'FILL THE GROUND TOPOGRAPHICAL SURFACE RELATIVE TO NEW PIPELINE NAME
        PipeName = cmbPipelineName.Text
        ' A parameterised query looks up `pipes_id` by name, so the pipeline name is never built
        ' into the SQL text.
        qdf1 = pipes.pipesdb.CreateQueryDef("", "PARAMETERS [pName] Text ( 255 ); select * from pipes_list WHERE pipes_name=[pName]")
        qdf1.Parameters("pName").Value = PipeName
        rs = qdf1.OpenRecordset
        IdPipeline = rs.Fields("pipes_id").Value
        Izero = 1

        ' Index 0 reads `existing_ground` sorted by station; index 1 reads `designed_ground`
        ' sorted by `indexput`.
        If combo_topo.SelectedIndex = 0 Then 'nell'acad.ctl il combo sulla progressiva ha solo due elementi, se ne vengono inseriti di più il combo va rivisto
            qdf3 = pipes.pipesdb.CreateQueryDef("", "select * from existing_ground where pipes_id = " & IdPipeline & " order by ground_station asc")
            rs1 = qdf3.OpenRecordset()
            If rs1.RecordCount <> 0 Then

                ' `MoveLast` makes DAO count every record, so `RecordCount` is the full total when
                ' the grid is sized and the loop runs.
                rs1.MoveLast()
                rs1.MoveFirst()

                listtopo.Rows = rs1.RecordCount + 1

                For I3 = 1 To rs1.RecordCount
                    ' An elevation of -5000 marks a gap. If the row above is already blank,
                    ' `Izero` steps back so the increment below reuses the same row; otherwise
                    ' this row is cleared and kept as a blank separator.
                    If rs1.Fields("ground_elevation").Value = -5000 Then
                        If listtopo.get_TextMatrix(Izero - 1, 2) = "" Then
                            Izero = Izero - 1
                        Else
                            listtopo.set_TextMatrix(Izero, 0, "")
                            listtopo.set_TextMatrix(Izero, 2, "")
                        End If
                    Else
                        listtopo.set_TextMatrix(Izero, 0, makestring((rs1.Fields("ground_station").Value), False))
                        listtopo.set_TextMatrix(Izero, 2, makeC(rs1.Fields("ground_elevation").Value))
                    End If

                    ' Column 1 gets the distance from the previous station, or from two rows up
                    ' when the row above is a blank separator. For example, stations 10, gap and
                    ' 30 give rows 10, blank and 30, with a distance of 30 - 10 = 20.
                    If listtopo.get_TextMatrix(Izero, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(Izero, 0)) = True Then
                        If listtopo.get_TextMatrix(Izero - 1, 0) <> "" Then
                            If listtopo.get_TextMatrix(Izero - 1, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(Izero - 1, 0)) = True Then
                                listtopo.set_TextMatrix(Izero, 1, makestring(PortVal(listtopo.get_TextMatrix(Izero, 0)) - PortVal(listtopo.get_TextMatrix(Izero - 1, 0)), False))
                            End If
                        Else
                            If listtopo.get_TextMatrix(Izero - 1, 0) = "" Then
                                If listtopo.get_TextMatrix(Izero - 2, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(Izero - 2, 0)) = True Then
                                    listtopo.set_TextMatrix(Izero, 1, makestring(PortVal(listtopo.get_TextMatrix(Izero, 0)) - PortVal(listtopo.get_TextMatrix(Izero - 2, 0)), False))
                                End If
                            End If
                        End If
                    End If

                    Izero = Izero + 1

                    rs1.MoveNext()

                Next
            End If
        ElseIf combo_topo.SelectedIndex = 1 Then
            ' Same filling rules as above, but the designed profile uses the `station` and
            ' `elevation` fields.
            qdf3 = pipes.pipesdb.CreateQueryDef("", "select * from designed_ground where pipes_id = " & IdPipeline & " order by indexput")
            rs1 = qdf3.OpenRecordset()
            If rs1.RecordCount <> 0 Then

                rs1.MoveLast()
                rs1.MoveFirst()

                listtopo.Rows = rs1.RecordCount + 1

                For I3 = 1 To rs1.RecordCount
                    If rs1.Fields("elevation").Value = -5000 Then
                        If listtopo.get_TextMatrix(Izero - 1, 2) = "" Then
                            Izero = Izero - 1
                        Else
                            listtopo.set_TextMatrix(Izero, 0, "")
                            listtopo.set_TextMatrix(Izero, 2, "")
                        End If
                    Else
                        listtopo.set_TextMatrix(Izero, 0, makestring((rs1.Fields("station").Value), False))
                        listtopo.set_TextMatrix(Izero, 2, makeC(rs1.Fields("elevation").Value))
                    End If
                    If listtopo.get_TextMatrix(Izero, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(Izero, 0)) = True Then
                        If listtopo.get_TextMatrix(Izero - 1, 0) <> "" Then
                            If listtopo.get_TextMatrix(Izero - 1, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(Izero - 1, 0)) = True Then
                                listtopo.set_TextMatrix(Izero, 1, makestring(PortVal(listtopo.get_TextMatrix(Izero, 0)) - PortVal(listtopo.get_TextMatrix(Izero - 1, 0)), False))
                            End If
                        Else
                            If listtopo.get_TextMatrix(Izero - 1, 0) = "" Then
                                If listtopo.get_TextMatrix(Izero - 2, 0) <> "" And IsNumeric(listtopo.get_TextMatrix(Izero - 2, 0)) = True Then
                                    listtopo.set_TextMatrix(Izero, 1, makestring(PortVal(listtopo.get_TextMatrix(Izero, 0)) - PortVal(listtopo.get_TextMatrix(Izero - 2, 0)), False))
                                End If
                            End If
                        End If
                    End If
                    Izero = Izero + 1
                    rs1.MoveNext()

                Next
            End If
        End If

        ' Trims the grid to the rows actually used. For example, three records with no gaps leave
        ' `Izero` at 4 and give 5 rows: the header, three data rows and one trailing blank row.
        listtopo.Rows = Izero + 1
        ' Recorded only after filling, so the next change of selection saves the choice now shown.
        groundind = combo_topo.SelectedIndex
        ' Each object is closed only if it was created, because earlier failures can leave some of
        ' them unset.
        If Not rs1 Is Nothing Then rs1.Close()
        If Not qdf3 Is Nothing Then qdf3.Close()
        If Not rs Is Nothing Then rs.Close()
        If Not qdf1 Is Nothing Then qdf1.Close()
        Err()
    End Sub

    ''' <summary>
    ''' Changing the pipeline name loads that pipeline's data, using the combo's current text.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbPipelineName.SelectedIndexChanged
        Dim PipelineName As String = cmbPipelineName.Text
        LoadPipelineData(PipelineName)

    End Sub

End Class
