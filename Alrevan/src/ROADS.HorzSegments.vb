' Runs one interactive horizontal-alignment editing command in the active AutoCAD drawing, with
' the construction chosen by A8. It first reads the general parameters, derives the scale distance
' Dline and makes the HorzEdit layer current. Each case then picks lines or arcs through
' HorzSegmentSelect, asks for numeric values such as clotoid lengths, a radius or a length, and
' sometimes asks for a side point. Those values go to a single geometry routine that reports back
' through Ret_code. On the branch matching errors, the picked entities held in ObjectsDel are
' removed and PART_CL.DXF from AppPath is imported in their place. Codes 2 to 5 become messages
' after the Select, while Escape or an "exit" reply from a selection ends the command early with
' False.
Option Strict Off
Option Explicit On

Partial Module ROADS

    ''' <summary>
    ''' A8 picks the construction: 0 to 9 and 11 to 17 have cases. Any other value does nothing and
    ''' reaches the Ret_code message step with Ret_code still 0, so no message appears. Cancelled
    ''' and exited paths assign False explicitly before leaving.
    ''' </summary>
    Function HorzSegments(ByRef A8 As Short) As Boolean

        ' Each case compares Ret_code with this value to choose the branch that removes the picked
        ' entities and imports PART_CL.DXF. It receives no assignment in this function.
        Dim errors As Object
        Dim v As Object
        Dim code As String
        Dim layerName As Object
        Dim Ret_code As Short
        Dim arcobjflag As Short
        ' Line picked first, or the only line picked. It is passed to every line-based
        ' construction routine.
        Dim ObjLine1 As RoadEXTRAC.Rline
        ' Second picked line, used by the two-line and line-arc-line cases.
        Dim ObjLine2 As RoadEXTRAC.Rline
        ' Arc picked in the arc cases. In case 17 it holds the second arc.
        Dim Objarc1 As RoadCenterLine.arcs
        ' Second arc for the arc-to-arc cases 8, 9 and 15.
        Dim ObjEve2 As RoadCenterLine.arcs
        Dim ObjPart As RoadCenterLine.PartCL
        ' Receives the line slot of HorzSegmentSelect when an arc is being picked. It is passed
        ' along but not used afterward.
        Dim Objline As RoadEXTRAC.Rline
        ' Receives the arc slot during line selections. In case 17 it also holds the first
        ' selected arc, which Connect_Arcs uses.
        Dim ARC1 As RoadCenterLine.arcs
        ' Distance derived from Parameters.ScaTA through scale_c. Every construction routine
        ' receives it unchanged.
        Dim Dline As Single
        ' Single fed from a getstring reply. It holds the entry clotoid in cases 1, 2 and 4, and
        ' the second arc's entry clotoid in case 8.
        Dim cloto1 As Single
        Dim clreg As Object
        Dim rr As Short
        Dim recpoint As Object
        Dim uytyu As Object
        Dim x1 As Double
        Dim cp(), y1 As Double
        Dim rx, ry As Single
        Dim Dis As Double
        ' Reused for different inputs: the radius in cases 1, 2, 3, 5 and 13, the exit clotoid in
        ' case 4, and the length in case 9.
        Dim cloto As Single
        ' Holds the exit clotoid in case 1 and the first arc's exit clotoid in cases 8 and 11.
        Dim cloto_in As Single
        Dim Clreg1 As Object
        Dim arcobjflag1 As Short
        Dim L1 As Double
        Dim L2 As Double
        Dim Dline_err As String
        Dim Reply As Short
        ' X of the point picked in cases 11 and 12, with el as its Y.
        Dim pp As Double
        ' X of the side point. It stays 0 when no side point was asked for.
        Dim en As Double
        ' Y of the side point, or Y of the picked point in cases 11 and 12. It stays 0 when no
        ' point was picked.
        Dim el As Double
        Dim r3 As Object
        Dim vert As Object
        ' Three-element array, indices 0 to 2, handed to AcadImport with each import of the result
        ' file.
        Dim list(2) As Double
        Dim When_method1 As Object
        Dim When_method2 As Object
        Dim When_method3 As Object
        Dim When_method4 As Object
        Dim When_method5 As Object
        ' Upper-cased direction reply in case 15. Only "C", "A" or empty end its prompt loop.
        Dim Dline1 As String
        Dim numreg1() As Short
        Dim numreg2() As Object
        Dim When_Del As Object
        ' Filled by readparameters. It provides ScaTA for Dline and lang for translating every
        ' message box text.
        Dim Parameters As GeneralParameters.Parameters

        ' This handler is active only until On Error Resume Next replaces it. Only failures during
        ' setup, parameter reading or the scale computation jump to L0.
        On Error GoTo L0

        ObjPart.Initialize()

        arcobjflag = 0

        ' Parameters must be filled before scale_c and convertstring use its fields.
        GlobalParams.generalParam.readparameters(Parameters)

        cp = New Double(2) {}

        ' Dline is computed once here and shared by all cases. A change to ScaTA therefore affects
        ' every construction.
        Dline = scale_c(Parameters.ScaTA)

        ' From here on, a failing statement is skipped and its target keeps its previous value.
        ' Errors never reach L0 again.
        On Error Resume Next
        ' Looking up a missing layer raises an error. That error is the signal to create the layer
        ' on the next line.
        layerName = acadapp.ActiveDocument.Layers("HorzEdit")
        If Err.Number <> 0 Then layerName = acadapp.ActiveDocument.Layers.Add("HorzEdit")
        ' New geometry drawn or imported by the construction routines lands on HorzEdit, which is
        ' also switched on.
        acadapp.ActiveDocument.activelayer = layerName
        acadapp.ActiveDocument.Layers.Item("HorzEdit").layeron = True

        RestoreACADWindow(10)
        On Error Resume Next
        ' Clears any error left from the layer lookup so it does not carry into later steps.
        Err.Clear()

        ' &H1B is the Escape virtual-key code, and a negative result means the key is currently
        ' down. The command then stops before any selection, resets the cursor and completes the
        ' progress bar.
        If GetAsyncKeyState(&H1BS) < 0 Then
            printstatus("<Cancel>", -1)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            ew.ProgressBar.Value = 100
            ProgressBarFinish()
            HorzSegments = False
            Exit Function
        End If

        ' Every case repeats the same pattern: select, clear errors, prompt, call one routine,
        ' then handle Ret_code.
        Select Case A8
            Case 0

                ' Case 0 only runs a line selection. It calls no routine and ignores the reply, so
                ' Ret_code stays 0 and no message follows.
                HorzSegmentSelect("Line's selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
            Case 1

                ' HorzSegmentSelect returns "exit" when the user leaves the selection. The ordinal
                ' passed (1, 2, 3) matches the ObjectsDel indices removed later in the same case.
                code = HorzSegmentSelect("First line selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second line selection. Press Enter to continue.", ObjLine2, ARC1, clreg, numreg1, numreg2, "line", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                ' Both lines are chosen before any value is asked for. Errors from the selection
                ' step are cleared here so the prompts start clean.
                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                ' The reply is converted to Single implicitly. An empty or non-numeric reply
                ' raises a conversion error that is skipped, so cloto1 keeps 0; a reply of "40"
                ' stores 40, while "" leaves 0, matching the <0> default shown.
                cloto1 = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. in:<0> ")
                ' EscPress is checked after every prompt so a cancelled entry leaves before any
                ' geometry is built.
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                ' A radius is stored in cloto here.
                cloto = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                ' The exit clotoid goes into cloto_in and is passed after the radius.
                cloto_in = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. out:<0> ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                ' The side point is requested only when Intersect reports the two lines as
                ' intersecting. Otherwise en and el go to the routine as 0.
                If Intersect(ObjLine1, ObjLine2) Then

                    ' Flag 128 allows arbitrary input at the following GetPoint.
                    code = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)

                    ' GetPoint returns X, Y and Z. Only the first two entries are used.
                    uytyu = acadapp.ActiveDocument.Utility.GetPoint
                    If EscPress Then
                        HorzSegments = False
                        Exit Function
                    End If
                    en = uytyu(0)
                    el = uytyu(1)
                End If

                L1 = scale_c(cloto_in)

                ' Arguments are passed in the order entry clotoid, radius, exit clotoid. The
                ' routine reports its outcome in Ret_code.
                Line_Line_Curve(Ret_code, ObjLine1, ObjLine2, cloto1, cloto, cloto_in, Dline, en, el, False)
                ' On this branch both picked lines, ObjectsDel entries 1 and 2, are removed before
                ' the result file is imported.
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()

                    ' When language is 2, PART_CL.DXF passes through ConvertFileCommatoPeriod
                    ' before AcadImport reads it.
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    ' AcadImport brings the file produced by the routine into the drawing.
                    AcadImport(Dline_err, list, 1)
                Else
                    ' Only code 1 is reported here. Codes 2 to 5 are reported after the outer
                    ' Select.
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 2 asks for one clotoid and a radius, then calls Line_Line_ReCurve with the same
            ' side-point handling as case 1.
            Case 2

                code = HorzSegmentSelect("First line selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second line selection. Press Enter to continue.", ObjLine2, ARC1, clreg, numreg1, numreg2, "line", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                ' Same implicit conversion: an empty reply leaves cloto1 at 0.
                cloto1 = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto.:<0>")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                cloto = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                If Intersect(ObjLine1, ObjLine2) Then

                    code = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)

                    uytyu = acadapp.ActiveDocument.Utility.GetPoint
                    If EscPress Then
                        HorzSegments = False
                        Exit Function
                    End If
                    en = uytyu(0)
                    el = uytyu(1)
                End If

                ' Unlike Line_Line_Curve, this routine receives no exit clotoid value.
                Line_Line_ReCurve(Ret_code, ObjLine1, ObjLine2, cloto1, cloto, Dline, en, el, False)
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 3 asks only for the radius. Line_Line_Fit_Cloto_Rad works from the two lines,
            ' that radius and the optional side point.
            Case 3

                code = HorzSegmentSelect("First line selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second line selection. Press Enter to continue.", ObjLine2, ARC1, clreg, numreg1, numreg2, "line", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                cloto = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                If Intersect(ObjLine1, ObjLine2) Then

                    code = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)

                    uytyu = acadapp.ActiveDocument.Utility.GetPoint
                    If EscPress Then
                        HorzSegments = False
                        Exit Function
                    End If
                    en = uytyu(0)
                    el = uytyu(1)
                End If

                ' Besides the two lines and the radius, only Dline and the side point are passed.
                Line_Line_Fit_Cloto_Rad(Ret_code, ObjLine1, ObjLine2, cloto, Dline, en, el)
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 4 asks for two clotoid lengths and no radius. Here cloto holds the exit value.
            Case 4

                code = HorzSegmentSelect("First line selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second line selection. Press Enter to continue.", ObjLine2, ARC1, clreg, numreg1, numreg2, "line", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                cloto1 = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. in:<0> ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                cloto = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. out:<0> ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                If Intersect(ObjLine1, ObjLine2) Then

                    code = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)

                    uytyu = acadapp.ActiveDocument.Utility.GetPoint
                    If EscPress Then
                        HorzSegments = False
                        Exit Function
                    End If
                    en = uytyu(0)
                    el = uytyu(1)
                End If

                ' Entry clotoid first, exit clotoid second.
                Line_Line_Fit_Cloto_Len(Ret_code, ObjLine1, ObjLine2, cloto1, cloto, Dline, en, el)
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 5 follows case 3's inputs but calls Line_Line_Fit_ReCloto.
            Case 5

                code = HorzSegmentSelect("First line selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second line selection. Press Enter to continue.", ObjLine2, ARC1, clreg, numreg1, numreg2, "line", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                cloto = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                If Intersect(ObjLine1, ObjLine2) Then

                    code = acadapp.ActiveDocument.Utility.InitializeUserInput(128, "Pick side")
                    acadapp.ActiveDocument.Utility.prompt("Pick side" & vbCrLf)

                    uytyu = acadapp.ActiveDocument.Utility.GetPoint
                    If EscPress Then
                        HorzSegments = False
                        Exit Function
                    End If
                    en = uytyu(0)
                    el = uytyu(1)
                End If

                ' The radius reply and the side point are the only user values passed.
                Line_Line_Fit_ReCloto(Ret_code, ObjLine1, ObjLine2, cloto, Dline, en, el)
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 6 picks line, arc, line with ordinals 1, 2 and 3 and asks for no numeric value.
            Case 6

                code = HorzSegmentSelect("First line selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                ' The arc goes into Objarc1. Objline only receives the unused line slot.
                code = HorzSegmentSelect("Arc selection. Press Enter to continue.", Objline, Objarc1, clreg, numreg1, numreg2, "arc", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second line selection. Press Enter to continue.", ObjLine2, ARC1, clreg, numreg1, numreg2, "line", 3, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                ' The fit uses only the three selections and Dline.
                Line_Arc_Line_Fit_Cloto(Ret_code, ObjLine1, ObjLine2, Objarc1, Dline)
                ' All three picked entities, ObjectsDel 1 to 3, are removed on this branch.
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(3).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    ObjectsDel(3).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 7 uses the same line, arc, line selection as case 6 and calls
            ' Line_Arc_Line_Fit_ReCloto.
            Case 7

                code = HorzSegmentSelect("Select first line", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Select arc", Objline, Objarc1, clreg, numreg1, numreg2, "arc", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Select second line", ObjLine2, ARC1, clreg, numreg1, numreg2, "line", 3, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                Line_Arc_Line_Fit_ReCloto(Ret_code, ObjLine1, ObjLine2, Objarc1, Dline)
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()
                    ObjectsDel(3).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()
                    ObjectsDel(3).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 8 picks two arcs into Objarc1 and ObjEve2. Objline is reused as the discarded
            ' line slot for both.
            Case 8

                code = HorzSegmentSelect("First arc selection. Press Enter to continue.", Objline, Objarc1, clreg, numreg1, numreg2, "arc", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second arc selection. Press Enter to continue.", Objline, ObjEve2, clreg, numreg1, numreg2, "arc", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                ' The first prompt, exit clotoid of arc 1, fills cloto_in. The second, entry
                ' clotoid of arc 2, fills cloto1. Both default to 0 on an empty reply.
                cloto_in = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. out (1):<0> ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                cloto1 = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. in (2):<0> ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                ' The two clotoid values sit between the two arcs in the argument list, matching
                ' the prompt order.
                Arc_Arc_Fit_Tangent(Ret_code, Objarc1, cloto_in, cloto1, ObjEve2, Dline)
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 9 asks for a single length between two arcs.
            Case 9

                code = HorzSegmentSelect("First arc selection. Press Enter to continue.", Objline, Objarc1, clreg, numreg1, numreg2, "arc", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second arc selection. Press Enter to continue.", Objline, ObjEve2, clreg, numreg1, numreg2, "arc", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                cloto = acadapp.ActiveDocument.Utility.getstring(False, "Enter length: ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If
                ' The length is converted to Single when it is stored in cloto.
                Arc_Arc_Fit_Tangent_Len(Ret_code, Objarc1, ObjEve2, cloto, Dline)
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 11 picks one arc and then a free point, with no side logic.
            Case 11

                code = HorzSegmentSelect("First arc selection. Press Enter to continue.", Objline, Objarc1, clreg, numreg1, numreg2, "arc", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                ' The point is read before the error clear. pp and el take its X and Y.
                uytyu = acadapp.ActiveDocument.Utility.GetPoint(, "Pick point" & vbCrLf)
                pp = uytyu(0)
                el = uytyu(1)

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                cloto_in = acadapp.ActiveDocument.Utility.getstring(False, "Enter cloto. out (1):<0> ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                ' The point goes in as pp and el, followed by the exit clotoid and the arc.
                Arc_Point_Fit_Tangent(Ret_code, pp, el, cloto_in, Objarc1, Dline)
                ' Only one entity was picked, so only ObjectsDel(1) is removed.
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()

                    ObjectsDel(1).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 12 picks one line and a free point and asks for no numeric value.
            Case 12

                code = HorzSegmentSelect("Line's selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                uytyu = acadapp.ActiveDocument.Utility.GetPoint(, "Pick point" & vbCrLf)
                pp = uytyu(0)
                el = uytyu(1)

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                ' The picked point's X and Y follow Dline in the arguments.
                LineEdge_Point_FitArc(Ret_code, ObjLine1, Dline, pp, el)
                ' No ObjectsDel entry is removed here, so the picked line stays while the result
                ' file is imported.
                If Ret_code = errors Then

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 13 picks one line, then a side point and a radius.
            Case 13

                code = HorzSegmentSelect("Line's selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                ' Unlike the two-line cases, the side point is always asked for, with no Intersect
                ' test.
                uytyu = acadapp.ActiveDocument.Utility.GetPoint(, "Pick side" & vbCrLf)
                en = uytyu(0)
                el = uytyu(1)

                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                cloto = acadapp.ActiveDocument.Utility.getstring(False, "Enter radius: ")
                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                ' Wrapping CDbl(cloto) in parentheses passes a temporary value. The routine
                ' therefore cannot change cloto.
                LineEdge_Radius_FitArc(Ret_code, ObjLine1, (CDbl(cloto)), Dline, en, el)
                ' As in case 12, the picked line is not removed before import.
                If Ret_code = errors Then

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 14 picks two lines and asks for nothing more.
            Case 14

                code = HorzSegmentSelect("First line selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second line selection. Press Enter to continue.", ObjLine2, ARC1, clreg, numreg1, numreg2, "line", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                LineEdge_Line_FitArc(Ret_code, ObjLine1, ObjLine2, Dline)
                ' Only ObjectsDel(2), the second line, is removed. The first line stays.
                If Ret_code = errors Then
                    ObjectsDel(2).Delete()

                    ObjectsDel(2).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 15 picks two arcs and then asks for a turning direction.
            Case 15

                code = HorzSegmentSelect("First arc selection. Press Enter to continue.", Objline, Objarc1, clreg, numreg1, numreg2, "arc", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second arc selection. Press Enter to continue.", Objline, ObjEve2, clreg, numreg1, numreg2, "arc", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

' Target of the direction prompt loop below.
TOP:

                ' The reply is upper-cased so "c" and "a" are accepted as well.
                Dline1 = acadapp.ActiveDocument.Utility.getstring(False, "Direction (ClockWiseS/Anticlockwise): ")
                Dline1 = UCase(Dline1)

                ' An empty reply ends the command with False. Any other text besides C or A asks
                ' again, so "x" loops while "c" proceeds.
                If Dline1 <> "C" And Dline1 <> "A" Then
                    If Dline1 = "" Then
                        HorzSegments = False
                        Exit Function
                    Else
                        GoTo TOP
                    End If
                End If

                ' The flag sign depends on both the direction and which arc is smaller. With radii
                ' 100 and 200, "C" gives -1; with 300 and 200, "C" gives 1. Equal radii follow the
                ' second branch.
                If Objarc1.r < ObjEve2.r Then
                    If Dline1 = "C" Then
                        arcobjflag = -1
                    Else
                        arcobjflag = 1
                    End If
                Else
                    If Dline1 = "C" Then
                        arcobjflag = 1
                    Else
                        arcobjflag = -1
                    End If
                End If

                ' arcobjflag carries the chosen orientation into Arc_Arc_Fit_Cloto.
                Arc_Arc_Fit_Cloto(Ret_code, Objarc1, ObjEve2, Dline, arcobjflag)
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()

                    ObjectsDel(1).Erase()
                    ObjectsDel(2).Erase()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 16 picks one line and one arc.
            Case 16

                code = HorzSegmentSelect("Line's selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "line", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Arc's selection. Press Enter to continue.", Objline, Objarc1, clreg, numreg1, numreg2, "arc", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                ' The routine runs before the window restore and the Escape check. A pending
                ' Escape leaves with False without importing the computed result.
                Line_Arc_Fit_Cloto(Ret_code, ObjLine1, Objarc1, Dline)

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                ' Both picked entities are removed with Delete only before import.
                If Ret_code = errors Then
                    ObjectsDel(1).Delete()
                    ObjectsDel(2).Delete()

                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

            ' Case 17 stores the first arc in ARC1, through the arc slot, and the second in
            ' Objarc1.
            Case 17

                code = HorzSegmentSelect("First arc selection. Press Enter to continue.", ObjLine1, ARC1, clreg, numreg1, numreg2, "arc", 1, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                code = HorzSegmentSelect("Second arc selection. Press Enter to continue.", Objline, Objarc1, clreg, numreg1, numreg2, "arc", 2, False, 0)
                If code = "exit" Then
                    HorzSegments = False
                    Exit Function
                End If

                ' Connect_Arcs receives ARC1 and Objarc1. As in case 16, it runs before the Escape
                ' check.
                Connect_Arcs(Ret_code, ARC1, Objarc1, Dline)

                RestoreACADWindow(100)
                On Error Resume Next
                Err.Clear()

                If EscPress Then
                    HorzSegments = False
                    Exit Function
                End If

                ' No ObjectsDel entry is removed here, so both picked arcs stay while the result
                ' is imported.
                If Ret_code = errors Then
                    If language = 2 Then ConvertFileCommatoPeriod(AppPath & "\PART_CL.DXF")

                    Dline_err = AppPath & "\PART_CL.DXF"
                    AcadImport(Dline_err, list, 1)
                Else
                    If Ret_code = 1 Then

                        MsgBox(convertstring("Can't create requested segment", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
                    End If
                End If

        End Select

        ' Codes 2 to 5 from any routine are reported here once, after the case has finished.
        ' Ret_code 0 and 1 show nothing at this step.
        Select Case Ret_code
            Case 2

                MsgBox(convertstring("Line not selected", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
            Case 3

                MsgBox(convertstring("No radius or no selected arc", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
            Case 4

                MsgBox(convertstring("Cloto. in - Cloto. out overlap", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
            Case 5

                MsgBox(convertstring("Tangent not on line", Parameters.lang), MsgBoxStyle.OkOnly, AppVerName)
        End Select

        ' Keeps the normal path from running into the L0 handler.
        Exit Function

' Reached only from setup errors raised before error skipping began. It sets v and leaves with the
' result at its default.
L0:
        v = 0

        Exit Function
    End Function

End Module
