' Sets up the pipeline sections window and adapts its grids and toolbars to the type of the active
' pipeline. InitForm runs once per load. It builds the command bar and toolstrips, then opens and
' checks the pipes database and fills the lookup lists. Next it finds the current pipeline in
' pipes_list to fix CurPipeType and currentPipelineIndex, and lays out the drawing control and
' panels. ReorderUI depends on CurPipeType and on the grid widths InitForm stores, so it must run
' after both are set. SetManholesCaption rebuilds the manhole grid header for square or non-square
' profiles.
Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Every step sits inside one Try with an empty Catch, so the first exception silently skips
    ''' all later steps, including the layout and the isFormLoaded flag.
    ''' </summary>
    Public Sub InitForm()
        Dim ret As Object
        Dim rset As Object

        Try

            ' Raised before anything else so other code can tell that the form is being loaded.
            GlobalParams.isPipesSectionsFormLoad = True

            progressBarValue = 0

            ' ReorderUI indexes this array with CurPipeType, so the four names must stay in this
            ' order.
            type_pipes(0) = "Sewage"
            type_pipes(1) = "Drainage"
            type_pipes(2) = "Water Supply"
            type_pipes(3) = "Cables"

            If AppVerEnum = Toolbar_Vertical.ACADType.AlreVan2010 Then
                Me.Icon = My.Resources.CC10
            Else
                Me.Icon = My.Resources.zwcadcivil
            End If

            Dim gen_param As GeneralParameters.Parameters
            ' gen_param holds the stored settings; its language, default pipe type, scales and
            ' smoothing flag are used further down.
            GlobalParams.generalParam.readparameters(gen_param)



            'Adds commandbar
            Dim cmd As XtremeCommandBars.CommandBar
            ' The added bar gets three buttons below; the menu bar is hidden so only toolbars
            ' show.
            cmd = CommandBarsPipes.Add("Pipes_Section", XtremeCommandBars.XTPBarPosition.xtpBarTop)
            CommandBarsPipes.ActiveMenuBar.Visible = False
            CommandBarsPipes.VisualTheme = CType(15, XtremeCommandBars.XTPVisualTheme)

            GlobalFunctions.SetCommnandBarIconsSize(CommandBarsPipes)

            'set toolstrips auto size to false to disable auto adjusting on changing fonts
            panel1.AutoSize = False
            ' AutoSize is switched off while ImageScalingSize changes and back on afterwards, so
            ' the strips do not resize on each intermediate change.
            Toolbar_Vertical_Right.AutoSize = False
            Tool_VerticalLeft.AutoSize = False
            ' toolbarVerticalLeft is switched off here but never switched back on, unlike the
            ' other strips.
            toolbarVerticalLeft.AutoSize = False
            'fix dpi scaling
            toolbarVerticalLeft.ImageScalingSize = GlobalParams.imageScalingSize
            Toolbar_Vertical_Right.ImageScalingSize = GlobalParams.imageScalingSize
            Tool_VerticalLeft.ImageScalingSize = GlobalParams.imageScalingSize
            'set toolstrips auto size to true ( it's important step for toolstrip ordering )
            panel1.AutoSize = True
            Toolbar_Vertical_Right.AutoSize = True
            Tool_VerticalLeft.AutoSize = True

            ' Each strip gets its own renderer instance.
            toolbarVerticalLeft.Renderer = New ToolStripOverride
            Toolbar_Vertical_Right.Renderer = New ToolStripOverride
            Tool_VerticalLeft.Renderer = New ToolStripOverride

            'Gets columns width
            topoColsWidth = CShort((listtopo.Width / listtopo.DeviceDpi) * 1440)
            ' Grid widths are in twips: pixels divided by DPI gives inches, times 1440. A 480 px
            ' grid at 96 DPI gives 5 in, so 7200 twips, split 2376/2376/2448. Above about 2184 px
            ' at 96 DPI the value leaves the Short range and CShort throws.
            listtopo.set_ColWidth(0, topoColsWidth * 0.33)
            listtopo.set_ColWidth(1, topoColsWidth * 0.33)
            listtopo.set_ColWidth(2, topoColsWidth * 0.34)

            ' These three widths are only stored here; ReorderUI applies them per pipeline type.
            listdesignColsWidth = CShort((listdesign.Width / listdesign.DeviceDpi) * 1440)
            listcablesColsWidth = CShort((listcables.Width / listcables.DeviceDpi) * 1440)
            listmanholesColsWidth = CShort((listmanholes.Width / listmanholes.DeviceDpi) * 1440)
            With cmd.Controls
                ' Ids 1301–1303 identify the buttons to the command bar's execute handler. The
                ' captions are translated to the stored language.
                .Add(XtremeCommandBars.XTPControlType.xtpControlButton, 1301, "&" + convertstring("Save project", gen_param.lang), -1, False)
                .Add(XtremeCommandBars.XTPControlType.xtpControlButton, 1302, "&" + convertstring("Print", gen_param.lang), -1, False)
                ret = .Add(XtremeCommandBars.XTPControlType.xtpControlButton, 1303, "&" + convertstring("Dxf output", gen_param.lang), -1, False)
                ' Starts a separator group before "Dxf output".
                ret.BeginGroup = True
            End With

            'Sets commandbar icons
            CommandBarsPipes.Icons = ImageListPipesUp.Icons
            'Loads the defined commandbars
            CommandBarsPipes.LoadCommandBars("AlreVan", "AlreVan2004", "pipe_vertical")
            'Load the autocad control 
            Me.AcadControlLoad()
            ' Reset before the grids are cleared.
            flagcombo = 0
            ClearSectionsGrids()

            'open table structure necessary
            PipelinesDB.OpenpipesDB(pipes.pipesdb)
            ' The database is opened and its structure checked before any Fill_ call reads its
            ' tables.
            PipelinesDB.Check_pipesDB(pipes.pipesdb)

            'open user last selected ground ( for sections drawing )
            If combo_topo.SelectedIndex = -1 Then combo_topo.SelectedIndex = 0
            ' With nothing selected, the first ground is used, so groundind is never -1 here.
            groundind = CShort(combo_topo.SelectedIndex)

            ' Called with 1 and with 2, filling two separate material sets.
            Fill_Materials(pipes.pipesdb, CShort(1))
            Fill_Materials(pipes.pipesdb, CShort(2))
            Fill_Devices(pipes.pipesdb)
            fillListDevice()
            FillCommercialTable(pipes.pipesdb)
            FillTypeValve(pipes.pipesdb)

            ' create the last configuration
            GlobalParams.generalParam.writeparameters(gen_param)
            ' get the last configuration
            GlobalParams.generalParam.readparameters(gen_param)


            ' Ordered by pipes_id, so item 0 of cmbPipelineName is the pipeline with the lowest
            ' id.
            rset = pipes.pipesdb.OpenRecordset("select * from pipes_list order by pipes_id", DAO.RecordsetTypeEnum.dbOpenDynaset)

            'check if pipes type field exists (for compatibility issues)
            Dim x As Object
            Dim exist As Boolean
            ' Older databases may lack pipes_type. Without it, the type always falls back to
            ' gen_param.Piptype.
            For Each x In rset.Fields
                If x.Name = "pipes_type" Then
                    exist = True
                    Exit For
                End If
            Next

            cmbPipelineName.Items.Clear()
            Dim i As Object
            ' Walking the recordset to EOF also makes the DAO RecordCount below reflect all rows.
            While Not rset.EOF
                cmbPipelineName.Items.Add(rset("pipes_name").value.ToString)
                i = i + 1
                rset.MoveNext()
            End While

            ' With an empty pipes_list neither branch runs, so CurPipeType and
            ' currentPipelineIndex keep their earlier values.
            If rset.RecordCount <> 0 And pipes.Currentpipe <> 0 Then 'Check if current pipeline exists

                Dim qdf As Object
                ' Looks up the stored current pipeline by id.
                qdf = pipes.pipesdb.CreateQueryDef("", "select * from pipes_list where pipes_id =" & pipes.Currentpipe)
                Dim Rs As Object
                Rs = qdf.OpenRecordset
                ' If the stored id no longer exists, the first pipeline and the default type are
                ' used.
                If Rs.RecordCount = 0 Then
                    currentPipelineIndex = 0
                    CurPipeType = gen_param.Piptype
                Else
                    Rs.MoveFirst()
                    ' The combo index is found by name match. If no name matches, index and type
                    ' are left unchanged.
                    For i = 0 To cmbPipelineName.Items.Count - 1
                        If cmbPipelineName.Items(CInt(i)) = Rs("pipes_name").value Then
                            If exist Then
                                ' A null pipes_type also falls back to the default type.
                                If Not IsDBNull(Rs("pipes_type").value) Then
                                    CurPipeType = CShort(Rs("pipes_type").value)
                                Else
                                    CurPipeType = gen_param.Piptype
                                End If
                                currentPipelineIndex = CInt(i)
                                Exit For
                            Else
                                CurPipeType = gen_param.Piptype
                                currentPipelineIndex = CInt(i)
                                Exit For
                            End If
                        End If
                    Next
                End If
                Rs.Close()


            ElseIf rset.RecordCount <> 0 And pipes.Currentpipe = 0 Then

                'we are in the case where the current pipeline is first and it is the active pipeline
                'set pipestype variable necessary to selectall the records
                Dim rs As DAO.Recordset
                ' Single quotes in the name are doubled so the SQL literal stays valid. For
                ' example, O'Neil becomes O''Neil.
                rs = pipes.pipesdb.OpenRecordset("select * from pipes_list where pipes_name ='" & Replace(cmbPipelineName.Items(0).ToString, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
                If rs.RecordCount > 0 Then

                    If exist Then
                        If Not IsDBNull(rs.Fields("pipes_type").value) Then
                            CurPipeType = CShort(rs.Fields("pipes_type").value)
                        Else
                            CurPipeType = gen_param.Piptype
                        End If
                    Else
                        CurPipeType = gen_param.Piptype
                    End If
                    ' Adopts the first pipeline's id as the current pipeline, so later code sees a
                    ' non-zero Currentpipe.
                    pipes.Currentpipe = CInt(rs.Fields("pipes_id").value)

                End If
                rs.Close()
                rs = Nothing
                currentPipelineIndex = 0
            End If
            rset.Close()


            ' The material list depends on CurPipeType, so it is filled only after the type is
            ' known.
            fillListMaterials(CurPipeType)

            pipes.MNcount = gen_param.MNcount
            ' Reset to zero for each load.
            flagm = 0
            flagon = 0
            flagon2 = 0
            lastx = 0
            lasty = 0

            ' Restores the smoothing checkbox from the stored settings.
            SmoothAll.CheckState = If(gen_param.PipesSmoothAll, CheckState.Checked, CheckState.Unchecked)
            ' The stored scales, which Apply and hiding the form write back (Apply reads 0 as 1:100/1:1000).
            txbScaleHeight.Text = CStr(gen_param.SchPip) : txbScaleLength.Text = CStr(gen_param.ScaPip)

            ' The drawing control fills the form minus the right and bottom panels and fixed
            ' margins. The right panel sits 5 px past it, and the progress bar and bottom panel
            ' sit below it.
            CtlAutoCAD1.Width = Me.Width - panelRight.Width - 25
            CtlAutoCAD1.Height = Me.Height - panelBottom.Height - 60
            panelRight.Left = CtlAutoCAD1.Width + 5
            panelRight.Top = CtlAutoCAD1.Top
            ProgressBarPanel.Left = 0
            ProgressBarPanel.Width = CtlAutoCAD1.Width
            ProgressBarPanel.Top = CtlAutoCAD1.Height + 17

            panelBottom.Left = 0
            panelBottom.Top = CtlAutoCAD1.Height + 50

            ' Runs only after CurPipeType and the stored grid widths are known.
            ReorderUI()
            isFormLoaded = True
            ' The form is left disabled when InitForm ends.
            Me.Enabled = False
            isFirstTimeFormLoad = True

            'put the focus to Ok button on form load
            btnOk.Focus()
            btnOk.Refresh()

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Shows either the design, cables or manholes grid and switches toolbar items to match
    ''' CurPipeType. A CurPipeType outside 0–3 makes the type_pipes lookup throw, and the empty
    ''' Catch then skips everything else.
    ''' </summary>
    Private Sub ReorderUI()

        Try

            Dim gen_param As GeneralParameters.Parameters
            GlobalParams.generalParam.readparameters(gen_param)
            CommandBarsPipes.ActiveMenuBar.Visible = False


            labeltype.Text = type_pipes(CurPipeType)

            ' All six right-hand items are made visible first; the branches below only change
            ' Enabled.
            Toolbar_Vertical_Right.Items(0).Visible = True
            Toolbar_Vertical_Right.Items(1).Visible = True
            Toolbar_Vertical_Right.Items(2).Visible = True
            Toolbar_Vertical_Right.Items(3).Visible = True
            Toolbar_Vertical_Right.Items(4).Visible = True
            Toolbar_Vertical_Right.Items(5).Visible = True

            ' Water supply uses the design grid, with its header built by ListDesignTitle. Right
            ' items 0–2 are disabled and 3–5 enabled.
            If CurPipeType = GlobalEnums.PipelineType.Watersupply Then
                Toolbar_Vertical_Right.Items(5).ToolTipText = "Delete pipe design"
                Toolbar_Vertical_Right.Items(4).Enabled = True
                Toolbar_Vertical_Right.Items(5).Enabled = True
                listdesign.FormatString = ""
                ListDesignTitle(gen_param.pipesCompupeAirValve, a14)
                listmanholes.Visible = False
                listcables.Visible = False
                listdesign.Visible = True
                Label1.Text = "Design"
                Toolbar_Vertical_Right.Items(0).Enabled = False
                Toolbar_Vertical_Right.Items(1).Enabled = False
                Toolbar_Vertical_Right.Items(2).Enabled = False
                Toolbar_Vertical_Right.Items(3).Enabled = True
                Tool_VerticalLeft.Items(2).Visible = False
                Tool_VerticalLeft.Items(1).Visible = True
                Tool_VerticalLeft.Items(7).Visible = True

            ElseIf CurPipeType = GlobalEnums.PipelineType.cables Then
                listmanholes.Visible = False
                listdesign.Visible = False
                listcables.Visible = True
                Label1.Text = "Design"

                ' Columns 9–12 get zero width, which hides them.
                listcables.set_ColWidth(9, 0)
                listcables.set_ColWidth(10, 0)
                listcables.set_ColWidth(11, 0)
                listcables.set_ColWidth(12, 0)

                Toolbar_Vertical_Right.Items(0).Enabled = False
                Toolbar_Vertical_Right.Items(1).Enabled = False
                Toolbar_Vertical_Right.Items(2).Enabled = False
                Toolbar_Vertical_Right.Items(3).Enabled = True
                Tool_VerticalLeft.Items(2).Visible = False
                Tool_VerticalLeft.Items(1).Visible = False
                Tool_VerticalLeft.Items(6).Visible = False
                Tool_VerticalLeft.Items(7).Visible = False

                ' The visible fractions add up to the whole width: 0.02 + ten columns at 0.09 +
                ' 0.08 = 1.00.
                listcables.set_ColWidth(0, listcablesColsWidth * 0.02)
                listcables.set_ColWidth(1, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(2, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(3, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(4, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(5, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(6, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(7, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(8, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(13, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(14, listcablesColsWidth * 0.09)
                listcables.set_ColWidth(15, listcablesColsWidth * 0.08)

            ElseIf CurPipeType = GlobalEnums.PipelineType.Drainage Or CurPipeType = GlobalEnums.PipelineType.Sewage Then


                Toolbar_Vertical_Right.Items(5).ToolTipText = "Delete pipe design"
                Toolbar_Vertical_Right.Items(0).Enabled = True
                Toolbar_Vertical_Right.Items(1).Enabled = True
                Toolbar_Vertical_Right.Items(2).Enabled = True
                Toolbar_Vertical_Right.Items(3).Enabled = False
                Toolbar_Vertical_Right.Items(4).Enabled = True
                Toolbar_Vertical_Right.Items(5).Enabled = True

                Label1.Text = "Manhole's details"
                listmanholes.Visible = True
                listdesign.Visible = False
                listcables.Visible = False
                Tool_VerticalLeft.Items(1).Visible = True
                Tool_VerticalLeft.Items(2).Visible = True

                Tool_VerticalLeft.Items(6).Visible = False
                Tool_VerticalLeft.Items(7).Visible = False


                ' In this grid format, "|" separates the 23 columns and "<" left-aligns a column.
                ' Trailing spaces only size the captions. The header matches the square-profile
                ' header in SetManholesCaption.
                listmanholes.FormatString = "<  " + "|<Man.      " + "|<St.               " + "|<Distance         " + "|<IL Lt.            " + _
                    "|<Drop       " + "|<Depth       " + "|<Slope (%) " + "|<Diam.        " + "|<Wall thick     " + "|<Receptor IL    " + _
                    "|<Manhole IL    " + "|<Material     " + "|<Size         " + "|<Pop           " + "|<Ground         " + "|<Gr. Sl.(%)         " + "|<x        " + "|y         " + "|ip " + "|coor " + "|height" + "|shape"

            End If

            ' Drainage and sewage differ only in column widths. Columns 17–22 (x to shape) are not
            ' sized here.
            If CurPipeType = GlobalEnums.PipelineType.Drainage Then

                listmanholes.set_ColWidth(0, listmanholesColsWidth * 0.02)
                listmanholes.set_ColWidth(1, listmanholesColsWidth * 0.05)
                listmanholes.set_ColWidth(2, listmanholesColsWidth * 0.06)
                listmanholes.set_ColWidth(3, listmanholesColsWidth * 0.06)
                listmanholes.set_ColWidth(4, listmanholesColsWidth * 0.06)
                listmanholes.set_ColWidth(5, listmanholesColsWidth * 0.05)
                listmanholes.set_ColWidth(6, listmanholesColsWidth * 0.06)
                listmanholes.set_ColWidth(7, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(8, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(9, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(10, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(11, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(12, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(13, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(14, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(15, listmanholesColsWidth * 0.08)
                listmanholes.set_ColWidth(16, listmanholesColsWidth * 0.08)

            ElseIf CurPipeType = GlobalEnums.PipelineType.Sewage Then

                ' Sewage hides Receptor IL and Manhole IL (columns 10 and 11) by giving them zero
                ' width. The other fractions sum to 1.00.
                listmanholes.set_ColWidth(0, listmanholesColsWidth * 0.02)
                listmanholes.set_ColWidth(1, listmanholesColsWidth * 0.06)
                listmanholes.set_ColWidth(2, listmanholesColsWidth * 0.06)
                listmanholes.set_ColWidth(3, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(4, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(5, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(6, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(7, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(8, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(9, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(10, 0)
                listmanholes.set_ColWidth(11, 0)
                listmanholes.set_ColWidth(12, listmanholesColsWidth * 0.08)
                listmanholes.set_ColWidth(13, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(14, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(15, listmanholesColsWidth * 0.07)
                listmanholes.set_ColWidth(16, listmanholesColsWidth * 0.08)

            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Clears the manholes grid, then rebuilds its header. The two headers differ only in column 8:
    ''' "Diam." when squareprofile is True and "P.diam." when it is False.
    ''' </summary>
    Private Sub SetManholesCaption(ByVal squareprofile As Boolean)

        Try
            ' Clear runs before the header is rebuilt, so any rows shown in the grid are emptied.
            listmanholes.Clear()
            If squareprofile Then
                listmanholes.FormatString = "<  " + "|<Man.      " + "|<St.               " + "|<Distance         " + "|<IL Lt.            " + _
                   "|<Drop       " + "|<Depth       " + "|<Slope (%) " + "|<Diam.        " + "|<Wall thick     " + "|<Receptor IL    " + _
                   "|<Manhole IL    " + "|<Material     " + "|<Size         " + "|<Pop           " + "|<Ground         " + "|<Gr. Sl.(%)         " + "|<x        " + "|y         " + "|ip " + "|coor " + "|height" + "|shape"
            Else
                listmanholes.FormatString = "<  " + "|<Man.      " + "|<St.               " + "|<Distance         " + "|<IL Lt.            " + _
                    "|<Drop       " + "|<Depth       " + "|<Slope (%) " + "|<P.diam.      " + "|<Wall thick     " + "|<Receptor IL    " + _
                    "|<Manhole IL    " + "|<Material     " + "|<Size         " + "|<Pop           " + "|<Ground         " + "|<Gr. Sl.(%)         " + "|<x        " + "|y         " + "|ip " + "|coor " + "|height" + "|shape"
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region


End Class
