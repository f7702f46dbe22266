' Rebuilds the current road's vertical profile from the form's grids and saves its settings.
' UpdateLongRoad pushes the profile into the road model: it recomputes cross-section heights,
' writes the right and left offset profiles, rebuilds ditches when a ditch flag is set, and stores
' the form's distances, scales and minimum in the road's roadslist record. BuildLong reads station
' and level pairs from the ObT grid, gathers design data and code names from Sel3, and draws the
' profile into long5.dxf under AppPath through LongROAD or longROAD2. Outside the AcadVersion
' path, it loads that file into the picture control and keeps the earlier zoom window. Min5 is
' shared: BuildLong sets it from LeftR, and UpdateLongRoad saves it as MinSaved.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports DXFINPro51
Imports Scripting
Imports DAO
Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    Public Sub UpdateLongRoad()
        ' Errors are ignored from here on, so an empty or non-numeric text box or a missing
        ' roadslist row skips only the failing statement.
        On Error Resume Next
        Dim NumPrint As Object
        Dim rsroad As Recordset
        Dim GlobalParameters As GeneralParameters.Parameters

        Call GlobalParams.generalParam.readparameters(GlobalParameters)

        Err.Clear()


        ' With AcadVersion set, the drawing is saved to the vertical file under AppPath before
        ' anything is recomputed.
        If AcadVersion Then

            ROADS.Doc1.Saveas(AppPath & "\" & ROADS.roadVerticalFileName)
        End If

        ' Selections 1 and 2 first run UpdateLongeTud with NumPrint, which is never assigned here,
        ' and recompute cross sections only when more than one road is listed. Any other selection
        ' always recomputes them.
        If Sel3.SelectedIndex = 1 Or Sel3.SelectedIndex = 2 Then
            UpdateLongeTud(NumPrint)
            If Roadselect.Items.Count > 1 Then
                ROADS.UpdateCrossSectionsHeight()
                ROADS.DikurrAllFast()

                ProgressBarFinish()
                UpdateLongeTud(-5000)

                Call UpdateGas()
            End If
        Else
            ROADS.UpdateCrossSectionsHeight()
            ROADS.DikurrAllFast()

            ProgressBarFinish()
            UpdateLongeTud(-5000)

            Call UpdateGas()
        End If


        ' Offset profiles are written after the heights are updated, each under its own key.
        Call ROADS.PutLong(ROADS.lgRR, ROADS.gRR, ROADS.numRR, "LongOffsetR", ROADS.OffsetR)
        Call ROADS.PutLong(ROADS.lgLL, ROADS.gLL, ROADS.numLL, "LongOffsetL", ROADS.OffsetL)


        ' Ditches are rebuilt from the profile only when one side's ditch changed. Both flags are
        ' then cleared so the next update skips this step.
        If ChangeRDitchInVer Or ChangeLDitchInVer Then
            Call DichesFromVer("0")
            ChangeRDitchInVer = False
            ChangeLDitchInVer = False
        End If

        ' Single quotes in the road name are doubled for the SQL literal, so A'1 becomes A''1.
        rsroad = ROADS.db.OpenRecordset("select  * from roadslist WHERE road='" & Replace(ROADS.Globalvalue, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        rsroad.Edit()

        rsroad.Fields.Item("DisR").Value = CSng(RightE.Text)
        rsroad.Fields.Item("DisL").Value = CSng(LeftE.Text)
        rsroad.Fields.Item("MinSaved").Value = Min5
        rsroad.Fields.Item("SchVer").Value = CSng(Height5.Text)
        rsroad.Fields.Item("ScaVer").Value = CSng(Long1.Text)

        rsroad.Update()
        rsroad.Close()
        rsroad = Nothing
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns True once the profile is drawn. Returns False when fewer than two stations are
    ''' filled or when any error occurs. AutoDxf chooses LongROAD (True) or longROAD2 (False).
    ''' </summary>
    Function BuildLong(Optional ByRef AutoDxf As Boolean = False) As Boolean
        Dim gtdVer(), alf() As Single
        Dim I As Object
        Dim N, N1, N2 As Short
        Dim roadname() As String
        Dim G As Single
        Dim GtdPnts() As Double, LongPntr() As Double
        Dim Gtd(), Xd() As Single
        Dim GtdCode() As String
        Dim VerticalElements As Object
        Dim GtdPoints() As Single, NumGtd As Short

        Dim i1 As Short, i2 As Short, Sorc() As Single
        Dim styles(), Styles1(), GtdPointOrder() As Single, LeftR As Double, LR() As Single
        Dim SchVertical As Single
        Dim SmothTot As Short, Col As Short, Sk As Short, FromR As Single, ToR As Single
        Dim AutoVertical As Boolean
        Dim LWS() As Single

        Dim hV As Single, II As Single, Yr As Single, Xr As Single

        Dim pointer As String, style(), StrBuf() As String, SCounter As Short, S1 As Single
        Dim Lcount As Object
        Dim Dire00 As Single
        Dim GlobalParameters As GeneralParameters.Parameters
        Dim TrueValue As Boolean = True
        Call GlobalParams.generalParam.readparameters(GlobalParameters)
        DelEmpty(Longtdu.Design)
        i2 = 0


        ' Redraw stays off while rows are read. It is turned back on at the early False return and
        ' in the error handler.
        ObT.Redraw = False


        obd.Refresh()
        Longtdu.Refresh()


        Longtdu.Modebox.SelectedIndex = 0

        On Error GoTo 4

        ' Makes sure obd ends with an empty row by appending a blank one if the last row is
        ' filled. The cursor then returns to row 1, column 1.
        With obd
            .row = .rows - 1
            .Col = 1
            If .Text <> "" Then

                .AddItem("")

            End If
            .Col = 1
            .row = 1

        End With
        Call ROADS.GEtRoadData(StrBuf, GtdPnts, LongPntr, styles, Styles1, GtdPointOrder, NumGtd, Globalvalue, False, "")


        ' A single ground point is treated as none.
        If NumGtd = 1 Then
            NumGtd = 0

        End If

        i1 = 0


        ' Filled rows are read from row 1 on, past any empty row. Xd and LR are 1-based, with i1
        ' entries.
        With ObT

            .row = 1
            For I = 1 To .rows - 1

                .Col = 1

                If .Text <> "" Then
                    i1 = i1 + 1

                    ReDim Preserve Xd(i1)

                    Xd(i1) = .Text

                    .Col = 2
                    ReDim Preserve LR(i1)

                    LR(i1) = .Text
                End If
                ' Keeps the row index inside the grid once the last row has been read.
                If .row + 1 < .rows Then
                    .row = .row + 1
                End If

            Next

            ' Two stations are the minimum for a profile.
            If i1 <= 1 Then
                .Redraw = True
                Return False
            End If

        End With

        Call ROADS.getdesigndata(gtdVer, alf, GtdPoints, N, 0, Gtd, style, N1, LWS)


        ' Items from index 4 on become GtdCode entries from index 1, with SCounter as their count.
        ' For example, 7 items give codes 1 to 3.
        If Sel3.Items.Count > 4 Then


            For Lcount = 4 To Sel3.Items.Count - 1

                SCounter = SCounter + 1

                ReDim Preserve GtdCode(SCounter)

                GtdCode(SCounter) = VB6.GetItemString(Sel3, Lcount)

            Next Lcount

        End If

        If i1 <= 1 And N = 0 Then

            Return False
        End If

        Const FileNameOut As String = "long5.dxf"

        Dim AutoDxfFileName As String


        AutoDxfFileName = AppPath & "\" & FileNameOut


        BuildLong = True


        ToR = RoadsVAList.To1.Text.ToSingle()
        FromR = RoadsVAList.From1.Text.ToSingle()

        ' The end station is clamped to the last filled station. For example, To 1500 with a last
        ' station of 1200 gives 1200.
        If ToR > Xd(i1) Then
            ToR = Xd(i1)
        End If


        G = ToR - FromR

        ' A zero Fact is replaced by a divisor of 10, and the text box is reset to 10.
        If CSng(RoadsVAList.Fact.Text) <> 0 Then
            hV = SchVertical / CSng(RoadsVAList.Fact.Text)
        Else
            hV = SchVertical / 10
        End If

        If CSng(RoadsVAList.Fact.Text) = 0 Then RoadsVAList.Fact.Text = "10"

        Call GetSmoot(SmothTot, pointer, Col, Sk, "")

        Call SectArray(Globalvalue, roadname, Sorc, N2, False)

        Call GetSca(SchVertical, hV)
        Call g_AppLogger.Log("Lonogroad 1", 1)

        Select Case AutoDxf


            Case Is = False

                Call longROAD2(AutoDxfFileName, SmothTot, Sorc, roadname, N2, Xd, LR, i1, gtdVer, alf, GtdPoints, N, GtdPnts, LongPntr, styles, Styles1, GtdPointOrder, NumGtd, SchVertical, hV, LeftR, FromR, ToR, GlobalParameters.dx, GlobalParameters.Prtial1)

            Case Is = TrueValue

                ' LongROAD starts LeftR from the saved minimum and also receives the collected
                ' codes.
                LeftR = Min5
                Dire00 = 0
                Call LongROAD(AutoDxfFileName, SmothTot, Sorc, roadname, N2, Xd, LR, i1, gtdVer, alf, GtdPoints, N, GtdPnts, LongPntr, styles, Styles1, GtdPointOrder, NumGtd, SchVertical, hV, LeftR, Dire00, GlobalParameters.dx, GlobalParameters.Prtial1, 1, GtdCode, SCounter, 0, 0)

        End Select

        Call g_AppLogger.Log("Lonogroad 2", 1)

        ' The LeftR left by the drawing call becomes the saved minimum.
        Min5 = LeftR
        Gmin = LeftR

        If Not (AcadVersion) Then

            ' The current zoom window is captured before the picture is pointed at the new DXF
            ' file.
            AutoVertical = VerticalAlignmentPic.Pic.GetCurrentZoom(Xr, Yr, II, S1)
            VerticalAlignmentPic.Pic.filename = AutoDxfFileName
            ' A captured non-zero window is reapplied so the view doesn't jump, unless SND is 5.
            ' In that case SND is reset to 0 and the picture zooms to extents once.
            If Not (Xr = 0) And Not (Yr = 0) And Not (II = 0) And Not (S1 = 0) And Not (SND = 5) Then
                Xr = VerticalAlignmentPic.Pic.CvtX(Xr)
                Yr = VerticalAlignmentPic.Pic.CvtY(Yr)
                II = VerticalAlignmentPic.Pic.CvtX(II)
                S1 = VerticalAlignmentPic.Pic.CvtY(S1)
                VerticalAlignmentPic.Pic.ZoomFunction = ZoomFunctionEnum.VPF_ZOOM_NEU
                VerticalAlignmentPic.Pic.ZoomInitiate(Xr, Yr)
                VerticalAlignmentPic.Pic.ZoomFeedback(II, S1)
                VerticalAlignmentPic.Pic.ZoomEnd()

                Call VerticalAlignmentPic.Pic.Regen(0)
            ElseIf (SND = 5) Then
                SND = 0
                Call VerticalAlignmentPic.Pic.ZoomExtents()
                Call VerticalAlignmentPic.Pic.Regen(0)
            End If

            Call SetColorLONG(VerticalAlignmentPic.Pic) 'set the line color


            ' Leaves the picture in pan mode.
            VerticalAlignmentPic.Pic.ZoomFunction = ZoomFunctionEnum.VPF_PAN

            VerticalAlignmentPic.Pic.Refresh(1)
        End If
        Longtdu.Topo.Redraw = True
        Exit Function
4:
        ' Any error ends the build and reports failure.
        ObT.Redraw = True
        Return False
        VerticalElements = 0
    End Function

End Class
