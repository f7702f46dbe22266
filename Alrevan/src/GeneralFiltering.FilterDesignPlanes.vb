' Turns polylines in a drawing selection into design planes, calling AddDesignPlanes once for each
' entity whose type is enabled in entitiesSelected. The caller's MsgBoxResult decides whether the
' plane list is emptied first (Yes) or extended after FindLastPlanes (No). Two loops serve two
' selection object models that differ in index base and entity names, and lightweight polylines
' also take an elevation from an exploded segment. DPlanesFilteringCount counts the planes added;
' afterwards the selection is cleared and the first new plane is selected and shown through
' update_plane.
Partial Module GeneralFiltering

    Public Function Filter_Design_Planes_Polyline(SEL1 As Object, entitiesSelected As GlobalStructures.FilteringEntitiesSelected, t As MsgBoxResult) As Object
        ' Any runtime error jumps to errore, which reports it, clears SEL1 and returns Nothing,
        ' skipping the list selection steps.
        On Error GoTo errore
        Dim planecount As Short
        DPlanesFilteringCount = 0

        Dim c, i As Short
        Dim a, Coords, vertices, expl1, index1 As Object
        Dim z As Double
        Dim planeind As Integer
        Dim firstplane As Short
        Dim arcflag As Boolean
        ' Any other answer leaves planecount and planeind at 0, so planes start from index 0
        ' without clearing the list.
        If t = vbYes Then 'if you chose to select new design planes
            ' Holds the last index, so the loop removes item 0 once per item; an empty list gives
            ' -1 and no removals.
            planecount = dplanes.Planeslist.Items.Count - 1
            For c = 0 To planecount
                dplanes.Planeslist.Items.RemoveAt(0)
            Next
            update_plane(0, True)
            ClearUnusedDPlanes(False)
            planecount = 0
            planeind = 0
        ElseIf t = vbNo Then 'if you chose to append additional design planes
            planeind = FindLastPlanes()
            planecount = dplanes.Planeslist.Items.Count
        End If
        ' Kept so the first new plane can be selected at the end, e.g. 4 existing planes make it
        ' index 4.
        firstplane = planecount
        If BricscadVersion Then
            ' This selection set is indexed from 1, hence Item(i + 1).
            For i = 0 To SEL1.count - 1
                If (SEL1.Item(i + 1).EntityName = "3dPoly" And entitiesSelected.Polylines) Or (SEL1.Item(i + 1).EntityName = "LightWeightPolyline" And entitiesSelected.LWPolyline) Then
                    vertices = SEL1.Item(i + 1).coordinates
                    AddDesignPlanes(3, planecount, vertices, planeind, 0)
                    DPlanesFilteringCount += 1
                End If
                planecount += 1
            Next i
        Else
            For i = 0 To SEL1.count - 1
                c = 1
                If UCase(SEL1(i).EntityName) = "ACDB3DPOLYLINE" And entitiesSelected.Polylines Then
                    a = SEL1.Item(i)
                    Coords = a.coordinates
                    ArcSegmentation(Coords, SEL1.Item(i), arcflag)
                    AddDesignPlanes(2, planecount, Coords, planeind, 0)
                    DPlanesFilteringCount += 1
                ElseIf UCase(SEL1(i).EntityName) = "ACDBPOLYLINE" And entitiesSelected.LWPolyline Then
                    a = SEL1.Item(i)
                    expl1 = SEL1(i).Explode
                    ' The Z of the first exploded segment's start point is the polyline's
                    ' elevation; the temporary segments are erased straight after.
                    index1 = expl1(0).startpoint
                    z = index1(2)
                    For c = 0 To UBound(expl1)
                        expl1(c).[Erase]()
                    Next
                    vertices = SEL1(i).coordinates
                    ArcSegmentation(vertices, SEL1.Item(i), arcflag)
                    AddDesignPlanes(1, planecount, vertices, planeind, z)
                    DPlanesFilteringCount += 1
                ElseIf UCase(SEL1(i).EntityName) = "ACDB2DPOLYLINE" And entitiesSelected.Polylines Then
                    a = SEL1.Item(i)
                    Coords = a.coordinates
                    AddDesignPlanes(2, planecount, Coords, planeind, 0)
                    DPlanesFilteringCount += 1
                End If
                planecount += 1
            Next i
        End If

        SEL1.Clear()
        If firstplane <> 0 Then
            ' Deselects indexes 0 through firstplane before only firstplane is selected.
            For c = 0 To firstplane
                dplanes.Planeslist.SetSelected(c, False)
            Next
        End If
        dplanes.Planeslist.SetSelected(firstplane, True)
        update_plane(firstplane, False)

        Exit Function
errore:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        SEL1.Clear()
    End Function

End Module
