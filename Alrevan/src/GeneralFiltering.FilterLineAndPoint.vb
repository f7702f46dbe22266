' Turns drawing entities into numbered survey points in MyTopo's current TD list. The line filters
' take endpoints or vertices and name each one with the running counter ii. They skip points that
' IsPointInList already reports, optionally keep only those InsideWin accepts, and copy each added
' point into TempCoord at TempCount. The point filters choose a height from the Z value or from
' FindPointsHeight. Every routine works on module-level state such as ii, TotalPoints, TempCount,
' Break, ByWindow and CurTDlist, so results build up across calls.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Collections.Generic

Partial Module GeneralFiltering

    ''' <summary>
    ''' When Break is 1 the whole line goes to Filter_Lines_Breaklines2 instead. Any runtime error
    ''' jumps to Gamo_Line.
    ''' </summary>
    Public Function FilterLineBricscad(ByVal objEntity) As Object
        'KODIKAS MALON ELEGXWS
        On Error GoTo Gamo_Line
        '1
        If Break = 1 Then
            Filter_Lines_Breaklines2(objEntity)
            Exit Function
        End If
        Dim X() As Double
        ReDim X(2)
        Dim ss As String
        GlobalFunctions.ArrayCopy(objEntity.startpoint, X)
        ' ii and TotalPoints advance before the duplicate and window checks, so a skipped point
        ' still uses up a name. For example, if ii is 10 and the start point is already listed,
        ' the end point is added as 12.
        ii = ii + 1
        TotalPoints = TotalPoints + 1
        ss = CStr(ii)
        If IsPointInList(X) = False Then
            ' With ByWindow False every new point is kept. With ByWindow True, only points whose X
            ' and Y pass InsideWin are kept.
            If ByWindow = False Or (ByWindow = True And InsideWin(X(0), X(1)) = True) Then
                MyTopo.AddItemtoTDlist(ss, makeC(X(0)), makeC(X(1)), makeC(X(2)), "", CurTDlist)
                ' TempCoord needs a free slot at TempCount, and it is filled in step with each TD
                ' list entry.
                TempCoord(TempCount).X = makeC(X(0))
                TempCoord(TempCount).Y = makeC(X(1))
                TempCoord(TempCount).h = makeC(X(2))
                TempCount = TempCount + 1
            End If
        End If
        '2
        GlobalFunctions.ArrayCopy(objEntity.endpoint, X)
        ii = ii + 1
        TotalPoints = TotalPoints + 1
        ss = CStr(ii)
        If IsPointInList(X) = False Then
            If ByWindow = False Or (ByWindow = True And InsideWin(X(0), X(1)) = True) Then
                MyTopo.AddItemtoTDlist(ss, makeC(X(0)), makeC(X(1)), makeC(X(2)), "", CurTDlist)
                TempCoord(TempCount).X = makeC(X(0))
                TempCoord(TempCount).Y = makeC(X(1))
                TempCoord(TempCount).h = makeC(X(2))
                TempCount = TempCount + 1
            End If
        End If

' Reached on normal fall-through and on any error, so a failure at the end point leaves an already
' added start point in place.
Gamo_Line:
    End Function
    ''' <summary>
    ''' Exceptions anywhere are caught and ignored, so points added before a failure stay in the
    ''' list. One example is PointsCoordinates holding fewer values than Array.Copy needs.
    ''' </summary>
    Private Sub FilterLine(ByVal filteringItemData As GlobalStructures.FilteringData)
        Dim X(2) As Double
        Dim ss As String
        Dim br As Short
        Dim r As Integer
        Try
            If Break = 1 Then
                Filter_Lines_Breaklines(filteringItemData)
                Exit Sub
            End If
            br = 0
            r = 0
            ' Reads three consecutive X, Y, Z triplets. br takes the values 0, 3 and 6 while r
            ' counts 1, 2, 3, and the loop stops once r passes 2.
            Do
                Array.Copy(filteringItemData.PointsCoordinates, br, X, 0, 3)
                ii = ii + 1
                TotalPoints = TotalPoints + 1
                ss = CStr(ii)
                If IsPointInList(X) = False Then
                    If ByWindow = False Or (ByWindow = True And InsideWin(X(0), X(1)) = True) Then
                        MyTopo.AddItemtoTDlist(ss, makeC(X(0)), makeC(X(1)), makeC(X(2)), "", CurTDlist)
                        TempCoord(TempCount).X = makeC(X(0))
                        TempCoord(TempCount).Y = makeC(X(1))
                        TempCoord(TempCount).h = makeC(X(2))
                        TempCount = TempCount + 1
                    End If
                End If
                br = br + 3
                r = r + 1
            Loop Until r > 2

            'Τελευταίο σημείο της καμπύλης
            X = filteringItemData.PointsCoordinates
            ii = ii + 1
            TotalPoints = TotalPoints + 1
            ss = CStr(ii)
            If IsPointInList(X) = False Then
                If ByWindow = False Or (ByWindow = True And InsideWin(X(0), X(1)) = True) Then
                    MyTopo.AddItemtoTDlist(ss, makeC(X(0)), makeC(X(1)), makeC(X(2)), "", CurTDlist)
                    TempCoord(TempCount).X = makeC(X(0))
                    TempCoord(TempCount).Y = makeC(X(1))
                    TempCoord(TempCount).h = makeC(X(2))
                    TempCount = TempCount + 1
                End If
            End If
            'Ελεγχος αν ειναι κλειστή
            ii = ii + 1
            TotalPoints = TotalPoints + 1
            ss = CStr(ii)
            If IsPointInList(X) = False Then
                If ByWindow = False Or (ByWindow = True And InsideWin(X(0), X(1)) = True) Then
                    MyTopo.AddItemtoTDlist(ss, makeC(X(0)), makeC(X(1)), makeC(X(2)), "", CurTDlist)
                    TempCoord(TempCount).X = makeC(X(0))
                    TempCoord(TempCount).Y = makeC(X(1))
                    TempCoord(TempCount).h = makeC(X(2))
                    TempCount = TempCount + 1
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Public Function FindScanPlaneName(ByVal indx As Short) As String
        On Error GoTo GAMO
        Dim CountCoor As Short
        Dim TempCoor() As Double
        ' Builds a flat outline array with three slots per vertex. Only X and Y are copied, taken
        ' from Coorx and Coory starting at index 1.
        ReDim TempCoor(deplanes(CInt(indx)).numberofcoor * 3 - 1)
        Dim temp As Short
        Dim temp2 As Short
        temp = 1
        ' For example, numberofcoor 4 gives 12 slots and temp2 9, so the slots at 0, 3, 6 and 9
        ' receive vertices 1 to 4.
        temp2 = CShort((deplanes(CInt(indx)).numberofcoor - 1) * 3)
        For CountCoor = 0 To temp2 Step 3
            TempCoor(CountCoor) = deplanes(CInt(indx)).Coorx(temp)
            TempCoor(CountCoor + 1) = deplanes(CInt(indx)).Coory(temp)
            temp = temp + 1
        Next CountCoor

        ' The first KlonesArr entry for which SelectPoint returns False gives its Name to the
        ' plane. If no entry qualifies or an error occurs, the name is left unchanged.
        For CountCoor = 0 To UBound(KlonesArr)
            If SelectPoint(KlonesArr(CountCoor).DesignX, KlonesArr(CountCoor).DesignY, TempCoor) = False Then
                deplanes(CInt(indx)).Name = KlonesArr(CountCoor).Name
                Exit For
            End If

        Next
GAMO:
    End Function
    ''' <summary>
    ''' Counts the point in ii but not in TotalPoints. It adds the point without the duplicate,
    ''' window or TempCoord steps.
    ''' </summary>
    Public Sub Filter_Point(ByVal filteringItemData As GlobalStructures.FilteringData, ByVal count As Integer)
        Dim ss As String
        ii = ii + 1
        ' count is the default name. When chkNamesSt is 1, FindPointName supplies the name
        ' instead.
        ss = count
        Dim X As String
        Try
            If chkNamesSt = 1 Then
                ss = FindPointName(filteringItemData.PointsCoordinates)
            End If
            ' The height is chosen in order. First comes the makeC form of Z when Z is not -5000.
            ' FindPointsHeight then overrides it when chkHeightsSt is 1, and if neither applies X
            ' stays Nothing.
            If filteringItemData.PointsCoordinates(2) <> -5000 Then
                X = makeC(filteringItemData.PointsCoordinates(2))
            End If
            If chkHeightsSt = 1 Then
                X = FindPointsHeight(filteringItemData.PointsCoordinates)
            End If
            MyTopo.AddItemtoTDlist(ss, makeC(filteringItemData.PointsCoordinates(0)), makeC(filteringItemData.PointsCoordinates(1)), X, "", CurTDlist)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the entity's coordinates property and names the point only by count, leaving ii
    ''' unchanged. An error before the add jumps to Gamo_POINT and adds nothing.
    ''' </summary>
    Public Function Filter_Point1(ByVal objEntity As Object, ByVal count As Integer) As Object
        'KODIKAS MALON ELEGXWS
        On Error GoTo Gamo_POINT
        Dim ss As String
        Dim X2() As Double
        Dim X As String
        ReDim X2(2)
        ss = CStr(count)
        GlobalFunctions.ArrayCopy(objEntity.coordinates, X2)
        If X2(2) <> -5000 Then
            X = makeC(X2(2))
        End If
        If chkHeightsSt = 1 Then
            X = FindPointsHeight(X2)
        End If
        MyTopo.AddItemtoTDlist(ss, makeC(X2(0)), makeC(X2(1)), X, "", CurTDlist)
Gamo_POINT:
    End Function
End Module
