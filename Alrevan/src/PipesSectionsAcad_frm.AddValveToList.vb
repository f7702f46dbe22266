' Supports a pipe-section form whose main grid holds one profile point per row. The air-valve
' routine reads the project units and the pipeline's air-valve data, sizes a valve from the flow
' rate at the chosen row and writes the valve type, size, connection size and device mark back
' into that row. Combo-box handlers copy a picked device or material into the current grid row,
' then hide the picker. Two routines reload design or existing topography and finish the progress
' bar on success and on error. A key handler lets Return step through the cable grid or insert
' blank rows.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO
Imports System.Math
Imports DataTable = System.Data.DataTable
Imports SDFGrid.SDFlexGrid.FromTextEvent
Imports SDFGrid.SDFlexGrid.DblClickEvent

Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Valvename, st and ValveInd come from the caller. ValveInd is the grid row that gets the
    ''' valve, and st is its station. The per-row arrays below end at lastVerticalIndex, so a
    ''' ValveInd outside 1 to Rows-2 fails on an array index and goes to Err_.
    ''' </summary>
    Private Sub AddValveToList(ByRef Valvename As String, ByRef st As Single, ByRef ValveInd As Short)
        On Error GoTo Err_

        Dim ind As Object
        Dim TurningValve As PipesDorot.Valve
        Dim dn_after As Single

        Dim parameters As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(parameters)
        Dim myDB As DAO.Database
        myDB = pipes.pipesdb
        Dim rs As DAO.Recordset

        Dim id As Object
        Dim K1 As Object
        Dim ValveSize As Single

        Dim scale As Single

        With listdesign

            Dim MetricSystem As Short
            Dim factorWT As Single, FactorQ As Single

            Dim ProjectUnits As String
            Dim file As String
            Dim path As String
            Dim slope As Single
            Dim Slope_after As Single

            Dim Kfile As String
            Dim AB As Short

            pipes.Getdatproject(myDB, ProjectUnits, file, path, AB, Kfile, False, 0)

            ' Doubling apostrophes keeps a pipeline name such as O'Hara from breaking the SQL
            ' literal. If no row matches, reading pipes_id fails and control goes to Err_.
            rs = pipes.pipesdb.OpenRecordset("select * from pipes_list WHERE pipes_name='" & Replace(cmbPipelineName.Text, "'", "''") & "'")
            id = rs.Fields("pipes_id").Value
            rs.Close() : rs = Nothing

            ' Units other than the three listed leave scale at 0, so dn_after becomes 0. For
            ' example, Cm with a grid value of 15 gives dn_after = 150.
            Select Case ProjectUnits
                Case "Mm"
                    scale = 1
                Case "Cm"
                    scale = 10
                Case "Inches"
                    scale = 25.4
            End Select

            ' שינוי קוטר בנקודה זו

            Dim lastVerticalIndex As Short
            ' The data rows run from 1 to Rows-2, so lastVerticalIndex also sizes the per-row
            ' arrays.
            lastVerticalIndex = listdesign.Rows - 2
            Dim PointStation As Single
            PointStation = CSng(listdesign.get_TextMatrix(ValveInd - 1, 1))
            Dim PointLevel As Single
            PointLevel = CSng(listdesign.get_TextMatrix(ValveInd, 3))
            Dim preElevation As Single
            preElevation = CSng(listdesign.get_TextMatrix(ValveInd - 1, 3))
            Dim afterStation As Single
            ' A blank next row leaves afterStation and afterElevation at 0. L2 is then not
            ' positive for any st above 0, and Slope_after falls back to 0.
            If (listdesign.get_TextMatrix(ValveInd + 1, 1) <> "") Then afterStation = CSng(listdesign.get_TextMatrix(ValveInd + 1, 1))
            Dim afterElevation As Single
            If (listdesign.get_TextMatrix(ValveInd + 1, 3) <> "") Then afterElevation = CSng(listdesign.get_TextMatrix(ValveInd + 1, 3))
            Dim L1 As Single
            Dim L2 As Single
            ' Slopes are in percent. For example, st=120, PointStation=100, PointLevel=52 and
            ' preElevation=50 give L1=20 and slope=(52-50)/20*100=10.
            L1 = st - PointStation
            If L1 > 0 Then _
            slope = (PointLevel - preElevation) / L1 * 100 _
            Else _
            slope = 0
            L2 = afterStation - st
            If L2 > 0 Then _
            Slope_after = (afterElevation - PointLevel) / L2 * 100 _
            Else _
            Slope_after = 0

            ' The diameter comes from column 6 of the valve row or, if that is blank, from the
            ' nearest non-blank row above. If every row is blank, it stays 0.
            If (listdesign.get_TextMatrix(ValveInd, 6) <> "") Then
                dn_after = CSng(listdesign.get_TextMatrix(ValveInd, 6))
            Else
                For K1 = ValveInd To 1 Step -1
                    If (listdesign.get_TextMatrix(K1, 6) <> "") Then
                        dn_after = CSng(listdesign.get_TextMatrix(K1, 6))
                        Exit For
                    End If
                Next K1
            End If
            dn_after = dn_after * scale

            MetricSystem = parameters.pipesCheckFullRapture
            factorWT = 1 '1mm, 0-metric
            FactorQ = 1 '1 egal, 0-metric (qp)
            ' Because this is a single-line If, the colon-joined assignments all run only when
            ' MetricSystem = 1. dn_after has already been scaled, so the new scale does not change
            ' it.
            If parameters.MetricSystem = 1 Then _
            scale = 25.4 : factorWT = 25.4 : FactorQ = 0.227

            ' The AirData arrays are zero-based while grid rows start at 1, so element ind-1 lines
            ' up with row ind.
            Dim AirData As pipeAir.DataAirVavle
            Call GetDataAirValves(pipes.pipesdb, id, AirData)

            Dim dim_FlowRate() As Object
            Dim dim_Material() As Object
            Dim dim_materialY() As Object
            Dim dim_WallThinck() As Object
            ReDim dim_FlowRate(lastVerticalIndex)
            ReDim dim_WallThinck(lastVerticalIndex)

            ReDim dim_Material(lastVerticalIndex)
            ReDim dim_materialY(lastVerticalIndex)
            ' A zero is replaced by the value from the row before, so readings of 0, 3, 0 become
            ' 0, 3, 3. A zero in row 1 stays 0. The three loops below apply the same
            ' carry-forward.
            For ind = 1 To lastVerticalIndex
                dim_WallThinck(ind) = AirData.WallThinck(ind - 1) * factorWT
                If dim_WallThinck(ind) = 0 And ind > 1 Then dim_WallThinck(ind) = dim_WallThinck(ind - 1)
            Next
            For ind = 1 To lastVerticalIndex
                dim_FlowRate(ind) = AirData.FlowRate(ind - 1) * FactorQ
                If dim_FlowRate(ind) = 0 And ind > 1 Then dim_FlowRate(ind) = dim_FlowRate(ind - 1)
            Next
            For ind = 1 To lastVerticalIndex
                dim_Material(ind) = AirData.materialF(ind - 1)
                If dim_Material(ind) = 0 And ind > 1 Then dim_Material(ind) = dim_Material(ind - 1)

            Next
            For ind = 1 To lastVerticalIndex
                dim_materialY(ind) = AirData.materialY(ind - 1)
                If dim_materialY(ind) = 0 And ind > 1 Then dim_materialY(ind) = dim_materialY(ind - 1)
            Next
            ' Only the flow rate at the valve row sets the size. A zero result shows a message and
            ' leaves the grid row unchanged.
            ValveSize = PipesDorot.orfice(dim_FlowRate(ValveInd), 0.92)
            If ValveSize = 0 Then
                MsgBox("Unable to add Air valve at current station.", MsgBoxStyle.OkOnly, AppVerName)
                Exit Sub
            End If

            TurningValve.Vtype = Valvename
            TurningValve.size = ValveSize


            ' A type "A" valve with no second type gets a fixed "5.6" connection with one unit,
            ' whatever its size.
            If TurningValve.Vtype = "A" And TurningValve.VtypeB = "" Then
                TurningValve.CoSize = "5.6"
                TurningValve.count = 1

            Else
                ' Bands are tested on 90% of the size. Size 100 gives 90, which is one "100". Size
                ' 300 gives 270, which is two "200". Above 353, the code only asks the user to
                ' consult the manufacturer.
                Select Case (0.9 * (TurningValve.size))
                    Case Is = 0
                        TurningValve.Device = "none"
                    Case Is <= 50
                        TurningValve.CoSize = "50"
                        TurningValve.count = 1
                    Case Is <= 80
                        TurningValve.CoSize = "80"
                        TurningValve.count = 1
                    Case Is <= 100
                        TurningValve.CoSize = "100"
                        TurningValve.count = 1
                    Case Is <= 150
                        TurningValve.CoSize = "150"
                        TurningValve.count = 1
                    Case Is <= 200
                        TurningValve.CoSize = "200"
                        TurningValve.count = 1
                    Case Is <= 250
                        TurningValve.CoSize = "250"
                        TurningValve.count = 1
                    Case Is <= 283
                        TurningValve.CoSize = "200"
                        TurningValve.count = 2
                    Case Is <= 353
                        TurningValve.CoSize = "250"
                        TurningValve.count = 2
                    Case Else
                        TurningValve.CoSize = "Consult manufacturer"
                End Select
            End If
            ' Types "A" and "KA" are marked "^" and all others "-". Both marks replace anything
            ' the Select above set.
            If TurningValve.Vtype = "A" Or TurningValve.Vtype = "KA" Then
                TurningValve.Device = "^"
            Else
                TurningValve.Device = "-"
            End If

            ' Results go to columns 13, 15, 16 and 17 of the valve row. Column 14 is left as it
            ' was.
            .set_TextMatrix(ValveInd, 13, TurningValve.Vtype)
            .set_TextMatrix(ValveInd, 15, CStr(TurningValve.size))
            .set_TextMatrix(ValveInd, 16, TurningValve.CoSize)
            .set_TextMatrix(ValveInd, 17, TurningValve.Device)

        End With

        Exit Sub
' On the normal path rs is closed and set to Nothing, so this closes only a recordset still open
' when the error hit. The error number is then raised to the caller.
Err_:
        If Not rs Is Nothing Then rs.Close()
        Err.Raise(Err.Number)
    End Sub

    Private Sub cmbDevice_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        ' The picked device goes into column 9 of the current grid row. The combo box and frame
        ' fr2 are then hidden.
        listdesign.set_TextMatrix(listdesign.row, 9, VB6.GetItemString(cmbDevice, cmbDevice.SelectedIndex))
        cmbDevice.Visible = False
        fr2.Visible = False
    End Sub

    Private Sub cmbMaterials_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMaterials.SelectedIndexChanged
        ' The material text goes into column 7 of the current row, and focus returns to the grid
        ' for further editing.
        listdesign.set_TextMatrix(listdesign.row, 7, cmbMaterials.Text)
        cmbMaterials.Visible = False
        fr2.Visible = False
        listdesign.Focus()
    End Sub

    Private Sub pipes_vertical_LostFocus(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.LostFocus
        ' Recentrow = -1 marks that no grid row is remembered once the form loses focus.
        Recentrow = -1
    End Sub

    ''' <summary>
    ''' Reloads the design topography for the selected pipeline. The progress bar is finished both
    ''' on success and after an error message.
    ''' </summary>
    Private Sub getd_Click()

        On Error GoTo Err_

        Dim dum As Short

        ' On error, control jumps to Err_, which shows the error and finishes the progress bar.
        dum = GetVerticaltopo(pipes.pipesdb, "Design", cmbPipelineName.Text, True)

        percent = 0
        ew.ProgressBar.Value = 100
        Call ProgressBarFinish()
        Exit Sub

Err_:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, AppVerName)
        Call ProgressBarFinish()
    End Sub

    ''' <summary>
    ''' Updates the manhole details before the existing topography is loaded, so the load comes
    ''' after that update.
    ''' </summary>
    Private Sub gett_Click()
        On Error GoTo Err_
        Dim dum As Short

        Call UpdatemanholesDetails(pipes.pipesdb, cmbPipelineName.Text, True)

        dum = GetVerticaltopo(pipes.pipesdb, "Existing", cmbPipelineName.Text, True)

        percent = 0
        ew.ProgressBar.Value = 100
        Call ProgressBarFinish()
        Exit Sub

Err_:
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, AppVerName)
        Call ProgressBarFinish()
    End Sub

    Private Sub listcables_KeyPressEvent(sender As Object, e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listcables.KeyPressEvent

        Try
            ' Any key press in the cable grid marks the data as changed, even keys that cause no
            ' action.
            FlagVerChanged = True

            Select Case e.KeyAscii

                Case System.Windows.Forms.Keys.Return
                    ' In columns 1 to 6, Return moves right. From column 7 on, it wraps to column
                    ' 1 of the next row, but does nothing on the last row.
                    If listcables.col <> 0 Then
                        If listcables.col < 7 Then
                            listcables.col = listcables.col + 1

                        Else
                            If listcables.row + 1 < listcables.Rows Then
                                listcables.col = 1
                                listcables.row = listcables.row + 1
                            End If
                        End If
                    Else
                        ' In column 0, Return inserts a blank row. On the last row it inserts at
                        ' index 0 and moves the selection down one; otherwise it inserts at the
                        ' current row index.
                        If listcables.col = 0 Then
                            If listcables.row = listcables.Rows - 1 Then
                                listcables.AddItem("", 0)
                                listcables.row = listcables.row + 1
                            Else
                                listcables.AddItem("", listcables.row)
                            End If
                        End If
                    End If

                    Exit Sub
            End Select

        Catch ex As Exception

        End Try


    End Sub

End Class
