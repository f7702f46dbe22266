' Turns one drawing entity into a named point and adds it to the current list through
' MyTopo.AddItemtoTDlist. It also computes two window corners around a coordinate.
' Filter_Insertion1 takes the name from a running counter, a NAME attribute or a lookup at the
' entity's bounding-box centre, and the coordinates from its insertion point. It reads and updates
' shared module state: ii, TotalPoints, chkNamesSt, chkHeightsSt, BricscadVersion and CurTDlist.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module GeneralFiltering

    Function Filter_Insertion1(ByVal objEntity As Object, ByVal count As Integer) As Object
        On Error GoTo err_FilteringAutoCad

        Dim Temp As String
        Dim objAtribute As Object()
        Dim i As Object
        Dim MinPoint As Object
        Dim MaxPoint As Object
        Dim tx, ty, tz As String
        Dim sa As String = Space(80)
        Dim sp As String = Space(10)
        ' ii rises on every call, even one that later fails. LSet pads it to ten characters, so 7
        ' becomes "7" followed by nine spaces.
        ii += 1
        Temp = count

        Dim WP1(2) As Double
        Dim WP2(2) As Double

        If BricscadVersion Then ' if run in Bricscad no Attributes Yet
            If chkNamesSt = 0 Then 'counter
                sp = Space(10)
                sp = LSet(ii, Len(sp))
                Mid(sa, 1, 10) = sp
            Else
                ' The bounding-box centre with Z forced to 0 looks up an existing point name. A
                ' box from (0,0) to (4,2) gives (2,1,0). If nothing is found, Temp keeps the count
                ' argument.
                objEntity.GetBoundingBox(minicad, maxicad)
                WP2(0) = (minicad.X + maxicad.X) / 2
                WP2(1) = (minicad.Y + maxicad.Y) / 2
                WP2(2) = 0

                WP1 = VB6.CopyArray(WP2)
                If FindPointName(WP1) <> "" Then Temp = FindPointName(WP1)
                Mid(sa, 1, 10) = sp
            End If
            ' Coordinates come from the insertion point, not the centre used for naming.
            WP1 = VB6.CopyArray(objEntity.insertionPoint)
        Else
            If chkNamesSt = 0 Then
                If UCase(objEntity.EntityName) = UCase("ACDBBLOCKREFERENCE") Then
                    objAtribute = VB6.CopyArray(objEntity.GetAttributes)
                    For i = LBound(objAtribute) To UBound(objAtribute)
                        ' Temp gets the padded counter, and the NAME text goes only into sa.
                        ' Without a NAME tag, Temp stays count.
                        If UCase(objAtribute(i).TagString) = "NAME" Then
                            sp = Space(10)
                            sp = LSet(ii, Len(sp))
                            Temp = sp
                            Mid(sa, 1, 10) = objAtribute(i).TextString
                        End If
                    Next
                Else
                    sp = Space(10)
                    sp = LSet(ii, Len(sp))
                    Mid(sa, 1, 10) = sp
                End If
            Else
                objEntity.GetBoundingBox(MinPoint, MaxPoint)
                WP2(0) = (MinPoint(0) + MaxPoint(0)) / 2
                WP2(1) = (MinPoint(1) + MaxPoint(1)) / 2
                WP2(2) = 0

                WP1 = VB6.CopyArray(WP2)
                If FindPointName(WP1) <> "" Then Temp = FindPointName(WP1)
                Mid(sa, 1, 10) = sp
            End If
            WP1 = VB6.CopyArray(objEntity.insertionPoint)
        End If


        sp = Space(10)

        sp = LSet(makeC(WP1(0)), Len(sp))
        Mid(sa, 11, 10) = sp
        sp = Space(10)
        sp = LSet(makeC(WP1(1)), Len(sp))
        Mid(sa, 22, 10) = sp
        sp = Space(10)

        tx = makeC(WP1(0))
        ty = makeC(WP1(1))
        ' -5000 means no height, so tz stays unset unless the height lookup below supplies one.
        If WP1(2) <> -5000 Then tz = makeC(WP1(2))
        If chkHeightsSt = 1 Then
            tz = FindPointsHeight(WP1)
        End If

        ' Errors jump past here, so only added points are counted.
        TotalPoints = TotalPoints + 1

        MyTopo.AddItemtoTDlist(Temp, tx, ty, tz, "", CurTDlist)
        Exit Function


' A failure adds nothing and returns Nothing.
err_FilteringAutoCad:

        Exit Function
    End Function
    ''' <summary>
    ''' Corners lie at distance Dist along azimuths 225 and 45 from (X,Y). Only indices 0 and 1 are
    ''' written.
    ''' </summary>
    Public Sub MakeWindowByPointAndDist(ByRef X As Double, ByRef Y As Double, ByRef Dist As Single, ByRef wp1 As Double(), ByRef wp2 As Double())
        Dim dpoint As Object
        Dim tx As Double
        Dim ty As Double
        On Error GoTo err_MakeWindowPoint
        '//find starting point of a window
        Call PointByAz(dpoint, angleunits, X, Y, 225, Dist, tx, ty)
        wp1(0) = tx
        wp1(1) = ty
        Call PointByAz(dpoint, angleunits, X, Y, 45, Dist, tx, ty)
        wp2(0) = tx
        wp2(1) = ty
        Exit Sub
err_MakeWindowPoint:
        Err()
    End Sub
End Module
