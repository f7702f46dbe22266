' Copies, in index order, the DXF names of the layers indexed from the "Centerline1" entry through
' the "Roads_Watershed1" entry into the caller's array, and sets Rod_Lr to that span's size.
Partial Module ROADS


    Public Sub FillRoadLayerNames(ByRef RoadLayerNames() As String)
        Dim start_index As Short
        Dim end_index As Short
        Try
            start_index = globalLayersList("Centerline1").Index
            end_index = globalLayersList("Roads_Watershed1").Index
        Catch ex As Exception
            ' If either lookup throws, the array and Rod_Lr are left unchanged.
            MsgBox(ex.Message, MsgBoxStyle.Critical, AppVerName)
            Exit Sub

        End Try
        Dim i As Short = start_index
        Dim j As Short = 0
        ' Indices 5 and 9 give 5 names.
        Rod_Lr = end_index - start_index + 1
        For Each pair As KeyValuePair(Of String, GlobalStructures.GlobalLayers) In globalLayersList
            ' A name is taken only when entries are enumerated in ascending index order; any entry
            ' seen out of sequence stalls i, so later names are missed.
            If pair.Value.Index = i Then
                RoadLayerNames(j) = pair.Value.DxfName
                i += 1
                j += 1
            End If
            If i > end_index Then
                Exit For
            End If
        Next
    End Sub


End Module
