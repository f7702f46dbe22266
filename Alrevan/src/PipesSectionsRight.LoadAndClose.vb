' Loading the form fills a fixed list of pipe-type names, styles the toolbar, opens and prepares
' the pipes database, then fills Combo1 with pipe names and works out CurPipeType. That type comes
' from the current pipe's row when Currentpipe is set, from the first listed pipe otherwise, and
' from the stored parameters when the row has no type. The load routine shares pipesdb,
' Currentpipe, CurPipeType and flagcombo with code elsewhere. Closing the form restores the main
' command bars and closes the companion PipesSectionsBottom form.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports DAO

Partial Friend Class PipesSectionsRight
	Inherits System.Windows.Forms.Form

	Private Sub Exitbutton1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton1.Click
		Me.Close()
	End Sub
	
	Private Sub Fact_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fact.Enter
		' Sets the companion form's flag each time Fact gets focus; nothing in this form clears
		' it.
		PipesSectionsBottom.FlagVerChanged = True
	End Sub
	Private Sub Pipes_VerticalRight_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim ScreenMode As Integer
        Dim Params As GeneralParameters.Parameters
		Dim i As Short
		Dim tble, tble2 As Recordset
		Dim qd As QueryDef
		Dim Tbl1 As Recordset
        Dim STR As String
		On Error GoTo err_handler
		On Error GoTo err_handler
		
		'-------------------pipe type
		ReDim Preserve type_pipes(3)
		
		' The index of each name matches the Params.Piptype value chosen below, so Cables is 3.
		type_pipes(0) = "Sewage"
		type_pipes(1) = "Drainage"
		type_pipes(2) = "Water Supply"
		type_pipes(3) = "Cables"
		
		'resolution
		ScreenMode = GetSystemMetrics(16)
		
		
		Tool_VerticalLeft.AutoSize = False
        Tool_VerticalLeft.ImageScalingSize = imageScalingSize
        Tool_VerticalLeft.AutoSize = True
        Modebox.Font = fontModeBox
		Tool_VerticalLeft.Renderer = New ToolStripOverride()
        generalParam.readparameters(Params)
		flagcombo = 0
        OpenpipesDB(pipesdb)
		
        Check_pipesDB(pipesdb)
        Fill_Materials(pipesdb, 1)
        Fill_Materials(pipesdb, 2)
		Fill_Devices(pipesdb)
		FillCommercialTable(pipesdb)
		FillTypeValve(pipesdb)


        ' Only the first row of pipes_types is read. Text that matches no case leaves Piptype as
        ' it was read, and both spellings of water supply map to 2.
        tble = pipesdb.OpenRecordset("pipes_types", RecordsetTypeEnum.dbOpenTable)
		tble.MoveFirst()
		Select Case tble.Fields("pipes_type").Value
			Case "Sewage"
				Params.Piptype = 0
			Case "Drainage"
				Params.Piptype = 1
			Case "Water supply", "Water Supply"
				Params.Piptype = 2
			Case "Cables"
				Params.Piptype = 3
		End Select
		tble.Close()
        generalParam.writeparameters(Params)
        generalParam.readparameters(Params)
        tble2 = pipesdb.OpenRecordset("select * from pipes_list order by pipes_id", RecordsetTypeEnum.dbOpenDynaset)
		
		Do While Not tble2.EOF
			i = i + 1
            ' Pipe names fill Combo1 in pipes_id order, with i giving the slot.
            VB6.SetItemString(Combo1, i - 1, tble2.Fields("pipes_name").Value)
            tble2.MoveNext()
		Loop 
		' If a current pipe id has no row, the first item is selected and the stored type is used.
		' If the row's name is not in the combo, the selection is not changed.
		If tble2.RecordCount <> 0 And Currentpipe <> 0 Then
            qd = pipesdb.CreateQueryDef("", "select * from pipes_list where pipes_id =" & Currentpipe)
            Tbl1 = qd.OpenRecordset()
            If Tbl1.RecordCount = 0 Then
                Combo1.SelectedIndex = 0
                CurPipeType = Params.Piptype
                GoTo end_solve1A
            End If
            Tbl1.MoveFirst()

            For i = 0 To Combo1.Items.Count - 1
                If VB6.GetItemString(Combo1, i) = Tbl1.Fields("pipes_name").Value Then
                    If IsDBNull(Tbl1.Fields("pipes_type").Value) = False Then
                        CurPipeType = Tbl1.Fields("pipes_type").Value
                    Else
                        CurPipeType = Params.Piptype
                    End If
                    Combo1.SelectedIndex = i
                    Exit For
                End If
            Next i
end_solve1A:
            Tbl1.Close()
        ElseIf tble2.RecordCount <> 0 And Currentpipe = 0 Then
            ' The name is passed as a query parameter, so quotes in a pipe name cannot break the
            ' SQL.
            qd = pipesdb.CreateQueryDef("", "PARAMETERS prmName Text ( 255 ); select * from pipes_list where pipes_name = prmName")
            qd.Parameters("prmName").Value = VB6.GetItemString(Combo1, 0)
            tble = qd.OpenRecordset(RecordsetTypeEnum.dbOpenDynaset)
			If tble.RecordCount > 0 Then
				If Not IsDBNull(tble.Fields("pipes_type").Value) Then
					CurPipeType = tble.Fields("pipes_type").Value
				Else
                    CurPipeType = Params.Piptype
				End If
			Else
                CurPipeType = Params.Piptype
			End If
			tble.Close()
            tble = Nothing
            Combo1.SelectedIndex = 0

        End If
        tble2.Close()
        CurPipeType_lbl.Text = CurPipeType
        MNcount = Params.MNcount
		
        Modebox.SelectedIndex = 0
		
        lastx = 0
        label_lastx.Text = lastx
		
        lasty = 0
        label_lasty.Text = lasty
		
		
        ' Negating the stored flag turns a True of -1 into 1, which is Checked; 0 stays Unchecked.
        SmoothAll.CheckState = -Params.PipesSmoothAll
		
		STR = labeltype.Text
		' Width is about 110 twips per character. For example, "Cables" gives 660 twips, converted
		' to pixels.
		labeltype.Width = VB6.TwipsToPixelsX(Len(STR) * 110)
		
        ' Toolbar items 1 and 2 are shown for every type label except Cables.
        If labeltype.Text <> "Cables" Then
            Tool_VerticalLeft.Items(1).Visible = True
            Tool_VerticalLeft.Items(2).Visible = True
        End If
		
		Exit Sub
' Any error skips the rest of the setup. Cleanup ignores errors, so closing a recordset that was
' never opened or was already closed does no harm.
err_handler: 
		Err.Clear()
		Resume err_cleanup
err_cleanup:
		On Error Resume Next
		tble.Close()
		tble2.Close()
		Tbl1.Close()
	End Sub
	
	Private Sub Pipes_VerticalRight_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Resume Next lets every later step run even if one fails.
        On Error GoTo err_control
		flagcombo = 0
        ew.CommandBarsMain(1).Visible = True 'file1
        ew.CommandBarsMain(2).Visible = True 'file1
        ew.CommandBarsMain(6).Visible = False  'pipes
        If a14 And RoadVer Then ew.CommandBarsMain(4).Visible = True 'vertical

        PipesSectionsBottom.Close()
        PipesSectionsBottom = Nothing
		Close_Pane()
		Exit Sub
err_control: 
		Resume Next
	End Sub
	
	Private Sub Statusbutton_Click()
        Menu_Options_Selected = 903
        ' Type 3, Cables in type_pipes, opens the manhole sizes dialog; every other type opens
        ' Options.
        If CurPipeType = 3 Then
            Dim frm = New PipesSectionsManholesSizes
            frm.ShowDialog()
        Else
            frmOptions = New Options
            frmOptions.ShowDialog()
        End If
	End Sub
End Class
