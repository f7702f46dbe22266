' Keeps the vertical-profile drawing in step with the design rows picked in RoadsVAList.Sel3.
' AutoStarter first makes sure ROADS.Doc1 holds the drawing at AppPath plus roadVerticalFileName.
' If that file is missing, it opens RoadVer.dwg or the "long" template instead, and it records the
' path in ROADS.Name5 so later calls skip reopening. When the drawing is already loaded, it runs
' Longtdu.SelectLine for the selected item and refreshes the rows. It then takes its result from
' RoadsVAList.BuildLong, clears the drawing, imports long5.dxf, recolours, regenerates and draws a
' polyline through the design points. AddRow3 grows a row count by one when the current row is the
' last.
Partial Friend Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a row only when CurrRow is the last index; with 5 rows and CurrRow 4 the count becomes
    ''' 6, so a row always follows the one being edited. Ob is late-bound and must expose a rows
    ''' property.
    ''' </summary>
    Public Sub AddRow3(ByRef CurrRow As Short, ByRef Ob As Object)
        If CurrRow = Ob.rows - 1 Then
            Ob.rows = Ob.rows + 1
        End If
    End Sub
    ''' <summary>
    ''' On paths that reach the end, returns what RoadsVAList.BuildLong(True) gave; the early exit
    ''' after importing into a freshly opened drawing leaves it False.
    ''' </summary>
    Public Function AutoStarter() As Boolean
        ' Any error jumps to err_, which clears it and resumes after the failing statement; the
        ' later On Error Resume Next lines skip failures the same way.
        On Error GoTo err_
        Dim Param As GeneralParameters.Parameters
        Dim i As Integer
        Dim fl As Short
        Dim netX3() As Single, netY3() As Single, ch3() As Single
        Dim nofpoints3 As Short
        Dim Ch4(0 To 2) As Double
        Dim CH5() As Single
        Dim Netx2() As String
        Dim elev2() As Single
        Dim SEL1 As Object
        Dim szRetString As String
        ' Only Param.lang is read below, to decide whether to set the font file.
        GlobalParams.generalParam.readparameters(Param)
        If AcadVersion Then
            ' Both branches turn off single-document mode so the vertical drawing can be opened
            ' beside the main one: ZwCAD through the SDI variable, the other host through its
            ' preferences.
            If ZwcadVersion Then
                acadapp.ActiveDocument.SetVariable("SDI", 0)
            Else
                If acadapp.Preferences.System.SingleDocumentMode <> False Then acadapp.Preferences.System.SingleDocumentMode = False
            End If
            ''''''''''''''''''''''''''''''

            If UCase(Trim(ROADS.Name5)) <> UCase(Trim(AppPath & "\" & roadVerticalFileName)) Then

                If Dir(AppPath & "\" & roadVerticalFileName) <> "" Then
                    ROADS.Doc1 = ew.CtlAutoCAD1.OpenDocument(AppPath & "\" & roadVerticalFileName)
                    If Param.lang = 1 Then
                        If Dir(acadapp.path & "\fonts\d2w.shx") <> "" Then ROADS.Doc1.ActiveTextStyle.FontFile = acadapp.path & "\fonts\d2w.shx"
                    End If

                    If Not (ROADS.Name5 Is Nothing) Then
                        If ROADS.Name5 <> "" And Dir$(ROADS.Name5) <> "" Then
                            ' Closes the first document in the collection with save when a
                            ' previous vertical drawing path was recorded and still exists on
                            ' disk.
                            acadapp.Application.Documents.Item(1).Close(True)

                        End If
                    End If

                    ROADS.Name5 = AppPath & "\" & roadVerticalFileName
                    ' Moves a pending global change into RoadsVAList.ChangVER; when that is True
                    ' the quick import below is skipped and control continues to the font and
                    ' layer setup after the inner Else.
                    If ChangVERGlobal Then
                        ChangVERGlobal = False
                        RoadsVAList.ChangVER = True
                    End If
                    ' With no pending change, the new drawing is filled straight from the existing
                    ' long5.dxf and the function returns without calling BuildLong.
                    If RoadsVAList.ChangVER = False Then

                        On Error Resume Next
                        ew.CtlAutoCAD1.SetActiveLayerNewDocument(ROADS.Doc1, "VerEdit")
                        ROADS.Doc1.Layers.Item("VerEdit").layeron = True
                        Dim FileName As String = AppPath & "\long5.dxf"

                        ' Ch4 is the insertion point (0,0,0) for the import, which uses scale 1.
                        Ch4(0) = 0
                        Ch4(1) = 0
                        Ch4(2) = 0
                        Err.Clear()
                        If Dir(AppPath & "\long5.dxf") <> "" Then
                            ew.CtlAutoCAD1.SetActiveLayerNewDocument(ROADS.Doc1, ROADS.Doc1.Layers.Item(0).Name)
                            ' The erase is skipped when the active document is acadDoc, so only
                            ' another drawing is wiped; Lockyours wraps it with 1,1,0 before and
                            ' 0,0,0 after.
                            If acadapp.ActiveDocument.Name <> acadDoc.Name Then
                                ROADS.Lockyours(1, 1, 0, ROADS.Doc1)
                                acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr)
                                ROADS.Lockyours(0, 0, 0, ROADS.Doc1)
                            End If
                        End If

                        ROADS.Doc1.import(FileName, Ch4, 1)
                        On Error Resume Next
                        ROADS.SetColorLONG(VerticalAlignmentPic.Pic)
                        FlagChange3 = 0
                        Design.Change = False

                        ' Chr(27) is Escape, ending the command prompt after regen.
                        acadapp.ActiveDocument.SendCommand("regen" & vbCr & Chr(27))

                        ' Index 0 passes ROADS.Ta1, indices 1 and 2 pass their own number; any
                        ' other index leaves nofpoints3 at 0, so no polyline is added.
                        Select Case RoadsVAList.Sel3.SelectedIndex
                            Case 0
                                ROADS.getdesigndata(netX3, netY3, ch3, nofpoints3, ROADS.Ta1, CH5, Netx2, fl, elev2)
                            Case 1
                                ROADS.getdesigndata(netX3, netY3, ch3, nofpoints3, 1, CH5, Netx2, fl, elev2)
                            Case 2
                                ROADS.getdesigndata(netX3, netY3, ch3, nofpoints3, 2, CH5, Netx2, fl, elev2)
                        End Select
                        If nofpoints3 > 1 Then
                            ROADS.AddPolyAuto(netX3, netY3, nofpoints3, ROADS.Doc1, "VerEdit", CShort(RoadsVAList.Sel3.SelectedIndex))
                        End If
                        Exit Function
                    End If
                Else
                    ' The vertical drawing is missing, so Doc1 is replaced by RoadVer.dwg when
                    ' present, otherwise by a document opened by the name "long".
                    ROADS.Doc1.Close()
                    If Len(Dir$((AppPath & "\RoadVer.dwg"))) > 0 Then
                        ROADS.Doc1 = ew.CtlAutoCAD1.OpenDocument(AppPath & "\RoadVer.dwg")
                    Else
                        ROADS.Doc1 = ew.CtlAutoCAD1.OpenDocument("long")
                    End If
                End If
                If Param.lang = 1 Then
                    If Dir(acadapp.path & "\fonts\d2w.shx") <> "" Then ROADS.Doc1.ActiveTextStyle.FontFile = acadapp.path & "\fonts\d2w.shx"
                End If
                ROADS.Name5 = AppPath & "\" & roadVerticalFileName
                On Error Resume Next
                ew.CtlAutoCAD1.SetActiveLayerNewDocument(ROADS.Doc1, "VerEdit")
            Else
                ' With the same drawing loaded, a pending edit or scale change only reactivates
                ' VerEdit, leaving the redraw to BuildLong below.
                If (FlagChange3 <> 0 Or RoadsVAList.ScaleChange = True) Then
                    RoadsVAList.ScaleChange = False
                    ew.CtlAutoCAD1.SetActiveLayerNewDocument(ROADS.Doc1, "VerEdit")
                    ROADS.Doc1.Layers.Item("VerEdit").layeron = True
                Else
                    On Error Resume Next
                    ew.CtlAutoCAD1.SetActiveLayerNewDocument(ROADS.Doc1, "VerEdit")

                    Select Case RoadsVAList.Sel3.SelectedIndex
                        Case 0
                            ' check for main road
                            AutoStarter = Longtdu.SelectLine(netX3, netY3, nofpoints3, SEL1, FlagChange3, 0)
                            If Not AutoStarter Then
                                AutoStarter = Longtdu.SelectLine(netX3, netY3, nofpoints3, SEL1, FlagChange3, 0)

                            End If
                            obd.Redraw = False
                            ROADS.Sort55(obd)
                            RoadsVAList.ClearLike(Longtdu.Design)
                            ' After sorting, an empty first data row (columns 1 and 2 blank) is
                            ' removed, but only when rows is above 1.
                            If ((obd.TextMatrix(1, 1) = "") And (obd.TextMatrix(1, 2) = "")) Then
                                If obd.rows > 1 Then obd.RemoveItem(1)
                            End If
                            ROADS.Put2t(ROADS.t22, ROADS.st22)

                        Case 1, 2
                            ' AutoStarter is still unassigned here, so it is False and SelectLine
                            ' always runs, in mode 1 rather than 0.
                            If Not AutoStarter Then
                                AutoStarter = Longtdu.SelectLine(netX3, netY3, nofpoints3, SEL1, FlagChange3, 1)
                            End If
                            If AutoStarter Then
                                Select Case RoadsVAList.Sel3.SelectedIndex
                                    Case 1 '  Right Ditch
                                        ' Sets the RoadSectLayers flag matching the selected
                                        ' ditch, index 1 for right and 2 for left.
                                        RoadSectLayers.ChangeRDitchInVer = True
                                    Case 2 '  Left Ditch
                                        RoadSectLayers.ChangeLDitchInVer = True
                                End Select
                                obd.Redraw = False
                                ROADS.Sort55(obd)
                                RoadsVAList.ClearLike2(obd)
                                RoadsVAList.UpdateLongeTud(1)
                            End If
                        ' Index 3 does no selection and no row update.
                        Case 3
                        Case Else
                            ' check for secondary road
                            obd = AlternativeDes
                            AutoStarter = Longtdu.SelectLine(netX3, netY3, nofpoints3, SEL1, FlagChange3, 0)
                            If Not AutoStarter Then
                                AutoStarter = Longtdu.SelectLine(netX3, netY3, nofpoints3, SEL1, FlagChange3, 0)
                            End If
                            obd.Redraw = False
                            ROADS.Sort55(obd)
                            RoadsVAList.ClearLike(Longtdu.AlternativeDes)
                            With obd
                                If ((.TextMatrix(1, 1) = "") And (.TextMatrix(1, 2) = "")) Then
                                    .RemoveItem(1)
                                End If
                            End With
                            RoadsVAList.UpdateAlternative("")

                    End Select


                End If

            End If

            ''''''''''''''''''''''''''''''

            Ch4(0) = 0
            Ch4(1) = 0
            Ch4(2) = 0

            ' BuildLong's result decides the return value, replacing whatever SelectLine returned
            ' above.
            SEL1 = RoadsVAList.BuildLong(True)

            If SEL1 = True Then
                AutoStarter = True
            Else
                AutoStarter = False
            End If

            ' Same mapping as the early-exit path, except index 3 fetches nothing and indices
            ' above 3 use ROADS.Ta1.
            Select Case RoadsVAList.Sel3.SelectedIndex
                Case 0
                    ROADS.getdesigndata(netX3, netY3, ch3, nofpoints3, ROADS.Ta1, CH5, Netx2, fl, elev2)
                Case 1
                    ROADS.getdesigndata(netX3, netY3, ch3, nofpoints3, 1, CH5, Netx2, fl, elev2)
                Case 2
                    ROADS.getdesigndata(netX3, netY3, ch3, nofpoints3, 2, CH5, Netx2, fl, elev2)
                Case 3

                Case Else
                    ROADS.getdesigndata(netX3, netY3, ch3, nofpoints3, ROADS.Ta1, CH5, Netx2, fl, elev2)
            End Select

            szRetString = AppPath & "\long5.dxf"
            ' Clears the drawing first so the re-imported long5.dxf does not land on top of the
            ' previous profile.
            If Dir(AppPath & "\long5.dxf") <> "" Then
                ew.CtlAutoCAD1.SetActiveLayerNewDocument(ROADS.Doc1, ROADS.Doc1.Layers.Item(0).Name)
                If acadapp.ActiveDocument.Name <> acadDoc.Name Then
                    ROADS.Lockyours(1, 1, 0, ROADS.Doc1)
                    acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr)
                    ROADS.Lockyours(0, 0, 0, ROADS.Doc1)

                End If
            End If

            ROADS.updateallslopesLong(ROADS.obd)
            Err.Clear()
            LoggerDefs.g_AppLogger.Log("before import long5", 1)

            ROADS.Doc1.import(szRetString, Ch4, 1)

            LoggerDefs.g_AppLogger.Log("after import long5", 1)
            On Error Resume Next
            ew.CtlAutoCAD1.SetActiveLayerNewDocument(ROADS.Doc1, "VerEdit")
            ROADS.SetColorLONG(VerticalAlignmentPic.Pic)
            ' Resetting FlagChange3 and Design.Change means the next call with the same drawing
            ' takes the SelectLine branch instead of the layer-only one.
            FlagChange3 = 0
            Design.Change = False
            LoggerDefs.g_AppLogger.Log("before regen", 1)
            acadapp.ActiveDocument.SendCommand("regen" & vbCr & Chr(27))
            LoggerDefs.g_AppLogger.Log("after Regen", 1)

            ' A polyline needs at least two points, so zero or one point from getdesigndata draws
            ' nothing.
            If nofpoints3 > 1 Then
                ROADS.AddPolyAuto(netX3, netY3, nofpoints3, ROADS.Doc1, "VerEdit", CShort(RoadsVAList.Sel3.SelectedIndex))
            End If
        End If
        Exit Function
err_:
        i = 0
        Err.Clear()
        Resume Next
    End Function

End Class
