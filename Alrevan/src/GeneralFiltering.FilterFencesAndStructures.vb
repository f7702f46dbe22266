' Converts a selection of drawing entities into FilterLineType records. Each record carries its
' layer name, the linetype and width looked up for that layer, and a 1-based list of vertex
' coordinates. There are two late-bound reading paths: when BricscadVersion is set, items are read
' from index 1 and vertices are objects with X, Y and z; otherwise items are read from index 0 and
' coordinates come as flat arrays. 2D polylines with shallow bulges, and circles, are turned into
' runs of points through CalcArcInFence and AddLineSectionsInArc. Coordinate arrays that turn out
' too small are grown by the error handler, which then retries the statement that failed.
Imports System.Reflection
Imports System.Windows.Forms

Partial Module GeneralFiltering

    ''' <summary>
    ''' Records are written from index 1 and slot 0 is never used. Only the entity types matched
    ''' below take a slot, so any unmatched entities leave trailing slots untouched.
    ''' </summary>
    Public Sub Filter_FencesAndStructures(ByVal SelEntity As Object, ByRef FilteredEntities() As Simulate.FilterLineType)

        ' Any runtime error jumps to L4. Only error 9 (subscript out of range) is recovered there;
        ' any other error ends the sub without clearing SelEntity.
        On Error GoTo L4

        ' One slot per selected entity, plus the unused slot 0, is enough because each entity adds
        ' at most one record.
        ReDim Preserve FilteredEntities(SelEntity.count)

        ' k is the next free 1-based index in the current record's Coor array, and the error
        ' handler reads it to decide how far to grow Coor.
        Dim FilteredNum As Short, k As Short

        Dim EntName As String, Linetype As String, Linecolor As String, Linewidth As Single

        FilteredNum = 0

        Dim i As Short
        Dim j As Short

        ' Filter All Relevant Entities And Fill TheEntity Array With The Appropriate Parameters

        If BricscadVersion Then ' Handles Bricscad Custom Automation
            ' Items on this path are fetched with i + 1, so the collection is read as 1-based.
            For i = 0 To SelEntity.count - 1

                EntName = SelEntity.Item(i + 1).Layer
                GetLinePropFromLayer(EntName, Linetype, Linecolor, Linewidth)
                Dim EntityType As String = SelEntity.Item(i + 1).EntityName

                ' Both polyline kinds are stored as 3D, taking z from each vertex object.
                If EntityType = "3dPoly" Or EntityType = "LightWeightPolyline" Then

                    FilteredNum = FilteredNum + 1
                    FilteredEntities(FilteredNum).EntType = "3D"
                    FilteredEntities(FilteredNum).Linetype = Linetype
                    FilteredEntities(FilteredNum).Linewidth = Linewidth
                    FilteredEntities(FilteredNum).LayerName = EntName
                    Dim vertices As Object = SelEntity.Item(i + 1).coordinates
                    FilteredEntities(FilteredNum).NumOfCoor = vertices.count

                    ' Coor gets an upper bound equal to the vertex count, so indexes 1 to count
                    ' are filled and index 0 stays empty.
                    ReDim Preserve FilteredEntities(FilteredNum).Coor(vertices.count)
                    k = 1
                    For j = 1 To vertices.count
                        FilteredEntities(FilteredNum).Coor(k).X = vertices.Item(j).X
                        FilteredEntities(FilteredNum).Coor(k).Y = vertices.Item(j).Y
                        FilteredEntities(FilteredNum).Coor(k).z = vertices.Item(j).z
                        k = k + 1
                    Next j
                ElseIf EntityType = "Line" Then
                    FilteredNum = FilteredNum + 1
                    FilteredEntities(FilteredNum).EntType = "3D"
                    FilteredEntities(FilteredNum).Linetype = Linetype
                    FilteredEntities(FilteredNum).Linewidth = Linewidth
                    FilteredEntities(FilteredNum).LayerName = EntName
                    ' Here vertices holds the line entity itself, which supplies the startpoint
                    ' and endpoint objects.
                    Dim vertices As Object = SelEntity.Item(i + 1)
                    FilteredEntities(FilteredNum).NumOfCoor = 2

                    ReDim Preserve FilteredEntities(FilteredNum).Coor(2)
                    FilteredEntities(FilteredNum).Coor(1).X = vertices.startpoint.X
                    FilteredEntities(FilteredNum).Coor(1).Y = vertices.startpoint.Y
                    FilteredEntities(FilteredNum).Coor(1).z = vertices.startpoint.z
                    FilteredEntities(FilteredNum).Coor(2).X = vertices.endpoint.X
                    FilteredEntities(FilteredNum).Coor(2).Y = vertices.endpoint.Y
                    FilteredEntities(FilteredNum).Coor(2).z = vertices.endpoint.z
                End If
            Next i
        Else
            ' On this path items are read at index i, so the collection is read as 0-based.
            For i = 0 To SelEntity.count - 1

                EntName = SelEntity(i).Layer
                GetLinePropFromLayer(EntName, Linetype, Linecolor, Linewidth)
                ' Names are upper-cased so the comparisons below ignore case.
                Dim EntityType As String = UCase(SelEntity.Item(i).EntityName)

                If EntityType = "ACDB3DPOLYLINE" Then

                    Dim CoorNum As Short = 3
                    FilteredNum = FilteredNum + 1
                    FilteredEntities(FilteredNum).EntType = "3D"
                    FilteredEntities(FilteredNum).Linetype = Linetype
                    FilteredEntities(FilteredNum).Linewidth = Linewidth
                    FilteredEntities(FilteredNum).LayerName = EntName
                    Dim vertices As Object = SelEntity(i).coordinates
                    ' coordinates is a flat x, y, z array. For example, UBound 5 gives (5 + 1) / 3
                    ' = 2 points, read at j = 0 and j = 3.
                    FilteredEntities(FilteredNum).NumOfCoor = (UBound(vertices) + 1) / CoorNum
                    ReDim Preserve FilteredEntities(FilteredNum).Coor(FilteredEntities(FilteredNum).NumOfCoor)
                    k = 1
                    For j = 0 To UBound(vertices) Step CoorNum
                        FilteredEntities(FilteredNum).Coor(k).X = vertices(j)
                        FilteredEntities(FilteredNum).Coor(k).Y = vertices(j + 1)
                        FilteredEntities(FilteredNum).Coor(k).z = vertices(j + 2)
                        k = k + 1
                    Next j
                ElseIf EntityType = "ACDBPOLYLINE" Or EntityType = "ACDB2DPOLYLINE" Then

                    'PolyLine Reading Was Changed Again on Wed 14-Oct-2009

                    Dim CoorNum As Short = 2, bulge As Double
                    Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double
                    FilteredNum = FilteredNum + 1
                    ' 2D polylines give only x, y pairs, so every point takes the entity's
                    ' Elevation as its z.
                    FilteredEntities(FilteredNum).EntType = "2D"
                    FilteredEntities(FilteredNum).Linetype = Linetype
                    FilteredEntities(FilteredNum).Linewidth = Linewidth
                    FilteredEntities(FilteredNum).LayerName = EntName
                    Dim vertices As Object = SelEntity(i).coordinates
                    Dim z As Single = SelEntity(i).Elevation
                    ' The initial size is one slot per stored vertex: 8 values (UBound 7) give 4.
                    ' Arc points added later overflow this size and are absorbed by the L4
                    ' handler.
                    FilteredEntities(FilteredNum).NumOfCoor = (UBound(vertices) + 1) / CoorNum
                    ReDim Preserve FilteredEntities(FilteredNum).Coor(FilteredEntities(FilteredNum).NumOfCoor)
                    k = 1
                    For j = 0 To UBound(vertices) - 1 Step CoorNum
                        FilteredEntities(FilteredNum).Coor(k).X = vertices(j)
                        FilteredEntities(FilteredNum).Coor(k).Y = vertices(j + 1)
                        FilteredEntities(FilteredNum).Coor(k).z = z
                        k = k + 1
                        '==> check if polyline include circle else if circle then add points to cooridnates
                        If j >= UBound(vertices) - 1 Then Exit For
                        ' j / 2 is the 0-based vertex index. For example, j = 4 reads the bulge of
                        ' the segment that starts at vertex 2.
                        bulge = SelEntity(i).GetBulge(j / CoorNum)
                        ' Only bulges strictly between 0 and 1 in magnitude are expanded into
                        ' points. A bulge of 0 stays a straight segment, and a bulge of 1 or more
                        ' (a half circle or larger) is also kept as the straight chord.
                        If Math.Abs(bulge) > 0 And Math.Abs(bulge) < 1 Then
                            'Adding Line Sections in Arc

                            x1 = vertices(j)
                            y1 = vertices(j + 1)
                            x2 = vertices(j + CoorNum)
                            y2 = vertices(j + CoorNum + 1)
                            ' The segment's two end points, the bulge and the elevation go to
                            ' CalcArcInFence, together with the current record and k, which marks
                            ' where the next point belongs.
                            CalcArcInFence(x1, y1, x2, y2, bulge, z, FilteredEntities(FilteredNum), k)
                        End If
                    Next j
                    ' The count is taken from k after the loop rather than from the raw vertex
                    ' count, so it follows k as left by the loop and CalcArcInFence.
                    FilteredEntities(FilteredNum).NumOfCoor = k - 1
                ElseIf EntityType = "ACDBLINE" Then
                    FilteredNum = FilteredNum + 1
                    FilteredEntities(FilteredNum).EntType = "3D"
                    FilteredEntities(FilteredNum).Linetype = Linetype
                    FilteredEntities(FilteredNum).Linewidth = Linewidth
                    FilteredEntities(FilteredNum).LayerName = EntName
                    ' startpoint and endpoint come back as arrays indexed 0 for x, 1 for y and 2
                    ' for z.
                    Dim SP As Object = SelEntity(i).startpoint
                    Dim ep As Object = SelEntity(i).endpoint
                    FilteredEntities(FilteredNum).NumOfCoor = 2

                    ReDim Preserve FilteredEntities(FilteredNum).Coor(2)
                    FilteredEntities(FilteredNum).Coor(1).X = SP(0)
                    FilteredEntities(FilteredNum).Coor(1).Y = SP(1)
                    FilteredEntities(FilteredNum).Coor(1).z = SP(2)
                    FilteredEntities(FilteredNum).Coor(2).X = ep(0)
                    FilteredEntities(FilteredNum).Coor(2).Y = ep(1)
                    FilteredEntities(FilteredNum).Coor(2).z = ep(2)

                ElseIf EntityType = "ACDBCIRCLE" Then
                    FilteredNum = FilteredNum + 1
                    ' A circle is stored as a closed 2D ring of points built from two half arcs.
                    FilteredEntities(FilteredNum).EntType = "2D"
                    FilteredEntities(FilteredNum).Linetype = Linetype
                    FilteredEntities(FilteredNum).Linewidth = Linewidth
                    FilteredEntities(FilteredNum).LayerName = EntName
                    Dim radius As Single = SelEntity.Item(i).radius
                    Dim center As Object = SelEntity.Item(i).center
                    Dim centx As Double = center(0)
                    Dim centy As Double = center(1)
                    Dim centz As Single = center(2)
                    Dim x1 As Double, y1 As Double, x2 As Double, y2 As Double
                    Dim arccirclefences() As Boolean


                    ' The first half runs from the rightmost point to the leftmost. For example, a
                    ' circle with centre (5, 0) and radius 2 runs from (7, 0) to (3, 0).
                    x1 = centx + radius
                    y1 = centy
                    x2 = centx - radius
                    y2 = centy

                    ' A bulge of 1 describes a half circle between the two end points.
                    Dim Bulge1 As Double = 1

                    ' The working arrays are used from index 1: the start point goes in slot 1,
                    ' and CoorNum holds the index of the last stored point.
                    Dim vertices(2) As Double
                    Dim verticesY(2) As Double
                    Dim verticesZ(2) As Single

                    vertices(1) = x1
                    verticesY(1) = y1
                    verticesZ(1) = centz

                    Dim CoorNum As Short = 1
                    Call AddLineSectionsInArc(centx, centy, x1, y1, x2, y2, radius, Bulge1, vertices, verticesY, verticesZ, CoorNum, arccirclefences, centz, 0)

                    ' The half arc's end point is appended in the next slot, and all three arrays
                    ' are grown together so they stay the same length.
                    CoorNum = CoorNum + 1
                    ReDim Preserve vertices(CoorNum)
                    ReDim Preserve verticesY(CoorNum)
                    ReDim Preserve verticesZ(CoorNum)
                    vertices(CoorNum) = x2
                    verticesY(CoorNum) = y2
                    verticesZ(CoorNum) = centz

                    ' The second half runs back from the leftmost point to the rightmost, so the
                    ' final point repeats the first and closes the ring, e.g. ending back at (7,
                    ' 0).
                    x1 = centx - radius
                    y1 = centy
                    x2 = centx + radius
                    y2 = centy

                    Call AddLineSectionsInArc(centx, centy, x1, y1, x2, y2, radius, Bulge1, vertices, verticesY, verticesZ, CoorNum, arccirclefences, centz, 0)
                    CoorNum = CoorNum + 1
                    ReDim Preserve vertices(CoorNum)
                    ReDim Preserve verticesY(CoorNum)
                    ReDim Preserve verticesZ(CoorNum)
                    vertices(CoorNum) = x2
                    verticesY(CoorNum) = y2
                    verticesZ(CoorNum) = centz

                    ' The working arrays are copied index for index into Coor, which gets the same
                    ' upper bound, CoorNum.
                    FilteredEntities(FilteredNum).NumOfCoor = CoorNum
                    ReDim Preserve FilteredEntities(FilteredNum).Coor(CoorNum)
                    For j = 1 To CoorNum
                        FilteredEntities(FilteredNum).Coor(j).X = vertices(j)
                        FilteredEntities(FilteredNum).Coor(j).Y = verticesY(j)
                        FilteredEntities(FilteredNum).Coor(j).z = verticesZ(j)
                    Next j
                End If
            Next i
        End If

        ' The selection is emptied only after a full pass; an unrecovered error skips this.
        SelEntity.Clear()
        Exit Sub

L4:
        ' Error 9 is handled as Coor being too small for index k: Coor is grown to k + 10 with its
        ' points kept, and Resume reruns the statement that failed. For example, writing slot 5
        ' into a Coor with upper bound 4 fails, and Coor grows to 15.
        If Err.Number = 9 Then
            ReDim Preserve FilteredEntities(FilteredNum).Coor(k + 10)
            Resume
        End If

    End Sub

End Module
