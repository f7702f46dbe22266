' Collects survey points from CAD drawing entities into the module's point lists, supporting both
' a Bricscad host and an AutoCAD-style host through the shared BricscadVersion and AcadVersion
' flags. ScanBlocksInDrawing selects entities with a layer filter, walks the selection while
' driving ew.ProgressBar, and hands each rotated block reference to FindUpdateCoorLine.
' Filter_Circle, Filter_Circle1 and Filter_Insertion each turn one entity or filtered item into a
' row of CurTDlist, optionally replacing the numeric code with FindPointName. InsideWin and
' IsPointInList are point tests against the WinPoint1/WinPoint2 window and the TempCoord array.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices

Partial Module GeneralFiltering

    ''' <summary>
    ''' Scan blocks in drawing to find and add them to points list
    ''' </summary>
    ''' <param name="Coorlist">the Coorlist variable</param>
    ''' <param name="sender">the index of requested filtering 
    ''' 1=levels filtering , 2=hight filtering ...., 5= blocks filtering </param>
    Sub ScanBlocksInDrawing(ByRef Coorlist As Object, ByRef sender As Short)

        Dim ObjSsetDocu As Object, ObjSsetDocuA As Object

        Dim usercoordi As Object, oldusercoordi As Object
        Dim FilterType() As Short, FilterData() As Object
        Dim curCoordi(2) As Double, oldCoordi(2) As Double

        Dim layername(6) As String
        Dim filterlayernumber As Short

        Dim rotvalue As Double, curPoint(2) As Double
        Dim generalParams As GeneralParameters.Parameters


        ' Fills the local parameter structure from the global settings before any drawing access.
        GlobalParams.generalParam.readparameters(generalParams)

        On Error GoTo EXIT_SUB
        curCoordi(0) = 0
        curCoordi(1) = 0
        curCoordi(2) = 0
        oldCoordi(0) = 0
        oldCoordi(1) = 0
        oldCoordi(2) = 0
        ' Both corners of the selection window are the origin; they are passed to Select as the
        ' two point arguments.
        usercoordi = VB6.CopyArray(curCoordi)
        oldusercoordi = VB6.CopyArray(oldCoordi)

        ' Only sender values 1 and 2 set layer names; for any other value every slot stays unset.
        Select Case sender
            Case 1 ' Levels filteing
                layername(1) = "CIVIL"
                layername(2) = "CIVIL-Z"
                layername(3) = "CIVIL-DRAW"
                layername(4) = "CIVIL-NAME"
                layername(5) = "CIVIL-NONAME"
                layername(6) = "CIVIL-TEXT"
            Case 2 ' Hight filteing
                layername(1) = "DESIGN-CIVIL"
                layername(2) = "DESIGN-CIVIL-Z"
                layername(3) = "DESIGN-CIVIL-DRAW"
                layername(4) = "DESIGN-CIVIL-NAME"
                layername(5) = "DESIGN-CIVIL-NONAME"
                layername(6) = "DESIGN-CIVIL-TEXT"
        End Select

        filterlayernumber = 1
        ' With filterlayernumber = 1 the arrays run 0..4: "<or", "<and", layer, "and>", "or>".
        ' Only layername(1), CIVIL or DESIGN-CIVIL, reaches the filter; slots 2 to 6 would be used
        ' only if filterlayernumber were raised.
        ReDim FilterData(filterlayernumber * 3 + 1)
        ReDim FilterType(filterlayernumber * 3 + 1)
        FilterType(0) = -4 : FilterData(0) = "<or"
        Dim jjj As Object
        Dim j As Short

        j = 1
        For jjj = 1 To filterlayernumber * 3 Step 3
            'the layer filtering term
            FilterType(jjj) = -4 : FilterData(jjj) = "<and"
            ' Group code 8 matches the entity's layer name, and group code -4 marks the grouping
            ' operators around it.
            FilterType(jjj + 1) = 8 : FilterData(jjj + 1) = layername(j)
            j = j + 1
            FilterType(jjj + 2) = -4 : FilterData(jjj + 2) = "and>"
        Next jjj
        FilterType(filterlayernumber * 3 + 1) = -4 : FilterData(filterlayernumber * 3 + 1) = "or>"
        ' create a selectionset base on  filter

        On Error Resume Next
        ' From here On Error Resume Next is in force, so later failures are skipped line by line
        ' and no longer jump to EXIT_SUB.
        Err.Clear()

        If BricscadVersion = True Then
            Call ACAD_GetActiveSelectionSet(ObjSsetDocu)
            ObjSsetDocu.Clear()
            ' The two hosts take different numeric selection modes; both use the same filter
            ' arrays.
            ObjSsetDocu.Select(11S, usercoordi, oldusercoordi, FilterType, FilterData)
        Else
            Call ACAD_GetActiveSelectionSet(ObjSsetDocuA)
            ObjSsetDocuA.Clear()
            ObjSsetDocuA.Select(5, usercoordi, oldusercoordi, FilterType, FilterData)
        End If

        ' select those objects  by filters
        If BricscadVersion = False Then  'ok
            ObjSsetDocuA = acadapp.ActiveDocument.ActiveSelectionSet
        End If

        ' ObjSsetDocuA is set to the active selection set on every host, so the Clear at the end
        ' always has an object to work on.
        ObjSsetDocuA = acadapp.ActiveDocument.ActiveSelectionSet
        Dim ii As Integer, kk As Integer
        If BricscadVersion = True Then
            ' Bricscad collections are walked 1..count, hence ii = count + 1 with a loop to ii -
            ' 1; the other host is walked 0..count-1.
            ii = ObjSsetDocu.count + 1 : kk = 1
        Else
            ii = ObjSsetDocuA.count : kk = 0
        End If

        ew.ProgressBar.Visible = True
        ew.ProgressBar.Value = 0
        Dim rate As Short

        If ii > 0 Then
            Dim objj As Object

            For jjj = kk To ii - 1 Step 1
                ' Progress is the fraction of items visited, e.g. item 50 of 200 gives Int(100 *
                ' 0.25) = 25. On the zero-based host the last item reaches 99, not 100.
                If BricscadVersion = True Then objj = jjj / ObjSsetDocu.count Else objj = jjj / ObjSsetDocuA.count
                rate = CShort(Int(100 * objj))
                ew.ProgressBar.Value = rate

                Select Case BricscadVersion
                    Case True
                        ' The entity name is compared in upper case, so any capitalisation of
                        ' AcDbBlockReference matches.
                        If UCase(ObjSsetDocu.Item(jjj).EntityName) = UCase("ACDBblockREFERENCE") Then
                            ' Blocks with zero rotation are skipped; only rotated blocks pass
                            ' their angle and insertion point to FindUpdateCoorLine, which updates
                            ' Coorlist.
                            If ObjSsetDocu.Item(jjj).Rotation <> 0 Then
                                rotvalue = ObjSsetDocu.Item(jjj).Rotation
                                curPoint = ObjSsetDocu.Item(jjj).insertionPoint
                                Call FindUpdateCoorLine(Coorlist, rotvalue, curPoint)
                            End If
                        End If

                    Case Else
                        If UCase(ObjSsetDocuA(jjj).EntityName) = UCase("ACDBblockREFERENCE") Then
                            If ObjSsetDocuA(jjj).Rotation <> 0 Then
                                rotvalue = ObjSsetDocuA(jjj).Rotation
                                curPoint = ObjSsetDocuA(jjj).insertionPoint
                                Call FindUpdateCoorLine(Coorlist, rotvalue, curPoint)
                            End If
                        End If
                End Select
            Next
        End If
        ObjSsetDocuA.Clear() : ObjSsetDocuA = Nothing


        ' Change the parameters if total number of points are large(15000 points)
        If TotalPoints > 15000 Then Call ChangeParameters()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ProgressBarFinish()
        Exit Sub

EXIT_SUB:
        ' Whatever the error, the cursor and progress bar are reset before leaving.
        If Err.Number = -2145320949 Then On Error Resume Next : Err.Clear()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ProgressBarFinish()
    End Sub

    ''' <summary>
    '''  Zoom extens to entire drawing
    ''' </summary> 
    Private Sub Zoom_Extens()
        On Error GoTo EXIT_SUB

        Dim acadactivedoca As Object
        ' Picks the zoom call for the host: the AutoCAD application object, the ICAD active
        ' document's viewport (also stored in the shared icadDoc), or the active viewport of
        ' acadapp.
        If AcadVersion = True Then
            acadapp.ZoomExtents()
        ElseIf BricscadVersion = True Then
            icadDoc = ICAD.ActiveDocument : icadDoc.ActiveViewport.ZoomExtents()
        Else
            acadactivedoca = acadapp.ActiveDocument.ActiveViewport
            acadactivedoca.ZoomExtents()
        End If
        If Err.Number Then
            If AcadVersion = True Then
                acadapp.ZoomExtents()
            ElseIf BricscadVersion = True Then
                icadDoc = ICAD.ActiveDocument : icadDoc.ActiveViewport.ZoomExtents()
            Else
                acadactivedoca = acadapp.ActiveDocument.ActiveViewport
                acadactivedoca.ZoomExtents()
            End If
        End If

EXIT_SUB:
    End Sub
    ''' <summary>
    ''' Is the point inside the winpoint1 and 2
    ''' </summary>
    ''' <param name="curX"></param>
    ''' <param name="curY"></param>
    ''' <returns></returns>
    Function InsideWin(ByRef curX As Double, ByRef curY As Double) As Boolean
        On Error GoTo EXIT_FUNC

        ' The window corners may come in either order, so each axis tests against the larger and
        ' smaller corner. Bounds are inclusive: with WinPoint1 = (10, 5) and WinPoint2 = (0, 0), x
        ' = 3 stays inside because 3 > 10 and 3 < 0 are both false.
        If WinPoint1(0) > WinPoint2(0) Then
            If curX > WinPoint1(0) Or curX < WinPoint2(0) Then Return False
        Else
            If curX < WinPoint1(0) Or curX > WinPoint2(0) Then Return False
        End If
        If WinPoint1(1) > WinPoint2(1) Then
            If curY > WinPoint1(1) Or curY < WinPoint2(1) Then Return False
        Else
            If curY < WinPoint1(1) Or curY > WinPoint2(1) Then Return False
        End If
        Return True

EXIT_FUNC:
        ' Any error during the test counts as outside.
        Return False
    End Function
    Function IsPointInList(ByVal point As Object) As Boolean
        On Error GoTo EXIT_FUNC
        Dim qq, i As Single
        ' The loop starts at 1, so TempCoord(0) is never compared.
        qq = UBound(TempCoord)
        For i = 1 To qq
            Dim count As Short
            count = 0
            ' Coordinates are compared after makeC conversion, so they must match the stored X, Y
            ' and H exactly in that form; all three must agree for a hit.
            If makeC(point(0)) = TempCoord(i).X Then count = count + 1
            If makeC(point(1)) = TempCoord(i).Y Then count = count + 1
            If makeC(point(2)) = TempCoord(i).H Then count = count + 1
            If count = 3 Then Return True
        Next
        Return False
EXIT_FUNC:
    End Function
    ''' <summary>
    ''' point filtering
    ''' </summary>
    ''' <param name="objEntity"></param>
    ''' <param name="count"></param>
    ''' <returns>the entity</returns>
    Public Function Filter_Circle1(ByVal objEntity As Object, ByVal count As Integer) As Object
        Dim i As Object
        On Error GoTo EXIT_FUNC

        Dim Pointcodes As String
        Dim matrix(2) As Double
        ' The numeric count becomes the default point code.
        Pointcodes = count

        If BricscadVersion = True Then
            ' Bricscad exposes the center as an object with X, Y and z properties; the other host
            ' returns an array that is copied whole.
            matrix(0) = objEntity.center.X
            matrix(1) = objEntity.center.Y
            matrix(2) = objEntity.center.z
        Else
            ArrayCopy(objEntity.center, matrix)
        End If

        If chkNamesSt = 1 Then
            ' Only a setting of exactly 1 replaces the code, and the looked-up name is used even
            ' when empty.
            Pointcodes = FindPointName(matrix)
        End If
        Call AddItemtoTDlist(Pointcodes, makeC(matrix(0)), makeC(matrix(1)), makeC(matrix(2)), "", CurTDlist)

EXIT_FUNC:
    End Function
    ''' <summary>
    ''' point filtering
    ''' </summary>
    ''' <param name="filteringItemData">the filtereddata</param>
    ''' <param name="count">the index</param>
    Public Sub Filter_Circle(filteringItemData As GlobalStructures.FilteringData, ByVal count As Integer)

        Try

            Dim Pointcodes As String
            Pointcodes = count

            Dim matrix(2) As Double

            ' The item's PointsCoordinates is copied into the three-element matrix before naming
            ' and adding.
            ArrayCopy(filteringItemData.PointsCoordinates, matrix)

            If chkNamesSt = 1 Then Pointcodes = FindPointName(matrix)

            Call AddItemtoTDlist(Pointcodes, makeC(matrix(0)), makeC(matrix(1)), makeC(matrix(2)), "", CurTDlist)

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' added for block filtering
    ''' </summary>
    ''' <param name="filteringItemData"></param>
    ''' <param name="index">the index</param>
    Public Sub Filter_Insertion(filteringItemData As GlobalStructures.FilteringData, ByVal index As Integer)
        ' Increments the module-level ii once per call, before the Try, so it counts even items
        ' that later fail.
        ii = ii + 1
        Dim curHt As String
        Try
            Dim pointCode As String = index.ToString()

            ' Unlike Filter_Circle, any nonzero setting triggers the lookup, and an empty name
            ' keeps the numeric index.
            If chkNamesSt <> 0 Then
                Dim pname As String = FindPointName(filteringItemData.PointsCoordinates)
                If pname <> "" Then pointCode = pname
            End If

            ' A Z of -5000 leaves curHt unset instead of converting it.
            If filteringItemData.PointsCoordinates(2) <> -5000 Then curHt = makeC(filteringItemData.PointsCoordinates(2))

            ' When heights are enabled, FindPointsHeight overrides any height taken from Z.
            If chkHeightsSt = 1 Then curHt = FindPointsHeight(filteringItemData.PointsCoordinates)

            AddItemtoTDlist(pointCode, makeC(filteringItemData.PointsCoordinates(0)), makeC(filteringItemData.PointsCoordinates(1)), curHt, "", CurTDlist)

            ' Reached only if AddItemtoTDlist did not throw, so TotalPoints counts points actually
            ' added.
            TotalPoints = TotalPoints + 1

        Catch ex As Exception
        End Try

    End Sub
End Module
