' Checks, edits and shifts the topography and design coordinate lists, and stores
' coordinate-system offsets in the project database. Check_Coordinates drives validation.
' Fill_CoordinatesFromList copies one list's usable points into the shared arr_CheckCoords and
' arr_CoorIndex arrays. Then either Check_Coords_Avg stops at the first point far from the
' centroid or from the height mean, or Check_All_Coords_Avg flags every such point for the "<Fr.>"
' prefix. Fill must run before either check because both read only those shared arrays, and
' problems travel back through Coor_Err_Descreption and Coor_Err_Linenum to Mark_CoordinateInList
' and CoorMsg. TD_dH and ConvertToNewCoordSystem change heights or X/Y through the coor_find
' globals, while GetCoordSystems and SetCoordSystems read and rewrite the CoordSystem table as
' 1-based arrays.
Option Strict Off
Option Explicit On

Imports DAO

Module TcoorDcoorFunctions
    ''' <summary>
    ''' Compact copy of the usable points of one list (names not empty and not starting with "/"),
    ''' refilled by each Fill_CoordinatesFromList call and read by both average checks.
    ''' </summary>
    Private arr_CheckCoords() As Coordinate
    ''' <summary>
    ''' Parallel to arr_CheckCoords: slot k holds the source-list row that point k came from, so
    ''' error marks and freeze prefixes land on the real row.
    ''' </summary>
    Private arr_CoorIndex() As Integer
    ''' <summary>
    ''' Text of the last problem found by Fill_CoordinatesFromList or Check_Coords_Avg;
    ''' Check_Coordinates clears it first and only prompts the user when it is non-empty.
    ''' </summary>
    Private Coor_Err_Descreption As String
    ''' <summary>
    ''' Source-list row of that problem, passed on to Mark_CoordinateInList.
    ''' </summary>
    Private Coor_Err_Linenum As Single
    Public SecScaleFormsender As Short

    ''' <summary>
    ''' Adds an entered height offset to points of the topography list (senderflag 0) or the design
    ''' list (senderflag 1). With the block box checked every selected row is shifted, otherwise
    ''' only the first selected one. Each change is written to the row, pushed into the matching
    ''' point list and recorded for undo between an opening entry of kind 3 and a closing one of
    ''' kind 4.
    ''' </summary>
    Public Sub TD_dH(ByRef mylist As System.Windows.Forms.ListView, ByRef myblock As System.Windows.Forms.CheckBox, ByRef senderflag As Short)
        'Purpose: Add dH to all points in topolist
        '************************************************************************************
        Dim i As Object
        Dim st As String
        Dim myark As System.Windows.Forms.ListViewItem
        On Error GoTo getout

        Dim dh As String
        Dim p As GeneralParameters.Parameters
        Dim items As List(Of TDpoints)

        generalParam.readparameters(p)

        dh = InputBox("Enter dH:", "Add dH to all data/current block")
        Dim newdh As Single
        newdh = CSng(PortVal(dh))

        ' A value that PortVal turns into zero ends the sub before any undo group is opened or any
        ' row is touched.
        If newdh = 0 Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The undo group is opened and the point list chosen before any row changes, so every
        ' per-row undo entry below falls inside it.
        Select Case senderflag
            Case 0
                addtundo(3, 0)
                items = Tpontslist
            Case 1
                adddundo(3, 0)
                items = Dpontslist
        End Select

        If myblock.CheckState = Windows.Forms.CheckState.Checked Then
            'add dh to all points in topo place in current block
            '************************************************************************************
            For i = 0 To mylist.Items.Count - 1
                If mylist.Items.Item(i).Selected = True Then
                    myark = mylist.Items.Item(i)
                    coor_find(myark)
                    ' A height of -5000 from coor_find marks a point without height, so such rows
                    ' keep no height instead of receiving dH.
                    If findh <> -5000.0# Then
                        findh = findh + newdh
                        ' Column 3 holds the height text; e.g. height 12.40 with dH -0.25 is
                        ' written back as makeC(12.15).
                        myark.SubItems(3).Text = makeC(findh)
                        'update data in list of tcoor/dcoor
                        '*************************************************************************************
                        MyTopo.updateRowToTDlist(mylist.Items(i), items, i)
                        'draw point in autocad
                        '*********************************************************************
                        MakeCoorlistLine(mylist.Items.Item(i), st)
                        ' The kind-0 undo entry stores the row index together with the line string
                        ' built from the updated row, and the cil flag of the matching point-names
                        ' layer is set.
                        Select Case senderflag
                            Case 0
                                addtundo(0, i, st)
                                cil(LayersName("Topopointsnames")) = True
                            Case 1
                                adddundo(0, i, st)
                                cil(LayersName("Designpointsnames")) = True
                        End Select
                    End If
                End If
            Next
        Else
            ' With nothing selected no row is shifted.
            If mylist.SelectedIndices.Count > 0 Then i = mylist.SelectedIndices.Item(0) Else i = -1
            ' i is -1 when nothing is selected, so this branch then changes nothing but the
            ' closing undo entry below is still written.
            If i > -1 Then
                myark = mylist.Items.Item(i)
                coor_find(myark)
                If findh <> -5000.0# Then
                    findh = findh + newdh
                    myark.SubItems(3).Text = makeC(findh)
                    'update data in list of tcoor/dcoor
                    '*************************************************************************************
                    MyTopo.updateRowToTDlist(mylist.Items(i), items, i)
                    'draw point in autocad
                    '*********************************************************************
                    MakeCoorlistLine(mylist.Items.Item(i), st)
                    Select Case senderflag
                        Case 0
                            addtundo(0, i, st)
                            cil(LayersName("Topopointsnames")) = True
                        Case 1
                            adddundo(0, i, st)
                            cil(LayersName("Designpointsnames")) = True
                    End Select
                End If
            End If
        End If

        ' Closes the undo group opened at the start, even when no row qualified.
        Select Case senderflag
            Case 0
                addtundo(4, 0, "")
            Case 1
                adddundo(4, 0, "")
        End Select

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        ' Reselects the first selected row; with no selection this raises and control jumps to
        ' getout, after the cursor has already been reset.
        mylist.Items(mylist.SelectedIndices(0)).Selected = True
        Exit Sub
getout:
    End Sub

    ''' <summary>
    ''' Shows ErrString in the shared MessageForm (mode 20) and maps its answer onto MsgBox codes: a
    ''' returned value of 0 gives 6 (Yes), anything else 7 (No). On a runtime error the function
    ''' returns 0, which callers comparing with MsgBoxResult.Yes treat as No.
    ''' </summary>
    Public Function CoorMsg(ByRef ErrString As String) As Short
        Dim mymsg As Short
        Dim mylanguge As Short

        On Error GoTo getout
        gMessageFormFlag = 20
        MessageForm.messagelbl.Text = ErrString
        MessageForm.Text = AppVerName
        MessageForm.ShowDialog()
        mymsg = gMessageFormReturnedValue

        Select Case mymsg
            Case 0
                mylanguge = 6 'return to say yes (6 like the vb function)
            Case Else
                mylanguge = 7 'return to say NO (7 like the vb function)
        End Select

        CoorMsg = mylanguge
        Exit Function
getout:
    End Function

    ''' <summary>
    ''' Validates the topography list, then the design list, and returns False only when the user
    ''' answers No to a reported problem. For each list the points are first copied by
    ''' Fill_CoordinatesFromList; a missing-attribute error there is reported for topography
    ''' regardless of TopoCoorMess, but for design only when TopoCoorMess is not 1. Then, by the
    ''' AutoFreeze setting for that list, either every outlier is prefixed with "&lt;Fr.&gt;" or the
    ''' first outlier is reported, again only when TopoCoorMess is not 1.
    ''' </summary>
    Public Function Check_Coordinates() As Boolean
        'Purpose: check if all T/D coordinates are OK
        'Return value = False if user decided to stop the Contour process
        '*************************************************************************
        On Error GoTo error_Renamed
        Dim Err_Str As String
        Dim Err_Field As Object = ""
        Coor_Err_Descreption = ""
        Coor_Err_Linenum = 0
        Dim mymsg As Short
        Dim i As Object
        Dim FreezeCoords() As Boolean
        Dim NumCoords As Short
        Dim FreezePointCount, DesignFreezeCount As Short
        Dim mystr1, mystr2, mystr3 As String
        Dim p As GeneralParameters.Parameters

        generalParam.readparameters(p)

        'Create Array with all reading in list by order and check with deal reading
        'This array is used when we check coordinates with average
        If Not Fill_CoordinatesFromList(0) Then
            If Coor_Err_Descreption <> "" Then
                Mark_CoordinateInList(Coor_Err_Linenum, 0)
                mymsg = CoorMsg(Coor_Err_Descreption & " " & convertstring("Do you want to continue?", p.lang))
                If mymsg = MsgBoxResult.Yes Then
                    Check_Coordinates = True
                Else
                    Check_Coordinates = False
                End If
                Exit Function
            End If
        End If

        If p.AutoFreezeExceptTopoPoints = 1 Then
            'Check coordinates agains average
            NumCoords = UBound(arr_CheckCoords)
            ' FreezeCoords is sized to match arr_CheckCoords, so flag i refers to point i and,
            ' through arr_CoorIndex, to its list row.
            ReDim FreezeCoords(NumCoords)
            Check_All_Coords_Avg(0, FreezeCoords)
            For i = 0 To NumCoords
                If FreezeCoords(i) Then
                    FreezePointCount = FreezePointCount + 1
                    'Put in point name <FR.> and freeze attribute
                    Err_Str = Tpontslist(arr_CoorIndex(i)).name
                    ' Leading spaces are stripped before prefixing, so "  P12" becomes "<Fr.>P12";
                    ' a name already starting with "<Fr.>" is kept, so repeated runs add no second
                    ' prefix.
                    If Left(Err_Str, 5) <> "<Fr.>" Then
                        While Left(Err_Str, 1) = " "
                            Err_Str = Right(Err_Str, Len(Err_Str) - 1)
                        End While
                        Err_Str = "<Fr.>" & Err_Str
                    End If
                    ' The name comes from Tpontslist, but the result is written to the matching
                    ' row of the topography ListView.
                    tcoor.Coorlist.Items.Item(arr_CoorIndex(i)).Text = Err_Str
                End If
            Next
        Else
            'Check coordinates agains average
            If Not Check_Coords_Avg(0) Then
                ' With TopoCoorMess set to 1 an outlier is not reported and checking goes on to
                ' the design list.
                If p.TopoCoorMess <> 1 Then
                    If Coor_Err_Descreption <> "" Then
                        Mark_CoordinateInList(Coor_Err_Linenum, 0)
                        mymsg = CoorMsg(Coor_Err_Descreption & " " & convertstring("Do you want to continue?", p.lang))
                        If mymsg = MsgBoxResult.Yes Then
                            Check_Coordinates = True
                        Else
                            Check_Coordinates = False
                        End If
                        Exit Function
                    End If
                End If
            End If
        End If

        ' Refills the shared arrays with the design list, replacing the topography points used
        ' above.
        If Not Fill_CoordinatesFromList(1) Then
            If p.TopoCoorMess <> 1 Then
                If Coor_Err_Descreption <> "" Then
                    Mark_CoordinateInList(Coor_Err_Linenum, 1)
                    mymsg = CoorMsg(Coor_Err_Descreption & " " & convertstring("Do you want to continue?", p.lang))
                    If mymsg = MsgBoxResult.Yes Then
                        Check_Coordinates = True
                    Else
                        Check_Coordinates = False
                    End If
                    Exit Function
                End If
            End If
        End If

        If p.AutoFreezeExceptDesignPoints = 1 Then
            'Check coordinates agains average
            NumCoords = UBound(arr_CheckCoords)
            ReDim FreezeCoords(NumCoords)
            Check_All_Coords_Avg(1, FreezeCoords)
            For i = 0 To NumCoords
                If FreezeCoords(i) Then
                    DesignFreezeCount = DesignFreezeCount + 1
                    'Put in point name <FR.> and freeze attribute
                    Err_Str = dcoor.Coorlist.Items.Item(arr_CoorIndex(i)).Text
                    If Left(Err_Str, 5) <> "<Fr.>" Then
                        While Left(Err_Str, 1) = " "
                            Err_Str = Right(Err_Str, Len(Err_Str) - 1)
                        End While
                        Err_Str = "<Fr.>" & Err_Str
                    End If
                    ' Unlike the topography branch, the design name is read from the ListView row
                    ' itself before being written back.
                    dcoor.Coorlist.Items.Item(arr_CoorIndex(i)).Text = Err_Str
                End If
            Next
        Else
            'Check coordinates agains average
            If Not Check_Coords_Avg(1) Then
                If p.TopoCoorMess <> 1 Then
                    If Coor_Err_Descreption <> "" Then
                        Mark_CoordinateInList(Coor_Err_Linenum, 1)
                        mymsg = CoorMsg(Coor_Err_Descreption & " " & convertstring("Do you want to continue?", p.lang))
                        If mymsg = MsgBoxResult.Yes Then
                            Check_Coordinates = True
                        Else
                            Check_Coordinates = False
                        End If
                        Exit Function
                    End If
                End If
            End If
        End If

        ' One summary box covers both lists and names only the counts that are above zero.
        If p.AutoFreezeExceptDesignPoints = 1 Or p.AutoFreezeExceptTopoPoints = 1 Then
            If DesignFreezeCount > 0 Or FreezePointCount > 0 Then
                mystr1 = "AlreVan found:" & vbCrLf
                mystr3 = "AlreVan assigned freeze attribute to these coordinates." & vbCrLf & "The coordinates will be disregarded for contour generation."
                If DesignFreezeCount > 0 And FreezePointCount > 0 Then
                    mystr2 = CStr(FreezePointCount) & " topography coordinates out of range." & vbCrLf & CStr(DesignFreezeCount) & " design coordinates out of range." & vbCrLf
                    MsgBox(mystr1 & mystr2 & mystr3, MsgBoxStyle.OkOnly, AppVerName)
                Else
                    If FreezePointCount > 0 Then
                        mystr2 = CStr(FreezePointCount) & " topography coordinates out of range." & vbCrLf
                        MsgBox(mystr1 & mystr2 & mystr3, MsgBoxStyle.OkOnly, AppVerName)
                    Else
                        mystr2 = CStr(DesignFreezeCount) & " design coordinates out of range." & vbCrLf
                        MsgBox(mystr1 & mystr2 & mystr3, MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If
            End If
        End If

        Check_Coordinates = True
        Exit Function
error_Renamed:
        ' Both branches return True, so a runtime error, including a subscript error (number 9),
        ' never reads as the user stopping.
        If Err.Number = 9 Then
            Check_Coordinates = True
        Else
            Check_Coordinates = True
        End If
    End Function

    ''' <summary>
    ''' Selects and scrolls to row Index of the topography list (sender 0) or the design list, turns
    ''' on owner drawing and hands the row to CoorDealBuilder. The Single from Coor_Err_Linenum is
    ''' converted to Integer on the call, and any error is ignored.
    ''' </summary>
    Public Function Mark_CoordinateInList(ByVal Index As Integer, ByVal sender As Short) As Object
        'Purpose: Mark Erroneous coordinate in coorlist
        '******************************************************************************************
        On Error GoTo getout
        Dim mylist As System.Windows.Forms.ListView

        If sender = 0 Then
            mylist = tcoor.Coorlist
        Else
            mylist = dcoor.Coorlist
        End If

        ' Clearing first leaves the problem row as the only selection.
        mylist.SelectedItems.Clear()
        mylist.OwnerDraw = True
        mylist.Items(Index).Focused = True
        mylist.Items(Index).Selected = True
        mylist.EnsureVisible(Index)
        CoorDealBuilder(mylist.Items(Index))
        Exit Function
getout:
    End Function

    ''' <summary>
    ''' Copies each row of Tpontslist (sender 0) or Dpontslist into arr_CheckCoords, skipping empty
    ''' names and names starting with "/", and records each row's position in arr_CoorIndex. Both
    ''' arrays are sized to the full list first and trimmed to the copied count at the end. Returns
    ''' False with the error text and row set when a point lacks an attribute, and False without
    ''' them on a runtime error.
    ''' </summary>
    Public Function Fill_CoordinatesFromList(ByRef sender As Short) As Boolean
        'Purpose: copy coordinates from list to local array
        'Note: arr_CheckCoords. Coorlist and arr_CoorIndex own the same indexes
        '**********************************************************************************
        On Error GoTo getout
        Dim i As Double
        Dim LastIndex As Double
        Dim RecordCount As Double = 0
        Dim errstr As Object
        Dim p As GeneralParameters.Parameters
        Dim Items As List(Of TDpoints)

        generalParam.readparameters(p)

        If sender = 0 Then
            Items = Tpontslist
        Else
            Items = Dpontslist
        End If

        LastIndex = Items.Count - 1
        ReDim arr_CheckCoords(LastIndex)
        ReDim arr_CoorIndex(LastIndex)
        For i = 0 To LastIndex
            If Items(i).name <> "" And Left(Items(i).name, 1) <> _
                 "/" Then
                'Get coordinate of point
                CoorFindFromList(Items(i))
                ' CoorFindFromList leaves the point's values in the findn, findx, findy and findh
                ' globals read here.
                arr_CheckCoords(RecordCount).Name = findn
                arr_CheckCoords(RecordCount).X = findx
                arr_CheckCoords(RecordCount).Y = findy
                arr_CheckCoords(RecordCount).H = findh
                arr_CoorIndex(RecordCount) = i 'save real index in coor.list
                RecordCount = RecordCount + 1

                ' findh -5000 together with findy -5000.555 is the missing-attribute result; the
                ' point has already been stored and counted, and the message gives the 1-based
                ' line, so row 0 reads "Line: 1".
                If findh = -5000 And findy = -5000.555 Then
                    If sender = 0 Then
                        errstr = convertstring("Problem in Topography coordinates", p.lang) & " "
                    Else
                        errstr = convertstring("Problem in Design coordinates", p.lang) & " "
                    End If
                    Coor_Err_Descreption = errstr & convertstring("Line", p.lang) & ": " & i + 1 & vbCrLf & convertstring("Point has a missing attribute", p.lang)
                    Coor_Err_Linenum = i
                    Fill_CoordinatesFromList = False
                    Exit Function
                End If
            End If
        Next
        ' Trims both arrays to the copied count; e.g. five rows with rows 1 and 3 skipped give
        ' three points and arr_CoorIndex {0, 2, 4}. With nothing copied both arrays become empty
        ' and the average checks loop over nothing.
        ReDim Preserve arr_CheckCoords(RecordCount - 1)
        ReDim Preserve arr_CoorIndex(RecordCount - 1)
        Fill_CoordinatesFromList = True
        Exit Function
getout: Fill_CoordinatesFromList = False
    End Function

    ''' <summary>
    ''' Finds the first point, in list order, that lies too far from the rest, sets the error text
    ''' and its real row, and returns False; True means no outlier. The X/Y centroid uses all
    ''' points, while the height mean and mean absolute height deviation use only points whose H is
    ''' not -5000. A point fails when its centroid distance exceeds 8 times the mean distance, or
    ''' its height deviation exceeds 8 times the mean deviation.
    ''' </summary>
    Public Function Check_Coords_Avg(ByRef sender As Short) As Boolean
        Dim i As Object
        Dim errstr As String
        Dim p As GeneralParameters.Parameters
        Dim tempx, tempy As Object
        Dim SumX As Double = 0
        Dim SumY As Double = 0
        Dim HSum As Double = 0
        Dim AvgX, AvgY As Double
        Dim SumCoord As Double
        Dim PointDist As Double
        Dim AvgCoord As Double
        Dim AvgH As Double
        Dim NumValidH As Double
        Dim ThisHDiff As Double
        Dim HTotalDiff As Double
        Dim AvgHVariation As Double
        Dim LastIndex As Double

        On Error GoTo Err_handler

        generalParam.readparameters(p)

        NumValidH = 0
        LastIndex = UBound(arr_CheckCoords)
        'Calculate the point average and the average horizontal distance of all points from that average
        'Also, calculate the average height variance in either direction from the points with height data
        For i = 0 To UBound(arr_CheckCoords)
            SumX = SumX + arr_CheckCoords(i).X
            SumY = SumY + arr_CheckCoords(i).Y
            If arr_CheckCoords(i).H <> -5000.0# Then
                HSum = HSum + arr_CheckCoords(i).H
                NumValidH = NumValidH + 1
            End If
        Next
        ' Position averages divide by the full point count (LastIndex + 1), while the height mean
        ' divides only by the count of points that have a height.
        AvgX = SumX / (LastIndex + 1)
        AvgY = SumY / (LastIndex + 1)
        ' For example, 19 heights of 100 and one of 200 give AvgH = 2100 / 20 = 105.
        AvgH = HSum / (NumValidH)
        SumCoord = 0
        HTotalDiff = 0
        LastIndex = UBound(arr_CheckCoords)
        'Calculate distance of each point from the average to generate an overall average distance,
        'Calculate total height variation
        For i = 0 To LastIndex
            tempx = arr_CheckCoords(i).X
            tempy = arr_CheckCoords(i).Y
            PointDist = dist(tempx, tempy, AvgX, AvgY)
            SumCoord = SumCoord + PointDist
            If arr_CheckCoords(i).H <> -5000.0# Then
                ' Each valid height adds |H - AvgH|; in the example 19 × 5 + 95 = 190, so
                ' AvgHVariation = 190 / 20 = 9.5.
                ThisHDiff = System.Math.Abs(arr_CheckCoords(i).H - AvgH)
                HTotalDiff = HTotalDiff + ThisHDiff
            End If
        Next
        'Calculate average distance from point average
        AvgCoord = SumCoord / (LastIndex + 1)
        'Calculate average height variation from average
        AvgHVariation = HTotalDiff / NumValidH
        'Freeze a listed point that is more than 8 times the average vertical or horizontal distance
        'from the point average
        For i = 0 To LastIndex
            tempx = arr_CheckCoords(i).X
            tempy = arr_CheckCoords(i).Y
            PointDist = dist(tempx, tempy, AvgX, AvgY)

            ' The horizontal test comes first, so a point failing both tests is reported as too
            ' far.
            If PointDist > 8 * AvgCoord Then
                If sender = 0 Then
                    errstr = convertstring("Problem in Topography coordinate:", p.lang) & " "
                Else
                    errstr = convertstring("Problem in Design coordinate:", p.lang) & " "
                End If
                Coor_Err_Descreption = errstr & arr_CheckCoords(i).Name & vbCrLf & convertstring("Point is too far.", p.lang)
                ' Coor_Err_Linenum gets the list row from arr_CoorIndex, not the compact slot i.
                Coor_Err_Linenum = arr_CoorIndex(i)
                Check_Coords_Avg = False
                Exit Function
            End If
            'Accommodate variation in points' vertical heights instead of just a 10m difference
            If arr_CheckCoords(i).H <> -5000.0# Then
                ThisHDiff = System.Math.Abs(arr_CheckCoords(i).H - AvgH)
                ' In the example 8 × 9.5 = 76 and the point at 200 deviates by 95, so it is
                ' reported; if all heights are equal both sides are 0 and nothing fails.
                If ThisHDiff > 8 * AvgHVariation Then
                    If sender = 0 Then
                        errstr = convertstring("Problem in Topography coordinate:", p.lang) & " "
                    Else
                        errstr = convertstring("Problem in Design coordinate:", p.lang) & " "
                    End If
                    Coor_Err_Descreption = errstr & arr_CheckCoords(i).Name & vbCrLf & convertstring("Height diffrenece is too big", p.lang)
                    Coor_Err_Linenum = arr_CoorIndex(i)
                    Check_Coords_Avg = False
                    Exit Function
                End If
            End If
        Next
        Check_Coords_Avg = True
        Exit Function

Err_handler:
        ' After a runtime error the check passes only if no height had been summed yet; otherwise
        ' it fails, keeping whatever error text was already set.
        If HSum = 0 Then
            Check_Coords_Avg = True
        Else
            Check_Coords_Avg = False
        End If

    End Function

    ''' <summary>
    ''' Uses the same statistics and thresholds as Check_Coords_Avg, but instead of stopping at the
    ''' first outlier it sets FreezeCoords(i) for each point failing the distance or height test,
    ''' and sets no error text. Entries are only ever set to True here, so the caller passes a
    ''' freshly sized array covering UBound(arr_CheckCoords).
    ''' </summary>
    Public Sub Check_All_Coords_Avg(ByRef sender As Short, ByRef FreezeCoords() As Boolean)
        Dim i As Object
        Dim p As GeneralParameters.Parameters
        Dim tempx, tempy As Object
        Dim SumX As Double = 0
        Dim SumY As Double = 0
        Dim HSum As Double = 0
        Dim AvgX, AvgY As Double
        Dim SumCoord As Double
        Dim PointDist As Double
        Dim AvgCoord As Double
        Dim AvgH As Double
        Dim NumValidH As Double
        Dim ThisHDiff As Double
        Dim HTotalDiff As Double
        Dim AvgHVariation As Double
        Dim LastIndex As Double

        On Error GoTo Err_handler

        generalParam.readparameters(p)

        NumValidH = 0
        LastIndex = UBound(arr_CheckCoords)
        'Calculate the point average and the average horizontal distance of all points from that average
        'Also, calculate the average height variance in either direction from the points with height data
        For i = 0 To UBound(arr_CheckCoords)
            SumX = SumX + arr_CheckCoords(i).X
            SumY = SumY + arr_CheckCoords(i).Y
            If arr_CheckCoords(i).H <> -5000.0# Then
                HSum = HSum + arr_CheckCoords(i).H
                NumValidH = NumValidH + 1
            End If
        Next
        AvgX = SumX / (LastIndex + 1)
        AvgY = SumY / (LastIndex + 1)
        AvgH = HSum / (NumValidH)
        SumCoord = 0
        HTotalDiff = 0
        LastIndex = UBound(arr_CheckCoords)
        'Calculate distance of each point from the average to generate an overall average distance,
        'Calculate total height variation
        For i = 0 To LastIndex
            tempx = arr_CheckCoords(i).X
            tempy = arr_CheckCoords(i).Y
            PointDist = dist(tempx, tempy, AvgX, AvgY)
            SumCoord = SumCoord + PointDist
            If arr_CheckCoords(i).H <> -5000.0# Then
                ThisHDiff = System.Math.Abs(arr_CheckCoords(i).H - AvgH)
                HTotalDiff = HTotalDiff + ThisHDiff
            End If
        Next
        'Calculate average distance from point average
        AvgCoord = SumCoord / (LastIndex + 1)
        'Calculate average height variation from average
        AvgHVariation = HTotalDiff / NumValidH
        'Freeze a listed point that is more than 8 times the average vertical or horizontal distance
        'from the point average
        For i = 0 To LastIndex
            tempx = arr_CheckCoords(i).X
            tempy = arr_CheckCoords(i).Y
            PointDist = dist(tempx, tempy, AvgX, AvgY)

            ' Both tests run for every point, so failing either one flags it, and nothing returns
            ' early.
            If PointDist > 8 * AvgCoord Then
                FreezeCoords(i) = True
            End If
            'Accommodate variation in points' vertical heights instead of just a 10m difference
            If arr_CheckCoords(i).H <> -5000.0# Then
                ThisHDiff = System.Math.Abs(arr_CheckCoords(i).H - AvgH)
                If ThisHDiff > 8 * AvgHVariation Then
                    FreezeCoords(i) = True
                End If
            End If
        Next
        Exit Sub

' On a runtime error the flags set so far are kept and the caller proceeds with them.
Err_handler:
        If HSum = 0 Then
        Else
        End If
    End Sub

    ''' <summary>
    ''' Reads the CoordSystem table of the project's .prj database, ordered by indexput, into
    ''' 1-based arrays: slot 0 stays unused and num receives the row count. With an empty table, num
    ''' and the arrays are left as passed. Any error resumes at closeAll, which closes the
    ''' recordset, database and workspace while ignoring further errors.
    ''' </summary>
    Public Sub GetCoordSystems(ByRef Names() As String, ByRef X() As Double, ByRef Y() As Double, ByRef num As Short)
        On Error GoTo error_Renamed
        Dim i As Short
        Dim myws As DAO.Workspace
        Dim mydb As DAO.Database
        Dim myrec As DAO.Recordset

        myws = DAODBEngine_definst.Workspaces(0)
        mydb = myws.OpenDatabase(project & ".prj")
        myrec = mydb.OpenRecordset("select * from CoordSystem order by indexput")

        If myrec.RecordCount > 0 Then
            ' DAO's RecordCount on a non-table recordset counts only records visited so far, so
            ' MoveLast comes before the count sizes the arrays, and MoveFirst returns to the
            ' start.
            myrec.MoveLast()
            num = myrec.RecordCount
            ReDim Names(num)
            ReDim X(num)
            ReDim Y(num)
            myrec.MoveFirst()
            For i = 1 To myrec.RecordCount
                Names(i) = myrec.Fields("sysname").Value
                X(i) = CDbl(myrec.Fields("dx").Value)
                Y(i) = CDbl(myrec.Fields("dy").Value)
                myrec.MoveNext()
            Next i
        End If
        myrec.Close()
        myrec = Nothing
        mydb.Close()
        myws.Close()
        mydb = Nothing
        myws = Nothing

        Exit Sub
error_Renamed:
        ' Resume clears the error state so closeAll can run under its own error handling.
        Resume closeAll
closeAll:
        On Error Resume Next
        myrec.Close()
        mydb.Close()
        myws.Close()
    End Sub

    ''' <summary>
    ''' Replaces the CoordSystem table with entries 1 to num of the 1-based arrays, writing each
    ''' position as INDEXPUT so GetCoordSystems reads them back in the same order. Entries with an
    ''' empty name are skipped but keep their number; e.g. with Names(2) empty, rows are written
    ''' with INDEXPUT 1 and 3. A num of 0 leaves the table untouched.
    ''' </summary>
    Public Sub SetCoordSystems(ByRef Names() As String, ByRef X() As Double, ByRef Y() As Double, ByRef num As Short)
        On Error GoTo error_Renamed
        Dim i As Short
        Dim myws As DAO.Workspace
        Dim mydb As DAO.Database
        Dim myrec As DAO.Recordset

        If num = 0 Then
            Exit Sub
        End If
        myws = DAODBEngine_definst.Workspaces(0)
        mydb = myws.OpenDatabase(project & ".prj")
        myrec = mydb.OpenRecordset("select * from CoordSystem order by indexput")

        If myrec.RecordCount > 0 Then
            ' Existing rows are deleted before adding, so the table afterwards holds only what is
            ' passed here.
            mydb.Execute("delete * from CoordSystem")
        End If

        ' dbOpenTable opens a table-type recordset, on which AddNew and Update append the rows.
        myrec = mydb.OpenRecordset("CoordSystem", RecordsetTypeEnum.dbOpenTable)
        For i = 1 To num
            If Names(i) <> "" Then
                myrec.AddNew()
                myrec.Fields("sysname").Value = Names(i)
                If IsNumeric(X(i)) Then
                    myrec.Fields("dx").Value = X(i)
                End If
                If IsNumeric(Y(i)) Then
                    myrec.Fields("dy").Value = Y(i)
                End If
                myrec.Fields("INDEXPUT").Value = i
                myrec.Update()
            End If
        Next i
        myrec.Close()
        myrec = Nothing

        mydb.Close()
        myws.Close()
        mydb = Nothing
        myws = Nothing

        Exit Sub
error_Renamed:
        On Error Resume Next
    End Sub

    ''' <summary>
    ''' Shifts X by dx and Y by dy for every row with non-empty text, keeping the height. coor_find
    ''' loads the row into the find globals, MakePointstr is given the shifted values and the row
    ''' text, and the item is stored back at its index; e.g. X 1000 with dx 250 becomes makeC(1250).
    ''' Any error ends the loop silently, leaving earlier rows shifted.
    ''' </summary>
    Public Sub ConvertToNewCoordSystem(ByRef mylist As System.Windows.Forms.ListView, ByRef dx As Double, ByRef dy As Double)

        On Error GoTo getout

        Dim ark As System.Windows.Forms.ListViewItem
        Dim i As Short

        For i = 0 To mylist.Items.Count - 1
            ark = mylist.Items(i)
            If ark.Text <> "" Then
                coor_find(ark)
                findx = findx + dx
                findy = findy + dy
                MakePointstr(findn, makeC(findx), makeC(findy), makeC(findh), ark.Text, gCOD)
                mylist.Items(i) = ark
            End If
        Next
        ' Sets the cil flag for the topography point-names layer once after all rows, as TD_dH
        ' does for each changed row.
        cil(LayersName("Topopointsnames")) = True
        Exit Sub

getout:
    End Sub
End Module
