' Rebuilds the topography or design coordinate list with the drawing position and rotation of each
' point's name label and elevation label, and turns picked entities into list entries. For each
' listed point, Filter_Text_Standard_Mode selects text near the point on the matching names and
' elevation layers. It writes one fixed-width line per point to a project file, then reloads the
' list from that file. Filter_Text1 reads one entity's insertion point, resolves a name and
' height, and appends them to CurTDlist. Both use the module-level ii: the first sets it to 1 as
' the filter size, and the second increments it on each call.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Alrevan.GlobalEnums
Imports Alrevan.GlobalFunctions
Imports Alrevan.GlobalStringFunctions

Partial Module GeneralFiltering

    Public Sub Filter_Text_Standard_Mode(currentSurfaceType As SurfacesType)

        Dim dd As Object
        Dim namcodDescStr2 As String
        Dim namcod_list As String

        Dim faktiko As Object
        Dim xx As Double
        Dim yy As Double
        Dim rotation_text As Double
        Dim dtext_rotation, dposx, dposy As Double
        Dim x As Object
        Dim lineText As String
        Dim q1, i1, v As Object
        Dim pickset0, pickset As Object

        Dim idx As Object
        Dim namcod_filter As Object

        Dim pCara As GeneralParameters.Parameters

        Dim fileName As String
        Dim SSout(2) As Double
        Dim SSin(2) As Double
        Dim CoordA, CoordB As Object
        Dim entType As Short()
        Dim entData() As Object
        Dim windowMin(2) As Double
        Dim windowMax(2) As Double

        On Error GoTo L0
        GlobalParams.generalParam.readparameters(pCara)

        Dim distncode As Single

        ' Search distance passed to MakeWindowByPointAndDist to build the square window around
        ' each point.
        distncode = 3

        SSin(0) = 0
        SSin(1) = 0
        SSin(2) = 0
        SSout(0) = 0
        SSout(1) = 0
        SSout(2) = 0

        ' CoordA and CoordB are the window corners passed to Select; only X and Y are overwritten
        ' per point, so Z stays 0.
        CoordA = CopyArray(SSin)
        CoordB = CopyArray(SSout)

        ' The surface type picks both the output extension and the list; any other value leaves dd
        ' as Nothing, so the first access to it fails into L0.
        Select Case currentSurfaceType
            Case SurfacesType.Topography
                fileName = ".tco2"
                dd = surfaceFrm.CoorListTopo
            Case SurfacesType.Design
                fileName = ".dco2"
                dd = surfaceFrm.CoorListDesign
        End Select

        ' Channel 1 is closed first in case it is still open, and the file is then overwritten
        ' from scratch.
        FileClose(1)
        FileOpen(1, project & fileName, OpenMode.Output)
        For x = 0 To dd.items.count - 1
            If dd.Items(x).Text <> "" Then
                Call coor_find(dd.Items(x))
                ' The point list is indexed with the same x as the list row, so both must stay
                ' aligned row for row.
                lineText = "" : StrFromTDPoint(If(currentSurfaceType = SurfacesType.Design, Dpontslist, Tpontslist)(x), lineText)

                Call MakeWindowByPointAndDist(findX, findY, distncode, windowMin, windowMax)
                ' These are reset for every point, so values found for the previous point never
                ' carry over.
                xx = 0 : yy = 0 : dtext_rotation = 0
                dposx = 0 : dposy = 0 : rotation_text = 0

                ' Pass 1 looks for the name label on the names layer, and pass 2 looks for the
                ' elevation label on the elevation layer.
                For v = 1 To 2  'find also height
                    If currentSurfaceType = SurfacesType.Topography Then
                        If v = 1 Then
                            namcodDescStr2 = layersNamesGlobal(LayersName("Topopointsnames"))
                        Else
                            namcodDescStr2 = layersNamesGlobal(LayersName("Topopointsele"))
                        End If
                    Else
                        If v = 1 Then
                            namcodDescStr2 = layersNamesGlobal(LayersName("Designpointsnames"))
                        Else
                            namcodDescStr2 = layersNamesGlobal(LayersName("Designpointsele"))
                        End If
                    End If

                    'prepare filters------------------------------------------------------------------
                    ii = 1
                    ' With ii = 1 the arrays hold five entries, indices 0 to 4: <or, <and, the
                    ' layer name (group code 8), and>, or>. Group code -4 marks these conditional
                    ' operators, so only entities on that one layer are selected.
                    ReDim entData(ii * 3 + 1)
                    ReDim entType(ii * 3 + 1)
                    entType(0) = -4
                    entData(0) = "<or"
                    idx = 1

                    For i1 = 1 To ii * 3 Step 3
                        entType(i1) = -4
                        entData(i1) = "<and"
                        entType(i1 + 1) = 8
                        entData(i1 + 1) = namcodDescStr2
                        idx = idx + 1
                        entType(i1 + 2) = -4
                        entData(i1 + 2) = "and>"
                    Next

                    entType(ii * 3 + 1) = -4
                    entData(ii * 3 + 1) = "or>"
                    'prepare filters------------------------------------------------------------------
                    On Error Resume Next
                    Err.Clear()
                    If BricscadVersion Then
                        ACAD_GetActiveSelectionSet(pickset0)
                        namcod_filter = CopyArray(entType)
                        CoordA(0) = windowMin(0) : CoordA(1) = windowMin(1)
                        CoordB(0) = windowMax(0) : CoordB(1) = windowMax(1)
                        pickset0.Clear()
                        ' Mode 1 is a crossing selection, so text lying only partly inside the
                        ' window is also picked.
                        pickset0.Select(1, CoordA, CoordB, namcod_filter, entData)
                    Else
                        ACAD_GetActiveSelectionSet(pickset)
                        CoordA(0) = windowMin(0) : CoordA(1) = windowMin(1)
                        CoordB(0) = windowMax(0) : CoordB(1) = windowMax(1)
                        pickset.Clear()
                        pickset.Select(1, CoordA, CoordB, entType, entData)
                    End If
                    On Error GoTo L0


                    ' Whichever branch ran, the set examined below is the document's active
                    ' selection set.
                    pickset = acadApp.ActiveDocument.ActiveSelectionSet
                    If v = 1 Then 'attributes
                        For q1 = 0 To pickset.count - 1
                            Select Case UCase(pickset(q1).EntityName) 'insertionpoint
                                Case UCase("ACDBtext")
                                    ' Because of Exit For, only the first text that equals the
                                    ' point name is used.
                                    If pickset(q1).TextString = findn Then
                                        faktiko = pickset(q1).insertionPoint
                                        dtext_rotation = CDbl(pickset(q1).Rotation)
                                        ' Converts radians to whole degrees; for example, 1.5708
                                        ' gives 90.0002, which rounds to 90.
                                        dtext_rotation = System.Math.Round(dtext_rotation * 180 / 3.14159265359, 0)
                                        ' The first insertion coordinate goes into yy and the
                                        ' second into xx, and the output line writes yy before xx.
                                        yy = System.Math.Round(faktiko(0), 3)
                                        xx = System.Math.Round(faktiko(1), 3)
                                        Exit For
                                    End If
                            End Select
                        Next
                    Else ' height
                        ' Elevation labels are searched only when Tpoformat is 1; otherwise dposx,
                        ' dposy and rotation_text stay 0.
                        Select Case pCara.Tpoformat
                            Case 1
                                For q1 = 0 To pickset.count - 1
                                    Select Case UCase(pickset(q1).EntityName) 'insertionpoint
                                        Case UCase("ACDBtext")
                                            If pCara.Tpba = 0 Then
                                                namcod_list = CStr(pickset(q1).TextString)
                                            Else
                                                ' When Tpba is not 0, the first and last characters
                                                ' are dropped, so "(12.50)" becomes "12.50" before
                                                ' the numeric test.
                                                namcod_list = Mid(CStr(pickset(q1).TextString), 2, Len(pickset(q1).TextString) - 2)
                                            End If
                                            If IsNumeric(namcod_list) Then
                                                ' The comparison is made as Single, so "12.50"
                                                ' matches a height of 12.5.
                                                If CSng(namcod_list) = CSng(findh) Then
                                                    faktiko = pickset(q1).insertionPoint
                                                    dposy = System.Math.Round(faktiko(0), 3)
                                                    dposx = System.Math.Round(faktiko(1), 3)
                                                    rotation_text = CDbl(pickset(q1).Rotation)
                                                    rotation_text = System.Math.Round(rotation_text * 180 / 3.14159265359, 0)
                                                    Exit For
                                                End If
                                            End If
                                    End Select
                                Next
                        End Select
                    End If
                Next
                ' The position and rotation values are reset per point, so a label that is not
                ' found is written as zeros.
                Dim str0 As String
                ' The fixed columns are yy at 3–14, xx at 15–26, name rotation at 27–30, dposy at
                ' 31–42, dposx at 43–54 and elevation rotation at 55–58. The Mid statement cuts
                ' each value to its width and never lengthens str0.
                str0 = Space(60)
                Mid(str0, 1) = "| "
                Mid(str0, 3, 12) = yy
                Mid(str0, 15, 12) = xx
                Mid(str0, 27, 4) = dtext_rotation
                Mid(str0, 31, 12) = dposy
                Mid(str0, 43, 12) = dposx
                Mid(str0, 55, 4) = rotation_text
                Dim str1 As String
                str1 = Space(120)
                Mid(str1, 1) = lineText
                ' str0 is written from column 60 onward, overwriting any part of lineText beyond
                ' 59 characters.
                Mid(str1, 60) = str0
                PrintLine(1, str1)
            End If
        Next
        FileClose(1)
        ' The list is rebuilt from the file just written, with a blank row at the top and another
        ' at the bottom.
        dd.Items.Clear()
        dd.Items.Add("")

        FileOpen(1, project & fileName, OpenMode.Input)

        Do Until EOF(1)
            lineText = LineInput(1)
            dd.Items.Add(lineText)
        Loop
        dd.Items.Add("")
        FileClose(1)

        Exit Sub
' The error is discarded and the file is closed, but the list is not reloaded from the file.
L0:     Err.Clear()
        FileClose(1)

    End Sub
    Public Function Filter_Text1(objEntity As Object, count As Integer)

        Try
            Dim cod1, code2 As String

            cod1 = Space(80)
            code2 = Space(10)
            ' This is the module-level counter that Filter_Text_Standard_Mode resets to 1 for its
            ' filter size.
            ii = ii + 1
            ' The count is the fallback name, used when FindPointName returns an empty string.
            Dim tt As String = CStr(count)
            Dim prcoor(2) As Double '3 elem 3 coord
            ArrayCopy(objEntity.insertionPoint, prcoor)
            code2 = FindPointName(prcoor)
            If code2 <> "" Then
                tt = code2
            End If
            Dim cc As String = Nothing
            ' A Z of exactly -5000 leaves cc as Nothing; any other Z becomes the height text.
            If prcoor(2) <> -5000 Then
                cc = makeC(prcoor(2))
            End If
            ' When chkHeightsSt is 1, FindPointsHeight replaces the Z-based height.
            If chkHeightsSt = 1 Then
                cc = FindPointsHeight(prcoor)
            End If
            ' An exception anywhere above is swallowed by the Catch, so in that case nothing is
            ' added to CurTDlist.
            MyTopo.AddItemtoTDlist(tt, makeC(prcoor(0)), makeC(prcoor(1)), cc, "", CurTDlist)
        Catch ex As Exception

        End Try
    End Function

End Module
