' Prompts the user to pick one drawing entity and turns it into road geometry: a vertex list with
' bulges for lines and polylines, or center, radius and angles for arcs and circles. The work
' follows one of three host paths, chosen by the BricscadVersion and AcadVersion flags, and each
' path has its own picking call and entity-type names. A pick whose type does not fit FilterName
' loops back to the prompt through the RETURN_selection label. An accepted pick is stored in
' ObjectsDel at ObjIndex, and its geometry is then read into lineobj or ArcObj. Pressing Escape at
' any of several checkpoints returns "exit"; on every other path the function assigns no return
' value.
Partial Module ROADS
    ''' <summary>
    ''' msg is the prompt text. grCode and grVal are filled by HorzArrangeFilter from FilterName and
    ''' are used only by the point-pick path. ObjLength is set only for "alignment" picks on the
    ''' Bricscad and AutoCAD paths. Results go out through the ByRef lineobj or ArcObj, whichever
    ''' fits the picked type, and the other is left as passed in.
    ''' </summary>
    Function HorzSegmentSelectold(ByRef msg As String, ByRef lineobj As RoadEXTRAC.Rline, ByRef ArcObj As RoadCenterLine.arcs, ByRef p1 As Object,
                                  ByRef grCode() As Short, ByRef grVal() As Object, ByRef FilterName As String, ByRef ObjIndex As Short,
                                  Optional ByRef PointOnly As Boolean = False, Optional ByRef ObjLength As Single = 0) As String
        Dim lineArcselection As Object, ObjType, i As Object, klast As Object, j, numSelected
        Dim p2 As Object, p3 As IntelliCAD.Point
        Dim tp As Object, k As Object, selectionset As Object
        Dim layer As String
        Dim objg As Object, sbulges As Object, SPpoint2 As Object, polObject
        Dim p(2) As Double
        Dim num As Object
        Dim param As GeneralParameters.Parameters
        Dim ObjName As String
        Dim objectsarr As Object
        Dim pickset As Object, listselection As Object
        ' This handler covers only the setup steps, because the On Error Resume Next statements
        ' further down replace it; later failures are skipped rather than routed to er.
        On Error GoTo er
        generalParam.readparameters(param)
        ' The group-code filter arrays are built from FilterName before any picking, because the
        ' point-pick path passes them to SelectAtPoint.
        HorzArrangeFilter(grCode, grVal, FilterName)
        ' Each host path starts by emptying the active selection set. The path that is neither
        ' Bricscad nor AutoCAD also sends Escape to the host.
        If BricscadVersion Then
            ACAD_GetActiveSelectionSet(selectionset)
            selectionset.Clear()

            icadDoc.Utility.InitializeUserInput(128S)
        Else
            ACAD_GetActiveSelectionSet(lineArcselection)
            lineArcselection.Clear()
            If AcadVersion Then
            Else
                SendKeys.SendWait("{ESC}")
            End If
        End If

        ' With PointOnly set, Escape is checked once before the prompt, so a key press already
        ' recorded by GetAsyncKeyState cancels at once.
        If PointOnly = True Then
            On Error Resume Next
            If GetAsyncKeyState(Keys.Escape) Then
                HorzSegmentSelectold = "exit"
                printstatus("<Cancel>", -1)
                Cursor.Current = Cursors.Default
                Exit Function
            End If
        End If
        ' From here on, failing statements are skipped instead of reaching er, so each step below
        ' must tolerate a variable left unset by a failed call.
        On Error Resume Next
' Every rejected pick returns here and prompts again, until a fitting entity is picked or Escape
' is pressed after a prompt.
RETURN_selection:

        If BricscadVersion Then
            icadDoc.Utility.GetEntity(objg, p3, msg)
        Else
            If AcadVersion Then
                acadapp.ActiveDocument.Utility.GetEntity(objg, p2, msg)
            Else
                ' On the point-pick path, a point is read and its three ordinates are copied into
                ' the Double array p that SelectAtPoint takes. The selection uses the filter
                ' arrays, and the first entity found is kept.
                ACAD_GetActiveSelectionSet(pickset)
                pickset.Clear()
                Err.Clear()
                acadapp.ActiveDocument.Utility.InitializeUserInput(128, msg)
                tp = acadapp.ActiveDocument.Utility.GetPoint(, msg)
                For i = 0 To 2
                    p(i) = tp(i)
                Next i
                pickset.SelectAtPoint(p, grCode, grVal)
                numSelected = pickset.count - 1
                objg = pickset(0)
            End If
        End If

        ' Escape held or pressed during the prompt ends the function with "exit" before any type
        ' test is made.
        If GetAsyncKeyState(Keys.Escape) Then
            HorzSegmentSelectold = "exit"
            printstatus("<Cancel>", -1)
            Cursor.Current = Cursors.Default
            Exit Function
        End If

        ' FilterName limits which types are accepted: "alignment" takes lines, polylines and arcs,
        ' "line" takes lines and polylines, and "arc" takes arcs and circles. Any other name
        ' accepts every pick without storing it in ObjectsDel.
        Select Case FilterName
            Case "alignment"
                On Error Resume Next
                Err.Clear()
                If BricscadVersion Then
                    ObjType = UCase(objg.EntityName)
                    ' Not (a <> t And b <> t ...) is true when ObjType equals any listed name, so
                    ' the test passes for the listed line and polyline names or for ARC. For
                    ' example, ObjType "LINE" makes the first comparison false, so the And is
                    ' false and the Not is true.
                    If Not (ObjType <> UCase("line") And ObjType <> UCase("3DPOLYLINE") And ObjType <> UCase("2DPOLYLINE") And ObjType <> UCase("POLYLINE") And ObjType <> UCase("LIGHTWEIGHTPOLYLINE") And ObjType <> UCase("3DPOLY") And ObjType <> UCase("2DPOLY")) Or ObjType = UCase("arc") Then
                        ObjectsDel(ObjIndex) = objg
                        ObjType = UCase(objg.EntityName)
                        ' Line and polyline types report their size through Length and arcs
                        ' through ArcLength, so ObjLength is taken from whichever property fits
                        ' the type.
                        If Not (ObjType <> UCase("line") And ObjType <> UCase("3DPOLYLINE") And ObjType <> UCase("2DPOLYLINE") And ObjType <> UCase("POLYLINE") And ObjType <> UCase("LIGHTWEIGHTPOLYLINE") And ObjType <> UCase("3DPOLY")) Or ObjType = UCase("2DPOLY") Then
                            ObjLength = objg.Length
                        Else
                            If ObjType = UCase("arc") Then ObjLength = objg.ArcLength
                        End If
                    Else
                        GoTo RETURN_selection
                    End If
                Else
                    If AcadVersion Then
                        ' The AutoCAD path reads ObjectName for the type test, and its values
                        ' carry the AcDb prefix.
                        ObjType = UCase(objg.ObjectName)
                        If Not (ObjType <> UCase("acdbline") And ObjType <> UCase("ACDB3DPOLYLINE") And ObjType <> UCase("ACDB2DPOLYLINE") And ObjType <> UCase("ACDBPOLYLINE") And ObjType <> UCase("ACDBLIGHTWEIGHTPOLYLINE")) Or ObjType = UCase("acdbarc") Then
                            ObjectsDel(ObjIndex) = objg
                            ObjType = UCase(objg.EntityName)
                            If Not (ObjType <> UCase("acdbline") And ObjType <> UCase("ACDB3DPOLYLINE") And ObjType <> UCase("ACDB2DPOLYLINE") And ObjType <> UCase("ACDBPOLYLINE")) Or ObjType = UCase("ACDBLIGHTWEIGHTPOLYLINE") Then
                                ObjLength = objg.Length
                            Else
                                If ObjType = UCase("acdbarc") Then ObjLength = objg.ArcLength
                            End If
                        Else
                            GoTo RETURN_selection
                        End If
                    Else
                        ' On the remaining host path, the type comes from EntityName and ObjLength
                        ' is not set.
                        ObjType = UCase(objg.EntityName)
                        If Not (ObjType <> UCase("acdbline") And ObjType <> UCase("ACDB3DPOLYLINE") And ObjType <> UCase("ACDB2DPOLYLINE") And ObjType <> UCase("ACDBPOLYLINE") And ObjType <> UCase("ACDBLIGHTWEIGHTPOLYLINE")) Or ObjType = UCase("acdbarc") Then
                            ObjectsDel(ObjIndex) = objg
                        Else
                            GoTo RETURN_selection
                        End If
                    End If
                End If
                ' Error 91 (object variable not set) raised during the tests also sends the user
                ' back to pick again.
                If Err.Number = 91 Then GoTo RETURN_selection
            Case "line"
                On Error Resume Next
                Err.Clear()
                If BricscadVersion Then
                    ObjType = UCase(objg.EntityName)
                    If Not (ObjType <> UCase("AcDbLine") And ObjType <> UCase("AcDb3dPolyline") And ObjType <> UCase("2DPOLYLINE") And ObjType <> UCase("AcDbPolyline") And ObjType <> UCase("LIGHTWEIGHTPOLYLINE") And ObjType <> UCase("3DPOLY")) Or ObjType = UCase("2DPOLY") Then
                        ObjectsDel(ObjIndex) = objg
                    Else
                        GoTo RETURN_selection
                    End If
                Else
                    If AcadVersion Then
                        ObjType = UCase(objg.ObjectName)
                        If Not (ObjType <> UCase("acdbline") And ObjType <> UCase("ACDB3DPOLYLINE") And ObjType <> UCase("ACDB2DPOLYLINE") And ObjType <> UCase("ACDBPOLYLINE")) Or ObjType = UCase("ACDBLIGHTWEIGHTPOLYLINE") Then
                            ObjectsDel(ObjIndex) = objg
                        Else
                            GoTo RETURN_selection
                        End If
                    Else
                        ObjType = UCase(objg.EntityName)
                        If Not (ObjType <> UCase("acdbline") And ObjType <> UCase("ACDB3DPOLYLINE") And ObjType <> UCase("ACDB2DPOLYLINE") And ObjType <> UCase("ACDBPOLYLINE")) Or ObjType = UCase("ACDBLIGHTWEIGHTPOLYLINE") Then
                            ObjectsDel(ObjIndex) = objg
                        Else
                            GoTo RETURN_selection
                        End If
                    End If
                End If
                If Err.Number = 91 Then GoTo RETURN_selection
            Case "arc"
                On Error Resume Next
                Err.Clear()
                If BricscadVersion Then
                    ObjType = UCase(objg.EntityName)
                    ' Circles pass the "arc" filter too; their geometry is read later as a full
                    ' turn.
                    If ObjType = UCase("acdbarc") Or ObjType = UCase("acdbcircle") Then
                        ObjectsDel(ObjIndex) = objg
                    Else
                        GoTo RETURN_selection
                    End If
                Else
                    If AcadVersion Then
                        ObjName = objg.ObjectName
                    Else
                        ObjName = objg.EntityName
                    End If
                    Select Case UCase(ObjName)
                        Case UCase("acdbarc"), UCase("acdbcircle")
                            ObjectsDel(ObjIndex) = objg
                        Case Else
                            GoTo RETURN_selection
                    End Select
                End If
                If Err.Number = 91 Then GoTo RETURN_selection

        End Select


        ' Geometry extraction starts here. The Bricscad path matches its own type names and reads
        ' vertices as point objects, while the other two paths share one Select Case on AcDb
        ' names.
        ObjName = UCase(objg.EntityName)
        If BricscadVersion Then
            ObjType = UCase(objg.EntityName)
            ' These 3D and 2D polylines expose coordinates as a collection of point objects
            ' indexed from 1. So j runs from 1 to count, and each vertex gives X, Y and Z
            ' directly.
            If Not (ObjType <> UCase("3DPOLYLINE") And ObjType <> UCase("2DPOLYLINE") And ObjType <> UCase("3DPOLY")) Or ObjType = UCase("2DPOLY") Then
                polObject = objg
                objectsarr = polObject.coordinates
                layer = polObject.Layer
                k = k + 1
                lineobj.num = polObject.coordinates.count
                lineobj.closed = objg.closed
                ' lineobj.points and Bulges are used from index 1, so sizing them to num leaves
                ' index 0 unused.
                ReDim Preserve lineobj.points(lineobj.num)
                ReDim Preserve lineobj.Bulges(lineobj.num)
                klast = 0
                For j = 1 To polObject.coordinates.count                                 ' Loop until out of points
                    ' The bulge of vertex klast (counted from 0) is stored at klast + 1, which is
                    ' the index its point gets after klast is incremented, so Bulges(i) belongs to
                    ' points(i). For the first vertex, GetBulge(0) goes to Bulges(1) and its point
                    ' goes to points(1).
                    sbulges = polObject.GetBulge(klast)
                    lineobj.Bulges(klast + 1) = sbulges
                    klast = klast + 1
                    lineobj.points(klast).X = polObject.coordinates(j).X
                    lineobj.points(klast).Y = polObject.coordinates(j).Y
                    lineobj.points(klast).z = MyCsng(polObject.coordinates(j).z)
                Next j
            Else
                If ObjType = UCase("AcDbLine") Then
                    num = num + 1
                    polObject = objg
                    layer = polObject.Layer
                    k = k + 1
                    ' A line becomes a two-point vertex list built from its start and end points;
                    ' its Bulges entries are sized but not filled.
                    lineobj.num = 2
                    SPpoint2 = objg.startpoint
                    ReDim Preserve lineobj.points(2)
                    ReDim Preserve lineobj.Bulges(2)

                    lineobj.points(1).X = SPpoint2(0)
                    lineobj.points(1).Y = SPpoint2(1)
                    lineobj.points(1).z = MyCsng(SPpoint2(2))

                    SPpoint2 = objg.endpoint
                    lineobj.points(2).X = SPpoint2(0)
                    lineobj.points(2).Y = SPpoint2(1)
                    lineobj.points(2).z = MyCsng(SPpoint2(2))
                Else
                    If ObjType = UCase("AcDbPolyline") Or ObjType = UCase("ACDBLIGHTWEIGHTPOLYLINE") Then
                        polObject = objg
                        objectsarr = polObject.coordinates
                        layer = polObject.Layer
                        k = k + 1
                        ' Lightweight polylines give a flat array of X, Y pairs, so the vertex
                        ' count is half its length: UBound 7 means 8 values and 4 vertices. No Z
                        ' is stored for these vertices.
                        lineobj.num = (UBound(objectsarr) + 1) / 2
                        lineobj.closed = objg.closed
                        ReDim Preserve lineobj.points(lineobj.num)
                        ReDim Preserve lineobj.Bulges(lineobj.num)
                        klast = 0

                        For j = 0 To UBound(objectsarr) Step 2                                 ' Loop until out of points
                            sbulges = polObject.GetBulge(klast)
                            lineobj.Bulges(klast + 1) = sbulges
                            klast = klast + 1
                            lineobj.points(klast).X = objectsarr(j)
                            lineobj.points(klast).Y = objectsarr(j + 1)
                        Next j
                    Else
                        If ObjType = UCase("acdbarc") Then
                            SPpoint2 = objg.center

                            ' Arc data goes only to ArcObj; lineobj keeps whatever it held.
                            ArcObj.ain = objg.StartAngle
                            ArcObj.aout = objg.EndAngle
                            ArcObj.xc = SPpoint2(0)
                            ArcObj.yc = SPpoint2(1)
                            ArcObj.r = objg.radius
                        Else
                            If ObjType = UCase("circle") Then
                                ' A circle is recorded as an arc that spans 0 to 2π radians around
                                ' its center.
                                ArcObj.ain = 0
                                ArcObj.aout = 2 * Math.PI
                                ArcObj.xc = objg.center.X
                                ArcObj.yc = objg.center.Y
                                ArcObj.r = objg.radius
                            Else
                                ' Any other type is rejected here with a message. lineobj is
                                ' emptied so the caller sees zero vertices, and RoadUtil is
                                ' activated.
                                MsgBox(convertstring("Select polyline or arc only", param.lang), vbOKOnly, AppVerName)
                                lineobj.points = Nothing
                                lineobj.num = 0
                                RoadUtil.Activate()
                            End If
                        End If
                    End If
                End If
            End If
            ' Only a negative result, meaning Escape is down right now, cancels here. On cancel
            ' the progress bar is also set to 100 and finished.
            If GetAsyncKeyState(Keys.Escape) < 0 Then
                HorzSegmentSelectold = "exit"
                printstatus("<Cancel>", -1)
                Cursor.Current = Cursors.Default
                ew.ProgressBar.Value = 100
                ProgressBarFinish()
                Exit Function
            End If
        Else
            ' AutoCAD reports AcDb class names through ObjectName, while the other host uses
            ' EntityName for the same names.
            If AcadVersion Then
                ObjName = objg.ObjectName
            Else
                ObjName = objg.EntityName
            End If
            Select Case UCase(ObjName)
                Case UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE")
                    polObject = objg
                    objectsarr = polObject.coordinates
                    layer = polObject.Layer
                    k = k + 1
                    ' 3D and 2D polylines give a flat X, Y, Z array, so the vertex count is a
                    ' third of its length: UBound 8 means 9 values and 3 vertices. j steps by 3
                    ' through each triple.
                    lineobj.num = (UBound(objectsarr) + 1) / 3
                    lineobj.closed = objg.closed
                    ReDim Preserve lineobj.points(lineobj.num)
                    ReDim Preserve lineobj.Bulges(lineobj.num)
                    klast = 0

                    For j = 0 To UBound(objectsarr) Step 3                                 ' Loop until out of points
                        sbulges = polObject.GetBulge(klast)
                        lineobj.Bulges(klast + 1) = sbulges
                        klast = klast + 1
                        lineobj.points(klast).X = objectsarr(j)
                        lineobj.points(klast).Y = objectsarr(j + 1)
                        lineobj.points(klast).z = MyCsng(objectsarr(j + 2))
                    Next j
                Case UCase("ACDBLINE")
                    num = num + 1
                    polObject = objg
                    layer = polObject.Layer
                    k = k + 1
                    lineobj.num = 2
                    SPpoint2 = objg.startpoint
                    ReDim Preserve lineobj.points(2)
                    ReDim Preserve lineobj.Bulges(2)

                    lineobj.points(1).X = SPpoint2(0)
                    lineobj.points(1).Y = SPpoint2(1)
                    lineobj.points(1).z = MyCsng(SPpoint2(2))

                    SPpoint2 = objg.endpoint
                    lineobj.points(2).X = SPpoint2(0)
                    lineobj.points(2).Y = SPpoint2(1)
                    lineobj.points(2).z = MyCsng(SPpoint2(2))
                ' As on the Bricscad path, lightweight polylines give X, Y pairs, the vertex count
                ' is half the array length, and Z is left unset.
                Case UCase("ACDBPOLYLINE"), UCase("ACDBLIGHTWEIGHTPOLYLINE")
                    polObject = objg
                    objectsarr = polObject.coordinates
                    layer = polObject.Layer
                    k = k + 1
                    lineobj.num = (UBound(objectsarr) + 1) / 2
                    lineobj.closed = objg.closed
                    ReDim Preserve lineobj.points(lineobj.num)
                    ReDim Preserve lineobj.Bulges(lineobj.num)
                    klast = 0

                    For j = 0 To UBound(objectsarr) Step 2                                ' Loop until out of points
                        sbulges = polObject.GetBulge(klast)
                        lineobj.Bulges(klast + 1) = sbulges
                        klast = klast + 1
                        lineobj.points(klast).X = objectsarr(j)
                        lineobj.points(klast).Y = objectsarr(j + 1)
                    Next j
                Case UCase("acdbarc")
                    SPpoint2 = objg.center

                    ArcObj.ain = objg.StartAngle
                    ArcObj.aout = objg.EndAngle
                    ArcObj.xc = SPpoint2(0)
                    ArcObj.yc = SPpoint2(1)
                    ArcObj.r = objg.radius

                Case UCase("acdbcircle")
                    ' Here the circle center comes back as an array, while the Bricscad path reads
                    ' center.X and center.Y.
                    SPpoint2 = objg.center

                    ArcObj.ain = 0
                    ArcObj.aout = 2 * Math.PI
                    ArcObj.xc = SPpoint2(0)
                    ArcObj.yc = SPpoint2(1)
                    ArcObj.r = objg.radius
                Case Else
                    MsgBox(convertstring("Select polyline or arc only", param.lang), vbOKOnly, AppVerName)
                    lineobj.points = Nothing
                    lineobj.num = 0
                    RoadUtil.Activate()
            End Select
            ' The same Escape test and progress-bar cleanup as on the Bricscad path, applied after
            ' the shared extraction.
            If GetAsyncKeyState(Keys.Escape) < 0 Then
                HorzSegmentSelectold = "exit"
                printstatus("<Cancel>", -1)
                Cursor.Current = Cursors.Default
                ew.ProgressBar.Value = 100
                ProgressBarFinish()
                Exit Function
            End If
        End If
        listselection.ListIndex = 0
out:    Exit Function


er:
        ' This handler is reached only from the setup steps. Error -2147352567 cancels when Escape
        ' is active and is otherwise skipped, error 91 is skipped, and any other error leaves
        ' through out with no return value set.
        Select Case Err.Number
            Case -2147352567
                ' Nonzero means Escape is held down or was pressed since the last poll.
                If GetAsyncKeyState(Keys.Escape) <> 0 Then
                    HorzSegmentSelectold = "exit"
                    printstatus("<Cancel>", -1)
                    Cursor.Current = Cursors.Default
                    Exit Function
                End If
                ' The failing statement is skipped.
                Resume Next
            Case 91
                Resume Next
            Case Else
                GoTo out
        End Select
    End Function

End Module
