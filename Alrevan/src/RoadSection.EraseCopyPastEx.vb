' Provides the erase, erase-all, copy and paste actions of the RoadSection form for typical
' sections. Erasing reads a key from column 11 of TypicalList, deletes the matching rows from the
' Tstructure1 and Tbasin1 tables (names prefixed by Globalvalue), then removes or blanks the grid
' row. Erase-all empties those tables and Tnames and resets every grid and slope box. CopyEx and
' PastEx share form-level arrays: CopyEx snapshots the TpDes and TpStruc grids and the eight slope
' boxes into them, and PastEx rebuilds both grids from that snapshot. Option Compare Text makes
' the string comparisons here case-insensitive.
Option Compare Text

Partial Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Erases either the selected block of TypicalList rows or only the current row, depending on
    ''' the block box. It then refreshes through the list's click handler and turns redraw back on.
    ''' </summary>
    Sub EraseEx()

        ' On Error Resume Next

        TypicalList.Focus()

        Dim rr As Short
        ' The block is the row range selected in TypicalList itself (the form's r1 and r2 follow
        ' SectionsList).
        Dim r1 As Short = TypicalList.row, r2 As Short = TypicalList.RowSel
        Dim zz
        Dim sst As String
        Dim Msg
        Dim Parameters As Parameters

        generalParam.readparameters(Parameters)

        ' CBool of CheckState is True for both Checked and Indeterminate, since both are nonzero.
        ' The block path asks for OK/Cancel first.
        If CBool(block.CheckState) Then
            Msg = MsgBox(convertstring("About to erase all selected sections", Parameters.lang), MsgBoxStyle.OkCancel, convertstring("Warning", Parameters.lang))
            If Msg = MsgBoxResult.Cancel Then Exit Sub

            ' In block mode the last grid row (Rows - 1) is always left in place, even when it is
            ' the only row selected.
            If r1 = r2 Then
                If r1 = TypicalList.Rows - 1 Then
                Else
                    EraseRowEx(r1)
                End If
                TypicalList_ClickEvent(TypicalList, New System.EventArgs())
            Else
                ' Rows are erased from the highest index down, so RemoveItem never shifts a row
                ' still waiting to be erased. For example, a selection of rows 2 to 4 erases 4,
                ' then 3, then 2, and each index stays valid.
                If r1 < r2 Then
                    For rr = r2 To r1 Step -1
                        If Not rr = TypicalList.Rows - 1 Then EraseRowEx(rr)
                    Next
                Else
                    If r1 > r2 Then
                        ' RowSel can lie above Row, so the same bottom-up loop runs from r1 down
                        ' to r2.
                        For rr = r1 To r2 Step -1
                            TypicalList.Row = rr
                            If Not rr = TypicalList.Rows - 1 Then
                                EraseRowEx(rr)
                            End If
                        Next
                    End If
                End If
            End If
        Else
            ' Column 11 holds the key that is matched, after trimming, against the st field of
            ' both tables.
            TypicalList.col = 11

            sst = TypicalList.Text

            Clear1()
            zz = Globalvalue & "Tstructure1"

            ' Quotes in the key are doubled so it stays one SQL literal. Each table loses the rows
            ' keyed by the list's key and also those keyed by the station3 text.
            db.Execute("delete * from  " & zz & " where trim(st)='" & Replace(Trim(sst), "'", "''") & "' ;")

            db.Execute("delete * from  " & zz & " where trim(st)='" & Replace(Trim(station3.Text), "'", "''") & "' ;")

            zz = Globalvalue & "Tbasin1"
            db.Execute("delete * from  " & zz & " where trim(st)='" & Replace(Trim(sst), "'", "''") & "'")

            db.Execute("delete * from  " & zz & " where  trim(st)='" & Replace(Trim(station3.Text), "'", "''") & "' ;")

            Clear1()
            ' Row 0 and the last row are blanked across columns 0 to 11 rather than removed, so
            ' the grid always keeps them.
            If Not TypicalList.Row = TypicalList.Rows - 1 And (Not TypicalList.Row = 0) Then
                TypicalList.RemoveItem(TypicalList.Row)
            Else
                For rr = 0 To 11
                    TypicalList.col = rr
                    TypicalList.Text = ""
                Next
            End If
            TypicalList_ClickEvent(TypicalList, New System.EventArgs())
        End If
        TypicalList.Redraw = True
        TpStruc.Redraw = True
    End Sub

    ' Removes one section row: its structure and basin data go, and the grid row is removed
    ' (row 0 is only blanked across columns 0 to 11).
    Private Sub EraseRowEx(ByVal rr As Short)
        Dim sst As String
        Dim zz As String
        Dim cc As Short
        TypicalList.Row = rr
        ' Setting Row and then col makes Text read this row's column 11 key.
        TypicalList.col = 11
        sst = TypicalList.Text
        zz = Globalvalue & "Tstructure1"
        db.Execute("delete * from  " & zz & " where trim(st)='" & Replace(Trim(sst), "'", "''") & "' ;")
        zz = Globalvalue & "Tbasin1"
        db.Execute("delete * from  " & zz & " where trim(st)='" & Replace(Trim(sst), "'", "''") & "' ;")
        If rr = 0 Then
            For cc = 0 To 11
                TypicalList.col = cc
                TypicalList.Text = ""
            Next
        Else
            TypicalList.RemoveItem(rr)
        End If
    End Sub

    Sub EraseAllEx()

        Dim i As Short
        Dim stn As String
        Dim Parameters As Parameters
        generalParam.readparameters(Parameters)

        i = MsgBox(convertstring("About to erase all Typical sections and its data!", Parameters.lang), MsgBoxStyle.OkCancel, convertstring("Warning", Parameters.lang))
        ' MsgBox returns 1 for OK; Cancel returns 2 and leaves the tables and grids untouched.
        If i = 1 Then
            stn = Trim(Globalvalue) & "Tnames"
            db.Execute("Delete * from " & stn & " ", )
            stn = Trim(Globalvalue) & "Tbasin1"
            db.Execute("Delete * from " & stn & " ", )
            stn = Trim(Globalvalue) & "Tstructure1"
            db.Execute("Delete * from " & stn & " ", )

            ' Shrinking a grid to 1 row discards every data row, and growing it back gives fresh
            ' blank rows. That is one row for TypicalList and 81 each for TpDes and TpStruc, which
            ' are then scrolled so row 38 is at the top.
            TypicalList.Rows = 1
            TypicalList.Rows = 2
            TpDes.Rows = 1

            TpDes.Rows = 82
            TpDes.TopRow = 38

            TYLCUT.Text = ""
            TYLFIL.Text = ""
            TYRCUT.Text = ""
            TYRFILL.Text = ""

            TpStruc.Rows = 1
            TpStruc.Rows = 82
            TpStruc.TopRow = 38
            TYLCUT1.Text = ""
            TYRCUT1.Text = ""
            TYLFIL1.Text = ""
            TYRFILL1.Text = ""
            station3.Text = ""
            station2.Text = ""
            FillNums1()

        End If


    End Sub

    Sub CopyEx()
        'snapshot the
        'typical section table
        'sections table
        'structures table
        'and
        'do not save the changes afterwards
        Dim sss
        ' On Error GoTo x01

        Array.Clear(el1, 0, el1.Length)
        ' Every snapshot array is cleared first, so skipped or blank cells read back as empty
        ' rather than keeping an earlier copy. Cleared string entries are Nothing, which compares
        ' equal to "" in the checks PastEx makes.
        Array.Clear(COVEr5, 0, COVEr5.Length)
        Array.Clear(List5, 0, List5.Length)
        Array.Clear(el1S, 0, el1S.Length)
        Array.Clear(COVEr5S, 0, COVEr5S.Length)
        Array.Clear(List5S, 0, List5S.Length)
        Array.Clear(List6, 0, List6.Length)
        Array.Clear(st1S, 0, st1S.Length)
        Array.Clear(st11, 0, st11.Length)
        Array.Clear(TYSlp, 0, TYSlp.Length)
        Array.Clear(TYSlpS, 0, TYSlpS.Length)
        Dim i
        Dim m As Short = 0

        ' ele5 is set from Elevation1 here but is not written back by PastEx.
        ele5 = MyCsng(Elevation1.Text)
        With TpDes
            ' m runs one behind the grid row, so rows 1 to 81 of an 82-row grid land at indices 0
            ' to 80.
            For i = 1 To TpDes.Rows - 1
                TpDes.Row = i
                ' Columns 1 to 3 are skipped on grid rows 1 and 81, so indices 0 and 80 of st11,
                ' el1 and TYSlp stay empty. Column 1 is stored through MyCsng and makeC, while
                ' columns 2 and 3 are stored as text. Columns 4 and 5 are copied on every row.
                If Not TpDes.Row = 1 And (Not TpDes.Row = 81) Then
                    TpDes.col = 1
                    If Not TpDes.Text = "" Then st11(m) = makeC(MyCsng(TpDes.Text))
                    TpDes.col = 2
                    If Not TpDes.Text = "" Then el1(m) = TpDes.Text
                    TpDes.col = 3
                    If Not TpDes.Text = "" Then TYSlp(m) = TpDes.Text
                End If
                TpDes.col = 4
                If Not TpDes.Text = "" Then COVEr5(m) = TpDes.Text
                TpDes.col = 5
                If Not TpDes.Text = "" Then List5(m) = TpDes.Text
                m = m + 1
            Next i
        End With
        m = 0
        With TpStruc
            ' TpStruc is walked the same way into the S-suffixed arrays, with column 8 also kept
            ' in List6.
            For i = 1 To TpStruc.Rows - 1
                TpStruc.Row = i
                If Not TpStruc.Row = 1 And (Not TpStruc.Row = 81) Then
                    TpStruc.col = 1
                    If Not TpStruc.Text = "" Then st1S(m) = makeC(MyCsng(TpStruc.Text))
                    TpStruc.col = 2
                    If Not TpStruc.Text = "" Then el1S(m) = TpStruc.Text
                    TpStruc.col = 3
                    If Not TpStruc.Text = "" Then TYSlpS(m) = TpStruc.Text
                End If
                TpStruc.col = 4
                If Not TpStruc.Text = "" Then COVEr5S(m) = TpStruc.Text
                TpStruc.col = 5
                If Not TpStruc.Text = "" Then List5S(m) = TpStruc.Text
                TpStruc.col = 8
                If Not TpStruc.Text = "" Then List6(m) = TpStruc.Text
                m = m + 1
            Next i
        End With
        ' Both slope sets are stored in the order TYLCUT, TYLFIL, TYRCUT, TYRFILL, each converted
        ' by MyCsng.
        Slope3(0) = MyCsng(TYLCUT.Text)
        Slope3(1) = MyCsng(TYLFIL.Text)
        Slope3(2) = MyCsng(TYRCUT.Text)
        Slope3(3) = MyCsng(TYRFILL.Text)

        Slope3S(0) = MyCsng(TYLCUT1.Text)
        Slope3S(1) = MyCsng(TYLFIL1.Text)
        Slope3S(2) = MyCsng(TYRCUT1.Text)
        Slope3S(3) = MyCsng(TYRFILL1.Text)


        Exit Sub
x01:

        sss = 0
        If Err.Number = 13 Then

            ' Resume Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds TpDes and TpStruc from the arrays filled by the last CopyEx, then restores the
    ''' eight slope boxes.
    ''' </summary>
    Sub PastEx()

        Dim i
        Dim m As Short = 0
        With TpDes
            ' Resetting to 82 rows wipes the grid before Fillnums5 runs. The loop then writes
            ' snapshot index i - 1 into grid row i.
            .Rows = 1
            .Rows = 82
            .TopRow = 38
            Fillnums5(TpDes)
            For i = 1 To .Rows - 1

                .Row = i
                ' Columns 1 to 3 are written only when a station is stored at this index, and
                ' elevation and slope only alongside it. At m = 40 with no station, column 1 is
                ' selected but nothing is written.
                If st11(m) <> "" Or m = 40 Then
                    .col = 1
                    If st11(m) <> "" Then
                        ' The station is shown through MyCsng and makestring, and the elevation
                        ' through MyCsng and makeC.
                        .Text = makestring(MyCsng(st11(m)), False)
                        If Not el1(m) = "" Then
                            .col = 2
                            .Text = makeC(MyCsng(el1(m)))
                        End If
                        If Not TYSlp(m) = "" Then
                            .col = 3
                            .Text = TYSlp(m)
                        End If
                    End If

                End If
                ' Columns 4 and 5 are written on every row, so an empty snapshot entry blanks that
                ' cell.
                .col = 4
                .Text = COVEr5(m)
                .col = 5
                .Text = List5(m)
                m = m + 1
            Next i
        End With
        m = 0
        With TpStruc
            .Rows = 1
            .Rows = 82
            .TopRow = 38
            Fillnums5(TpStruc)
            For i = 1 To .Rows - 1

                .Row = i
                ' TpStruc follows the same rules, and column 8 is also written from List6 on every
                ' row.
                If st1S(m) <> "" Or m = 40 Then
                    .col = 1
                    If st1S(m) <> "" Then
                        .Text = makestring(MyCsng(st1S(m)), False)
                        If Not el1S(m) = "" Then
                            .col = 2
                            .Text = makeC(MyCsng(el1S(m)))
                        End If
                        If Not TYSlpS(m) = "" Then
                            .col = 3
                            .Text = TYSlpS(m)
                        End If
                    End If
                End If
                .col = 4
                .Text = COVEr5S(m)
                .col = 5
                .Text = List5S(m)
                .col = 8
                .Text = List6(m)
                m = m + 1
            Next i
        End With

        ' The boxes receive the values as converted by MyCsng during CopyEx, not the originally
        ' typed text.
        TYLCUT.Text = Slope3(0)
        TYLFIL.Text = Slope3(1)
        TYRCUT.Text = Slope3(2)
        TYRFILL.Text = Slope3(3)
        TYLCUT1.Text = Slope3S(0)
        TYLFIL1.Text = Slope3S(1)
        TYRCUT1.Text = Slope3S(2)
        TYRFILL1.Text = Slope3S(3)
    End Sub

End Class
