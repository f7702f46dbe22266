Option Strict Off
Option Explicit On

''' <summary>
''' Filtering: reads drawn entities of the chosen layers and types into the project
''' (GeneralFiltering.FilterDrawing): points to the topography (Op1) or design list, lines to the
''' break lines of the panel that opened it, polylines to planes or lots. Filter takes the whole
''' drawing, Window the entities inside two picked corners; Options sets the names, heights and
''' polyline settings (EditFiltOptionsA).
''' </summary>
Partial Friend Class EditFiltA

    Private Sub EditFiltA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LayesList.Items.Clear()
        Try
            For Each l As Object In acadapp.ActiveDocument.Layers
                LayesList.Items.Add(CStr(l.Name))
            Next
        Catch ex As Exception
        End Try
        Op2.Checked = (currentFilterType = GlobalEnums.FilterType.DesignLines Or currentFilterType = GlobalEnums.FilterType.DesignCoor Or currentFilterType = GlobalEnums.FilterType.DesignPlanes)
        Brk.Enabled = (currentFilterType = GlobalEnums.FilterType.TopoLines Or currentFilterType = GlobalEnums.FilterType.DesignLines)
    End Sub

    Private Sub Filter()
        Dim lines() As Simulate.FilterLineType = Nothing
        If Not Check_Filtering_UI_Values() Then Exit Sub
        FilterDrawing(lines)
    End Sub

    Private Sub Allbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Allbutton.Click
        ByWindow = False
        Filter()
    End Sub

    Private Sub Windowbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Windowbutton.Click
        Try
            RestoreACADWindow(100)
            Dim a As Object = acadapp.ActiveDocument.Utility.GetPoint(, "First corner:")
            Dim b As Object = acadapp.ActiveDocument.Utility.GetPoint(a, "Other corner:")
            WinPoint1(0) = Math.Min(a(0), b(0)) : WinPoint1(1) = Math.Min(a(1), b(1))
            WinPoint2(0) = Math.Max(a(0), b(0)) : WinPoint2(1) = Math.Max(a(1), b(1))
        Catch ex As Exception
            Exit Sub
        End Try
        ByWindow = True
        Filter()
    End Sub

    Private Sub Optionsbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Optionsbutton.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        If Not PanesRightFiltOptions Is Nothing Then PanesRightFiltOptions.Select() : Exit Sub
        EditFiltOptions = New EditFiltOptionsA
        GlobalPanesHandleFilt = EditFiltOptions.Handle.ToInt32
        EditFiltOptions.Show()
        PanesRightFiltOptions = ew.DockingPaneManager.CreatePane(2, 179, 170, XtremeDockingPane.DockingDirection.DockLeftOf, Nothing)
        PanesRightFiltOptions.Title = convertstring("Filtering options", p.lang)
        PanesRightFiltOptions.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
        If Not PanesRight Is Nothing Then PanesRightFiltOptions.AttachTo(PanesRight)
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        If Not PanesRightFilt Is Nothing Then
            PanesRightFilt.Close()
            PanesRightFilt.Id = 0
            PanesRightFilt = Nothing
        Else
            Close_Pane()
        End If
        Close()
    End Sub
End Class
