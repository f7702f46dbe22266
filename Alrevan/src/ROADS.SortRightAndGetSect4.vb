' Grid and section helpers for road cross-section editing. SORTRIGHT moves one grid row's pair of
' values into ordered position among rows 42 to 80. Sort8 and Sort88 find the filled block that
' starts at row 1 and sort it, restoring the cursor afterwards. GetSect4 builds working copies of
' the section arrays kiam5, metuch5 and Struc5 and loads wall data. It then clears cover-7 and
' cover-8 points that lie on the wrong side of the kiam5 profile. SaveWa2 stores two wall counts
' for the road named by SpecialValue.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility
Imports DAO
Partial Module ROADS

    ''' <summary>
    ''' Takes columns 1 and 2 of row RR, blanks columns 1 to 3 of that row, and rewrites the pair at
    ''' the first row from 42 on whose column-1 value exceeds firstVal, or at the first blank row,
    ''' or at row 80. Errors are skipped through Resume Next.
    ''' </summary>
    Public Function SORTRIGHT(ByRef Ob2 As Object, ByRef RR As Short) As Object
        Dim emptyRows() As Short
        Dim emptyCount As Short
        On Error GoTo ErrHandler
        Dim retCode As Object
        Dim rowVal, firstVal, secondVal As Single
        Dim rowIdx As Short
        With Ob2
            .row = RR
            .Col = 1
            firstVal = PortVal(.Text)
            .Text = ""
            .Col = 2
            secondVal = PortVal(.Text)
            .Text = ""
            .Col = 3
            .Text = ""
            .Col = 1
            For rowIdx = 42 To 80
                .row = rowIdx
                ' Rows that are blank or zero are not compared. They are collected in emptyRows as
                ' a run of candidate slots.
                If (.Text <> "" And PortVal(.Text) <> 0) Or .row = 80 Then
                    rowVal = PortVal(.Text)
                    If firstVal < rowVal Or .Text = "" Or .row = 80 Then
                        ' With no pending empty run, the form's key-press handler for this grid is
                        ' called with key code 13 at column 0 before writing into the current row.
                        If emptyCount = 0 Then
                            .Col = 0
                            Select Case LCase(Ob2.Name)
                                Case "basin"
                                    My.Forms.RoadSection.Basin_KeyPressEvent(Nothing, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
                                Case "structure_renamed"
                                    My.Forms.RoadSection.Structure_Renamed_KeyPressEvent(Nothing, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
                                Case "exist"
                                    My.Forms.RoadSection.Exist_KeyPressEvent(Nothing, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
                                Case "pavement"
                                    My.Forms.RoadSection.Pavement_KeyPressEvent(Nothing, New SDFGrid.SDFlexGrid.KeyPressEventArgs(13))
                            End Select
                            .Col = 1
                        Else
                            .row = emptyRows(0)
                        End If
                        .Col = 1
                        .Text = firstVal
                        .Col = 2
                        .Text = secondVal
                        Exit Function
                    End If
                    ' When a filled row with a value not above firstVal is passed, the empty run
                    ' is discarded, so only blanks directly before the stopping row are reused.
                    If firstVal > rowVal And .Text <> "" And .row = 80 Then
                    Else
                        Erase emptyRows
                        emptyCount = 0
                    End If
                Else
                    emptyCount = emptyCount + 1
                    ' ReDim keeps one spare slot; the run's rows occupy indexes 0 to emptyCount-1.
                    ReDim Preserve emptyRows(emptyCount)
                    emptyRows(emptyCount - 1) = .row
                End If
            Next rowIdx
        End With
        Exit Function
ErrHandler:
        retCode = 0
        Resume Next
    End Function

    Public Function SORTMAIN(ByRef Ob5 As Object) As Object
        MySortMain(Ob5)
    End Function

    ''' <summary>
    ''' Redraw is switched off while the selection changes and the saved row and column are restored
    ''' at the end.
    ''' </summary>
    Public Function Sort8(ByRef OB8 As Object) As Object
        Dim lastRow, savedCol As Short
        Dim savedRow As Short = OB8.row
        savedCol = OB8.Col
        OB8.Redraw = False
        Dim idx As Short
        With OB8
            .colsel = 2
            .Col = 2
            .row = 1
            ' Walks down column 2 from row 1. The last row before the first blank ends the block;
            ' for example, if rows 1 to 4 are filled and row 5 is blank, rows 1 to 4 are selected.
            For idx = 1 To .rows - 2
                .row = .row + 1
                If .Text = "" Then
                    .row = .row - 1
                    Exit For
                End If
            Next idx
            If .row >= .rows - 1 And .Text = "" Then .row = .rows - 2
            lastRow = .row
            .row = 1
            .rowsel = lastRow
            ' A block of zero or one row is not sorted.
            If .rowsel <> 1 And .rowsel <> 0 Then .Sort = 1
        End With
        OB8.row = savedRow
        OB8.Col = savedCol
        OB8.Redraw = True
    End Function

    ''' <summary>
    ''' Same as Sort8, but the block end is found and selected from column 1.
    ''' </summary>
    Public Function Sort88(ByRef OB8 As Object) As Object
        Dim lastRow, savedCol As Short
        Dim savedRow As Short = OB8.row
        savedCol = OB8.Col
        OB8.Redraw = False
        Dim idx As Short
        With OB8
            .colsel = 1
            .Col = 1
            .row = 1
            For idx = 1 To .rows - 2
                .row = .row + 1
                If .Text = "" Then
                    .row = .row - 1
                    Exit For
                End If
            Next idx
            If .row >= .rows - 1 And .Text = "" Then .row = .rows - 2
            lastRow = .row
            .row = 1
            .rowsel = lastRow
            If .rowsel <> 1 And .rowsel <> 0 Then .Sort = 1
        End With
        OB8.row = savedRow
        OB8.Col = savedCol
        OB8.Redraw = True
    End Function

    Public Sub SortStelev()
        On Error GoTo ErrHandler
        Exit Sub
ErrHandler:
        Err()
    End Sub

    Public Sub GetSect4(ByRef ets As String, Optional ByVal LayoutFlag As Short = 0)
        Dim NetuslV As Short
        Dim elev1 As Single
        Dim retVal As Object
        On Error GoTo ErrHandler
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor()
        Dim j As Short
        Dim dz As Single
        Erase kiam5
        Erase metuch5
        Erase Struc5
        Dim Sublayer() As StrSublayers = Nothing

        ' With LayoutFlag 1, the arrays and the count NetuslV come from InterGetExist6. Otherwise
        ' they are copied from kiam, metuch and Struc, and NetuslV stays zero, so only the wall
        ' data below is loaded.
        If LayoutFlag = 1 Then
            InterGetExist6(kiam5, metuch5, Struc5, NetuslV, ets, Sublayer)
        Else
            ArrayCopy(kiam, kiam5)
            ArrayCopy(metuch, metuch5)
            ArrayCopy(Struc, Struc5)
        End If

        GetWaAttach(RwallDAT, NsectW, Globalvalue)
        GetWa(wallDAT, nwallA, nwallB, SpecialValue)
        If NetuslV = 0 Then
            Exit Sub
        End If
        For ni As Short = 1 To NetuslV - 1
            For j = 0 To 80
                If metuch5(ni).Cover(j) = 7 Or metuch5(ni).Cover(j) = 8 Then
                    If metuch5(ni).Elev(j) <> 0 Then
                        ' OnSect reads the kiam5 profile elevation at this point's offset into
                        ' elev1. dz is the point's height above that profile.
                        OnSect(kiam5(ni).offset, kiam5(ni).Elev, PortVal(metuch5(ni).offset(j)), elev1, 0)
                        dz = PortVal(metuch5(ni).Elev(j)) - elev1
                        ' Cover 7 points above the profile and cover 8 points below it are zeroed.
                        ' Example: point 102 over profile 100 gives dz 2, so a cover-7 point is
                        ' cleared.
                        If (dz > 0 And metuch5(ni).Cover(j) = 7) Or (dz < 0 And metuch5(ni).Cover(j) = 8) Then
                            metuch5(ni).Elev(j) = 0
                            metuch5(ni).offset(j) = 0
                        End If
                    End If
                End If

                If kiam5(ni).Cover(j) = 7 Or kiam5(ni).Cover(j) = 8 Then
                    If kiam5(ni).Elev(j) <> 0 Then
                        OnSect(kiam5(ni).offset, kiam5(ni).Elev, PortVal(kiam5(ni).offset(j)), elev1, 0)
                        dz = PortVal(kiam5(ni).Elev(j)) - elev1
                        If (dz > 0 And kiam5(ni).Cover(j) = 7) Or (dz < 0 And kiam5(ni).Cover(j) = 8) Then
                            kiam5(ni).Elev(j) = 0
                            kiam5(ni).offset(j) = 0
                        End If
                    End If
                End If
            Next j

        Next
        Exit Sub
ErrHandler:
        Err()
        retVal = 0
    End Sub


    Public Function SaveWa2(ByRef nwallA As Short, ByRef nwallB As Short)
        On Error GoTo 3000

        Dim heskemS As New VB6.FixedLengthString(20)
        On Error GoTo 3000
        ' The 20-character field holds nwallA in characters 1 to 10 and nwallB in 11 to 20,
        ' space-padded. For example, 3 and 12 give "3", nine spaces, "12" and eight spaces.
        heskemS.Value = Space(20)
        Mid(heskemS.Value, 1, 10) = CStr(nwallA)
        Mid(heskemS.Value, 11, 10) = CStr(nwallB)
        ' Quotes in the road name are doubled so the SQL literal stays intact. Any error here
        ' is passed on to the caller.
        db.Execute("update roadslist set roadslist.wallinfo2 ='" & Mid(heskemS.Value, 1, 20) & "'" & " where road='" & Replace(SpecialValue, "'", "''") & "' ;")

        Exit Function
3000:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function


End Module
