' Holds the profile-editing logic of the pipe-section bottom panel, which works on three grids:
' listmanholes (stations, levels, drops and depths), listtopo (ground profile) and listdesign or
' listcables (design rows). Converting recomputes invert levels and slopes in listmanholes between
' a known anchor row and an edited row. Changing combo_topo reloads listtopo from the
' existing_ground or designed_ground table of the pipe named in PipesSectionsRight.Combo1. The
' Load handler must run first: it shows PipesSectionsRight, whose labels and combo the other
' methods read, sets the toolbars and column widths, and picks which grid is visible from the pipe
' type.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class PipesSectionsBottom
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Walks up from the row above row to the nearest row with numeric values in columns 6 and 2,
	''' which becomes the anchor. Only when that anchor exists and is not directly above row are the
	''' rows after it refilled with a uniform slope ending at row's column 4 value. Columns used: 2
	''' station, 4 level, 5 drop, 6 depth, 7 slope in percent, 13 manhole type, 14 ground level.
	''' </summary>
	Public Sub Converting(ByRef row As Short)
		Dim ii As Short
		Dim ind As Short
		Dim i As Short
		Dim j As Short
		ii = row
		ind = -1
		For i = ii - 1 To 1 Step -1
            If listmanholes.TextMatrix(i, 6) = "" And listmanholes.TextMatrix(i, 7) <> "" Then
                j = i
            End If
            If listmanholes.TextMatrix(i, 6) <> "" And IsNumeric(listmanholes.TextMatrix(i, 6)) And listmanholes.TextMatrix(i, 2) <> "" And IsNumeric(listmanholes.TextMatrix(i, 2)) Then
                ind = i
                Exit For
            End If
        Next i
		''standart
		If ind <> ii - 1 And ind <> - 1 Then
			Dim ZL As Single
			Dim slope As Single
			Dim diff As Single
			Dim x1 As Single
			Dim x2 As Single
			Dim piccolo As Single
			Dim Zini As Single
			Dim mancd As Short
			Dim manid As Short
			Dim Lmanid As Short
			Dim zz As Single
			Dim zz1 As Single
			x1 = PortVal(listmanholes.TextMatrix(ii, 4))
			x2 = PortVal(listmanholes.TextMatrix(ii, 2))
			piccolo = 0
			' Outside the first row, Keepslope with an empty or zero drop in column 5 takes column
			' 7 divided by 100 as the step added to the anchor level. Otherwise the column 5 drop
			' is used.
			If Keepslope = True And ind <> Lmanid And ind <> 1 Then
				If PortVal(listmanholes.TextMatrix(ind, 5)) = 0 Then
					piccolo = CSng(PortVal(listmanholes.TextMatrix(ind, 7)) / 100)
				Else
					piccolo = CSng(PortVal(listmanholes.TextMatrix(ind, 5)))
				End If
			Else
				piccolo = CSng(PortVal(listmanholes.TextMatrix(ind, 5)))
			End If
			Zini = CSng(PortVal(listmanholes.TextMatrix(ind, 4)) + piccolo)
			zz = CSng(PortVal(listmanholes.TextMatrix(ind, 2)))
            piccolo = GetManholeSize(listmanholes.TextMatrix(ii, 13))
            If piccolo = -1 Then piccolo = 1
            If mancd = 0 Then
                ' Grade in percent from the anchor's start level to the target level over the
                ' station distance. For example, Zini 100.5, x1 99.5, zz 0 and x2 50 give
                ' (99.5-100.5)/50*100 = -2.
                slope = ((x1 - Zini) / (x2 - zz)) * 100
            Else
                slope = ((x1 - Zini) / (x2 - zz - piccolo)) * 100

            End If
            ' Rows with no numeric station still get the slope in column 7 but keep their levels.
            ' Every other row is levelled along the same grade, and its result becomes the start
            ' point for the next row.
            For i = ind + 1 To ii Step 1
                listmanholes.TextMatrix(i, 7) = makestring(CDbl(slope), False)
                If listmanholes.TextMatrix(i, 2) <> "" And IsNumeric(listmanholes.TextMatrix(i, 2)) Then
                    x2 = PortVal(listmanholes.TextMatrix(i, 2))
                    piccolo = GetManholeSize(listmanholes.TextMatrix(ii, 13))
                    If piccolo = -1 Then piccolo = 1
                    If mancd = 0 Then
                        ' Level at this station on the grade line. With slope -2, Zini 100.5, zz 0
                        ' and x2 20, the level is -0.4+100.5 = 100.1.
                        zz1 = ((slope / 100) * (x2 - zz)) + Zini
                    Else
                        zz1 = ((slope / 100) * (x2 - zz - piccolo)) + Zini
                    End If
                    listmanholes.TextMatrix(i, 4) = makeC(zz1)
                    piccolo = GetManholeSize(listmanholes.TextMatrix(ii, 13))
                    If piccolo = -1 Then piccolo = 1
                    If mancd = 0 Then
                        ' A zero station distance would divide by zero, so column 7 then keeps the
                        ' slope written at the top of the loop.
                        If x2 - zz <> 0 Then listmanholes.TextMatrix(i, 7) = makestring(((zz1 - Zini) / (x2 - zz)) * 100, False)
                    Else
                        If (x2 - zz - piccolo) <> 0 Then listmanholes.TextMatrix(i, 7) = makestring(((zz1 - Zini) / (x2 - zz - piccolo)) * 100, False)
                    End If
                    piccolo = 0
                    If Keepslope = True Then
                        If PortVal(listmanholes.TextMatrix(i, 5)) = 0 Then
                            piccolo = CSng(PortVal(listmanholes.TextMatrix(i, 7)) / 100)
                        Else
                            piccolo = CSng(PortVal(listmanholes.TextMatrix(i, 5)))
                        End If
                    Else
                        piccolo = CSng(PortVal(listmanholes.TextMatrix(i, 5)))
                    End If
                    ' Depth is ground level minus the new level. It is written only when both
                    ' values are numeric.
                    If listmanholes.TextMatrix(i, 4) <> "" And IsNumeric(listmanholes.TextMatrix(i, 4)) And listmanholes.TextMatrix(i, 14) <> "" And IsNumeric(listmanholes.TextMatrix(i, 14)) Then
                        listmanholes.TextMatrix(i, 6) = makeC(PortVal(listmanholes.TextMatrix(i, 14)) - PortVal(listmanholes.TextMatrix(i, 4)))
                    End If
                    ' The next segment starts at this row's level plus its drop, so drops at
                    ' intermediate rows shift every later level down the line.
                    Zini = CSng(zz1 + piccolo)
                    zz = CSng(PortVal(listmanholes.TextMatrix(i, 2)))
                End If
            Next i
        End If
	End Sub

    ''' <summary>
    ''' Leaving the grid runs the same handler as leaving a cell, so an edit still pending in the
    ''' current cell gets the same processing when focus moves to another control.
    ''' </summary>
    Private Sub listmanholes_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listmanholes.Leave
        listmanholes_LeaveCell(listmanholes, New System.EventArgs())
    End Sub
    ''' <summary>
    ''' On the second-to-last row, an empty row is appended at the end and the selection moves onto
    ''' it. Elsewhere, an empty row is inserted at the current index, which pushes the current row
    ''' down. Any error ends the routine silently.
    ''' </summary>
    Private Sub listmanholes_mnuIns()
        'Insert
        On Error GoTo last
        If listmanholes.row = listmanholes.Rows - 2 Then
            listmanholes.AddItem("")
            listmanholes.row = listmanholes.row + 1
        Else
            listmanholes.AddItem("", listmanholes.row)
        End If
        Exit Sub
last:
    End Sub
    ''' <summary>
    ''' Resume Next means a failed query or a missing pipe name does not stop the handler. The grid
    ''' is then left partly filled.
    ''' </summary>
    Sub combo_topo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles combo_topo.SelectedIndexChanged
        Dim ss As String
        Dim pipesv As DAO.Recordset
        Dim pp As Object
        Dim qdf1 As Object
        Dim i As Integer
        Dim ii As Short
        Dim jj As Short
        Err.Clear()
        On Error Resume Next
        ss = PipesSectionsRight.Combo1.Text
        ' groundind still holds the previously shown profile index at this point. It is only
        ' overwritten at the end of this handler.
        UpdateGround(pipesdb, ss, groundind, True)
        ' Removing row 2 repeatedly deletes every row below row 1, and row 1 is then blanked, so
        ' the grid always keeps its header and one data row.
        For ii = 2 To listtopo.Rows - 1
            listtopo.RemoveItem(2)
        Next ii
        listtopo.TextMatrix(1, listtopo.TopoCols.Id) = ""
        listtopo.TextMatrix(1, listtopo.TopoCols.Value) = ""
        listtopo.TextMatrix(1, listtopo.TopoCols.Elev) = ""
        ss = PipesSectionsRight.Combo1.Text
        ' The pipe name is passed as a query parameter to look up pipes_id. That id is then joined
        ' into the profile queries below as a number.
        pp = pipesdb.CreateQueryDef("", "PARAMETERS [pName] Text ( 255 ); select * from pipes_list WHERE pipes_name=[pName]")
        pp.Parameters.Item("pName").Value = ss
        pipesv = pp.OpenRecordset
        pipesv.MoveFirst()
        i = pipesv.Fields("pipes_id").Value
        pipesv.Close()
        pp.Close()
        If combo_topo.SelectedIndex = 0 Then
            'Existing groundtopo.
            qdf1 = pipesdb.CreateQueryDef("", "select * from existing_ground where pipes_id = " & i & " order by ground_station asc")
            pipesv = qdf1.OpenRecordset
            If pipesv.RecordCount = 0 Then
            Else
                ' Moving to the last record and back makes RecordCount cover the whole recordset
                ' before it is used as the loop bound.
                pipesv.MoveLast()
                pipesv.MoveFirst()
                For jj = 1 To pipesv.RecordCount
                    ' The grid grows one row at a time until it has a row for every record.
                    If (listtopo.Rows - 1 < jj) Then
                        listtopo.AddItem("")
                    End If
                    ' Records with an elevation of -5000 are shown as fully empty rows.
                    If pipesv.Fields("ground_elevation").Value = -5000 Then
                        listtopo.TextMatrix(jj, listtopo.TopoCols.Id) = ""
                        listtopo.TextMatrix(jj, listtopo.TopoCols.Elev) = ""
                    Else
                        listtopo.TextMatrix(jj, listtopo.TopoCols.Id) = makestring(pipesv.Fields("ground_station").Value, False)
                        listtopo.TextMatrix(jj, listtopo.TopoCols.Elev) = makeC(pipesv.Fields("ground_elevation").Value)
                    End If

                    ' The Value column holds the distance from the previous station. When the
                    ' previous row is blank, it skips back one more row. For example, stations 0,
                    ' 25, blank and 60 give 25 in row 2 and 60-25 = 35 in row 4. On row 1, the
                    ' comparison is with the header row.
                    If listtopo.TextMatrix(jj, listtopo.TopoCols.Id) <> "" And IsNumeric(listtopo.TextMatrix(jj, listtopo.TopoCols.Id)) Then
                        If listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id) <> "" Then
                            If listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id) <> "" And IsNumeric(listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id)) Then
                                listtopo.TextMatrix(jj, listtopo.TopoCols.Value) = makestring(PortVal(listtopo.TextMatrix(jj, listtopo.TopoCols.Id)) - PortVal(listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id)), False)
                            End If
                        Else
                            If listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id) = "" Then
                                If listtopo.TextMatrix(jj - 2, listtopo.TopoCols.Id) <> "" And IsNumeric(listtopo.TextMatrix(jj - 2, listtopo.TopoCols.Id)) Then
                                    listtopo.TextMatrix(jj, listtopo.TopoCols.Value) = makestring(PortVal(listtopo.TextMatrix(jj, listtopo.TopoCols.Id)) - PortVal(listtopo.TextMatrix(jj - 2, listtopo.TopoCols.Id)), False)
                                End If
                            End If
                        End If
                    End If
                    pipesv.MoveNext()
                Next jj
            End If
        ElseIf combo_topo.SelectedIndex = 1 Then
            'design topo.
            qdf1 = pipesdb.CreateQueryDef("", "select * from designed_ground where pipes_id = " & i & " order by indexput")
            pipesv = qdf1.OpenRecordset
            If pipesv.RecordCount = 0 Then
            Else
                pipesv.MoveLast()
                pipesv.MoveFirst()
                For jj = 1 To pipesv.RecordCount
                    If (listtopo.Rows - 1 < jj) Then
                        listtopo.AddItem("")
                    End If
                    If pipesv.Fields("elevation").Value = -5000 Then
                        listtopo.TextMatrix(jj, listtopo.TopoCols.Id) = ""
                        listtopo.TextMatrix(jj, listtopo.TopoCols.Elev) = ""
                    Else
                        listtopo.TextMatrix(jj, listtopo.TopoCols.Id) = makestring(pipesv.Fields("station").Value, False)
                        listtopo.TextMatrix(jj, listtopo.TopoCols.Elev) = makeC(pipesv.Fields("elevation").Value)
                    End If

                    If listtopo.TextMatrix(jj, listtopo.TopoCols.Id) <> "" And IsNumeric(listtopo.TextMatrix(jj, listtopo.TopoCols.Id)) Then
                        If listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id) <> "" Then
                            If listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id) <> "" And IsNumeric(listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id)) Then
                                listtopo.TextMatrix(jj, listtopo.TopoCols.Value) = makestring(PortVal(listtopo.TextMatrix(jj, listtopo.TopoCols.Id)) - PortVal(listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id)), False)
                            End If
                        Else
                            If listtopo.TextMatrix(jj - 1, listtopo.TopoCols.Id) = "" Then
                                If listtopo.TextMatrix(jj - 2, listtopo.TopoCols.Id) <> "" And IsNumeric(listtopo.TextMatrix(jj - 2, listtopo.TopoCols.Id)) Then
                                    listtopo.TextMatrix(jj, listtopo.TopoCols.Value) = makestring(PortVal(listtopo.TextMatrix(jj, listtopo.TopoCols.Id)) - PortVal(listtopo.TextMatrix(jj - 2, listtopo.TopoCols.Id)), False)
                                End If
                            End If
                        End If
                    End If
                    pipesv.MoveNext()
                Next jj
            End If
        End If
        ' After a full loop, jj equals RecordCount+1. When the grid has exactly that many rows,
        ' every row is filled, so one empty row is added for new entries.
        If listtopo.Rows = jj Then
            listtopo.AddItem("")
        End If
        pipesv.Close()
        qdf1.Close()
        ' The new index is remembered so that the next change can pass it to UpdateGround.
        groundind = combo_topo.SelectedIndex
    End Sub

    ''' <summary>
    ''' The chosen material goes into the current design row. The combo and its frame are then
    ''' hidden and focus returns to the grid, so the next key goes to the grid.
    ''' </summary>
    Private Sub cmbMaterials_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbMaterials.SelectedIndexChanged
        listdesign.TextMatrix(listdesign.row, listdesign.DesignCols.Material) = cmbMaterials.Text
        cmbMaterials.Visible = False
        fr2.Visible = False
        listdesign.Focus()
    End Sub
    Private Sub cmbDevice_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbDevice.SelectedIndexChanged
        ' The text is read through the compatibility helper at the selected index instead of from
        ' the combo's Text.
        listdesign.TextMatrix(listdesign.row, listdesign.DesignCols.Device) = VB6.GetItemString(cmbDevice, cmbDevice.SelectedIndex)
        cmbDevice.Visible = False
        fr2.Visible = False
    End Sub
    Private Sub Pipes_VerticalBottom_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim param As GeneralParameters.Parameters
        On Error GoTo last
        ' Any error from here on jumps to last, which only resets error handling, so the form can
        ' open with some of this setup undone.
        GlobalParams.generalParam.readparameters(param)

        PipesSectionsRight.Visible = False
        ' PipesSectionsRight is shown before its Combo1, labels and toolbar are read or changed
        ' below.
        PipesSectionsRight.Show()

        ' Setting index 0 raises combo_topo_SelectedIndexChanged, which loads the existing ground
        ' profile, but only if the index was not already 0.
        combo_topo.SelectedIndex = 0

        Dim ss As String
        Dim ressize As Integer
        Dim ii As Short
        Dim jj As Short
        ss = PipesSectionsRight.Combo1.Text
        'SIZE REPORT BOXES.
        ressize = GetSystemMetrics(16)
        ' AutoSize is switched off while the image scaling size changes and then back on, so both
        ' toolbars resize to the new icon size.
        ToolStrip1.AutoSize = False
        Toolbar_Vertical_Right.AutoSize = False
        ToolStrip1.ImageScalingSize = GlobalParams.imageScalingSize
        Toolbar_Vertical_Right.ImageScalingSize = GlobalParams.imageScalingSize
        ToolStrip1.AutoSize = True
        Toolbar_Vertical_Right.AutoSize = True
        ToolStrip1.Renderer = New ToolStripOverride
        Toolbar_Vertical_Right.Renderer = New ToolStripOverride

        fillListDev()

        ' The grid width is converted from pixels to twips at the control's DPI. For example, 300
        ' pixels at 96 DPI gives 4500 twips, split 1485, 1485 and 1530 across the three columns.
        topoColsWidth = (listtopo.Width / listtopo.DeviceDpi) * 1440
        listtopo.ColWidth(listtopo.TopoCols.Id) = topoColsWidth * 0.33
        listtopo.ColWidth(listtopo.TopoCols.Value) = topoColsWidth * 0.33
        listtopo.ColWidth(listtopo.TopoCols.Elev) = topoColsWidth * 0.34

        listdesignColsWidth = (listdesign.Width / listdesign.DeviceDpi) * 1440
        listcablesColsWidth = (listcables.Width / listcables.DeviceDpi) * 1440
        listmanholesColsWidth = (listmanholes.Width / listmanholes.DeviceDpi) * 1440

        ' The pipe type comes from a label's text and is compared as a number below: 2 for design,
        ' 3 for cables, 1 for manholes, and any other value for the remaining kinds.
        CurPipeType = PipesSectionsRight.CurPipeType_lbl.Text
        fillListMat(CurPipeType)
        ss = PipesSectionsRight.PipeName_lbl.Text
        If CurPipeType = 2 Then
            Toolbar_Vertical_Right.Items(5).ToolTipText = "Delete station"
            Toolbar_Vertical_Right.Items(6).ToolTipText = "Delete all table"
            listdesign.FormatString = ""
            DesignTableTitle(param.pipesCompupeAirValve, param.lang, param.MetricSystem, a14)
            If ressize < 1024 Then
                listdesign.ScrollBars = MSFlexGridLib.ScrollBarsSettings.flexScrollBarBoth
                listdesign.Width = VB6.TwipsToPixelsX(8700)
            End If
            listmanholes.Visible = False
            listcables.Visible = False
            listdesign.Visible = True
            Label1.Text = "Design"
            listmanholes.Visible = False
            ii = 330
            jj = 1000
            PipesSectionsRight.Tool_VerticalLeft.Items.Item(4).Visible = False
            PipesSectionsRight.labeltype.Width = VB6.TwipsToPixelsX(1200)
            Label1.Width = VB6.TwipsToPixelsX(700)
            PipesSectionsRight.Frame1.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(PipesSectionsRight.labeltype.Left) + VB6.PixelsToTwipsX(PipesSectionsRight.labeltype.Width))
            PipesSectionsRight.Frame1.Width = VB6.TwipsToPixelsX(1200)
            ' The design grid is narrowed by ten times panesRightWidth, taken in twips.
            listdesign.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(listdesign.Width) - GlobalParams.panesRightWidth * 10)
        ElseIf CurPipeType = 3 Then
            listmanholes.Visible = False
            listdesign.Visible = False
            listcables.Visible = True
            Label1.Text = " Design"
            ' Zero width hides the two impedance columns and the two matrix columns without
            ' removing them from the grid.
            listcables.ColWidth(listcables.CableCols.CablePositiveSequenceImpedance) = 0
            listcables.ColWidth(listcables.CableCols.CableZeroSequenceImpedance) = 0
            listcables.ColWidth(listcables.CableCols.TWRMatrix) = 0
            listcables.ColWidth(listcables.CableCols.ShuntMatrix) = 0
            ii = 330
            jj = -200
            PipesSectionsRight.Tool_VerticalLeft.Items.Item(4).Visible = False
            PipesSectionsRight.Tool_VerticalLeft.Items.Item(3).Visible = False
            PipesSectionsRight.Tool_VerticalLeft.Items.Item(8).Visible = False
            PipesSectionsRight.labeltype.Width = VB6.TwipsToPixelsX(620)
            Label1.Width = VB6.TwipsToPixelsX(730)
            PipesSectionsRight.Frame1.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(PipesSectionsRight.labeltype.Left) + VB6.PixelsToTwipsX(PipesSectionsRight.labeltype.Width))
            PipesSectionsRight.Frame1.Width = VB6.TwipsToPixelsX(1780)
            listcables.Width = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(listcables.Width) - GlobalParams.panesRightWidth * 12)
        Else
            If CurPipeType = 1 Then
                'manholes+design+lagoons are the same.
                listdesign.Visible = False
                PipesSectionsRight.labeltype.Width = VB6.TwipsToPixelsX(820)
                ' Frame1 is placed directly to the right of labeltype, working in twips and
                ' converting back to pixels.
                PipesSectionsRight.Frame1.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(PipesSectionsRight.labeltype.Left) + VB6.PixelsToTwipsX(PipesSectionsRight.labeltype.Width))
                PipesSectionsRight.Frame1.Width = VB6.TwipsToPixelsX(1570)
                listmanholes.ColWidth(0) = 250
                PipesSectionsRight.Tool_VerticalLeft.Items.Item(1).Visible = False
                PipesSectionsRight.Tool_VerticalLeft.Items.Item(6).Visible = False
            Else
                listdesign.Visible = False
                PipesSectionsRight.Tool_VerticalLeft.Items.Item(1).Visible = False
                PipesSectionsRight.Tool_VerticalLeft.Items.Item(6).Visible = False
            End If
        End If
        Exit Sub
last:

        On Error GoTo 0
    End Sub
End Class
