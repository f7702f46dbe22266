' Clears design or manhole data from the grids of the pipe sections form, and writes station and
' elevation pairs into the manholes grid. DesClear_Click reads the pipe type from
' PipesSectionsRight and asks for confirmation. It then blanks different grid columns for each
' type. FindStationRow walks the manholes grid from a starting row and updates or inserts a
' station row, returning that row through lastrow so that repeated calls can resume there instead
' of rescanning from the top.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports SDFGrid

Partial Friend Class PipesSectionsBottom
    Inherits System.Windows.Forms.Form

    Private Sub DesClear_Click()
        Dim msgytro, i As Short
        Dim msg As String, msg1 As Short
        Dim param As GeneralParameters.Parameters
        Call generalParam.readparameters(param)

        CurPipeType = PipesSectionsRight.CurPipeType_lbl.Text 'Roads pipes  Drainage

        msg = PipesSectionsRight.PipeName_lbl.Text

        ' This is set before any confirmation, so it stays True even when the user cancels.
        FlagVerChanged = True

        If CurPipeType = 3 Then 'drainage
            ' 16 + 1 + 256 gives a critical icon, OK and Cancel buttons, with Cancel as the
            ' default; a return of 2 means Cancel.
            msg1 = MsgBox(convertstring("About to erase all manholes details", param.lang), 16 + 1 + 256, convertstring("Warning", param.lang))

            If msg1 = 2 Then Exit Sub
            ' Starting at 1 leaves row 0 untouched.
            For i = 1 To listcables.Rows - 1
                listcables.TextMatrix(i, 4) = ""
                listcables.TextMatrix(i, 5) = ""
                listcables.TextMatrix(i, 7) = ""
                listcables.TextMatrix(i, 8) = ""
            Next

        ElseIf CurPipeType = 2 Then
            If param.lang = 3 Then
                msg1 = MsgBox("Sobre el diseño de borrado", 16 + 1 + 256, convertstring("Warning", param.lang))
            Else
                msg1 = MsgBox("About to erase design", 16 + 1 + 256, "Warning")
            End If

            If msg1 = 2 Then Exit Sub

            ' When this parameter is 1, the grid is cut down to a single data row and columns 1 to
            ' 11 are blanked; otherwise only columns 3 and 4 of every row are cleared.
            If param.pipesCompupeAirValve = 1 Then
                listdesign.Rows = 2
                listdesign.TextMatrix(1, 1) = ""
                listdesign.TextMatrix(1, 2) = ""
                listdesign.TextMatrix(1, 3) = ""
                listdesign.TextMatrix(1, 4) = ""
                listdesign.TextMatrix(1, 5) = ""
                listdesign.TextMatrix(1, 6) = ""
                listdesign.TextMatrix(1, 7) = ""
                listdesign.TextMatrix(1, 8) = ""
                listdesign.TextMatrix(1, 9) = ""
                listdesign.TextMatrix(1, 10) = ""
                listdesign.TextMatrix(1, 11) = ""
            Else
                For i = 1 To listdesign.Rows - 1
                    listdesign.TextMatrix(i, 3) = ""
                    listdesign.TextMatrix(i, 4) = ""
                Next
            End If


        ElseIf CurPipeType <> 2 Then
            'this is for manholes
            msgytro = MsgBox(convertstring("About to erase all manholes details", param.lang), 16 + 1 + 256, convertstring("Warning", param.lang))

            If msgytro = 2 Then Exit Sub
            For i = 1 To listmanholes.Rows - 1
                'dhlwsh elevation manholes
                listmanholes.TextMatrix(i, 4) = ""
                listmanholes.TextMatrix(i, 5) = ""
                listmanholes.TextMatrix(i, 6) = "" 'dhlwsh cover elevation
                listmanholes.TextMatrix(i, 7) = ""
                listmanholes.TextMatrix(i, 8) = ""
                listmanholes.TextMatrix(i, 9) = ""
                listmanholes.TextMatrix(i, 10) = ""
                listmanholes.TextMatrix(i, 11) = ""
                listmanholes.TextMatrix(i, 12) = ""
                listmanholes.TextMatrix(i, 13) = ""
                listmanholes.TextMatrix(i, 21) = ""
            Next
        End If
    End Sub

    ''' <summary>
    ''' Station and lastrow are both ByRef: Station is clamped to the range 0 to pipes.RangeTo, and
    ''' lastrow receives the row that was updated or inserted. The scan assumes column 2 holds
    ''' stations in ascending order. For example, with stations 0, 50 and 100, Station 75 and
    ''' lastrow 1: row 2 (50) is reached but row 3 (100) is larger, so a row for 75 is inserted at
    ''' row 3 and lastrow becomes 3.
    ''' </summary>
    Private Sub FindStationRow(ByRef Station As Double, ByRef lastrow As Short, ByRef Elev As Double, ByRef lastst As Single)
        On Error GoTo err1

        Dim chanage As Single
        Dim irow As Short, j As Short
        Dim param As GeneralParameters.Parameters


        Call generalParam.readparameters(param)
        ' A clamped negative station is also written into row 1, the first station row.
        If Station < 0 Then
            Station = 0
            listmanholes.TextMatrix(1, 2) = ROADS.makeNum(Station)
        End If

        If Station > pipes.RangeTo Then
            Station = pipes.RangeTo
        End If
        With listmanholes
            ' Rows before lastrow are never examined, so a station below row lastrow's value
            ' matches nothing and writes nothing.
            For irow = lastrow To .Rows - 1

                ' The "reached" test and the equality tests below round to 2 decimals,
                ' so 12.345 counts as equal to a row of 12.35.
                If System.Math.Round(Station, 2) >= System.Math.Round(CDbl(.TextMatrix(irow, 2)), 2) Then
                    'if it is equeal
                    If System.Math.Round(Station, 2) = System.Math.Round(CDbl(.TextMatrix(irow, 2)), 2) Then
                        .TextMatrix(irow, 4) = ROADS.makeNum(Elev)
                        lastrow = irow
                        .col = 4
                        .col = 8
                        Exit Sub
                    End If


                    ' The next row must exist and hold a station before the rounded values can be
                    ' compared.
                    If irow < .Rows - 1 AndAlso .TextMatrix(irow + 1, 2) <> "" Then

                        If System.Math.Round(Station, 2) < System.Math.Round(CDbl(.TextMatrix(irow + 1, 2)), 2) Then
                            .row = irow + 1

                            ' AddItem inserts the blank row at index .row and shifts the following
                            ' rows down, which keeps the stations in order.
                            .AddItem("", .row)
                            .TextMatrix(.row, 2) = ROADS.makeNum(Station)  'stathmos
                            .TextMatrix(.row, 4) = ROADS.makeNum(Elev)
                            lastrow = .row
                            .col = 4
                            .col = 8
                            Exit Sub

                        ElseIf System.Math.Round(Station, 2) = System.Math.Round(CDbl(.TextMatrix(irow + 1, 2)), 2) Then
                            .TextMatrix(irow + 1, 4) = ROADS.makeNum(Elev)
                            lastrow = irow + 1
                            .row = irow + 1
                            .col = 4
                            .col = 8
                            Exit Sub
                        End If

                    Else
                        ' A station beyond the last row is appended. Any other unmatched case
                        ' leaves the loop without writing anything.
                        If irow = .Rows - 1 Then
                            ' Unlike the tests above, this comparison is not rounded.
                            If Station > CDbl(.TextMatrix(irow, 2)) Then
                                .Rows = .Rows + 1
                                .TextMatrix(.Rows - 1, 2) = ROADS.makeNum(Station)  'stathmos
                                .TextMatrix(.Rows - 1, 4) = ROADS.makeNum(Elev)
                                lastrow = .Rows - 1
                                .row = .Rows - 1
                                .col = 4
                                .col = 8
                                Exit Sub
                            End If

                        End If
                    End If
                End If
            Next irow
        End With

        Exit Sub


' Any runtime error, such as CDbl on non-numeric cell text, jumps here.
err1:
        Call Err()


    End Sub
End Class
