' Routes each click on the main command bar to the menu routine for that control's Id, so every
' menu and toolbar action passes through one method. A pending drawing command is reset before any
' branch runs. Some branches also set shared globals, such as LongOrCross, PrintSect, WallSect1
' and Globalvalue, before or after opening a dialog or calling a routine. Failures in any branch
' go to one handler, which can cancel the drawing window's command and carry on.
Imports System.Math
Imports System.Object


Partial Friend Class ew
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Only one branch runs per click, chosen by e.control.Id. Select Case tests the cases from top
	''' to bottom and takes the first match. An Id that matches no case does nothing beyond the
	''' reset below.
	''' </summary>
	Private Sub CommandBarsMain_Execute(ByVal sender As System.Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent) Handles CommandBarsMain.Execute
        Dim Command As Object
        Dim no As Object
        Dim g4 As Object
        Dim OptionA As Object
        Dim OptionB As Object
        ' The import Id is held in a variable so that it can be used as a Case value. Because it
        ' is tested after the cases for 100 to 106, an Id equal to one of those would go to that
        ' earlier branch instead.
        Dim ImportId As Object = ID_FILE_IMPORT

        ' The handler is set up before ResetAcadCommand, so an error raised by the reset itself is
        ' also caught.
        On Error GoTo commanderror
        ' Runs on every click, including the branches that return straight away.
        ResetAcadCommand()

        ' Most cases are literal Ids, but ImportId and g4 are Object values. Those two are
        ' compared at run time, in their place in the order.
        Select Case e.control.Id
            Case 100
                mnuFile_New()

            Case 101
                mnuFile_Open()

            Case 106
                mnuFile_OpenPrototype()

            Case 102
                mnuFile_Save()

            Case 103
                mnuFile_Save_As()

            Case 104
                mnuFile_Delete()

            Case ImportId
                mnuFile_Import()

            Case 130
                mnuFile_Export()

            Case 105
                mnuFile_Add_To_Zip_Auto()

            Case 108
                mnuFile_Extract_From_Zip()


            Case 137
                mnuFile_Restore()


            Case 113
                mnuFile_Configuration()

            Case 127
                mnuID_extract()
            Case 128
                mnuID_Roadslist()


            ' Ids 1 to 4 are the recent-file slots, and each passes its own number to
            ' mnuFile_Recent_File. Globalvalue is cleared after each of these calls.
            Case 1
                Call mnuFile_Recent_File(1)
                Globalvalue = ""
            Case 2
                Call mnuFile_Recent_File(2)
                Globalvalue = ""
            Case 3
                Call mnuFile_Recent_File(3)
                Globalvalue = ""
            Case 4
                Call mnuFile_Recent_File(4)
                Globalvalue = ""


            Case 116
                mnuFile_Exit()

            Case 135
                mnuFile_ExportToIfc()

            Case 136
                mnuFile_ExportToLandxml()


            Case 118
                mnuFile_Refresh()

            Case 117
                mnuFile_Refresh_All()


            Case 132
                mnu_reverse_by_layer()
            Case 133
                mnu_reverse()

            Case 119
                ' The flag is set to True before the pick routine is called and is not cleared in
                ' this method.
                ewPickHeight = True
                mnuFile_Pick_Height()

            Case 114
                mnuFile_LayersSettings()
            Case 200
                ' Each click flips the visibility of the bar at index 2 (Id 200) or index 4 (Id
                ' 203), so two clicks bring it back to where it was.
                CommandBarsMain(2).Visible = Not CommandBarsMain(2).Visible
            Case 203
                CommandBarsMain(4).Visible = Not CommandBarsMain(4).Visible
            Case 202
                ' Ids 202 and 707 leave at once; the only work done for them is the earlier reset.
                Return

            Case 300
                mnuTopo_Coordinates()

            Case 301
                mnuTopo_Contours()

            Case 302
                mnuTopo_Planes()

            Case 303
                mnuTopo_Lines()

            Case 304
                mnuTopo_Codes()

            Case 400
                mnuDesign_Coordinates()

            Case 401
                mnuDesign_Contours()

            Case 402
                mnuDesign_Planes()

            Case 403
                mnuDesign_Lines()

            Case 404
                mnuDesign_Section()

            Case 405
                mnuDesign_3DView()

            Case 500
                mnuEarthworks_General()

            Case 501
                mnuEarthworks_Triangles()

            Case 502
                mnuEarthworks_Topo_Palnes()

            Case 503
                mnuEarthworks_Design_Planes()

            Case 504
                mnuEarthworks_Grid()

            Case 505
                mnuEarthworks_Contours()

            Case 600
                mnuGeneral_Caption()

            Case 601
                mnuGeneral_Coordinates_Frame()

            Case 602
                mnuGeneral_Frame_Maker()

            Case 603
                mnuGeneral_Reservoir()

            Case 604
                mnuGeneral_Project_Parameters()

            Case 605
                mnuGeneral_Filtering()
            Case 606
                mnuGeneral_Poles_Computations()

            Case 700
                mnuRoads_Road_List()

            Case 701
                mnuRoads_Horizontal_Alignment()

            Case 708
                no = 0


            ' The segment number does not follow the Id order. For example, 712 passes 6, 716
            ' passes 8, 718 passes 7, 719 passes 11 and 721 passes 14. No Id passes 10.
            Case 710
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(1)

            Case 711
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(2)

            Case 713
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(3)

            Case 714
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(4)

            Case 715
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(5)

            Case 712
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(6)

            Case 718
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(7)

            Case 716
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(8)

            Case 717
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(9)

            Case 719
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(11)

            Case 722
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(12)

            Case 723
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(13)

            Case 721
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(14)

            Case 724
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(15)

            Case 732
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(16)
            Case 733
                Call mnuRoads_Horizontal_Alignment_SEGMENTS(17)


            Case 702
                mnuRoads_Coordinates_Computations()

            Case 703
                mnuRoads_Vertical_Alignment()

            Case 704
                mnuRoads_Cross_Section()

            Case 705
                mnuRoads_Earthworks()

            Case 706
                mnuRoads_Extract()

            Case 726
                mnuRoads_Visibility()

            Case 734
                mnuRoads_Culverts()

            Case 731
                mnuRoads_Lots()

            Case 728
                mnuRoads_BridgesList()

            Case 729
                mnuRoads_BridgeAlignment()

            Case 730
                mnuRoads_BridgesTonnels()

            Case 761
                mnuRoads_Junctions_Definition()

            Case 763
                mnuRoads_Junctions_Islands()
            Case 762
                mnuRoads_Junctions_Typical()
            Case 725
                mnu_Roads_Junctions()

            Case 707
                Return
            Case 800
                mnuWalls_Walls_List()

            Case 801
                mnuWalls_Horizonral_Alignment()

            Case 802
                mnuWalls_Vertical_Alignment()

            Case 803
                mnuWalls_Dimensions()

            Case 804
                mnuWalls_Quantities()

            Case 900
                mnuPipelines_Pipelines_List()
            Case 901
                mnuPipelines_Layout()

            Case 902
                mnuPipelines_Crossing()

            Case 903
                mnuPipelines_Sections()
            Case 904
                mnuPipelines_Reports()

            Case 1000
                mnuGeomenry_Distomat_Data()

            Case 1001
                mnuGeomenry_Area()

            Case 1002
                mnuGeomenry_Arc_Center_1_Point()

            Case 1003
                mnuGeomenry_Arc_2_Points()

            Case 1004
                mnuGeomenry_Arc_3_Points()

            Case 1005
                mnuGeomenry_Arc_3_Outside_Points()

            Case 1006
                mnuGeomenry_Arc_Segment()

            Case 1007
                mnuGeomenry_Continuous_Distance()

            Case 1008
                mnuGeomenry_Coordinates_Transformation()

            Case 1009
                mnuGeomenry_Distance_And_Angle()

            Case 1010
                mnuGeomenry_Distance_And_Azimuth()

            Case 1011
                mnuGeomenry_Intersection_2_Distance()

            Case 1012
                mnuGeomenry_Intersection_2_Angles_Distance()

            Case 1013
                mnuGeomenry_Intersection_3_Angles()
            Case 1014
                mnuGeomenry_Intersection_Line_Arc()
            Case 1015
                mnuGeomenry_Intersection_Line_Line()
            Case 1016
                mnuGeomenry_Locate_Poin_On_Line()
            Case 1017
                mnuGeomenry_Locate_Point_By_Azimuth()
            Case 1018
                mnuGeomenry_Locate_Point_By_Angle()
            Case 1019
                mnuGeomenry_Offset_On_Line()
            Case 1020
                mnuGeomenry_Parallel_Lines()
            Case 1021
                mnuGeomenry_Tangents()
            Case 1022
                mnuGeomenry_Geonetry_Parameters()

            Case 1023
                mnuGeometry_Offset_From_Point()

            Case 1024
                mnuGeometry_Offset_Intersection()
            Case 1025
                mnuGeometry_Dist_Offset_Azimuth()

            Case 1026
                mnuGeometry_Azimuth_Dist_Intersection()

            Case 1027
                mnuGeometry_Ladder_Table()

            Case 10311
                mnuGeometry_Dist_Offs_2_points()
            Case 1600
                mnuLicense_Settings()

            Case 1601
                mnuLicense_Help()

            Case 1101
                mnuHelp_Tutorials()

            Case 1102
                mnuHelp_About()

            Case 1103
                mnuHelp_Install_Guide()

            Case 1104
                mnuHelp_Install_Process()
            Case 1105
                mnuHelp_Newsletter()

            Case 1106
                mnuHelp_FAQ()

            Case 1107
                mnuHelp_Manual_User_Guide()

            Case 1201
                ' Saves through RoadsVAList directly instead of going through an mnu routine.
                Call RoadsVAList.SaveProject()

            Case 1202
                ' Ids 1202 and 1203 differ only in PrintSect, which is 0 or 2. Both set
                ' LongOrCross to True before the modal RoadScale dialog opens, and ShowDialog
                ' blocks until that dialog closes. Each Case block has its own scope, so both can
                ' declare VertAlignDxfScale.
                LongOrCross = True
                PrintSect = 0
                Dim VertAlignDxfScale As New RoadScale
                VertAlignDxfScale.ShowDialog()

            Case 1203
                LongOrCross = True
                PrintSect = 2
                Dim VertAlignDxfScale As New RoadScale
                VertAlignDxfScale.ShowDialog()

            Case 1205
                ' Restores the drawing window first, then sets the document's window state and
                ' zooms to show the whole drawing.
                Call RestoreACADWindow(20)
                Doc1.WindowState = 3
                Doc1.Application.ZoomAll()
                Doc1.Application.ZoomExtents()


            Case 1231
                Call Pipes_savebutton_Click()
            Case 1232
                Call Pipe_Print_button_Click()
            Case 1233
                Call Pipe_DXF_button_Click()

            ' These ten Ids share one colour path. ReadCOLOReS(Color8) runs before the colours are
            ' applied and WriteColoreS(Color8) runs after. The picture is then zoomed to its
            ' extents and regenerated.
            Case 13, 14, 15, 16, 17, 18, 1501, 1502, 1503, 1504

                ReadCOLOReS(Color8)

                ' In vertical road view the colours go to the longitudinal picture through
                ' SetColorLONG. In any other view mode they go to the wall colours.
                If Longtdu.ViewMode = FormViewMode.vmRoadsVertical Then
                    Command = VerticalAlignmentPic.Pic
                    Call SetColorLONG(Command)
                Else
                    Call RoadsVAList.SetWallColors()
                End If


                WriteColoreS(Color8)
                ' Zooming to the extents and then calling Regen(0) redraws the picture with the
                ' colours just applied.
                VerticalAlignmentPic.Pic.ZoomExtents()
                VerticalAlignmentPic.Pic.Regen(0)


            Case g4
                Call RoadsVAList.SetWallColors()
                ' Both options are set to 0 after the wall colours are applied, before the picture
                ' is zoomed and redrawn.
                OptionB.value = 0
                OptionA.value = 0
                VerticalAlignmentPic.Pic.ZoomExtents()
                VerticalAlignmentPic.Pic.Regen(0)

            Case 1500
                Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Windows.Forms.Cursor.Current = Cursors.Default
                ' This wall branch sets Sender1 to "WallVer" and WallSect1 to 1. It uses
                ' LongOrCross = False and DxfSectC = False, where the road DXF branches use True.
                convertCivil.Sender1 = "WallVer"
                WallSect1 = 1

                PrintSect = 0
                LongOrCross = False
                DxfSectC = False
                ' Unlike Ids 1202 and 1203, RoadScale is opened with Show, which returns at once,
                ' so the method ends while the form is still open.
                RoadScale.Show()

        End Select

        ' Keeps a normal pass from falling through into the error handler below.
        Exit Sub


commanderror:
        no = 0
        ' Only this error number is handled. Escape cancels whatever command the drawing window is
        ' running, and the window is restored. Execution then resumes at the statement after the
        ' one that failed. Any other error is shown to the user in a message box.
        If Err.Number = -2147418111 Then
            Doc1.SendCommand(Chr(&H1B))

            RestoreACADWindow(20)
            Resume Next
        Else
            ' After the message the method reaches End Sub, so the rest of the failed branch is
            ' not run.
            MsgBox(Err.Description)
        End If

    End Sub

End Class
