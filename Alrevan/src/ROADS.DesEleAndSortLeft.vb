' Reads the design points stored in LONgDES for the road named in Globalvalue and packs station,
' elevation and tt values into 1-based arrays. It passes them, with the station from column 2 of
' the section list, to OnLong2, and writes the formatted result into column 3. Sort3 checks
' whether the station in column 1 of a grid's current row lies between its nearest filled
' neighbours, within rows 2 to 40 or 42 to 80. When it does not, or always for modes 1 and 3, it
' hands the row to SORTLEFT or SORTRIGHT. SORTLEFT lifts the row's station and elevation out and
' reinserts them by scanning upward from row 40.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ROADS

    Public Function DesEle() As Object
        On Error GoTo Kk
        Dim intindex As Object
        Dim intMalish As Object
        Dim ncc As DAO.Recordset
        Dim Vvar As DAO.QueryDef

        ' Quotes in Globalvalue are doubled so a road name containing an apostrophe still forms a
        ' valid SQL literal; DISTINCT drops repeated rows and INDEXPUT sets the point order.
        Vvar = db.CreateQueryDef("", "select distinct road,ST,ELEVATION,tt,INDEXPUT  from LONgDES WHERE road='" & Replace(Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
        ncc = Vvar.OpenRecordset
        Vvar.Close()
        Vvar = Nothing
        ' DAO reports an accurate RecordCount only after moving to the last record; on an empty
        ' result the count stays 0, the arrays get only index 0 and the loop is skipped.
        If Not ncc.EOF Then
            ncc.MoveLast()
            ncc.MoveFirst()
        End If

        Dim CHP(ncc.RecordCount) As Single
        Dim EL(ncc.RecordCount) As Single
        Dim tangintP(ncc.RecordCount) As Single
        ' intindex is the next array slot to fill; slot 0 is never used.
        intindex = 1
        ' Rows with a blank ST are skipped without using a slot. Example: rows with ST, ST, blank
        ' leave intindex at 2, because the blank last row backs out the slot advanced after the
        ' second row.
        For intMalish = 1 To ncc.RecordCount
            If VB.Trim(CStr(ncc.Fields(1).Value)) <> "" Then
                If VB.Trim(CStr(ncc.Fields(1).Value)) <> "" Then CHP(intindex) = CSng(ncc.Fields(1).Value)
                If VB.Trim(CStr(ncc.Fields(2).Value)) <> "" Then EL(intindex) = CSng(ncc.Fields(2).Value)
                If VB.Trim(CStr(ncc.Fields(3).Value)) <> "" Then tangintP(intindex) = CSng(ncc.Fields(3).Value)
                ncc.MoveNext()
                If ncc.EOF = True Then Exit For
                intindex = intindex + 1
            Else
                ncc.MoveNext()
                If ncc.EOF = True Then
                    intindex = intindex - 1
                    Exit For
                End If
            End If
        Next
        ' Fewer than two points is passed to OnLong2 as a count of 0.
        Dim stream As Short = intindex
        If stream <= 1 Then
            stream = 0
        End If
        ncc.Close()
        ncc = Nothing
        With RoadSection.SectionsList
            .col = 2
            Dim Ss As Single
            ' Column 2 of the current section-list row supplies the station; the value in cccccc
            ' after OnLong2 is formatted into column 3 of the same row.
            Ss = MyCsng(.Text)
            Dim cccccc As Single
            OnLong2(CHP, EL, tangintP, stream, Ss, cccccc, False)
            .col = 3
            .Text = makeC(cccccc)
        End With
        Exit Function
Kk:
        ' A type mismatch, such as CStr on a null field, resumes at the next statement; any other
        ' error ends the function with nothing written.
        If VB.Err.Number = 13 Then Resume Next
    End Function
    ''' <summary>
    ''' RR must be the grid's current row, since the upward scan starts from .Row and the downward
    ''' one from RR+1.
    ''' </summary>
    Public Function Sort3(ByRef Ob2 As Object, ByRef RR As Short, ByRef RL As Short) As Object
        Dim ChainAvr3 As Single
        With Ob2
            Select Case RL
                Case 0 'left
                    '-------------------------------------------
                    .Col = 1
                    ChainAvr3 = PortVal(.Text)
                    .Row = .Row - 1
                    ' Scan upward past blank cells, stopping at row 2, for the previous station;
                    ' if none is found the order counts as correct.
                    Do While .Text = "" And .Row > 2
                        .Row = .Row - 1
                    Loop
                    Dim tangintA, tangintB As Boolean
                    If .Text <> "" Then
                        If PortVal(.Text) <= ChainAvr3 Then
                            tangintA = True
                        Else
                            tangintA = False
                        End If
                    Else
                        tangintA = True
                    End If
                    .Row = RR + 1
                    ' Scan downward to row 40 for the next station; tangintA and tangintB both
                    ' true means the row already lies between its neighbours and nothing moves.
                    Do While .Text = "" And .Row < 40
                        .Row = .Row + 1
                    Loop
                    If .Text <> "" Then
                        If PortVal(.Text) >= ChainAvr3 Then
                            tangintB = True
                        Else
                            tangintB = False
                        End If
                    Else
                        tangintB = True
                    End If
                    If (tangintA = False) Or (tangintB = False) Then SORTLEFT(Ob2, RR)
                    '---------------------------------------------

                    Exit Function
                Case 1 'right
                    SORTRIGHT(Ob2, RR)
                    Exit Function
                ' Same test confined to rows 42 to 80, but a misplaced row is handed to SORTRIGHT.
                Case 2 'left 2
                    .Col = 1
                    ChainAvr3 = PortVal(.Text)
                    .Row = .Row - 1
                    Do While .Text = "" And .Row > 42
                        .Row = .Row - 1
                    Loop
                    Dim tangintA, tangintB As Boolean
                    If .Text <> "" Then
                        If PortVal(.Text) <= ChainAvr3 Then
                            tangintA = True
                        Else
                            tangintA = False
                        End If
                    Else
                        tangintA = True
                    End If
                    .Row = RR + 1
                    Do While .Text = "" And .Row < 80
                        .Row = .Row + 1
                    Loop
                    If .Text <> "" Then
                        If PortVal(.Text) >= ChainAvr3 Then
                            tangintB = True
                        Else
                            tangintB = False
                        End If
                    Else
                        tangintB = True
                    End If
                    If (tangintA = False) Or (tangintB = False) Then SORTRIGHT(Ob2, RR)
                    Exit Function
                Case 3 'right 2
                    SORTLEFT(Ob2, RR)
                    Exit Function
                Case Else
            End Select
        End With
    End Function
    ''' <summary>
    ''' Any error runs the handler, which resumes at the following statement.
    ''' </summary>
    Public Function SORTLEFT(ByRef Ob2 As Object, ByRef RR As Short) As Object
        On Error GoTo NEXTE
        Dim m As Object
        With Ob2
            .row = RR
            .Col = 1
            Dim CHP2, EL2, CHP As Single

            CHP2 = PortVal(.Text)
            ' Clearing the row first makes RR count as blank in the scan below, so the value can
            ' land back in its own row.
            .Text = ""
            .Col = 2
            EL2 = PortVal(.Text)
            .Text = ""
            .Col = 3
            .Text = ""
            .Col = 1
            Dim cnt As Short
            cnt = 40

            Dim CHECKKK() As Short
            Dim CHECKKKi As Short = 0

            ' Working from row 40 toward row 2, blank rows seen since the last filled row are
            ' stacked in CHECKKK; a filled row whose station is not below CHP2 empties the stack.
            Do Until cnt < 1
                .row = cnt
                If .Text <> "" Or .row = 2 Then
                    CHP = PortVal(.Text)
                    ' Row 2 always accepts the value, so the scan never reaches row 1.
                    If CHP2 > CHP Or .Text = "" Or .row = 2 Then
                        ' With no blank row available, column 0 receives an Enter key press
                        ' through the handler matching the grid's name, and the value goes into
                        ' whatever row is current afterwards.
                        If CHECKKKi = 0 Then
                            .Col = 0
                            Select Case LCase(Ob2.Name)
                                Case "basin"
                                    RoadSection.Basin_KeyPressEvent(Nothing, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
                                Case "structure_renamed"
                                    RoadSection.Structure_Renamed_KeyPressEvent(Nothing, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
                                Case "exist"
                                    RoadSection.Exist_KeyPressEvent(Nothing, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
                                Case "pavement"
                                    RoadSection.Pavement_KeyPressEvent(Nothing, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
                            End Select
                            .Col = 1
                        Else
                            ' Example: row 10 holds 50, rows 9 and 8 are blank, row 7 holds 30 and
                            ' CHP2 is 40; CHECKKK(0) is 9, so 40 is written in row 9, next to the
                            ' 50.
                            .row = CHECKKK(0)
                        End If
                        .Col = 1

                        .Text = CHP2
                        .Col = 2
                        .Text = EL2

                        Exit Function
                    End If
                    Erase CHECKKK
                    CHECKKKi = 0
                Else
                    CHECKKKi = CHECKKKi + 1
                    ReDim Preserve CHECKKK(CHECKKKi)
                    CHECKKK(CHECKKKi - 1) = .row
                End If
                cnt = cnt - 1
            Loop
        End With
        Exit Function
NEXTE:
        m = 0
        Resume Next
    End Function
End Module
