''' <summary>
''' Layers control: the CAD layer name, scale number and on flag of every layer in the Layers
''' table of the project's .prj, for the drawing layers (Id 1, the layer numbers of the drawing)
''' and the layers of the pipelines section drawing (Id 2). OK keeps the changes in memory, marks
''' the changed drawing layers for redrawing and writes both groups to the table.
''' </summary>
Friend Class LayersSettings_frm

    ' The two groups as edited, each in its Index order.
    Private groups(1) As List(Of GlobalStructures.GlobalLayers)
    Private shownGroup As Integer = -1

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then ew.SkinFrameworEw.ApplyWindow(Handle.ToInt32)
    End Sub

    Private Sub LayersSettings_frm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        groups(0) = globalLayersList.Values.OrderBy(Function(l) l.Index).ToList()
        groups(1) = pipelinesLayersList.Values.OrderBy(Function(l) l.Index).ToList()
        cmbLayersGroup.SelectedIndex = 0
    End Sub

    Private Sub cmbLayersGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbLayersGroup.SelectedIndexChanged
        ReadGrid()
        shownGroup = cmbLayersGroup.SelectedIndex
        LayersList.Rows = groups(shownGroup).Count + 1
        For i As Integer = 0 To groups(shownGroup).Count - 1
            With groups(shownGroup)(i)
                LayersList.set_TextMatrix(i + 1, 0, .Name)
                LayersList.set_TextMatrix(i + 1, 1, .DxfName)
                LayersList.set_TextMatrix(i + 1, 2, CStr(.Scale))
                LayersList.set_TextMatrix(i + 1, 3, CStr(.Exist))
            End With
        Next
    End Sub

    ''' <summary>Takes the shown group back from the grid. CAD names lose their spaces, as when they are read.</summary>
    Private Sub ReadGrid()
        If shownGroup < 0 Then Exit Sub
        For i As Integer = 0 To groups(shownGroup).Count - 1
            Dim l As GlobalStructures.GlobalLayers = groups(shownGroup)(i)
            l.DxfName = LayersList.get_TextMatrix(i + 1, 1).Replace(" ", "")
            l.Scale = CShort(Val(LayersList.get_TextMatrix(i + 1, 2)))
            l.Exist = IIf(Val(LayersList.get_TextMatrix(i + 1, 3)) <> 0, 1, 0)
            groups(shownGroup)(i) = l
        Next
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        ReadGrid()
        For Each l As GlobalStructures.GlobalLayers In groups(0)
            If l.DxfName <> layersNamesGlobal(l.Index) Or l.Scale <> layersScaleIndex(l.Index) Or l.Exist <> isLayerOn(l.Index) Then cil(l.Index) = True
            layersNamesGlobal(l.Index) = l.DxfName
            layersScaleIndex(l.Index) = l.Scale
            isLayerOn(l.Index) = l.Exist
            globalLayersList(l.Name) = l
        Next
        For Each l As GlobalStructures.GlobalLayers In groups(1)
            pipelinesLayersList(l.Name) = l
        Next
        LayersSettings.UpdateLayersSettings(1, globalLayersList)
        LayersSettings.UpdateLayersSettings(2, pipelinesLayersList)
        Close()
    End Sub

    Private Sub exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles exitbutton.Click
        Close()
    End Sub
End Class
