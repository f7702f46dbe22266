' Handles the wall-dimension part of Dimensions_frm: clicks on the DXF view while a mode box is
' active, loading a wall when a road is picked in Roadselect1, and saving that wall back to the
' DAO database. Picking a road sets Globalvalue and Walls2.SpecialValue, which every later query
' here depends on. It then fills TypicalList from the wall's names table, clears the Dimen grid
' and rebuilds the wall. Entering Roadselect1 with MyChange set writes the wall info, the wall
' data and the Dimen grid (through UpdateWall2) back to the database. Both database routines
' handle error 3078 by calling a create routine and retrying.
#Region "Imports statements"
Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports DXFINPro51

#End Region

Partial Friend Class Dimensions_frm
    Inherits System.Windows.Forms.Form

#Region "Coding for the grid to insert values or edit"


    ''' <summary>
    ''' Acts only while Modebox or Modebox1 is at index 1 or 2; a right click (button 2) leaves that
    ''' mode, and a click with any other button places a point.
    ''' </summary>
    Private Sub Pic_MouseUpEvent(ByVal eventSender As Object, ByVal eventArgs As AxDXFINPro51.__DXF_MouseUpEvent) Handles Pic.MouseUpEvent
        ' Type mismatch errors (13) resume at the next statement; any other error ends the handler
        ' silently.
        On Error GoTo Fal_Topo
        If Modebox.SelectedIndex = 1 Or Modebox.SelectedIndex = 2 Or Modebox1.SelectedIndex = 1 Or Modebox1.SelectedIndex = 2 Then
            If eventArgs.button = 2 Then

                Dim ty As Object
                ty = False

                Pic.Refresh((1))

                ' ty was set False just above, so this branch runs and ob1 selects its last row.
                If Not ty Then
                    ob1.row = ob1.rows - 1
                Else
                End If

                ob1.Col = 1
                ' Both mode boxes go back to index 0, so later clicks fail the outer test until a
                ' mode is chosen again.
                Modebox.SelectedIndex = 0
                Modebox1.SelectedIndex = 0
                Pic.ZoomFunction = ZoomFunctionEnum.ZoomZoomOut
                Exchange = False
                ob1.Col = 1
                ' The reset leaves ob1 at row 1, column 1.
                ob1.row = 1
                ty = False


            Else

                Dim mrealX As Object

                ' Mode 1 calls LastVal5 on ob1 and forces y to the screen position of Ground -
                ' Walls.Wbas2, so the click is pinned to that level vertically.
                If Modebox.SelectedIndex = 1 Or Modebox1.SelectedIndex = 1 Then

                    LastVal5(ob1)

                    eventArgs.y = Pic.CvtY(Ground - Walls.Wbas2)

                    mrealX = Pic.IntToRealX(CSng(eventArgs.x))

                Else

                    mrealX = Pic.IntToRealX(CInt(eventArgs.x))

                    ' Clicks whose real x lies beyond MaxTopo are ignored.
                    If mrealX > MaxTopo Then Exit Sub


                    ' StopInsert5 suppresses one zoom start; clearing it here lets the next click
                    ' zoom again.
                    If Not StopInsert5 Then
                        Pic.ZoomInitiate(eventArgs.x, eventArgs.y)
                    Else
                        StopInsert5 = False
                    End If

                    Pic.Refresh((1))

                    ' Keeps the screen x and the converted y of the click in Xuu and Yuu.
                    Xuu = eventArgs.x
                    Yuu = CSng(makeC(eventArgs.y))
                End If

            End If
        End If

        Exit Sub
Fal_Topo:
        If Err.Number = 13 Then Resume Next
    End Sub

#End Region


    ''' <summary>
    ''' Writes the Dimen grid for the current wall and the station in station3 into walldimen as one
    ''' new record; it returns Nothing on every path.
    ''' </summary>
    Public Function UpdateWall2() As Object
        Dim I As Object
        Dim j As Object
        Dim stag As String
        On Error GoTo callede


        If DbOpen Then

            ' Without a wall name nothing is written.
            If Walls2.SpecialValue = "" Then Return Nothing

            Dim HL3 As String
            Dim HL7 As String

            HL7 = Trim(station3.Text)
            HL3 = "walldimen"

            ' Deletes the earlier record for the same wall and station first, so each wall/station
            ' pair keeps one row. Apostrophes are doubled so they stay inside the SQL literal.
            ' When station3 is empty, no delete is done.
            If station3.Text <> "" Then db.Execute("Delete * from " & HL3 & " WHERE wall='" & Replace(Trim(Walls2.SpecialValue), "'", "''") & "' and st='" & Replace(Trim(station3.Text), "'", "''") & "'")
            Dim tn As DAO.Recordset

            tn = db.OpenRecordset(HL3, DAO.RecordsetTypeEnum.dbOpenDynaset)

            With Dimen

                tn.AddNew()

                tn.Fields(0).Value = Globalvalue
                tn.Fields("WALL").Value = Walls2.SpecialValue
                tn.Fields("st").Value = HL7
                For I = 2 To .Rows - 1
                    ' Each grid row is packed into one 40-character string: column 1 fills
                    ' characters 1–20 and column 2 fills characters 21–40. Mid keeps the padding
                    ' spaces when a value is shorter than 20 and cuts it at 20 when it is longer.
                    stag = Space(40)
                    If I <> 7 Then  'No va el check box
                        .row = I
                        For j = 1 To 2
                            If IsNumeric(.get_TextMatrix(I, j)) Then
                                ' Numeric cells pass through PortVal before they are stored.
                                Mid(stag, (j - 1) * 20 + 1, 20) = PortVal(.get_TextMatrix(I, j))
                            Else
                                Mid(stag, (j - 1) * 20 + 1, 20) = Trim(.get_TextMatrix(I, j))
                            End If
                        Next j

                        ' Because row 7 is skipped, the field numbers close the gap: rows 2–6 go
                        ' to fields 1–5 and rows 8–10 go to fields 6–8 (for example, row 8 goes to
                        ' field 6). Rows after 10 are not stored.
                        Select Case I
                            Case 2, 3, 4, 5, 6
                                tn.Fields(I - 1).Value = stag
                            Case 8, 9, 10
                                tn.Fields(I - 2).Value = stag
                        End Select

                    End If
                Next I
            End With

            tn.Update()
            tn.Close()
            Return Nothing
        End If
        Return Nothing
callede:
        ' On error 3078, CreateWA2 is called and Resume repeats the failing statement, with no
        ' retry limit; any other error returns Nothing.
        If Err.Number = 3078 Then
            CreateWA2()
            Resume
        End If
        Return Nothing
        Resume Next
    End Function
#Region "working with cobo box"
    ''' <summary>
    ''' Loads the wall that belongs to the road picked in Roadselect1 into TypicalList, Dimen and
    ''' the wall data, then rebuilds the wall.
    ''' </summary>
    Private Sub Roadselect1_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Roadselect1.SelectedIndexChanged

        Dim StopInsert10 As Boolean
        Dim Counting As Short
        Dim WW1(4) As String
        Dim WW2(4) As String
        Dim WW3(4) As String
        Dim WW4(4) As String
        Dim WW5(4) As String
        Dim WW6(4) As Single
        Dim WW7(4) As Single
        Dim WW8(4) As Single
        Dim WW9(4) As String
        Dim WW10(4) As String
        Dim WW11(4) As String
        On Error GoTo callede

        Dim myprop As GeneralParameters.Parameters
        ' InDex7 starts from the stored WallIndex, so generated row names continue from earlier
        ' sessions.
        GlobalParams.generalParam.readparameters(myprop)
        InDex7 = myprop.WallIndex

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Dim tn5 As DAO.Recordset
        tn5 = db.OpenRecordset("select distinct * from roadslist WHERE roadname='" & Replace(Trim(RoadNames((Roadselect1.Text))), "'", "''") & "'")

        If tn5.RecordCount > 0 Then
            ' This Globalvalue is replaced a few lines below by the road code from GetWallGlobal.
            Globalvalue = tn5.Fields.Item(0).Value
        End If
        tn5.Close()

        Dim roadCode As String
        Dim wallName As String
        Dim HA10 As String
        Dim wallKind As Short

        GetWallGlobal((Roadselect1.Text), roadCode, wallName, HA10, wallKind, 0)
        Walls2.SpecialValue = wallName
        Globalvalue = roadCode

        TypicalList.Rows = 1

        'tablas pur los anchos

        Dim tnm4 As DAO.Recordset

        Dim wallnames As String
        wallnames = Trim(Walls2.SpecialValue) & "WALLnames"
        Dim sql As Object

        ' The table name is built from the wall name; for example, wall A1 reads A1WALLnames.
        sql = db.CreateQueryDef("", "select distinct *  from " & wallnames & "  ORDER BY INDEXPUT")
        tnm4 = sql.OpenRecordset()

        If tnm4.RecordCount > 0 Then
            ' MoveLast followed by MoveFirst makes DAO's RecordCount cover every row, which the
            ' fill loop below counts on.
            tnm4.MoveLast()
            tnm4.MoveFirst()
        End If


        ' Only the query definition is closed; tnm4 stays open until the grid has been filled.
        sql.Close()
        sql = Nothing

        Dist11.Text = ""
        Dim row7 As Short
        Dim col7 As Short


        Dim NewArray1() As String
        Dim NewArray2() As Single
        Dim HA13 As Short

        Dim tvr As Short

        SectArray(Globalvalue, NewArray1, NewArray2, HA13, False)

        Dim stationarray() As String
        Dim azimuthArray() As Double
        Dim CurveArray() As Double
        Dim MyPArray() As Single
        Dim YPArray() As Single
        Dim Myp1Array() As Single
        Dim nPi As Short

        Dim xTi As Double
        Dim yTi As Double
        Dim xai As Single


        GEtWallData(stationarray, azimuthArray, CurveArray, MyPArray, YPArray, Myp1Array, nPi, Walls2.SpecialValue)

        ' OnCenterLine3 returns xai from the wall geometry; it is shown in Dist11 and used as the
        ' default end distance of the first row.
        OnCenterLine3(azimuthArray, CurveArray, MyPArray, YPArray, Myp1Array, nPi, 0, 0, yTi, xTi, xai)


        Dist11.Text = makestring(xai, False)

        With TypicalList
            .Rows = 1
            If tnm4.RecordCount > 0 Then
                ' StopInsert10 is False on the first pass. After the error handler creates the
                ' tables it becomes True, so the retry seeds a single row instead of reading
                ' records.
                If Not StopInsert10 Then
                    For tvr = 0 To tnm4.RecordCount - 1
                        ' Records whose third field is null add no row but are still stepped past.
                        If Not IsDBNull(tnm4.Fields(2).Value) Then

                            .Rows = .Rows + 1
                            .row = .Rows - 1
                            .Col = 1
                            If Not IsDBNull(tnm4.Fields(0).Value) Then .Text = tnm4.Fields(0).Value
                            .Col = 2
                            If Not IsDBNull(tnm4.Fields(1).Value) Then .Text = tnm4.Fields(1).Value
                            .Col = 5
                            If Not IsDBNull(tnm4.Fields(3).Value) Then .Text = tnm4.Fields(3).Value

                            ' A row without a name gets "r" plus the next InDex7; for example,
                            ' InDex7 = 5 gives "r6".
                            If .get_TextMatrix(.row, 5) = "" Then
                                InDex7 = InDex7 + 1
                                .set_TextMatrix(.row, 5, "r" & InDex7)
                            End If
                        End If
                        tnm4.MoveNext()
                    Next tvr

                    If .Text = "" Then .Text = CSng(Dist11.Text)
                Else
                    ' Seeds one row that runs from 0 to the Dist11 distance.
                    If .Rows = 1 Then .Rows = .Rows + 1

                    If .get_TextMatrix(1, 5) = "" Then
                        InDex7 = InDex7 + 1
                        .set_TextMatrix(1, 5, "r" & InDex7)
                    End If

                    .set_TextMatrix(1, 1, "0")
                    .set_TextMatrix(1, 2, Dist11.Text)

                End If

            Else
                If .Rows = 1 Then .Rows = .Rows + 1

                If .get_TextMatrix(1, 5) = "" Then
                    InDex7 = InDex7 + 1
                    .set_TextMatrix(1, 5, "r" & InDex7)
                End If

                .set_TextMatrix(1, 1, "0")
                .set_TextMatrix(1, 2, Dist11.Text)
            End If



            If .Rows = 1 Then .Rows = 2
            .row = .Rows - 1
            .Col = 1
            ' If the last row's first cell holds text, a blank row is inserted at position 0.
            If .Text <> "" Then .AddItem("", 0)

            .Col = 1

        End With

        tnm4.Close()

        Fillnum10(TypicalList)

        Dim myc As LineColores
        ReadCOLOReS(myc)

        DontDat = False

        Dim DL8 As Object
        Dim GL8 As Object
        Dim SL8 As Object

        ' When all three stored colours are zero, fixed defaults are used instead.
        If myc.WDL = 0 And myc.WGL = 0 And myc.Wsl = 0 Then
            DL8.BackColor = 255
            GL8.BackColor = 16711680
            SL8.BackColor = 65280
        Else
            DL8.BackColor = myc.WDL
            GL8.BackColor = myc.WGL
            SL8.BackColor = myc.Wsl
        End If


        With Dimen
            For row7 = 2 To .Rows - 1
                ' Row 7 is left untouched; columns 1–4 of the other rows are cleared, which are
                ' the same rows UpdateWall2 stores.
                If row7 <> 7 Then
                    .row = row7
                    For col7 = 1 To 4
                        .set_TextMatrix(row7, col7, "")
                    Next col7
                End If
            Next row7

        End With

        GetWall22(WW1, WW2, WW3, WW4, WW5, WW6, WW7, WW8, WW9, WW10, WW11)

        Dim tnm As DAO.Recordset


        tnm = db.OpenRecordset("select * from roadslist where road='" & Replace(Globalvalue, "'", "''") & "' ;")
        tnm.Close()

        ' From here on, errors are skipped, so a failure while loading or building the wall does
        ' not prevent the parameters from being saved.
        On Error Resume Next

        ' GetWa loads wallDAT, nwallA and nwallB for the new wall before BuildWall runs;
        ' Roadselect1_Enter saves the same three through SaveWa.
        GetWa(wallDAT, nwallA, nwallB, Walls2.SpecialValue)

        BuildWall()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ew.ProgressBar.Value = 100

        ProgressBarFinish()

        ' Stores the advanced InDex7 and the selected index, so the next selection continues the
        ' numbering and the current wall is remembered.
        myprop.WallIndex = CShort(InDex7)

        CurrentWall = CShort(Roadselect1.SelectedIndex)
        myprop.CurrentWall = CurrentWall
        GlobalParams.generalParam.writeparameters(myprop)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
callede:
        ' On error 3078, CreateWalls is called, StopInsert10 is set and the failing statement is
        ' retried; Counting gives up after 30 attempts. Any other error resumes at the next
        ' statement.
        If Err.Number = 3078 Then
            CreateWalls()
            StopInsert10 = True
            Counting = Counting + 1

            If Counting >= 30 Then Exit Sub
            Resume

        End If
        Resume Next
        Exit Sub
    End Sub




#End Region

    ''' <summary>
    ''' Saves pending edits when the combo box gains focus, while Globalvalue and
    ''' Walls2.SpecialValue still refer to the wall that is shown.
    ''' </summary>
    Private Sub Roadselect1_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Roadselect1.Enter

        If MyChange Then
            db.Execute("update roadslist  set roadslist.wallinfo ='" & Replace(WallINFOS.Value, "'", "''") & "' where road='" & Replace(Globalvalue, "'", "''") & "' ;")

            SaveWa(wallDAT, nwallA, nwallB)

            UpdateWall2()
            UpdateWallCross(VB6.CopyArray(Walls2.GetWallsDisplayNames), Globalvalue)
            ' Clearing MyChange keeps the next Enter from saving again until more edits are made.
            MyChange = False
            UpdateDBWalls()
        End If
    End Sub
End Class
