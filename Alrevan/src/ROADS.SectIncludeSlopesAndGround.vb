' Builds cross-section data for a road: reads one station's points from a DAO table into parallel
' arrays, computes station distances along the road, and writes offsets and elevations into a
' grid. Point arrays are indexed by the table's 1-based INDEXPUT minus one, and the same index is
' the grid row minus one in FillGround. FillGround converts offsets through Lconver, which makes
' each offset relative to the nearest filled neighbour toward a centre index (40, or 80 when
' Senders is 1).
Imports AxXtremeCommandBars.AxCommandBars
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb

Partial Module ROADS


    Function GetSectIncludeSlopes(ByRef str3 As String, ByRef xg() As Single, ByRef g() As Single, ByRef St5 As Single,
                       ByRef Cover() As Short, ByRef WALL() As String, ByRef slopes() As Single, ByRef Road As String) As Short
        On Error GoTo L0
        'surpressions
        db.Execute("delete * FROM " + str3 + " where elevation is Null ;")

        ' Only g and xg are cleared, so Cover, slopes and WALL keep entries at indexes this
        ' station does not fill.
        Array.Clear(g, 0, g.Length)
        Array.Clear(xg, 0, xg.Length)


        Dim rec99 As DAO.Recordset

        ' With language 2 the station is matched as trimmed text; otherwise both sides go through
        ' Val, so numeric forms such as "10" and "10.0" match.
        If language = 2 Then
            rec99 = db.OpenRecordset("SELECT  * FROM  " + str3 + "  where trim(st)='" + Trim(St5) + "' order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Else
            rec99 = db.OpenRecordset("SELECT  * FROM  " + str3 + "  where val(st)='" & Val(CStr(St5)) & "' order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If

        If rec99.RecordCount Then
            ' Moving to the last record and back makes RecordCount the full count for the dynaset,
            ' which the loop depends on.
            rec99.MoveLast()
            rec99.MoveFirst()
            Dim j1 As Short
            With rec99
                For j1 = 0 To .RecordCount - 1
                    If Not IsDBNull(.Fields("offset").Value) Then
                        ' A point is skipped when both elevation and offset are zero, or when
                        ' INDEXPUT is zero, since index -1 would be out of range.
                        If (MyCsng(.Fields("Elevation").Value) <> 0 Or .Fields("offset").Value <> 0) And .Fields("INDEXPUT").Value <> 0 Then
                            g(.Fields("INDEXPUT").Value - 1) = makeC(ConvertPoint(.Fields("Elevation").Value))
                            xg(.Fields("INDEXPUT").Value - 1) = makeC(ConvertPoint(.Fields("offset").Value))
                            If Not IsDBNull(.Fields("Cover").Value) Then
                                Cover(.Fields("INDEXPUT").Value - 1) = .Fields("Cover").Value
                            End If

                            'slopes
                            If Not IsDBNull(.Fields("Slope").Value) Then
                                slopes(.Fields("INDEXPUT").Value - 1) = .Fields("Slope").Value
                            End If


                            If Not IsDBNull(.Fields("wallblock").Value) Then
                                WALL(.Fields("INDEXPUT").Value - 1) = NewBlockPath(.Fields("wallblock").Value)
                            End If
                        End If
                    End If
                    .MoveNext()
                Next j1
            End With
        End If
        rec99.Close()

        rec99 = Nothing

        GetSectIncludeSlopes = 0
        Exit Function
L0:
        ' Error 3080 and every other error resume at the next statement, so the function carries
        ' on and returns 0.
        Select Case Err.Number
            Case 3080
                Resume Next

        End Select
        Resume Next
    End Function

    Sub GetSt(ByRef Station() As Single, ByRef ets As String)

        Dim DEpcs() As Single
        Dim P As Short


        Dim SestZ As Object
        Dim RoadArray() As Short = New Short(80) {}
        Dim C1() As Double, C2() As Double
        Dim C3() As Single
        Dim PointArr() As String
        Dim A1 As Object


        Dim Dec_less() As Single

        Cursor.Current = Cursors.WaitCursor

        On Error GoTo L0

        ' GEtRoadData fills C1, C2 and the point count P used below.
        GEtRoadData(PointArr, C1, C2, C3, DEpcs, Dec_less, P, ets, False, "")

        ' With fewer than two points no distances exist and Station is left unchanged.
        If P <= 1 Then
            Cursor.Current = Cursors.Default
            Exit Sub
        End If


        SestZ = P * 4 - 6

        ' Station gets P + 1 entries, which FindDist fills from the C1 and C2 coordinates.
        ReDim Station(P)

        FindDist(C1, C2, P, Station)

        Cursor.Current = Cursors.Default

        Exit Sub
L0:
        Cursor.Current = Cursors.Default


        A1 = 0

    End Sub
    Public Sub FillGround(ByRef Ob As Object, ByRef xs() As Single, ByRef ele5() As Single)
        On Error GoTo L0
        Dim I As Short
        Dim J1 As Short
        With Ob
            J1 = 0
            For I = 1 To .rows - 1
                If xs(J1) <> 0 Or ele5(J1) <> 0 Then
                    .row = I

                    .Col = 1
                    '*** STATION
                    If xs(J1) <> (-5000.55F) And VB.UCase(Ob.Name) <> VB.UCase("Exist") And VB.UCase(Ob.Name) <> VB.UCase("ExistInsert") Then
                        .Text = makeC(Lconver(xs, J1, ele5))
                    Else
                        If xs(J1) <> -5000.55F Then .Text = makeC(xs(J1))
                    End If
                    .Col = 2
                    '*** ELEVATION
                    If ele5(J1) <> (-5000.55F) And VB.UCase(Ob.Name) <> VB.UCase("Exist") And VB.UCase(Ob.Name) <> VB.UCase("ExistInsert") Then
                        .Text = makeC(Hconver(ele5, J1))
                    Else
                        If ele5(J1) <> -5000.55F Then .Text = makeC(ele5(J1))
                    End If

                End If
                J1 = J1 + 1
            Next I
        End With

        Exit Sub
L0:
        ERH(Err)
        Exit Sub

    End Sub

    Public Function Lconver(ByRef lh() As Single, ByRef nn As Short, ByRef h() As Single) As Single
        On Error GoTo L0

        Dim j1 As Object
        If Senders = 1 Then
            If nn > 80 Then
                For j1 = nn To 41 Step -1
                    ' Walks down from nn to find the nearest lower index with a nonzero offset or
                    ' elevation and returns the difference between the two offsets.
                    If lh(j1 - 1) <> 0 Or h(j1 - 1) <> 0 Or j1 - 1 = 0 Then
                        Lconver = lh(nn) - lh(j1 - 1)
                        Exit Function
                    End If
                Next j1
            Else
                If nn = 80 Then
                    Lconver = lh(nn)
                Else
                    For j1 = nn To 39
                        If lh(j1 + 1) <> 0 Or h(j1 + 1) <> 0 Or j1 + 1 = 0 Then
                            Lconver = lh(nn) - lh(j1 + 1)
                            Exit Function
                        End If
                    Next j1
                End If
            End If

            Exit Function
        End If

        ' Example: nn = 43, entries 42 empty and lh(41) = 3, lh(43) = 7. Index 42 is skipped, 41
        ' is found, and the result is 7 - 3 = 4. Below 40 the walk goes upward instead, stopping
        ' at 40 at the latest, and index 40 itself returns its own offset.
        If EleDH = 1 And CSele = True Then
            If lh(nn) <> 0 Then

                If nn > 40 Then
                    For j1 = nn To 41 Step -1
                        If lh(j1 - 1) <> 0 Or h(j1 - 1) <> 0 Or j1 - 1 = 40 Then
                            Lconver = lh(nn) - lh(j1 - 1)
                            Exit Function
                        End If
                    Next j1
                Else
                    If nn = 40 Then
                        Lconver = lh(nn)
                    Else
                        For j1 = nn To 39
                            If lh(j1 + 1) <> 0 Or h(j1 + 1) <> 0 Or j1 + 1 = 40 Then
                                Lconver = lh(nn) - lh(j1 + 1)
                                Exit Function
                            End If
                        Next j1
                    End If
                End If
            Else
                ' An empty point, or a call with the flags off, returns the offset passed through
                ' makeC and MyCsng.
                Lconver = MyCsng(makeC(lh(nn)))

            End If

        Else
            Lconver = MyCsng(makeC(lh(nn)))

        End If
        Exit Function
L0:
        ' A type mismatch resumes at the next statement; any other error ends the function with
        ' whatever value it already holds.
        If Err.Number = 13 Then Resume Next
    End Function


End Module
