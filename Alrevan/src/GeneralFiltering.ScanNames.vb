' Collects name labels from the drawing into KlonesArr. It fills the active selection set with
' entities filtered by a name chosen by mode (or by the layer list text), either inside a window
' or over the whole drawing. It then walks the set and records each non-blank text or multiline
' text string with its insertion X and Y. In mode 1 it also takes, from each block reference, the
' first attribute whose layer equals lstNamesSt. Parallel branches handle the BricsCAD and AutoCAD
' object models, which differ in entity names, index base and point form, while ew.ProgressBar
' shows progress.
Partial Module GeneralFiltering

    'main scan the plan according lstNamesSt
    Public Sub ScanNames(ByVal mode As Short)

        'define local variables
        Dim tempArray1(2) As Double
        Dim tempArray2(2) As Double
        Dim tempArray5(0) As Short
        Dim tempArray6(0) As Object
        Dim myStr As String

        On Error GoTo ErrHand

        Dim aa, ae, oneKlone As Object
        Dim I As Short
        Dim Number As Object
        Dim errname As Object
        Dim i2 As Short
        Dim NumOfKlones As Short

        NumOfKlones = 0
        ' Mode 1 filters by lstNamesSt and mode 2 by lstPlaneNameSt; any other mode leaves myStr
        ' unset, so the filter value is Nothing.
        If mode = 1 Then
            myStr = Trim(lstNamesSt)
        ElseIf mode = 2 Then
            myStr = Trim(lstPlaneNameSt)
        End If

        ' The filter code and value go to Select as parallel arrays; the corner arrays start at
        ' the origin and are filled only when selecting by window.
        tempArray5(0) = 8
        tempArray6(0) = myStr
        tempArray1(0) = 0
        tempArray1(1) = 0
        tempArray1(2) = 0
        tempArray2(0) = 0
        tempArray2(1) = 0
        tempArray2(2) = 0

        ' When the first type1 entry is selected and optNameType2St is set, the layer list text
        ' replaces the name as the filter value.
        If EditFilt.type1.GetSelected(1) And optNameType2St Then
            tempArray6(0) = EditFilt.LayesList.Text
        End If

        If BricscadVersion Then
            ' The set is cleared before selecting, so entities from an earlier scan are not
            ' counted again.
            somefunc.ACAD_GetActiveSelectionSet(aa)
            aa.Clear()
        Else
            somefunc.ACAD_GetActiveSelectionSet(aa)
            aa.Clear()

        End If

        Dim cc As Short

        If BricscadVersion Then
            If ByWindow Then
                tempArray1(0) = WinPoint1(0)
                tempArray1(1) = WinPoint1(1)
                tempArray2(0) = WinPoint2(0)
                tempArray2(1) = WinPoint2(1)
                aa.Select(8S, tempArray1, tempArray2, tempArray5, tempArray6)
            Else
                aa.Select(11S, tempArray1, tempArray2, tempArray5, tempArray6)
            End If

            cc = aa.count
            ' BricsCAD collections are indexed from 1, so the loop runs 1 to cc here and 0 to cc-1
            ' in the other branch.
            i2 = 1
        Else
            If ByWindow Then
                tempArray1(0) = WinPoint1(0)
                tempArray1(1) = WinPoint1(1)
                tempArray2(0) = WinPoint2(0)
                tempArray2(1) = WinPoint2(1)
                aa.Select(1, tempArray1, tempArray2, tempArray5, tempArray6)
            Else
                aa.Select(5, tempArray1, tempArray2, tempArray5, tempArray6)
            End If

            cc = aa.count
            i2 = 0
        End If

        ' Each entity adds at most one entry (a text, or one block attribute), so an upper bound
        ' of cc+1 holds every name found.
        ReDim KlonesArr(cc + 1)


        'let's start
        ew.ProgressBar.Visible = True
        ew.ProgressBar.Value = 0
        Dim j As Double
        j = 0
        For I = i2 To cc - 1 + i2

            ' Example with cc = 4: the BricsCAD branch shows 25, 50, 75 and 100 percent, and the
            ' other branch shows 0, 25, 50 and 75. With cc = 0 the loop does not run, so no
            ' division by zero happens.
            Number = I / cc

            j = 100 * Number
            j = Int(j)
            ew.ProgressBar.Value = j

            If BricscadVersion Then
                oneKlone = aa.Item(I)
                If oneKlone.EntityName = "Text" Or oneKlone.EntityName = "Mtext" Then
                    If Trim(oneKlone.TextString) <> "" Then
                        ae = oneKlone.insertionPoint
                        KlonesArr(NumOfKlones).Name = oneKlone.TextString
                        ' BricsCAD returns the insertion point as an object with X and Y, while
                        ' the other branch reads a coordinate array.
                        KlonesArr(NumOfKlones).DesignX = ae.X
                        KlonesArr(NumOfKlones).DesignY = ae.Y
                        NumOfKlones = NumOfKlones + 1
                    End If
                End If
            Else
                oneKlone = aa.Item(I)
                If oneKlone.EntityName = "AcDbText" Or oneKlone.EntityName = "AcDbMText" Then
                    If Trim(oneKlone.TextString) <> "" Then
                        ae = oneKlone.insertionPoint
                        KlonesArr(NumOfKlones).Name = oneKlone.TextString
                        KlonesArr(NumOfKlones).DesignX = ae(0)
                        KlonesArr(NumOfKlones).DesignY = ae(1)
                        NumOfKlones = NumOfKlones + 1
                    End If
                End If
            End If

            If mode = 1 Then
                Dim ss As String

                If BricscadVersion Then
                    If oneKlone.EntityName = "BlockInsert" Then
                        Dim attarr As Object
                        Dim numb As Short
                        Dim curLayer As String
                        Dim aR As Short
                        attarr = oneKlone.GetAttributes
                        numb = attarr.count
                        For aR = 1 To numb
                            ss = attarr.Item(aR).TextString
                            curLayer = attarr.Item(aR).Layer

                            ' The comparison uses the untrimmed lstNamesSt, and Exit For keeps
                            ' only the first matching attribute of each block.
                            If curLayer = lstNamesSt Then
                                ae = oneKlone.insertionPoint
                                KlonesArr(NumOfKlones).Name = ss
                                KlonesArr(NumOfKlones).DesignX = ae.X
                                KlonesArr(NumOfKlones).DesignY = ae.Y
                                NumOfKlones = NumOfKlones + 1
                                Exit For
                            End If
                        Next

                    End If
                Else
                    If oneKlone.EntityName = "AcDbBlockReference" Then
                        Dim attarr As Object
                        Dim curLayer As String
                        Dim aR As Short
                        Dim numb As Short
                        attarr = oneKlone.GetAttributes
                        ' UBound gives the last index of the zero-based attribute array; an empty
                        ' array gives -1, so the loop does not run.
                        numb = UBound(attarr)
                        For aR = 0 To numb
                            ss = attarr(aR).TextString
                            curLayer = attarr(aR).Layer

                            If curLayer = lstNamesSt Then
                                ae = oneKlone.insertionPoint
                                KlonesArr(NumOfKlones).Name = ss
                                KlonesArr(NumOfKlones).DesignX = ae(0)
                                KlonesArr(NumOfKlones).DesignY = ae(1)
                                NumOfKlones = NumOfKlones + 1
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

        Next

        ' When no names are found, the array keeps its cc+1 upper bound.
        If NumOfKlones = 0 Then Exit Sub

        ' Preserve keeps the filled entries, and the upper bound stays one past NumOfKlones.
        ReDim Preserve KlonesArr(NumOfKlones + 1)
        ProgressBarFinish()
        Exit Sub

ErrHand:
        errname = Err.Description

        ' On an Overflow error the failing statement is skipped and the scan goes on. Any other
        ' error hides the progress bar, ends the scan and is raised again to the caller.
        If Err.Description = "Overflow" Then
            Err.Clear()
            Resume Next
        End If

        ' The number and description are saved before ProgressBarFinish runs, so the raised error
        ' carries the original values.
        Dim errNum As Integer = Err.Number
        ProgressBarFinish()
        Err.Raise(errNum, , CStr(errname))
    End Sub

End Module
