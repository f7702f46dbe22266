' Shows the wall's vertical alignment and fills the wall grids from it. ShowWall has two display
' routes. With CAD present it opens or reuses a wall drawing, imports wall.dxf into it, prepares a
' "VerEdit" layer and saves the result to strWallDwg. Without CAD it loads wall.dxf into an
' embedded viewer inside the ew window. Get2_Click asks which data to load, then runs a chain of
' shared-state routines that compute left-wall, right-wall and road-level profiles. It writes
' those profiles into the Longtdu grids.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Devices
Imports SDFGrid.SDFlexGrid
Partial Friend Class VerticalAlignmentListA
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Both routes add 15 to ew's progress bar at the end, so the CAD route adds 30 in total and
    ''' the viewer route adds 15.
    ''' </summary>
    Public Sub ShowWall()
        Dim DynamicRef() As Double, ZoomFactor As Double
        Dim Para_XYZcurrent As Parameters
        ' This call comes before the error handler is set, so a failure here is not routed to
        ' ERR1; Para_XYZcurrent.lang is used later to choose a font.
        Call generalParam.readparameters(Para_XYZcurrent)
        On Error GoTo ERR1

        ' Holds the three insertion-point coordinates passed to Doc1.import.
        ReDim DynamicRef(2)

        Dim OK As Boolean
        Dim NoInput As Short
        Dim Layer As Object

        If AcadVersion Then
            Call Logger.LogInfo("Wall_Click")


            ' Both branches turn single-document mode off, so the wall drawing can be open
            ' alongside other documents.
            If ZwcadVersion Then
                acadapp.ActiveDocument.SetVariable("SDI", 0)
            Else
                If acadapp.Preferences.System.SingleDocumentMode <> False Then
                    acadapp.Preferences.System.SingleDocumentMode = False
                End If
            End If

            ' From here on errors are logged by ERR1 and skipped, so later steps run even if
            ' opening the drawing failed.
            On Error GoTo ERR1

            Call RestoreACADWindow(10)

            ' The saved wall drawing is used only when strWallDwg is set and the file exists;
            ' otherwise a fresh document is built from wallver.dwg or from scratch.
            If Len(strWallDwg) > 0 And Len(Dir$(strWallDwg)) > 0 Then
                If Doc1 IsNot Nothing And Not IsNothing(Doc1) And Not IsDBNull(Doc1) Then
                    Call Logger.LogInfo("Wall_Doc1 exists")
                    ' Reopens only when the open document's title is non-empty and differs from
                    ' strWallDwg; when they match, the open drawing is kept and only cleared
                    ' below.
                    If Len(Doc1.WindowTitle) > 0 And Doc1.WindowTitle <> (strWallDwg) Then
                        Doc1.Close()
                        Sleep(1000)
                        Doc1 = ew.CtlAutoCAD1.OpenDocument(strWallDwg)
                        Call Logger.LogInfo("Wall_OpenDocument")
                    End If
                Else
                    Doc1 = ew.CtlAutoCAD1.OpenDocument(strWallDwg)
                End If
                ' Clears the existing drawing before the new import, so entities are not
                ' duplicated when the same file is reused.
                Call EraseFromDrawing(True, True, False)
            Else
                Call Logger.LogInfo("Doc1 Is Nothing")
                If Doc1 IsNot Nothing And Not IsNothing(Doc1) And Not IsDBNull(Doc1) Then
                    Doc1.Close()
                End If

                ' wallver.dwg in the application folder acts as a template; Documents.Add is the
                ' fallback when it is absent.
                If Len(Dir$(AppPath & "\wallver.dwg")) > 0 Then
                    Doc1 = ew.CtlAutoCAD1.OpenDocument(AppPath & "\wallver.dwg")
                Else
                    Doc1 = acadapp.Application.Documents.Add("wallvertical")
                End If
            End If

            If Doc1 Is Nothing Then Call Logger.LogInfo("Doc1.Fullname1=Doc1 Is Nothing")
            If IsNothing(Doc1) Then Call Logger.LogInfo("Doc1.Fullname2=Doc1 Is Nothing")
            If IsDBNull(Doc1) Then Call Logger.LogInfo("Doc1.Fullname3=Doc1 Is Nothing")


            ' If Doc1 is still Nothing, this line raises an error, which is logged and skipped, as
            ' are the later Doc1 calls.
            Call Logger.LogInfo("Doc1.Fullname=" + Doc1.Fullname)


            acadapp.Application.ActiveDocument = Doc1

            If Longtdu.IsDataPresent() Then
                DynamicRef(0) = 0
                DynamicRef(1) = 0
                DynamicRef(2) = 0
                ZoomFactor = 1
                ' Imports at the origin (0,0,0) with scale factor 1, so the wall.dxf coordinates
                ' are kept unchanged.
                Call Doc1.import(AppPath & "\" & "wall.dxf", DynamicRef, ZoomFactor)
                Call RedrawVerEdit()
                Call Logger.LogInfo("RedrawVerEdit")
            End If

            OK = False
            ' Finds the layer by a linear scan; Option Compare Text makes the name test
            ' case-insensitive, so "veredit" also matches.
            For NoInput = 0 To Doc1.Layers.count - 1
                Layer = Doc1.Layers(NoInput)
                If Layer.Name = "VerEdit" Then
                    OK = True
                    Exit For
                End If
            Next NoInput
            If OK Then
                acadlayerVerEdit = Doc1.Layers.Item("VerEdit")
            Else
                acadlayerVerEdit = Doc1.Layers.Add("VerEdit")
            End If

            If acadapp.ActiveDocument.WindowTitle <> Doc1.WindowTitle Then
                Doc1.WindowState = 3
            End If

            Doc1.activelayer = acadlayerVerEdit
            Doc1.Layers.Item("VerEdit").layeron = True

            ' Language 1 switches the active text style to d2w.shx, but only when that font exists
            ' in the CAD fonts folder.
            If Para_XYZcurrent.lang = 1 Then
                If Len(Dir$(acadapp.path + "\fonts\" & "d2w.shx")) > 0 Then
                    Doc1.ActiveTextStyle.FontFile = acadapp.path + "\fonts\" & "d2w.shx"
                End If
            End If
            acadapp.ZoomExtents()
            ' Escape after the regen clears any prompt that is left on the command line.
            Doc1.SendCommand("regen" & vbCr & Chr(27))
            ' Saving to strWallDwg makes the next call find the file and take the reuse path.
            Doc1.Saveas(strWallDwg)

            ew.ProgressBar.Value = ew.ProgressBar.Value + 15
        Else

            ' Reset first, so the flag is true only when the DXF is actually loaded below.
            blWallDfxLoaded = False
            obd = Longtdu.sdflexElevations

            Call ReadCOLOReS(Color1)
            ' When Wsl is set but Des_2 is 0, Des_2 gets the default 65344 and the change is
            ' written back, so the default persists.
            If Color1.Wsl <> 0 And Color1.Des_2 = 0 Then
                Color1.Des_2 = 65344
                Call WriteColoreS(Color1)
            End If
            VerticalAlignmentPic.Pic.Clear()
            Call VerticalAlignmentPic.Pic.ZoomExtents()
            VerticalAlignmentPic.Pic.filename = AppPath & "\" & "wall.dxf"
            ' The file name is always assigned, but Regen runs only when wall.dxf exists and grid
            ' data is present.
            If Len(Dir$(AppPath & "\" & "wall.dxf")) > 0 And Longtdu.IsDataPresent() Then
                blWallDfxLoaded = True
                VerticalAlignmentPic.Pic.Regen()
            End If

            SetWallColors()
            VerticalAlignmentPic.Pic.ZoomFunction = DXFINPro51.ZoomFunctionEnum.dxeZoomExtens
            ' Reparents the viewer window into ew, so it is shown embedded rather than as a
            ' separate top-level window.
            Call SetParent(VerticalAlignmentPic.Handle.ToInt32, ew.Handle.ToInt32)
            VerticalAlignmentPic.Show()
            blWallDisplayed = True
        End If

        If Not Cursor.Current.Equals(System.Windows.Forms.Cursors.Default) Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
        ew.ProgressBar.Value = ew.ProgressBar.Value + 15
        Exit Sub
ERR1:
        ' Every error is logged and execution continues at the next statement, so ShowWall never
        ' stops part-way.
        Call g_AppLogger.Log("ShowWall error " & Err.Description, 1)
        Resume Next
    End Sub
    ''' <summary>
    ''' Shows the RoadWich dialog, computes profiles for the wall chosen in cmbWallSelect, and
    ''' writes the chosen profiles into the grids.
    ''' </summary>
    Public Sub Get2_Click()
        On Error GoTo ERR1
        Dim WichWallForm As RoadWich
        Dim RoadSect As String
        Dim Second As Object
        Dim Contor As Object
        Dim theZ As String
        Dim ToRoadStation() As Single
        Dim SectCount As Short
        Dim LeftWallLong() As Single
        Dim LeftWallCross() As Single
        Dim RoadSide As Short
        Dim WallSide As Short
        Dim RoadDescript() As String
        Dim WallDescript() As String
        Dim RoadStation() As Double
        Dim RoadB() As Double
        Dim ZoomF() As Single
        Dim NoOfPoints As Short
        Dim WallStation() As Double
        Dim WallB() As Double
        Dim WallZoomF() As Single
        Dim WallPoints As Short
        Dim LongResult As Short
        Dim LBRV() As Single
        Dim RBRV() As Single
        Dim NumL As Short
        Dim NumR As Short
        Dim NoWal As Short
        Dim RightWallLon() As Single
        Dim RightWallCross() As Single
        Dim RoadLev() As Single
        Dim LeftCross() As Single
        Dim NowWall As String

        Call SectArray(Globalvalue, RoadDescript, ToRoadStation, SectCount, True)
        Dim ToRoadNum As Short

        ToRoadNum = 0

        NowWall = cmbWallSelect.Text
        WichWallForm = New RoadWich
        WichWallForm.WhichWall2.BringToFront()
        WichWallForm.WhichWall2.SelectedIndex = 0
        ' ShowDialog blocks until the dialog closes; W25 is read afterwards, and -55 ends the
        ' routine without changing any grid.
        WichWallForm.ShowDialog()


        If W25 = -55 Then Exit Sub
        ' Returns the road section and road side that belong to the selected wall; SpecialValue is
        ' then used to fetch the wall data.
        Call GetWallGlobal(NowWall, Globalvalue, SpecialValue, RoadSect, RoadSide, 0)

        ' Reloads the section data only when the wall belongs to a road other than the one in
        ' kiam5(0).
        If Trim(RoadSect) <> kiam5(0).RoadName Then GetSect4(Globalvalue, 0)


        ' RBRV and LBRV are reused as output buffers by the next calls, so the order of these
        ' calls matters.
        Call GEtRoadData(WallDescript, RoadStation, RoadB, RBRV, ZoomF, LBRV, NoOfPoints, Globalvalue, False, "")

        theZ = project + ".g"
        Dim theCor As String = project + ".cor"
        Dim theTri As String = project + ".tri"
        WallSide = Side5
        Call GEtWallData(WallDescript, WallStation, WallB, RBRV, WallZoomF, LBRV, WallPoints, SpecialValue)
        Call GetLongData(WallStation, WallB, RBRV, WallZoomF, LBRV, WallPoints, ToRoadNum, LeftWallLong, LeftWallCross, NumL, theZ, theCor, theTri, 5, LongResult, "")

        Call DesignedGL(WallSide, WallStation, WallB, _
                 RBRV, WallZoomF, LBRV, WallPoints, theZ, RightWallLon, RightWallCross, NumR)
        Call RoadLevel(WallSide, RoadLev, LeftCross, NoWal)

        ' W25 picks the grids: 0 fills sdflexExist, 1 fills sdflexBasin, 2 fills sdflexElevations,
        ' and 3 fills all three.
        Select Case W25
            Case 0, 3
                With Longtdu.sdflexExist
                    .Redraw = False
                    ' Row 0 is the header. For example, NumL = 3 gives 4 rows, and rows 1 to 3
                    ' receive elements 1 to 3 of each array in columns 1 and 2.
                    .Rows = NumL + 1
                    For Contor = 1 To .Rows - 1
                        .row = Contor : .col = 1
                        ' The For bound was fixed when the loop started, so this increment does
                        ' not change how many rows are filled.
                        NumL = NumL + 1
                        ' Only passes 1 and 2 write; pass 0 does nothing.
                        For Second = 0 To 2
                            If Second = 0 Then
                            ElseIf Second = 1 Then
                                .col = 1 : .Text = makestring(LeftWallLong(Contor), False)
                            ElseIf Second = 2 Then
                                .col = 2 : .Text = makestring(LeftWallCross(Contor), False)
                            End If
                        Next Second
                    Next Contor
                    ' An empty result leaves one blank data row instead of a header-only grid.
                    If Longtdu.sdflexExist.Rows = 1 Then Longtdu.sdflexExist.Rows = 2
                    Longtdu.sdflexExist.Redraw = True
                End With
        End Select
        Select Case w25
            Case 1, 3

                Longtdu.sdflexBasin.Rows = NumR + 1
                With Longtdu.sdflexBasin
                    .Redraw = False
                    For Contor = 1 To .Rows - 1
                        .row = Contor : .col = 1
                        NumR = NumR + 1

                        For Second = 0 To 2
                            If Second = 0 Then
                            ElseIf Second = 1 Then
                                .col = 1 : .Text = makestring(RightWallLon(Contor), False)
                            ElseIf Second = 2 Then
                                .col = 2 : .Text = makestring(RightWallCross(Contor), False)
                            End If
                        Next Second
                    Next Contor
                    If .Rows = 1 Then .Rows = 2
                    Longtdu.sdflexBasin.Redraw = True
                End With
        End Select
        Select Case W25
            Case 2, 3
                With Longtdu.sdflexElevations
                    ' Unlike the other two grids, Redraw is not switched off here while rows are
                    ' filled.
                    .Rows = NoWal + 1
                    For Contor = 1 To .Rows - 1
                        .row = Contor : .col = 1
                        NoWal = NoWal + 1

                        For Second = 0 To 2
                            If Second = 0 Then
                            ElseIf Second = 1 Then
                                .col = 1 : .Text = makestring(roadlev(Contor), False)
                            ElseIf Second = 2 Then
                                .col = 2 : .Text = makestring(LeftCross(Contor), False)
                            End If
                        Next Second
                    Next Contor
                    If .Rows = 1 Then .Rows = 2
                End With

        End Select

        ' Runs whatever W25 is, so the basin grid always ends with at least one data row.
        If Longtdu.sdflexBasin.Rows = 1 Then Longtdu.sdflexBasin.Rows = 2

        ' All three grids go through Fillnum10, including any that this call did not refill.
        Fillnum10(Longtdu.sdflexExist)
        Fillnum10(Longtdu.sdflexBasin)
        Fillnum10(Longtdu.sdflexElevations)
        ew.ProgressBar.Value = 100
        Call ProgressBarFinish()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' Every error is logged and resumes at the next statement. Err 9 (subscript out of range)
' from short arrays resumes directly, and the others reset the cursor first.
ERR1:
        Call Logger.LogError("ShowWall error " & Err.Description)
        ew.ProgressBar.Value = 100
        Call ProgressBarFinish()

        If Err.Number = 9 Then Resume Next

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default 'Arrow
        Resume Next
    End Sub

End Class
