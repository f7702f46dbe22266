' Rebuilds the vertical profile drawing for one pipe inside the embedded CAD control, and handles
' row edits in two grids and a keep setting. DrawPipeAcad deletes vertical.dxf, calls longp2,
' opens or creates a DWG named from pipesid, and erases and re-imports the DXF when it exists. It
' then reads point data for the pipe type and draws a polyline on the VerEdit layer. Grid row
' deletes set FlagVerChanged, so the next draw skips SelectLine. currentPipeNameDWG records the
' open drawing, so repeated calls for the same pipe do not reopen it.
Imports ABD
Imports acaddbio
Imports Alrevan.SDUtilities

Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' PipeType chooses the data source: 2 uses GetDat3, 3 uses GetDat4 and GetDat5, and any other
    ''' value uses GetDat1 and Getdat2. When isClick is True the current view is kept instead of
    ''' zooming to extents. Any exception in the body is logged and not rethrown.
    ''' </summary>
    Public Sub DrawPipeAcad(ByRef PipeType As Short, ByRef pipesid As Integer, Optional ByVal isClick As Boolean = False)

        Dim PipelineName, PROC_SECTION_NAME, acaddrawing As String
        Dim PTR_MAP As GeneralParameters.Parameters

        Dim basept(2) As Double

        Dim PR_10() As Single
        Dim DWGTopVP() As String
        Dim DWGPolyTopVP() As String
        Dim PR_10Ver() As Double
        Dim AI_ERROR As Short
        Dim DXB_FILENAME As String
        Dim KentrisName As String

        Dim L_RoadCodes() As String
        Dim G_LeveIInt() As String
        Dim AO_LeveITop() As String
        Dim G_LevelIDVAL() As Single
        Dim G_LevelIDVALPoly() As Single
        Dim DWGNewTopVP() As String
        Dim G_LayersShp() As String
        Dim LeftSide() As Double
        Dim RightSide() As Double
        Dim P_LEVg() As Single
        Dim Side11(), Side22() As Single
        Dim Side12() As String
        Dim Side21(), Side3() As Short

        Dim FLX_DEPTH() As Single
        Dim CHAIN_WIDTH() As Single
        Dim G_ChainvarNames() As String
        Dim PR_PIPE_HEIGHT() As Single
        Dim TOP_LEV() As Single
        Dim Lc As Short
        Dim SelLine As Short
        Dim FLAGPIPE As Boolean

        Dim NpointsM As Short
        Dim PR_10Mline() As Double
        Dim userX(), userY() As Single
        Dim konel As Short
        Dim flagsides As Boolean

        ' Template drawing used when no saved DWG exists for this pipe, or when opening one fails.
        acaddrawing = "PipeVer.dwt"
        GlobalParams.generalParam.readparameters(PTR_MAP)
        PipelineName = cmbPipelineName.Text

        DXB_FILENAME = AppPath & "\vertical.dxf"
        ' For example, pipesid 7 gives Noname_PipeVer7.dwg in AppPath.
        KentrisName = "Noname_PipeVer" & pipesid.ToString + ".dwg"
        Try
            Try
                ' The catch branch retries the same setting once after logging.
                If acadAppPS.Preferences.System.SingleDocumentMode <> True Then
                    acadAppPS.Preferences.System.SingleDocumentMode = True
                End If
            Catch ex As Exception

                Logger.LogError("DrawPipeAcad SingleDocumentMode Error = " & ex.Message)
                If acadAppPS.Preferences.System.SingleDocumentMode <> True Then
                    acadAppPS.Preferences.System.SingleDocumentMode = True
                End If
            End Try

            ' The old DXF is removed first, so the later existence checks only pass if the calls
            ' below write it again.
            If Dir(DXB_FILENAME) <> "" Then Kill(DXB_FILENAME)

            ' FlagVerChanged is cleared here but set again when RangeTo is 0, so the pending
            ' change survives to the next call.
            If FlagVerChanged = True Then
                FlagVerChanged = False
                If RangeTo = 0 Then FlagVerChanged = True
                AI_ERROR = longp2(pipesdb, txbScaleLength.Text.ToSingle(), txbScaleHeight.Text.ToSingle(), 1)

            Else
                ' Type 3 skips SelectLine, so FLAGPIPE stays False and UpdatemanholesDetails is
                ' not called for it.
                If PipeType <> 3 Then 'Escape it if is a PolyPipe
                    FLAGPIPE = SelectLine(SelLine, PipeType, pipesid, RangeTo)
                End If
                If FLAGPIPE = True Then
                    UpdatemanholesDetails(pipesdb, PipelineName, True)
                End If
                AI_ERROR = longp2(pipesdb, txbScaleLength.Text.ToSingle(), txbScaleHeight.Text.ToSingle(), 1)
            End If

            ' The drawing is only switched when a different pipe's file is wanted.
            If AppPath & "\" & KentrisName <> currentPipeNameDWG Then
                If Dir(AppPath & "\" & KentrisName) <> "" Then
                    docPs = Nothing
                    Try
                        docPs = CtlAutoCAD1.OpenDocument(AppPath & "\" & KentrisName) ' Let's Open the related DWG file for that pipe
                    Catch ex As Exception
                        Logger.LogError("DrawPipeAcad OpenDocument Error= " & ex.Message)
                        docPs = CtlAutoCAD1.OpenDocument(AppPath & "\" & acaddrawing)
                    End Try
                Else
                    docPs = Nothing
                    Try
                        ' Here single document mode is turned off so a new document can be
                        ' created. The new document is saved under the pipe's name and every other
                        ' open document is closed. Single document mode is then turned back on.
                        If ZwcadVersion Then
                            acadAppPS.Preferences.System.SingleDocumentMode = False
                            CtlAutoCAD1.NewDocument(AppPath & "\" & acaddrawing)
                            docPs = CtlAutoCAD1.AcadApp.ActiveDocument
                            docPs.Saveas(AppPath & "\" & "Noname_PipeVer" & pipesid.ToString & ".dwg")
                            For Each doc In acadAppPS.Documents
                                If doc.FullName <> AppPath & "\" & "Noname_PipeVer" & pipesid.ToString & ".dwg" Then doc.Close()
                            Next
                            acadAppPS.Preferences.System.SingleDocumentMode = True
                        Else
                            CtlAutoCAD1.NewDocument(AppPath & "\" & acaddrawing)
                            docPs = CtlAutoCAD1.AcadApp.ActiveDocument
                            docPs.Saveas(AppPath & "\" & "Noname_PipeVer" & pipesid.ToString & ".dwg")
                        End If

                    Catch ex As Exception
                        Logger.LogError("DrawPipeAcad OpenDocument Error= " & ex.Message)
                        docPs = CtlAutoCAD1.OpenDocument(AppPath & "\" & acaddrawing)
                    End Try
                End If
                currentPipeNameDWG = AppPath & "\" & KentrisName
            End If


            ' Execute some AutoCAD commands
            If Dir(AppPath & "\vertical.dxf") <> "" Then
                ' Activates the first layer, then erases everything between the two LockyoursPipe
                ' calls so the DXF import starts from an empty drawing.
                CtlAutoCAD1.SetActiveLayerNewDocument(docPs, docPs.Layers.Item(0).Name.ToString())
                LockyoursPipe(True)
                docPs.SendCommand("erase" & vbCr & "all" & vbCr & vbCr)
                LockyoursPipe(False)
            End If
            basept(0) = 0
            basept(1) = 0
            basept(2) = 0
            ' Clears the VB error state before the import.
            Err.Clear()
            If Dir(AppPath & "\vertical.dxf") <> "" Then
                Try
                    ' The import is retried once. A second failure goes to the outer catch and
                    ' ends the method.
                    docPs.import(AppPath & "\vertical.dxf", basept, 1)
                Catch ex As Exception
                    docPs.import(AppPath & "\vertical.dxf", basept, 1)
                End Try
                CtlAutoCAD1.SetActiveLayerNewDocument(docPs, "VerEdit")
                docPs.Layers.Item("VerEdit").layeron = True

                If PipeType = 2 Then
                    GetDat3(pipesdb, pipesid, PR_10Mline, PR_10Ver, PR_10, PROC_SECTION_NAME, P_LEVg, NpointsM)


                    ' Both arrays get NpointsM + 1 slots and are filled from index 1, so index 0
                    ' stays unused. konel starts at NpointsM and drops by one for each point
                    ' without a level. For example, 4 points with one blank level give konel 3,
                    ' and that point's userY stays 0.
                    ReDim userX(NpointsM), userY(NpointsM)
                    konel = NpointsM
                    For Lc = 0 To NpointsM - 1
                        userX(Lc + 1) = CType(PR_10Mline(Lc), Single)
                        If PR_10Ver(Lc).ToString <> "" Then
                            flagsides = True
                            userY(Lc + 1) = CType(PR_10Ver(Lc), Single)
                        Else
                            konel = konel - 1
                        End If
                    Next
                ElseIf PipeType = 3 Then
                    ' Type 3 takes X values from G_LevelIDVALPoly and levels from the DWGPolyTopVP
                    ' strings, with a 1-based loop.
                    GetDat4(pipesdb, pipesid, L_RoadCodes, G_LevelIDVALPoly, PR_10, LeftSide, RightSide, NpointsM)
                    GetDat5(pipesdb, pipesid, DWGPolyTopVP, DWGNewTopVP, G_LayersShp, P_LEVg, PR_PIPE_HEIGHT, Side11, Side22, Side12, Side21, Side3, AO_LeveITop, CHAIN_WIDTH, TOP_LEV)
                    ReDim userX(NpointsM), userY(NpointsM)
                    konel = NpointsM
                    For Lc = 1 To NpointsM
                        userX(Lc) = CType(G_LevelIDVALPoly(Lc - 1), Single)
                        If DWGPolyTopVP(Lc - 1) <> "" Then
                            flagsides = True
                            userY(Lc) = CType(DWGPolyTopVP(Lc - 1), Single)
                        Else
                            konel = konel - 1
                        End If
                    Next
                Else
                    ' Other types take X values from PR_10Mline and levels from the DWGTopVP
                    ' strings.
                    GetDat1(pipesdb, pipesid, L_RoadCodes, PR_10Mline, PR_10, LeftSide, RightSide, NpointsM, G_LeveIInt, G_LevelIDVAL, G_ChainvarNames)
                    Getdat2(pipesdb, pipesid, DWGTopVP, DWGNewTopVP, G_LayersShp, P_LEVg, PR_PIPE_HEIGHT, FLX_DEPTH, Side11, Side22, Side12, Side21)

                    ReDim userX(NpointsM), userY(NpointsM)
                    konel = NpointsM

                    For Lc = 0 To NpointsM - 1
                        userX(Lc + 1) = CType(PR_10Mline(Lc), Single)
                        If DWGTopVP(Lc) <> "" Then
                            flagsides = True
                            userY(Lc + 1) = CType(DWGTopVP(Lc), Single)
                        Else
                            konel = konel - 1
                        End If
                    Next

                End If
            End If


            ' Ratio of the length scale to the height scale. For example, 1000 and 100 give 10, so
            ' Gmin is pipesbas / 10.
            Dim horscale As Single = txbScaleLength.Text.ToSingle() / txbScaleHeight.Text.ToSingle()
            Gmin = pipesbas / horscale

            ' The polyline is drawn only when there are at least two points and at least one has a
            ' level. Otherwise the VerEdit layer is cleared and made active again.
            If NpointsM > 1 And flagsides = True Then
                AddPolyPipe(userX, userY, konel, docPs, "VerEdit")
            Else
                CtlAutoCAD1.SetActiveLayerNewDocument(docPs, docPs.Layers.Item(0).Name.ToString())
                ACAD_ClearLayerPipe("VerEdit", 2, docPs)
                CtlAutoCAD1.SetActiveLayerNewDocument(docPs, "VerEdit")
            End If

            ' Regenerates the display after the import and drawing changes.
            docPs.SendCommand("regen" & vbCr)
            If isClick = False Then
                acadAppPS.ZoomExtents()
            End If
        Catch ex As Exception
            Logger.LogError("DrawPipeAcad  Error= " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Removes rows from the current row through RowSel. Each pass removes the row at the cursor,
    ''' so later rows shift up into it. For example, row 3 with RowSel 5 removes three rows, and
    ''' RowSel below row removes nothing. The cursor is reset to row 1, column 0, and the profile is
    ''' marked as changed.
    ''' </summary>
    Private Sub listmanholes_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles listmanholes.mnuDeleteRowEvent
        Dim row1, row_Renamed, Lc As Short
        row1 = listmanholes.RowSel
        row_Renamed = listmanholes.row

        For Lc = row_Renamed To row1 Step 1
            listmanholes.RemoveItem(CType(listmanholes.row, Short))
        Next Lc
        listmanholes.row = 1
        listmanholes.col = 0

        FlagVerChanged = True
    End Sub

    ''' <summary>
    ''' On the last row a blank row is appended and the cursor moves onto it. Otherwise a blank row
    ''' is inserted at the current row's position.
    ''' </summary>
    Private Sub listdesign_mnuInsertRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles listdesign.mnuInsertRowEvent
        If listdesign.row = listdesign.Rows - 1 Then
            listdesign.AddItem("")
            listdesign.row = listdesign.row + 1
        Else
            listdesign.AddItem("", listdesign.row)
        End If


    End Sub

    ''' <summary>
    ''' Same range removal as the manholes grid, applied to listdesign, and it also marks the
    ''' profile as changed.
    ''' </summary>
    Private Sub listdesign_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles listdesign.mnuDeleteRowEvent
        Dim row1, row_Renamed, Lc As Short
        row1 = listdesign.RowSel
        row_Renamed = listdesign.row

        For Lc = row_Renamed To row1 Step 1
            listdesign.RemoveItem(CType(listdesign.row, Short))
        Next Lc
        listdesign.row = 1
        listdesign.col = 0

        FlagVerChanged = True
    End Sub


    ''' <summary>
    ''' Has no Handles clause. keepil changes are routed through the handler below.
    ''' </summary>
    Private Sub keepil_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        SetKeepFixedParam()
    End Sub
    Private Sub keepslopes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles keepslopes.CheckedChanged, keepil.CheckedChanged
        SetKeepFixedParam()
    End Sub
    ''' <summary>
    ''' Rereads the stored parameters, then sets the keep field that matches CurPipeType: Keep for
    ''' 0, KeepDrainage for 1, KeepW for 2. A checked keepil gives 0 and unchecked gives -1. Only
    ''' keepil.Checked is read. Other pipe types write the parameters back unchanged. Exceptions are
    ''' swallowed silently.
    ''' </summary>
    Private Sub SetKeepFixedParam()
        Dim PTR_MAP As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(PTR_MAP)


        Try
            Select Case CurPipeType
                Case 0
                    If keepil.Checked = True Then
                        PTR_MAP.Keep = 0
                    Else
                        PTR_MAP.Keep = -1
                    End If
                Case 1
                    If keepil.Checked = True Then
                        PTR_MAP.KeepDrainage = 0
                    Else
                        PTR_MAP.KeepDrainage = -1
                    End If
                Case 2
                    If keepil.Checked = True Then
                        PTR_MAP.KeepW = 0
                    Else
                        PTR_MAP.KeepW = -1
                    End If

            End Select


            GlobalParams.generalParam.writeparameters(PTR_MAP)

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Delegates the shutdown to the embedded CAD control.
    ''' </summary>
    Public Sub AcadClose()
        CtlAutoCAD1.AcadClose()
    End Sub

End Class
