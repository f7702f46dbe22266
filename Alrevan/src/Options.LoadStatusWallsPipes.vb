' Fills the Options form's wall and pipe pages and a coordinate-system grid from stored settings,
' and switches a group of road cross-section controls on or off together. Both loaders read a
' GeneralParameters.Parameters structure through GlobalParams.generalParam.readparameters and copy
' its values into controls. Each loader then sets its own Save_Status entry: 6 for walls and 5 for
' pipes. The pipe loader picks the pipeline name from Pipes_horizontal (view 901) or
' PipesSectionsAcad_frm (view 903) and looks up its pipe type in pipesdb. For view 901 it also
' shows, hides and re-stacks controls to suit that type.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports stdole


Imports Alrevan.My.Resources

Partial Public Class Options
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

#Region "Walls"


    ''' <summary>
    ''' Has no error handler, so a stored format or scale index outside a combo's item range raises
    ''' out of this sub before Save_Status(6) is set.
    ''' </summary>
    Private Sub Load_Status_Walls()
        Dim TestWall As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(TestWall)
        pageOptionsWalls.cmbFormatWall.SelectedIndex = TestWall.FormatWall

        pageOptionsWalls.cmbWallScale.SelectedIndex = TestWall.ScaWalls

        ' A stored distance of zero is treated as unset and the field shows 35 instead.
        If TestWall.MaxRoadWallDist = 0 Then
            pageOptionsWalls.rtxtRoadWallMaxDist.Text = 35
        Else
            pageOptionsWalls.rtxtRoadWallMaxDist.Text = TestWall.MaxRoadWallDist
        End If

        If TestWall.Wall2AutoPrefix = True Then
            pageOptionsWalls.chbAutoIncPrefix.CheckState = CheckState.Checked
        Else
            pageOptionsWalls.chbAutoIncPrefix.CheckState = CheckState.Unchecked
        End If

        ' Format 0 enables the distance field and disables the auto-prefix box, and every other
        ' format reverses this, so the two controls are never enabled together.
        If TestWall.FormatWall = 0 Then
            pageOptionsWalls.rtxtRoadWallMaxDist.Enabled = True
            pageOptionsWalls.chbAutoIncPrefix.Enabled = False
        Else
            pageOptionsWalls.rtxtRoadWallMaxDist.Enabled = False
            pageOptionsWalls.chbAutoIncPrefix.Enabled = True
        End If

        ' Any nonzero RoadLevelWall value selects triangles, and only zero selects section.
        If TestWall.RoadLevelWall <> 0 Then
            pageOptionsWalls.optRoadlevelTriangles.Checked = True
        Else
            pageOptionsWalls.optRoadlevelSection.Checked = True
        End If

        ' Reached only after every wall control has been filled.
        Save_Status(6) = True
    End Sub
#End Region

#Region "Pipes functions"
    Private Sub Load_Status_Pipes()
        Dim TestPipe As GeneralParameters.Parameters

        ' The Err label is empty, so any failure ends the sub quietly with the page partly filled;
        ' if the read itself fails, Save_Status(5) stays unset.
        On Error GoTo Err 'if parameters cannot be loaded from GeneralParameters.xml

        GlobalParams.generalParam.readparameters(TestPipe)
        Save_Status(5) = True

        Dim rsPiptype As DAO.Recordset

        'Load_Lists Pipes
        If View_Option_Selectes = 901 Then
            ' Single quotes in the pipeline name are doubled so that a name containing an
            ' apostrophe stays inside the SQL string literal.
            rsPiptype = pipesdb.OpenRecordset("select * from Pipes_list where pipes_name ='" & Replace(Pipes_horizontal.Combo1.Text, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' If no row matches, PipeType keeps whatever value it had before this call, unlike the
            ' 903 branch, which falls back to TestPipe.Piptype.
            If rsPiptype.RecordCount > 0 Then
                If Not IsDBNull(rsPiptype.Fields("pipes_type").Value) Then
                    PipeType = rsPiptype.Fields("pipes_type").Value
                Else
                    PipeType = TestPipe.Piptype
                End If
            End If
            rsPiptype.Close()
            rsPiptype = Nothing

            ' Pipe types 0 to 3 each select the scale index of their own layout layer; any other
            ' value leaves the combo selection unchanged.
            Select Case PipeType
                Case 0
                    pageOptionsPipes.Pipescombo.SelectedIndex = layersScaleIndex(LayersName("Sewage_layout"))
                Case 1
                    pageOptionsPipes.Pipescombo.SelectedIndex = layersScaleIndex(LayersName("Drainage_layout"))
                Case 2
                    pageOptionsPipes.Pipescombo.SelectedIndex = layersScaleIndex(LayersName("Water_layout"))
                Case 3
                    pageOptionsPipes.Pipescombo.SelectedIndex = layersScaleIndex(LayersName("Cables_layout"))
            End Select
            'Pipe next turn point
            pageOptionsPipes.countboxPipes.Text = TestPipe.Pipescounter
            'Pipe data display

            If PipeType <> 2 And PipeType <> 3 Then
                ' This branch runs for every pipe type except 2 and 3, showing the data picture
                ' and the manholes panel.
                pageOptionsPipes.PipeDisplayPic.Visible = True
                ' The picture sits 45 units below Label61, the manholes panel shares its top, and
                ' ShowType is placed directly under the picture.
                pageOptionsPipes.PipeDisplayPic.Top = pageOptionsPipes.Label61.Top + 45
                ' A PipeDataDisplay of 0 selects StandP; any other value selects BlockP and makes
                ' the angle checkbox visible with its stored state.
                If TestPipe.PipeDataDisplay = 0 Then '1=ponchi plakas 1 megethos
                    pageOptionsPipes.StandP.Checked = True
                Else
                    pageOptionsPipes.BlockP.Checked = True
                    pageOptionsPipes.DisplayAngle.Visible = True
                    If TestPipe.DisplayPipeAngle Then
                        pageOptionsPipes.DisplayAngle.CheckState = CheckState.Checked
                    Else
                        pageOptionsPipes.DisplayAngle.CheckState = CheckState.Unchecked
                    End If
                End If
                pageOptionsPipes.panelManholesProfile.Visible = True
                pageOptionsPipes.panelManholesProfile.Top = pageOptionsPipes.PipeDisplayPic.Top

                ' Both radio buttons are set explicitly from tchek, so exactly one of them ends up
                ' checked.
                If tchek = False Then
                    pageOptionsPipes.optRound1.Checked = True
                    pageOptionsPipes.optRectangle1.Checked = False
                Else
                    pageOptionsPipes.optRound1.Checked = False
                    pageOptionsPipes.optRectangle1.Checked = True
                End If

                pageOptionsPipes.ShowType.Top = pageOptionsPipes.PipeDisplayPic.Top + pageOptionsPipes.PipeDisplayPic.Height
            Else
                ' For types 2 and 3, ShowType moves up to 35 units below Label47 to fill the space
                ' left by the hidden panels.
                pageOptionsPipes.PipeDisplayPic.Visible = False
                pageOptionsPipes.panelManholesProfile.Visible = False
                pageOptionsPipes.ShowType.Top = pageOptionsPipes.Label47.Top + pageOptionsPipes.Label47.Height + 35
            End If
            If TestPipe.ShowPipetypeonLayout = True Then
                pageOptionsPipes.ShowType.CheckState = CheckState.Checked
            Else
                pageOptionsPipes.ShowType.CheckState = CheckState.Unchecked
            End If

            'real PipeName variable is transfer to the options form
            If PipeType = 2 Then
                ' For type 2 the real pipeline name is kept in Pname. DisplayAngle is also hidden
                ' here, which clears any visibility left over from an earlier load of another
                ' type.
                Pname = Pipes_horizontal.Combo1.Text
                pageOptionsPipes.PipeDisplayPic.Visible = False
                pageOptionsPipes.panelManholesProfile.Visible = False
                pageOptionsPipes.DisplayAngle.Visible = False
                pageOptionsPipes.ShowType.Top = pageOptionsPipes.Label47.Top + pageOptionsPipes.Label47.Height + 35
                If TestPipe.ShowPipetypeonLayout = True Then
                    pageOptionsPipes.ShowType.CheckState = CheckState.Checked
                Else
                    pageOptionsPipes.ShowType.CheckState = CheckState.Unchecked
                End If
            End If

            'Pipe lines Slopes Precision
            'Option1 -> 0.001
            ' Option2->0.0001
            pageOptionsPipes.chbLayoutForceAllData.Top = pageOptionsPipes.ShowType.Top + pageOptionsPipes.ShowType.Height + 10
            ' The controls are stacked top to bottom: chbLayoutForceAllData sits 10 units under
            ' ShowType and the precision panel 20 units under that. Their positions therefore
            ' depend on the ShowType.Top value chosen above.
            pageOptionsPipes.panelSlopePrecision.Top = pageOptionsPipes.chbLayoutForceAllData.Top + pageOptionsPipes.chbLayoutForceAllData.Height + 20
            ' Only a stored value of 1 selects the first precision option; every other value
            ' selects the second.
            If TestPipe.PipeLinesSlopesPrecisionHorizontal = 1 Then
                pageOptionsPipes.optPrecisionHoriz1.Checked = True
            Else
                pageOptionsPipes.optPrecisionHoriz2.Checked = True
            End If
            If TestPipe.PipesLayoutForceAllData = True Then
                pageOptionsPipes.chbLayoutForceAllData.CheckState = CheckState.Checked
            Else
                pageOptionsPipes.chbLayoutForceAllData.CheckState = CheckState.Unchecked
            End If
            'Pipe lines layout width
            If TestPipe.PipeWidth >= 0 And TestPipe.PipeWidth < 0.0001 Then TestPipe.PipeWidth = 0

            ' Widths from 0 up to but not including 0.0001 are shown as 0, for example 0.00005
            ' becomes "0". Negative widths are left as stored.
            pageOptionsPipes.plwidth.Text = TestPipe.PipeWidth

            pageOptionsPipes.chbUsePrefix.Checked = TestPipe.PipesLayoutUsePrefixWaterSupply

            ' When all six water-supply attribute flags are False, the settings are treated as
            ' unset and every attribute checkbox is ticked, so at least one attribute is always
            ' offered.
            If TestPipe.PipesLayoutWSDisplayAttribute.Name = False And
                TestPipe.PipesLayoutWSDisplayAttribute.TurnNumber = False And
                TestPipe.PipesLayoutWSDisplayAttribute.CoorX = False And
                TestPipe.PipesLayoutWSDisplayAttribute.CoorY = False And
                TestPipe.PipesLayoutWSDisplayAttribute.Angle = False And
                TestPipe.PipesLayoutWSDisplayAttribute.Station = False Then
                pageOptionsPipes.chbName.Checked = True
                pageOptionsPipes.chbTurn.Checked = True
                pageOptionsPipes.chbCoorX.Checked = True
                pageOptionsPipes.chbCoorY.Checked = True
                pageOptionsPipes.chbAngle.Checked = True
                pageOptionsPipes.chbStation.Checked = True
            Else
                pageOptionsPipes.chbName.Checked = TestPipe.PipesLayoutWSDisplayAttribute.Name
                pageOptionsPipes.chbTurn.Checked = TestPipe.PipesLayoutWSDisplayAttribute.TurnNumber
                pageOptionsPipes.chbCoorX.Checked = TestPipe.PipesLayoutWSDisplayAttribute.CoorX
                pageOptionsPipes.chbCoorY.Checked = TestPipe.PipesLayoutWSDisplayAttribute.CoorY
                pageOptionsPipes.chbAngle.Checked = TestPipe.PipesLayoutWSDisplayAttribute.Angle
                pageOptionsPipes.chbStation.Checked = TestPipe.PipesLayoutWSDisplayAttribute.Station
            End If

        ElseIf View_Option_Selectes = 903 Then
            ' View 903 only resolves PipeType and fills no pipe-page controls; a missing row or a
            ' null type falls back to TestPipe.Piptype.
            rsPiptype = pipesdb.OpenRecordset("select * from pipes_list where pipes_name ='" & Replace(PipesSectionsAcad_frm.cmbPipelineName.Text, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If rsPiptype.RecordCount > 0 Then
                If Not IsDBNull(rsPiptype.Fields("pipes_type").Value) Then
                    PipeType = rsPiptype.Fields("pipes_type").Value
                Else
                    PipeType = TestPipe.Piptype
                End If
            Else
                PipeType = TestPipe.Piptype
            End If
            rsPiptype.Close()
            rsPiptype = Nothing
        End If
        ' These two scan-limitation values are set for every view value, including values other
        ' than 901 and 903. The numeric setting becomes a CheckState through the loose conversion
        ' allowed by Option Strict Off.
        pageOptionsPipes.chbScanLimitaiton.CheckState = TestPipe.CrossingScanLimitaiton
        pageOptionsPipes.txtScanLimitaitonValue.Text = TestPipe.CrossingScanLimitaitonValue

        ' Keeps the normal path from falling through into the Err label.
        Exit Sub

Err:

    End Sub
#End Region

#Region "Coordinate System Table"
    ''' <summary>
    ''' The arrays are read from index 1 to num, so element 0 is never used, and a num of zero or
    ''' less adds nothing. Each name goes to column 0, dx to column 1 and dy to column 2 of row i.
    ''' Any error jumps to EX, which stops filling the remaining rows.
    ''' </summary>
    Sub FillCoordSystemTable(ByRef Names() As String, ByRef dx() As Double, ByRef dy() As Double, ByRef num As Short)
        On Error GoTo EX
        If num > 0 Then
            Dim i As Short
            For i = 1 To num
                pageOptionsTopo.CoorSyslist.AddItem("", 0)
                pageOptionsTopo.CoorSyslist.set_TextMatrix(i, 0, Names(i))
                ' A zero offset leaves its cell empty instead of showing 0.
                If dx(i) <> 0 Then
                    pageOptionsTopo.CoorSyslist.set_TextMatrix(i, 1, dx(i))
                End If
                If dy(i) <> 0 Then
                    pageOptionsTopo.CoorSyslist.set_TextMatrix(i, 2, dy(i))
                End If
            Next
        End If
EX:
    End Sub

#End Region
#Region "Maps"


#End Region
    ''' <summary>
    ''' Every listed road cross-section control receives the same Enabled value, TypeOp; the ByRef
    ''' argument is only read.
    ''' </summary>
    Private Sub Cross_Section_Options_Enable(ByRef TypeOp As Boolean)
        'disable "DEFF FILE name"
        pageOptionsRoads.RichR1.Enabled = TypeOp
        pageOptionsRoads.RichL1.Enabled = TypeOp
        pageOptionsRoads.Ch.Enabled = TypeOp
        pageOptionsRoads.Cl.Enabled = TypeOp

        'ENABLE OR DISABE CONTROLS DEVOTE EXIST
        pageOptionsRoads.chbDevoteExist.Enabled = TypeOp

        'DEFINE INFORMATION TO WRITE IN CROSS SECTIONS .XML FILE
        pageOptionsRoads.DesignOnlySegments.Enabled = TypeOp
        pageOptionsRoads.txtMinIntervalOffset.Enabled = TypeOp
        pageOptionsRoads.OptDesign.Enabled = TypeOp
        pageOptionsRoads.OptEarthworks.Enabled = TypeOp
        pageOptionsRoads.CloseEx.Enabled = TypeOp
        pageOptionsRoads.CloseSt.Enabled = TypeOp
        pageOptionsRoads.ckbAddEarth.Enabled = TypeOp

        'DEFINE HOW TO PLACE A CROSS SECTIONS ON LAYOUT
        pageOptionsRoads.OptElevation.Enabled = TypeOp
        pageOptionsRoads.OptdH.Enabled = TypeOp
        pageOptionsRoads.ch1.Enabled = TypeOp
        pageOptionsRoads.Ch2.Enabled = TypeOp
        pageOptionsRoads.Ch3.Enabled = TypeOp
        pageOptionsRoads.MinmAX.Enabled = TypeOp

        'Show Layers
        pageOptionsRoads.ckShowLayers.Enabled = TypeOp

        ' Only the button at index 1 of each toolbar is switched; the other buttons keep their
        ' current state.
        pageOptionsRoads.Toolbar1.Items(1).Enabled = TypeOp
        pageOptionsRoads.Toolbar2.Items(1).Enabled = TypeOp
        pageOptionsRoads.Bylayer.Enabled = TypeOp

        pageOptionsRoads.Toolbar3.Items(1).Enabled = TypeOp
        pageOptionsRoads.Layer.Enabled = TypeOp

    End Sub

End Class
