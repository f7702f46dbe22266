' Handles the file-menu exports to LandXML and IFC, docks panes, resizes the drawing area when the
' command bars change size, and shows status text and the terrain and design heights for a picked
' point in the status bar. The IFC export stores its form's window handle in GlobalPanesLeftHandle
' before it creates pane 4, so that the attach handler can give that handle to the pane. The
' height lookups use -99999.99 as their "no value" marker.
Partial Friend Class ew
    Inherits System.Windows.Forms.Form

    Private Sub mnuFile_ExportToLandxml()

        ' The export control is initialised with the current project first. A False result is
        ' reported as too little data, and mResult is not checked.
        ExportToIfc_frm.CtlIfcExport1.Init(project)

        Dim mResult As IfcExport.ResultMessageId
        If Not ExportToIfc_frm.CtlIfcExport1.ExportToLandXML(mResult) Then MsgBox("Not enough data to create LandXML file.", MsgBoxStyle.Exclamation, AppVerName)

    End Sub

    Private Sub mnuFile_ExportToIfc()

        Dim params As GeneralParameters.Parameters
        Try

            ' The current left pane is closed before a new export form is built. Any exception in
            ' this sequence is swallowed, so a failure shows no message.
            Call Alrevan.CloseLeftPane()
            Call GlobalParams.generalParam.readparameters(params)
            exportToIfc = New ExportToIfc_frm

            ' The handle is stored before CreatePane is called with id 4, which matches Case 4 in
            ' the attach handler.
            GlobalPanesLeftHandle = exportToIfc.Handle.ToInt32
            exportToIfc.Show()
            PanesLeft = DockingPaneManager.CreatePane(4, GlobalParams.panesRightWidth, 170, XtremeDockingPane.DockingDirection.xtpPaneDockLeft, Nothing)
            PanesLeft.Title = convertstring("Export to IFC", params.lang)
            PanesLeft.Options = XtremeDockingPane.PaneOptions.xtpPaneNoHideable
        Catch ex As Exception

        End Try

    End Sub

    Private Sub DockingPaneManager_AttachPaneEvent(ByVal sender As System.Object, ByVal e As AxXtremeDockingPane._DDockingPaneEvents_AttachPaneEvent) Handles DockingPaneManager.AttachPaneEvent

        ' Each pane id takes its window handle from a global. Ids other than 1 to 4 get no handle.
        Select Case e.item.Id
            Case 1
                e.item.Handle = GlobalPanesHandleBottom
            Case 2
                e.item.Handle = GlobalPanesHandleFilt
            Case 3 ' select
                e.item.Handle = GlobalPanesHandle
            Case 4  'leftcad
                e.item.Handle = GlobalPanesLeftHandle
        End Select

    End Sub

    Public Sub CommandBarsMain_ResizeEvent(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandBarsMain.ResizeEvent

        Dim x As Integer
        Dim y As Integer
        Dim x1 As Integer
        Dim y1 As Integer
        Dim labes As Integer = 0

        ' Nothing is resized until both flags are set. After this point, On Error Resume Next lets
        ' each later step run even if an earlier one fails.
        If FLAG_MainResize = False Or AcadLoadFlag = False Then Exit Sub

        On Error Resume Next

        CommandBarsMain.GetClientRect(x, y, x1, y1)
        If Not PanesBottom Is Nothing Then
            ' A bottom pane with no parent container reserves 24 pixels. For example, a client
            ' rectangle of (0,0,800,600) gives the control a height of 576.
            If PanesBottom.ParentContainer Is Nothing Then
                labes = 24
            End If
        End If

        CtlAutoCAD1.SetBounds(x, y, x1 - x, y1 - y - labes)

        If Not dosntload("Tsectpic") Then
            Call Tsectpic_Resize(x, y, x1, y1)
        End If

        If Not dosntload("d3viewpic") Then Call D3Viewpic_Resize(x, y, x1, y1)
        If Not dosntload("LongtduPic") Then Call longtdupic_Resize(x, y, x1, y1)

    End Sub

    Private Sub AutocadSendMessageTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutocadSendMessageTimer.Tick

        Try
            If Not IsNothing(acadapp) Then
                If Not IsNothing(acadapp.ActiveDocument) Then
                    ' The timer is disabled only after the send succeeds. If an exception occurs
                    ' first, the timer stays enabled and tries again on the next tick.
                    acadapp.ActiveDocument.SendCommand("_commandline" & vbCr)
                End If
            End If
            AutocadSendMessageTimer.Enabled = False
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    Public Sub UpdatePickPointMode(ByVal pn() As Double)
        Dim ht As Single = 0
        Dim hd As Single = 0
        Try

            ' An x coordinate of exactly zero counts as no picked point.
            If pn(0) = 0 Then Exit Sub

            ht = GetHeightDll3(ObjptrTopo, pn(0), pn(1), 1, 0, 10)
            If ht.ToString(System.Globalization.CultureInfo.InvariantCulture) = "-99999.99" Then ht = RoadLongt.Level2B(pn(0), pn(1), 0)

            If ht.ToString(System.Globalization.CultureInfo.InvariantCulture) <> "-99999.99" Then
                ' Valid raw values are divided by 100 and then offset by lh. For example, a raw
                ' value of 12345 with lh = 10 gives 133.45.
                ht = ht / 100 + lh
            End If


            ' The design height tries the road, planes and design surfaces and then Level2B,
            ' treating zero or the marker as missing. The scaling and snap below run only if both
            ' the road and planes lookups miss.
            hd = GetHeightDll3(ObjptrRoad, pn(0), pn(1), 0, 0, 10)
            If hd = 0 Or hd.ToString(System.Globalization.CultureInfo.InvariantCulture) = "-99999.99" Then
                hd = GetHeightDll3(ObjptrPlanes, pn(0), pn(1), 0, 0, 10)

                If hd = 0 Or hd.ToString(System.Globalization.CultureInfo.InvariantCulture) = "-99999.99" Then
                    hd = GetHeightDll3(ObjptrDesign, pn(0), pn(1), 0, 0, 10)
                    If hd = 0 Or hd.ToString(System.Globalization.CultureInfo.InvariantCulture) = "-99999.99" Then
                        hd = RoadLongt.Level2B(pn(0), pn(1), 1)
                    End If

                    If hd.ToString(System.Globalization.CultureInfo.InvariantCulture) <> "-99999.99" Then hd = hd / 100 + lh

                    ' A design height within 0.06 of the terrain height shows as the terrain
                    ' height. For example, 123.49 against 123.45 becomes 123.45.
                    If Math.Abs(hd - ht) < 0.06 Then hd = ht
                End If
            End If


            ' Any value at or below -90000, including the marker, leaves the label without a
            ' number.
            If ht > -90000 Then
                sbStatusBar.Items(1).Text = "Height_T: " + makestring(ht, False)
            Else
                sbStatusBar.Items(1).Text = "Height_T:"

            End If


            ' A missing design height falls back to the terrain height.
            If hd.ToString(System.Globalization.CultureInfo.InvariantCulture) = "-99999.99" Then hd = ht

            If hd > -90000 Then
                sbStatusBar.Items(2).Text = "Height_D: " + makestring(hd, False)
            Else
                sbStatusBar.Items(2).Text = "Height_D:"

            End If
        Catch ex As Exception
            Dim et As String = ex.Message
        End Try

    End Sub

    Public Sub UpdateStatusBar(ByVal message As String)

        ' Status item 0 always shows the "Status: " prefix.
        sbStatusBar.Items(0).Text = "Status: " + message

    End Sub

End Class
