' Copies one cross-section's design points from a grid control into a section record, along with
' cut and fill slopes from text boxes on the RoadSection form. GetDes branches first on the
' module-level Senders flag, which decides which slope boxes are read and which array slots they
' fill. It then branches on Fl, which decides whether the Dest side or the struct side is filled.
' Grid rows 23 through 59 map to array slots 22 through 58, and a row is skipped when its first
' column is empty. Errors are trapped and make the result 0.
Partial Module ROADS


    ''' <summary>
    ''' Fl 0 fills Sectdata.Dest and SlopeIND, and Fl 1 fills Sectdata.struct, SlopeINS and Layer;
    ''' any other Fl still sets the slopes but copies no rows. ob1 is late-bound and must offer row,
    ''' Col, Text and TextMatrix, and its current cell moves as rows are read. No return type is
    ''' declared, so a normal exit returns the default value and only the error path assigns 0.
    ''' </summary>
    Public Function GetDes(ByRef Fl As Short, ByRef Sectdata As SectAll2, ByRef newsecdata As NewSectAll2, ByRef ob1 As Object)
        'destasyonlar
        On Error GoTo Hata
        Dim i As Object
        ' With Senders = 1 the slopes land in slots 1 to 4; otherwise a different set of boxes
        ' fills slots 0 to 3.
        If Senders = 1 Then
            With RoadSection
                Sectdata.Dest.Slope(1) = PortVal(.TYLCUT.Text)
                Sectdata.Dest.Slope(2) = PortVal(.TYLFIL.Text)
                Sectdata.Dest.Slope(3) = PortVal(.TYRCUT.Text)
                Sectdata.Dest.Slope(4) = PortVal(.TYRFILL.Text)
                Sectdata.struct.Slope(1) = PortVal(.TYLCUT1.Text)
                Sectdata.struct.Slope(2) = PortVal(.TYLFIL1.Text)
                Sectdata.struct.Slope(3) = PortVal(.TYRCUT1.Text)
                Sectdata.struct.Slope(4) = PortVal(.TYRFILL1.Text)
            End With
            Select Case Fl
                Case 0
                    ' Row i is stored at slot i - 1, so row 23 goes to slot 22 and row 59 to slot
                    ' 58.
                    For i = 23 To 59
                        ob1.row = i
                        ob1.Col = 1
                        ' An empty offset cell means the row holds no point, and that row's slots
                        ' keep whatever values they already had.
                        If ob1.Text <> "" Then
                            ' The station is rewritten from station2 on every used row, so it ends
                            ' up the same however many rows are filled.
                            Sectdata.Dest.st = Trim(RoadSection.station2.Text)
                            ' The offset is kept as the raw cell text, while elevation passes
                            ' through PortVal.
                            Sectdata.Dest.offset(i - 1) = ob1.Text
                            ob1.Col = 2
                            If ob1.Text <> "" Then Sectdata.Dest.Elev(i - 1) = PortVal(ob1.Text)
                            ' Records the grid row the point came from, which is i itself.
                            Sectdata.Dest.INDEXPUT(i - 1) = ob1.row
                            ob1.Col = 3
                            If ob1.Text <> "" Then
                                Sectdata.SlopeIND(i - 1) = Trim(ob1.Text)
                            Else
                                ' "-5000" marks a point that has no slope of its own.
                                Sectdata.SlopeIND(i - 1) = "-5000"
                            End If
                            ob1.Col = 4
                            ' Only the first character of the trimmed cover text is kept.
                            If ob1.Text <> "" Then Sectdata.Dest.Cover(i - 1) = Left(Trim(ob1.Text), 1)
                            ob1.Col = 5
                            If ob1.Text <> "" Then
                                ' The wall text is written into both records so the two stay in
                                ' step for this slot.
                                Sectdata.Dest.WALL(i - 1).fixedstr = Trim(ob1.Text)
                                newsecdata.Dest.WALL(i - 1) = Trim(ob1.Text)
                            End If
                            ob1.Col = 1
                        End If
                    Next

                ' Does the same per-row copy into the structure arrays, and column 8 adds a layer
                ' name.
                Case 1
                    For i = 23 To 59
                        ob1.row = i
                        ob1.Col = 1
                        'castir gemberler
                        If ob1.Text <> "" Then
                            Sectdata.struct.st = Trim(RoadSection.station2.Text)
                            Sectdata.struct.offset(i - 1) = ob1.Text
                            ob1.Col = 2
                            If ob1.Text <> "" Then Sectdata.struct.Elev(i - 1) = PortVal(ob1.Text)
                            Sectdata.struct.INDEXPUT(i - 1) = ob1.row
                            ob1.Col = 3
                            If ob1.Text <> "" Then
                                Sectdata.SlopeINS(i - 1) = Trim(ob1.Text)
                            Else
                                Sectdata.SlopeINS(i - 1) = "-5000"
                            End If
                            ob1.Col = 4
                            If ob1.Text <> "" Then Sectdata.struct.Cover(i - 1) = Left(Trim(ob1.Text), 1)
                            ob1.Col = 5

                            If ob1.Text <> "" Then
                                Sectdata.struct.WALL(i - 1).fixedstr = Trim(ob1.Text)
                                newsecdata.struct.WALL(i - 1) = Trim(ob1.Text)
                            End If


                            ob1.Col = 8
                            If ob1.Text <> "" Then Sectdata.Layer(i - 1) = Trim(ob1.Text)
                            ob1.Col = 1
                        End If

                    Next
            End Select
        Else
            ' The design elevation is overwritten only when the box has text; an empty box leaves
            ' the previous value.
            If RoadSection.Elevation1.Text <> "" Then
                Sectdata.deselev = Trim(RoadSection.Elevation1.Text)
            End If
            With RoadSection
                Sectdata.Dest.Slope(0) = PortVal(.CutLeft1.Text)
                Sectdata.Dest.Slope(1) = PortVal(.FillLeft1.Text)
                Sectdata.Dest.Slope(2) = PortVal(.CutRight1.Text)
                Sectdata.Dest.Slope(3) = PortVal(.FillRight1.Text)
                Sectdata.struct.Slope(0) = PortVal(.CutLeft2.Text)
                Sectdata.struct.Slope(1) = PortVal(.FillLeft2.Text)
                Sectdata.struct.Slope(2) = PortVal(.CutRight2.Text)
                Sectdata.struct.Slope(3) = PortVal(.FillRight2.Text)
            End With
            Select Case Fl
                Case 0
                    For i = 23 To 59
                        ob1.row = i
                        ob1.Col = 1
                        'castir gemberler
                        If ob1.Text <> "" Then
                            Sectdata.Dest.st = Trim(RoadSection.station2.Text)
                            Sectdata.Dest.offset(i - 1) = ob1.Text
                            ' The slope in column 3 is used only when it has text and column 2 is
                            ' either empty or not 0. Example: with column 2 "0" and column 3
                            ' "1.5", the elevation branch runs and no slope is stored. With column
                            ' 2 empty and column 3 "1.5", SlopeIND gets 1.5. Comparing with 0
                            ' converts column 2 to a number, so non-numeric text there raises an
                            ' error and ends the whole copy through Hata.
                            If ob1.TextMatrix(ob1.row, 3) = "" OrElse (ob1.TextMatrix(ob1.row, 2) <> "" AndAlso ob1.TextMatrix(ob1.row, 2) = 0) Then
                                ob1.Col = 2
                                If ob1.Text <> "" Then Sectdata.Dest.Elev(i - 1) = ob1.Text
                            Else
                                ob1.Col = 3
                                If ob1.Text <> "" Then
                                    Sectdata.SlopeIND(i - 1) = Trim(ob1.Text)
                                Else
                                    Sectdata.SlopeIND(i - 1) = -5000
                                End If
                            End If
                            ' Column 2 is read again whichever branch ran, so a non-empty
                            ' elevation is stored even when the slope branch was taken.
                            ob1.Col = 2
                            If ob1.Text <> "" Then Sectdata.Dest.Elev(i - 1) = ob1.Text


                            Sectdata.Dest.INDEXPUT(i - 1) = ob1.row
                            ob1.Col = 4
                            If ob1.Text <> "" Then Sectdata.Dest.Cover(i - 1) = Left(Trim(ob1.Text), 1)
                            ob1.Col = 5
                            If ob1.Text <> "" Then
                                Sectdata.Dest.WALL(i - 1).fixedstr = Trim(ob1.Text)
                                newsecdata.Dest.WALL(i - 1) = Trim(ob1.Text)
                            End If
                            ob1.Col = 1
                        End If
                    Next

                Case 1
                    For i = 23 To 59
                        ob1.row = i
                        ob1.Col = 1
                        'castir gemberler
                        If ob1.Text <> "" Then
                            Sectdata.struct.st = Trim(RoadSection.station2.Text)
                            Sectdata.struct.offset(i - 1) = ob1.Text
                            If ob1.TextMatrix(ob1.row, 3) = "" OrElse (ob1.TextMatrix(ob1.row, 2) <> "" AndAlso ob1.TextMatrix(ob1.row, 2) = 0) Then
                                ob1.Col = 2
                                If ob1.Text <> "" Then Sectdata.struct.Elev(i - 1) = ob1.Text
                            Else
                                ob1.Col = 3
                                ' No -5000 marker is written here, so when this branch is skipped
                                ' SlopeINS keeps its earlier value for the slot.
                                If ob1.Text <> "" Then Sectdata.SlopeINS(i - 1) = Trim(ob1.Text)
                            End If
                            ob1.Col = 2
                            If ob1.Text <> "" Then Sectdata.struct.Elev(i - 1) = ob1.Text
                            Sectdata.struct.INDEXPUT(i - 1) = ob1.row
                            ob1.Col = 4
                            If ob1.Text <> "" Then Sectdata.struct.Cover(i - 1) = Left(Trim(ob1.Text), 1)
                            ob1.Col = 5
                            If ob1.Text <> "" Then
                                Sectdata.struct.WALL(i - 1).fixedstr = Trim(ob1.Text)
                                newsecdata.struct.WALL(i - 1) = Trim(ob1.Text)
                            End If
                            ' Only structure points read a layer name from column 8; Dest rows
                            ' never touch Layer.
                            ob1.Col = 8
                            If ob1.Text <> "" Then Sectdata.Layer(i - 1) = Trim(ob1.Text)
                            ob1.Col = 1
                        End If

                    Next
            End Select
        End If
        Exit Function
' The error is cleared and 0 is returned. Arrays already filled from earlier rows are not rolled
' back, so the caller only sees the failure through this value.
Hata:
        Err.Clear()
        GetDes = 0
    End Function

End Module
