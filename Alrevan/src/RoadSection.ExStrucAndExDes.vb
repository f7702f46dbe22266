' Clears, copies and pastes two grids on the road section form, TpStruc and TpDes, and forwards
' scroll-bar events. Each clear routine asks for confirmation and deletes the current station's
' rows from a table named Globalvalue plus a fixed suffix. It then empties the grid and its four
' slope boxes and calls FillNums1 and writetoDB2. Copy and paste work as a clipboard: a Copy
' routine fills the shared arrays st11, el1, TYSlp, COVEr5, List5, List6 and Slope3 from a grid,
' and the matching Paste rebuilds a grid from them. Copy must therefore run first, and both grids
' share the same buffers.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    Public Sub ClearExStruc()
        On Error GoTo errorhandler
        Dim response
        Dim response1
        Dim TheStationCoord(80) As Single
        Dim TheCenter(80) As Single
        Dim l As GeneralParameters.Parameters
        ' The parameters are read only for l.lang, which localizes the confirmation message.
        GlobalParams.generalParam.readparameters(l)
        Dim Table As String
        Table = "Tstructure1"
        Dim TypeTable As Object
        TypeTable = TpStruc
        response = MsgBox(convertstring("About to erase current  section's", l.lang) & "  " & convertstring("Typical structure", l.lang) & "  data  !!", vbOKCancel,
                          convertstring("warning", l.lang))
        If response = vbOK Then
            Dim NewTable As String
            NewTable = Globalvalue & Table
            ' Single quotes in the station text are doubled so the value stays inside the SQL
            ' string literal; only rows whose number matches the current station are deleted.
            db.Execute("delete * from  " & NewTable & " where number= trim$(" & "'" & Replace(station2.Text, "'", "''") & "')")
            ' Setting Rows to 1 and then back to 82 discards every cell, leaving a blank grid of
            ' the size that Copy and Paste index as rows 1 to 81; TopRow scrolls the view to row
            ' 38.
            TpStruc.Rows = 1
            TpStruc.Rows = 82
            TpStruc.TopRow = 38
            TYLCUT1.Text = ""
            TYLFIL1.Text = ""
            TYRCUT1.Text = ""
            TYRFILL1.Text = ""
            Call FillNums1()
            Call writetoDB2()
        Else

        End If
        Exit Sub
' Resume Next skips only the failing statement and continues, so a failed delete still leads to
' the grid being reset and writetoDB2 being called.
errorhandler:
        Resume Next
        response1 = 0

    End Sub

    Public Sub CopyExStruc()

        ' Clearing first ensures that no entry from an earlier copy survives for a cell that is
        ' now blank.
        Array.Clear(el1, 0, el1.Length)
        Array.Clear(COVEr5, 0, COVEr5.Length)
        Array.Clear(List5, 0, List5.Length)
        Array.Clear(List6, 0, List6.Length)
        Array.Clear(st11, 0, st11.Length)
        Array.Clear(TYSlp, 0, TYSlp.Length)
        Dim i As Object
        Dim theval As String
        Dim ind As Short
        ind = 0
        Dim TypeTable As Object
        ' TypeTable is declared As Object, so .rows, .row, .Col and .Text are late-bound calls,
        ' which Option Strict Off permits.
        TypeTable = TpStruc
        Dim upperVal As String = UCase(theval)

        With TypeTable

            ' ind starts at 0 while rows start at 1, so the buffer index is row minus 1; with 82
            ' rows, grid rows 1 to 81 map to indices 0 to 80.
            For i = 1 To (.rows - 1)
                .row = i

                ' Rows 1 and 81 (indices 0 and 80) never supply a station, level or slope, and
                ' columns 2 and 3 are read only when column 1 holds a station.
                If .row <> 1 And .row <> 81 Then
                    .Col = 1
                    If .Text <> "" Then
                        st11(ind) = makeC(MyCsng(.Text))
                        .Col = 2
                        If .Text <> "" Then el1(ind) = MyCsng(.Text)
                        .Col = 3
                        If .Text <> "" Then TYSlp(ind) = .Text
                    Else

                    End If
                End If


                ' Columns 4, 5 and 8 are copied for every row, including rows 1 and 81, whether or
                ' not column 1 is filled.
                .Col = 4
                If .Text <> "" Then COVEr5(ind) = .Text

                .Col = 5
                If .Text <> "" Then List5(ind) = .Text

                .Col = 8
                If .Text <> "" Then List6(ind) = .Text

                ind = ind + 1

            Next i

        End With

        ' The slope boxes go into Slope3(0) to Slope3(3) in the same order that PastExStruc and
        ' PastExDes write them back.
        Slope3(0) = MyCsng(TYLCUT1.Text)
        Slope3(1) = MyCsng(TYLFIL1.Text)
        Slope3(2) = MyCsng(TYRCUT1.Text)
        Slope3(3) = MyCsng(TYRFILL1.Text)

    End Sub

    Public Sub PastExStruc()

        Dim j As Object
        Dim i As Short
        i = 0
        Dim TypeTable As Object
        TypeTable = TpStruc
        With TypeTable
            .rows = 1
            .rows = 82
            .TopRow = 38

            ' The grid is rebuilt empty and Fillnums5 runs on it before the buffer values are
            ' written in.
            Call Fillnums5(TypeTable)
            ' Row j reads buffer index i, which equals j minus 1 throughout the loop.
            For j = 1 To (.rows - 1)
                .row = j

                ' At index 40 (grid row 41) the outer test passes even without a station, but the
                ' inner test still writes nothing to columns 1 to 3 unless st11 holds a value.
                If (st11(i) <> "" Or i = 40) Then
                    .Col = 1
                    If st11(i) <> "" Then
                        ' st11 holds makeC output from the copy, so it goes through ConvertPoint
                        ' and MyCsng here; column 2 goes the opposite way, through makeC.
                        If st11(i) <> "" Then .Text = MyCsng(ConvertPoint(st11(i)))
                        If el1(i) <> "" Then
                            .Col = 2
                            .Text = makeC(MyCsng(el1(i)))
                        End If
                        If TYSlp(i) <> "" Then
                            .Col = 3
                            .Text = TYSlp(i)
                        End If
                    End If

                End If
                ' Columns 4, 5 and 8 are written for every row, so empty buffer entries blank
                ' those cells.
                .Col = 4
                .Text = COVEr5(i)
                .Col = 5
                .Text = List5(i)
                .Col = 8
                .Text = List6(i)
                i = i + 1
            Next j
        End With

        TYLCUT1.Text = CStr(Slope3(0))
        TYLFIL1.Text = CStr(Slope3(1))
        TYRCUT1.Text = CStr(Slope3(2))
        TYRFILL1.Text = CStr(Slope3(3))

    End Sub

    Public Sub DeleteDesEx()
        Dim param As GeneralParameters.Parameters
        Dim response
        Dim theStationCoord(80) As Single
        Dim theCenter(80) As Single
        GlobalParams.generalParam.readparameters(param)
        Dim Table As String
        ' The handler is installed after readparameters, so an error raised there is not caught by
        ' this routine.
        On Error GoTo errorhandler
        response = MsgBox(convertstring("About to erase current  section's", param.lang) & "  " & convertstring("Typical designed G.L.", param.lang) & "  data  !! ", MsgBoxStyle.OkCancel,
                          convertstring("warning", param.lang))
        If response = vbOK Then

            Table = "Tbasin1"
            Dim NewTable As String
            NewTable = Globalvalue & Table
            ' Same delete as ClearExStruc, but against the table with the Tbasin1 suffix.
            db.Execute("delete * from  " & NewTable & " where number= trim$(" & "'" & Replace(station2.Text, "'", "''") & "')")
            TpDes.Rows = 1
            TpDes.Rows = 82
            TpDes.TopRow = 38
            TYLCUT.Text = ""
            TYLFIL.Text = ""
            TYRCUT.Text = ""
            TYRFILL.Text = ""
            Call FillNums1()
            Call writetoDB2()
        Else

        End If
        Exit Sub
errorhandler:
        Dim response1 = 0
        Resume Next
    End Sub

    Public Sub CopyExDes()

        ' Unlike CopyExStruc, an error here exits at once, leaving the buffers partly filled and
        ' Slope3 unchanged.
        On Error GoTo errorhandler
        Array.Clear(el1, 0, el1.Length)
        Array.Clear(COVEr5, 0, COVEr5.Length)
        Array.Clear(List5, 0, List5.Length)
        ' List6 is not cleared here, so it keeps whatever the last CopyExStruc stored; PastExDes
        ' never writes column 8.
        Array.Clear(st11, 0, st11.Length)
        Array.Clear(TYSlp, 0, TYSlp.Length)
        Dim i As Object
        Dim theval As String
        Dim ind As Short
        ind = 0
        Dim TypeTable As Object
        TypeTable = TpDes
        Dim upperVal As String = UCase(theval)
        With TypeTable
            For i = 1 To (.rows - 1)
                .row = i
                If .row <> 1 And .row <> 81 Then
                    .Col = 1
                    If .Text <> "" Then
                        st11(ind) = makeC(MyCsng(.Text))
                    End If
                    ' Columns 2 and 3 are read for each row other than 1 and 81 even when column 1
                    ' is empty, and pass through ConvertPoint before MyCsng.
                    .Col = 2
                    If .Text <> "" Then el1(ind) = MyCsng(ConvertPoint(.Text))
                    .Col = 3
                    If .Text <> "" Then TYSlp(ind) = MyCsng(ConvertPoint(.Text))
                End If
                .Col = 4
                If .Text <> "" Then COVEr5(ind) = .Text
                .Col = 5
                If .Text <> "" Then List5(ind) = .Text
                ind = ind + 1
            Next i
        End With

        Slope3(0) = MyCsng(TYLCUT.Text)
        Slope3(1) = MyCsng(TYLFIL.Text)
        Slope3(2) = MyCsng(TYRCUT.Text)
        Slope3(3) = MyCsng(TYRFILL.Text)
        Exit Sub

errorhandler:
        Dim response = 0
        Exit Sub

    End Sub

    Public Sub PastExDes()
        Dim j As Object
        Dim i As Short
        i = 0
        Dim TypeTable As Object
        TypeTable = TpDes

        With TypeTable
            .rows = 1
            .rows = 82
            .TopRow = 38
            Call Fillnums5(TypeTable)

            For j = 1 To (.rows - 1)
                .row = j
                ' Same row mapping as PastExStruc, except that el1 also passes through
                ' ConvertPoint before makeC.
                If (st11(i) <> "" Or i = 40) Then
                    .Col = 1
                    If st11(i) <> "" Then
                        If st11(i) <> "" Then .Text = MyCsng(ConvertPoint(st11(i)))
                        If el1(i) <> "" Then
                            .Col = 2
                            .Text = makeC(MyCsng(ConvertPoint(el1(i))))
                        End If
                        If TYSlp(i) <> "" Then
                            .Col = 3
                            .Text = TYSlp(i)
                        End If
                    End If
                End If
                ' Only columns 4 and 5 are restored for every row; column 8 keeps what the reset
                ' and Fillnums5 left.
                .Col = 4
                .Text = COVEr5(i)
                .Col = 5
                .Text = List5(i)
                i = i + 1
            Next j
        End With

        TYLCUT.Text = CStr(Slope3(0))
        TYLFIL.Text = CStr(Slope3(1))
        TYRCUT.Text = CStr(Slope3(2))
        TYRFILL.Text = CStr(Slope3(3))

    End Sub

    Private Sub HScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HScroll1.Scroll
        ' Only EndScroll is forwarded, so HScroll1_Change runs once when the user releases the
        ' bar, not for each intermediate position.
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                HScroll1_Change(eventArgs.NewValue)
        End Select
    End Sub

    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll
        ' As with the horizontal bar, VScroll1_Change receives only the final value when scrolling
        ' ends.
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScroll1_Change(eventArgs.NewValue)
        End Select
    End Sub
End Class
