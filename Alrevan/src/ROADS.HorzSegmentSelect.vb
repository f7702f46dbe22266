' Prompts the user to pick one drawing entity for a horizontal alignment and copies its geometry
' into the caller's structures. The code branches three ways by host, BricscadVersion, AcadVersion
' or neither, because each host picks entities and names entity types differently. The entity type
' is checked against FilterName, and a rejected pick loops back to the prompt. An accepted entity
' is stored in ObjectsDel(ObjIndex). Lines and polylines then fill lineobj with 1-based points and
' bulges, while arcs and circles fill ArcObj. Pressing Escape returns "exit"; any other path
' leaves the return value unassigned.
Partial Module ROADS



    ''' <summary>
    ''' lineobj, ArcObj and ObjLength are outputs, and grCode and grVal are rebuilt from FilterName.
    ''' Callers should test for "exit" and then read lineobj.num: it is zero after an unsupported
    ''' type, and lineobj is left alone when an arc or circle is picked.
    ''' </summary>
    Function HorzSegmentSelect(ByRef msg As String, ByRef lineobj As RoadEXTRAC.Rline,
                               ByRef ArcObj As RoadCenterLine.arcs, ByRef p1 As Object, ByRef grCode() As Short,
                               ByRef grVal() As Object, ByRef FilterName As String, ByRef ObjIndex As Short,
                               Optional ByRef PointOnly As Boolean = False, Optional ByRef ObjLength As Single = 0) As String
        'Get One Segment From Horzizontal Alignment Based On Filter Name
        Dim n As Object
        Dim i As Object
        Dim obj, ss As Object
        Dim GeneralParam As GeneralParameters.Parameters
        Dim Point1 As IntelliCAD.Point
        Dim obj1, pt1, i2, [Variant], EntityFound, counter As Object
        Dim result As String
        Dim velev, vbul As Object
        Dim Code As Object
        Dim indx2 As Object
        Dim RLayer As String
        Dim tmp As String
        Dim prtpoint(2) As Double


        On Error GoTo errH

        ' The parameters are read first because GeneralParam.lang translates the "Select polyline
        ' or arc only" message further down.
        Call GlobalParams.generalParam.readparameters(GeneralParam)
        ' The filter arrays must be built before selection, because the AutoCAD and IntelliCAD
        ' pick calls pass grCode and grVal. The Bricscad GetEntity call does not take them, so on
        ' Bricscad only the type checks below restrict the pick.
        Call HorzArrangeFilter(grCode, grVal, FilterName)

        ' The active selection set is cleared so that entities from an earlier call are not mixed
        ' into this pick.
        If BricscadVersion = True Then
            somefunc.ACAD_GetActiveSelectionSet(ss)
            ss.Clear()
            icadDoc.Utility.InitializeUserInput(CShort(128))
        Else
            somefunc.ACAD_GetActiveSelectionSet(obj)
            obj.Clear()
        End If

        ' When PointOnly is set, an Escape already pressed cancels the call before any prompt
        ' appears.
        If PointOnly = True Then
            On Error Resume Next
            If GetAsyncKeyState(Keys.Escape) Then
                HorzSegmentSelect = "exit"
                Call printstatus("<Cancel>", -1)
                Cursor.Current = Cursors.Default
                Exit Function
            End If
        End If
        ' From here on, errors resume at the next line instead of jumping to errH. A failed pick
        ' therefore leaves obj1 unset, and the error-91 checks below catch that case.
        On Error Resume Next
' A pick of the wrong type jumps back here, so the prompt repeats until an accepted entity is
' picked or Escape is pressed.
nextobj:
        If BricscadVersion = True Then
            icadDoc.Utility.GetEntity(obj1, Point1, msg)
        ElseIf AcadVersion Then

            ' On AutoCAD the message is shown through GetKeyword, and then SelectOnScreen applies
            ' the filter codes built above.
            result = acadapp.ActiveDocument.Utility.GetKeyword(vbCrLf & msg)
            If somefunc.ACAD_GetActiveSelectionSet(EntityFound) Then
                EntityFound.Clear()
            End If
            EntityFound.SelectOnScreen(grCode, grVal)

            ' Only the first entity in the selection set is used; any other picked entities are
            ' ignored.
            obj1 = EntityFound.item(0)
        Else
            Call somefunc.ACAD_GetActiveSelectionSet(ss)
            ss.Clear()
            Err.Clear()
            acadapp.ActiveDocument.Utility.InitializeUserInput(128, msg)
            ' GetPoint returns a Variant holding three coordinates. They are copied into the
            ' Double array prtpoint, which is then passed to SelectAtPoint together with the
            ' filter.
            [Variant] = acadapp.ActiveDocument.Utility.GetPoint(, msg)
            For i = 0 To 2
                prtpoint(i) = [Variant](i)
            Next i
            ss.SelectAtPoint(prtpoint, grCode, grVal)
            n = ss.count - 1
            ' The first entity found at the picked point becomes the candidate.
            obj1 = ss(0)
        End If


        ' Any nonzero key state counts as Escape here. The later checks use "< 0", which only
        ' fires while the key is held down.
        If GetAsyncKeyState(Keys.Escape) Then
            HorzSegmentSelect = "exit"
            Call printstatus("<Cancel>", -1)
            Cursor.Current = Cursors.Default
            Exit Function
        End If

        ' Each filter accepts a different set of types. "alignment" takes lines, polylines and
        ' arcs, "line" drops arcs, and "arc" takes arcs and circles. Any other FilterName skips
        ' validation completely.
        Select Case FilterName
            Case "alignment"
                On Error Resume Next
                Err.Clear()
                If BricscadVersion Then
                    Code = UCase(obj1.EntityName)
                    Select Case Code
                        ' Bricscad reports names both with and without the AcDb prefix. The inner
                        ' Select then picks Length for straight entities and ArcLength for arcs.
                        Case UCase("line"), UCase("3DPOLYLINE"), UCase("2DPOLYLINE"), UCase("POLYLINE"), UCase("LIGHTWEIGHTPOLYLINE"), UCase("3DPOLY"), UCase("2DPOLY"), UCase("arc")
                            ObjectsDel(ObjIndex) = obj1
                            Code = UCase(obj1.EntityName)
                            Select Case Code
                                Case UCase("line"), UCase("3DPOLYLINE"), UCase("2DPOLYLINE"), UCase("POLYLINE"), UCase("LIGHTWEIGHTPOLYLINE"), UCase("3DPOLY"), UCase("2DPOLY")
                                    ObjLength = obj1.Length
                                Case UCase("arc")
                                    ObjLength = obj1.ArcLength
                            End Select
                        Case Else
                            GoTo nextobj
                    End Select
                ElseIf AcadVersion Then
                    ' ObjLength is only written in the "alignment" case on the Bricscad and
                    ' AutoCAD branches. Every other path leaves the caller's value unchanged.
                    Code = UCase(obj1.item(0).EntityName)
                    Select Case Code
                        Case UCase("acdbline"), UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE"), UCase("ACDBPOLYLINE"), UCase("ACDBLIGHTWEIGHTPOLYLINE"), UCase("acdbarc")
                            ObjectsDel(ObjIndex) = obj1
                            Code = UCase(obj1.EntityName)
                            Select Case Code
                                Case UCase("acdbline"), UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE"), UCase("ACDBPOLYLINE"), UCase("ACDBLIGHTWEIGHTPOLYLINE")
                                    ObjLength = obj1.Length
                                Case UCase("acdbarc")
                                    ObjLength = obj1.ArcLength
                            End Select
                        Case Else
                            GoTo nextobj
                    End Select
                Else
                    'intellicad version
                    Code = UCase(obj1.EntityName)
                    Select Case Code
                        Case UCase("acdbline"), UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE"), UCase("ACDBPOLYLINE"), UCase("ACDBLIGHTWEIGHTPOLYLINE"), UCase("acdbarc")
                            ObjectsDel(ObjIndex) = obj1
                        Case Else
                            GoTo nextobj
                    End Select
                End If
                ' If an error 91 was raised while reading the entity above, the user is prompted
                ' to pick again.
                If Err.Number = 91 Then GoTo nextobj
            Case "line"
                On Error Resume Next
                Err.Clear()
                If BricscadVersion Then
                    Code = UCase(obj1.EntityName)
                    Select Case Code
                        Case UCase("AcDbLine"), UCase("AcDb3dPolyline"), UCase("2DPOLYLINE"), UCase("AcDbPolyline"), UCase("LIGHTWEIGHTPOLYLINE"), UCase("3DPOLY"), UCase("2DPOLY")
                            ObjectsDel(ObjIndex) = obj1
                        Case Else
                            GoTo nextobj
                    End Select
                ElseIf AcadVersion Then
                    Code = UCase(obj1.ObjectName)
                    Select Case Code
                        Case UCase("acdbline"), UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE"), UCase("ACDBPOLYLINE"), UCase("ACDBLIGHTWEIGHTPOLYLINE")
                            ObjectsDel(ObjIndex) = obj1
                        Case Else
                            GoTo nextobj
                    End Select
                Else
                    'intellicad version
                    Code = UCase(obj1.EntityName)
                    Select Case Code
                        Case UCase("acdbline"), UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE"), UCase("ACDBPOLYLINE"), UCase("ACDBLIGHTWEIGHTPOLYLINE")
                            ObjectsDel(ObjIndex) = obj1
                        Case Else
                            GoTo nextobj
                    End Select
                End If
                If Err.Number = 91 Then GoTo nextobj
            Case "arc"
                On Error Resume Next
                Err.Clear()
                If BricscadVersion Then
                    Code = UCase(obj1.EntityName)
                    Select Case Code
                        ' Circles pass the arc filter, and they are later stored as a full turn in
                        ' ArcObj.
                        Case UCase("AcDbArc"), UCase("AcDbCircle")
                            ObjectsDel(ObjIndex) = obj1
                        Case Else
                            GoTo nextobj
                    End Select
                Else
                    If AcadVersion Then
                        ' AutoCAD exposes the type through ObjectName, while the other hosts use
                        ' EntityName.
                        tmp = obj1.ObjectName
                    Else
                        tmp = obj1.EntityName
                    End If
                    Select Case UCase(tmp)
                        Case UCase("acdbarc"), UCase("acdbcircle")
                            ObjectsDel(ObjIndex) = obj1

                        Case Else
                            GoTo nextobj
                    End Select
                End If
                If Err.Number = 91 Then GoTo nextobj
        End Select


        ' Geometry is now extracted from the accepted entity. The type is read again for each
        ' host, so tmp here is overwritten before it is used.
        tmp = UCase(obj1.EntityName)
        If BricscadVersion = True Then
            Code = UCase(obj1.EntityName)
            Select Case Code
                ' Bricscad heavy polylines expose coordinates as a 1-based collection of point
                ' objects. GetBulge is 0-based, so the bulge of vertex k goes into Bulges(k+1),
                ' next to points(k+1). For example, three vertices give num = 3, points(1..3) and
                ' Bulges(1..3).
                Case UCase("3DPOLYLINE"), UCase("2DPOLYLINE"), UCase("3DPOLY"), UCase("2DPOLY")
                    obj = obj1
                    velev = obj.coordinates
                    RLayer = obj.Layer
                    counter = counter + 1
                    lineobj.num = obj.coordinates.count
                    lineobj.closed = obj1.closed
                    ' ReDim Preserve sizes the arrays to num, and slot 0 is never written, which
                    ' keeps the 1-based layout.
                    ReDim Preserve lineobj.points(lineobj.num)
                    ReDim Preserve lineobj.Bulges(lineobj.num)
                    indx2 = 0
                    For i2 = 1 To obj.coordinates.count
                        vbul = obj.GetBulge(indx2)
                        lineobj.Bulges(indx2 + 1) = vbul
                        indx2 = indx2 + 1
                        lineobj.points(indx2).X = obj.coordinates(i2).X
                        lineobj.points(indx2).Y = obj.coordinates(i2).Y
                        lineobj.points(indx2).Z = MyCsng(obj.coordinates(i2).Z)
                    Next i2
                ' A line is stored as two points. Bulges is resized to 2 but not written, so any
                ' earlier entries up to index 2 keep their values.
                Case UCase("AcDbLine")
                    obj = obj1
                    RLayer = obj.Layer
                    counter = counter + 1
                    lineobj.num = 2
                    pt1 = obj1.startpoint
                    ReDim Preserve lineobj.points(2)
                    ReDim Preserve lineobj.Bulges(2)
                    lineobj.points(1).X = pt1(0)
                    lineobj.points(1).Y = pt1(1)
                    lineobj.points(1).Z = MyCsng(pt1(2))
                    pt1 = obj1.endpoint
                    lineobj.points(2).X = pt1(0)
                    lineobj.points(2).Y = pt1(1)
                    lineobj.points(2).Z = MyCsng(pt1(2))
                Case UCase("AcDbPolyline"), UCase("ACDBLIGHTWEIGHTPOLYLINE")
                    obj = obj1
                    velev = obj.coordinates
                    RLayer = obj.Layer
                    counter = counter + 1

                    ' A lightweight polyline's coordinates are a flat X,Y array. For example, four
                    ' vertices give 8 values, UBound 7 and num = (7+1)/2 = 4. Z is not set in this
                    ' case.
                    lineobj.num = (UBound(velev) + 1) / 2
                    lineobj.closed = obj1.closed
                    ReDim Preserve lineobj.points(lineobj.num)
                    ReDim Preserve lineobj.Bulges(lineobj.num)
                    indx2 = 0
                    For i2 = 0 To UBound(velev) Step 2
                        vbul = obj.GetBulge(indx2)
                        lineobj.Bulges(indx2 + 1) = vbul
                        indx2 = indx2 + 1
                        lineobj.points(indx2).X = velev(i2)
                        lineobj.points(indx2).Y = velev(i2 + 1)
                    Next i2
                ' An arc fills only ArcObj, with its centre, radius and start and end angles as
                ' the host reports them.
                Case UCase("acdbarc")
                    pt1 = obj1.center
                    ArcObj.ain = obj1.StartAngle
                    ArcObj.aout = obj1.EndAngle
                    ArcObj.xc = pt1(0)
                    ArcObj.yc = pt1(1)
                    ArcObj.r = obj1.Radius
                ' A circle is stored as a full sweep from 0 to 2π. Its centre is read through .X
                ' and .Y here, whereas an arc's centre is read as an array.
                Case UCase("circle")
                    ArcObj.ain = 0
                    ArcObj.aout = 2 * Math.PI
                    ArcObj.xc = obj1.center.X
                    ArcObj.yc = obj1.center.Y
                    ArcObj.r = obj1.Radius
                ' For unsupported types the user is warned, and the points are erased with num set
                ' to 0 so the caller receives an empty polyline. RoadUtil is then activated again.
                Case Else
                    MsgBox(convertstring("Select polyline or arc only", GeneralParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    Erase lineobj.points
                    lineobj.num = 0
                    RoadUtil.Activate()
            End Select
            ' A held Escape after extraction cancels the call. It also completes the progress bar
            ' through ProgressBarFinish.
            If GetAsyncKeyState(Keys.Escape) < 0 Then
                HorzSegmentSelect = "exit"
                Call printstatus("<Cancel>", -1)
                Cursor.Current = Cursors.Default
                ew.ProgressBar.Value = 100
                Call ProgressBarFinish()
                Exit Function
            End If


        Else
            If AcadVersion Then
                tmp = obj1.ObjectName
            Else
                tmp = obj1.EntityName
            End If
            Select Case UCase(tmp)
                Case UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE")
                    obj = obj1
                    velev = obj.coordinates
                    RLayer = obj.Layer
                    counter = counter + 1

                    ' Heavy polylines on AutoCAD and IntelliCAD give a flat X,Y,Z array, so each
                    ' vertex takes three slots. For example, three vertices give UBound 8 and num
                    ' = (8+1)/3 = 3, with Z read from every third value.
                    lineobj.num = (UBound(velev) + 1) / 3
                    lineobj.closed = obj1.closed
                    ReDim Preserve lineobj.points(lineobj.num)
                    ReDim Preserve lineobj.Bulges(lineobj.num)
                    indx2 = 0
                    For i2 = 0 To UBound(velev) Step 3
                        vbul = obj.GetBulge(indx2)
                        lineobj.Bulges(indx2 + 1) = vbul
                        indx2 = indx2 + 1
                        lineobj.points(indx2).X = velev(i2)
                        lineobj.points(indx2).Y = velev(i2 + 1)
                        lineobj.points(indx2).Z = MyCsng(velev(i2 + 2))
                    Next i2
                Case UCase("ACDBLINE")
                    obj = obj1
                    RLayer = obj.Layer
                    counter = counter + 1
                    lineobj.num = 2
                    pt1 = obj1.startpoint
                    ReDim Preserve lineobj.points(2)
                    ReDim Preserve lineobj.Bulges(2)
                    lineobj.points(1).X = pt1(0)
                    lineobj.points(1).Y = pt1(1)
                    lineobj.points(1).Z = MyCsng(pt1(2))
                    pt1 = obj1.endpoint
                    lineobj.points(2).X = pt1(0)
                    lineobj.points(2).Y = pt1(1)
                    lineobj.points(2).Z = MyCsng(pt1(2))
                Case UCase("ACDBPOLYLINE"), UCase("ACDBLIGHTWEIGHTPOLYLINE")
                    obj = obj1
                    velev = obj.coordinates
                    RLayer = obj.Layer
                    counter = counter + 1
                    ' Lightweight polylines on these hosts use the same X,Y pairing as the
                    ' Bricscad case above.
                    lineobj.num = (UBound(velev) + 1) / 2
                    lineobj.closed = obj1.closed
                    ReDim Preserve lineobj.points(lineobj.num)
                    ReDim Preserve lineobj.Bulges(lineobj.num)
                    indx2 = 0
                    For i2 = 0 To UBound(velev) Step 2
                        vbul = obj.GetBulge(indx2)
                        lineobj.Bulges(indx2 + 1) = vbul
                        indx2 = indx2 + 1
                        lineobj.points(indx2).X = velev(i2)
                        lineobj.points(indx2).Y = velev(i2 + 1)
                    Next i2
                Case UCase("acdbarc")
                    pt1 = obj1.center
                    ArcObj.ain = obj1.StartAngle
                    ArcObj.aout = obj1.EndAngle
                    ArcObj.xc = pt1(0)
                    ArcObj.yc = pt1(1)
                    ArcObj.r = obj1.Radius
                ' Here the circle centre is read as an array, unlike the Bricscad circle case.
                Case UCase("acdbcircle")
                    pt1 = obj1.center
                    ArcObj.ain = 0
                    ArcObj.aout = 2 * Math.PI
                    ArcObj.xc = pt1(0)
                    ArcObj.yc = pt1(1)
                    ArcObj.r = obj1.Radius
                Case Else
                    MsgBox(convertstring("Select polyline or arc only", GeneralParam.lang), MsgBoxStyle.OkOnly, AppVerName)
                    Erase lineobj.points
                    lineobj.num = 0
                    RoadUtil.Activate()
            End Select
            If GetAsyncKeyState(Keys.Escape) < 0 Then
                HorzSegmentSelect = "exit"
                Call printstatus("<Cancel>", -1)
                Cursor.Current = Cursors.Default
                ew.ProgressBar.Value = 100
                Call ProgressBarFinish()
                Exit Function
            End If
        End If
        ' On a normal finish the function returns without assigning a result, which is how callers
        ' tell success from "exit".
        Exit Function
errH:
        ' errH only receives errors raised before On Error Resume Next takes over, that is, while
        ' the parameters are read and the selection set is cleared.
        Select Case Err.Number
            ' For this error code, a pressed Escape turns into a cancel; otherwise execution
            ' continues with the next statement.
            Case -2147352567
                If GetAsyncKeyState(Keys.Escape) <> 0 Then
                    HorzSegmentSelect = "exit"
                    Call printstatus("<Cancel>", -1)
                    Cursor.Current = Cursors.Default
                    Exit Function
                Else
                    Resume Next
                End If
            ' Error 91 is also skipped, and execution resumes at the following line.
            Case 91
                Resume Next
        End Select
    End Function

End Module
