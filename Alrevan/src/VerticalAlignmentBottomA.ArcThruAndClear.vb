' Lets the user edit the vertical alignment tables interactively. ArcThru5 repeatedly takes a
' picked point and writes a curve value, from RoadLayout.Lcurve, into column 4 of the obd grid.
' DesClear5 and TopoClear5 first ask for confirmation, then empty the grid chosen by Ta1 and
' refresh the profile view, the road list and the drawing. The AlternativeDes handlers move the
' cursor on Enter and recalculate slopes when a cell is left. They share form-level state
' (FlagChange3, flagChange, FLAG5, yy) that other code reads to learn what changed.
#Region "Imports"

Imports System.Math
#End Region

Partial Friend Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

#Region "Variable declarations"

#End Region



#Region "ARCTHRU"
    ''' <summary>
    ''' Loops on point picks until a pick raises an error, such as Esc, and then unchecks ArcMode.
    ''' Each pick uses the obd row under the cursor together with its neighbours above and below.
    ''' </summary>
    Public Sub ArcThru5()

        ' Errors are cleared at the top of each pass and tested after the pick and after the grid
        ' reads, so a failure in either step ends or restarts the pass instead of stopping the
        ' sub.
        On Error Resume Next

        Dim i As Object
        Dim Len_Renamed As Single

        Dim param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(param)

        Dim smax, x, rs, kg As Object, rd, y As Single, Exita As Boolean
        Dim k, CENT As Object
        Dim f As Object
        Dim norm, norm1 As Object, AsImp, AsCon, Dif1, j5 As Single
        Dim SCALA, SCALZ As Single
        ROADS.GetSca(SCALA, SCALZ)
        ' Scale_fact is horizontal scale over vertical scale. For example, SCALA 1000 and SCALZ
        ' 100 give 10; it converts the picked Y back to elevation units below.
        Scale_fact = SCALA / SCALZ


        ' The box is checked just before the test, so the branch below always runs.
        ArcMode.CheckState = System.Windows.Forms.CheckState.Checked

        If ArcMode.CheckState = System.Windows.Forms.CheckState.Checked Then

            f = Design.row
            Longtdu.Topo.Redraw = True
            Exita = False
            Do Until Exita
                Err.Clear()
                Doc1.utility.InitializeUserInput(128, "")
                CENT = Doc1.utility.GetPoint(, "Pick Point/(Esc)nd:")


                If Err.Number <> 0 Then
                    ArcMode.CheckState = System.Windows.Forms.CheckState.Unchecked

                    Exita = True

                Else
                    With obd
                        ' On the first or last row there is no neighbour on both sides. The cursor
                        ' is then moved to the first row with the marker back colour; if no row
                        ' has it, the sub exits unchecked.
                        If .row = .rows - 1 Or .row = 1 Then

                            For k = 1 To .rows - 1
                                .row = k
                                If .CellBackColor = -2147483635 Then
                                    norm = 5
                                    Exit For
                                End If
                            Next k
                            If norm <> 5 Then
                                ArcMode.CheckState = System.Windows.Forms.CheckState.Unchecked
                                Exit Sub

                            End If
                        End If
                        ' Previous, current and next rows supply columns 1 and 2 to Lcurve. A
                        ' missing row raises an error that the following check turns into a new
                        ' pick.
                        Len_Renamed = .TextMatrix(.row - 1, 1)
                        norm1 = .TextMatrix(.row - 1, 2)
                        AsImp = .TextMatrix(.row, 1)
                        AsCon = .TextMatrix(.row, 2)
                        Dif1 = .TextMatrix(.row + 1, 1)
                        j5 = .TextMatrix(.row + 1, 2)
                        If Err.Number <> 0 Then Continue Do
                        smax = Gmin * Scale_fact
                        ' The picked Y is shifted by Gmin in drawing units and rescaled. With Gmin
                        ' 50, Scale_fact 10 and a pick at Y 200: smax is 500 and y is (200+500)/10
                        ' = 70.
                        y = (CENT(1) + smax) / Scale_fact

                        rd = RoadLayout.Lcurve(Len_Renamed, norm1, AsImp, AsCon, Dif1, j5, (CENT(0)), y)


                        ' A zero result means Lcurve found no curve through the point, so column 4
                        ' is left unchanged.
                        If rd = 0 Then
                            RoadsVAList.Activate()
                            MsgBox(convertstring("No such a curve", param.lang), MsgBoxStyle.Information, AppVerName)

                        ElseIf param.RT2 = 1 Then
                            ' With RT2 = 1 the result is divided by the change in grade. Example:
                            ' rows (100,10), (200,12) and (300,9) give x = 0.02 and kg = -0.03, so
                            ' rd = 2 gives 2/0.05 = 40 in column 4.
                            i = .row
                            x = Nothing
                            kg = Nothing
                            .row = .row - 1
                            .col = 2
                            norm1 = CSng(.Text)
                            .col = 1
                            Len_Renamed = .Text

                            .row = i
                            .col = 2
                            AsCon = .Text
                            .col = 1
                            AsImp = .Text
                            ' Equal column 1 values on both rows would divide by zero, so x stays
                            ' Nothing and the ratio step is skipped.
                            If AsImp - Len_Renamed = 0 Then GoTo popo
                            x = (AsCon - norm1) / (AsImp - Len_Renamed)
popo:
                            .row = i
                            .col = 2
                            norm1 = CSng(.Text)
                            .col = 1
                            Len_Renamed = .Text
                            .row = i + 1
                            .col = 2
                            AsCon = .Text
                            .col = 1
                            AsImp = .Text
                            If AsImp - Len_Renamed = 0 Then GoTo koko
                            kg = (AsCon - norm1) / (AsImp - Len_Renamed)
koko:
                            .row = i
                            .col = 4
                            ' When both slopes are equal, or either slope could not be computed,
                            ' the division is skipped and column 4 keeps its old value.
                            If x IsNot Nothing AndAlso kg IsNot Nothing AndAlso Math.Abs(kg - x) > 0 Then
                                rs = rd / Math.Abs(kg - x)
                                If rs = 0 Then
                                    .Text = ""
                                Else
                                    .TextMatrix(.row, 4) = makestring(Math.Abs(rs))
                                End If
                            End If

                        Else
                            ' Otherwise the magnitude of the Lcurve result is stored directly.
                            .TextMatrix(.row, 4) = makestring(Math.Abs(rd))

                        End If
                        ' Both change flags are raised after every pick that reaches this point,
                        ' even when Lcurve returned zero.
                        FlagChange3 = 1
                        flagChange = True

                    End With
                End If
            Loop
            ArcMode.CheckState = System.Windows.Forms.CheckState.Unchecked
            Exit Sub
        End If
        Exit Sub

popo2:
        If Err.Number = 13 Then Resume Next
        f = 0

    End Sub

    ''' <summary>
    ''' Shows the RoadLONG dialog modally. FlagChange3 becomes 1 when Sel3 is on its first entry and
    ''' 2 otherwise; NoCancel then decides whether the list's OK handler runs. Errors resume at the
    ''' next line.
    ''' </summary>
    Public Sub DhCMD5()

        On Error GoTo popo3

        Dim aru As RoadLONG
        aru = New RoadLONG
        aru.ShowDialog()

        If RoadsVAList.Sel3.SelectedIndex = 0 Then

            FlagChange3 = 1
        Else

            FlagChange3 = 2
        End If

        If NoCancel Then
            RoadsVAList.okbutton_Click(Nothing, New System.EventArgs())
            ' Clearing the name follows the OK handler, so the handler still sees the old value.
            kiam5(0).RoadName = ""
        End If
        Exit Sub


popo3:
        Resume Next

    End Sub

    ''' <summary>
    ''' Ta1 picks both the wording of the warning and the grid to empty. Ditch right and left share
    ''' Design1, with only the change flag telling them apart.
    ''' </summary>
    Public Sub DesClear5()
        Dim neck As Object, Nchar As String

        Dim param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(param)

        Select Case Ta1
            Case 0
                Nchar = "design data"
            Case 1
                Nchar = "ditch right data"
            Case 2
                Nchar = "ditch left data"
            Case 3
                Nchar = "utilities data"
            Case Else
                Nchar = "alternative centerline"
        End Select
        neck = MsgBox(convertstring("About to erase all", param.lang) & " " & Nchar & "!! ", MsgBoxStyle.OkCancel, convertstring("warning", param.lang))

        If neck = MsgBoxResult.Ok Then
            Insert5 = False

            Select Case Ta1
                Case 0
                    With Design
                        ' Cutting to one row and growing back to two removes every data row and
                        ' leaves the header row plus one empty row.
                        .Rows = 1
                        .Rows = 2
                    End With

                Case 1, 2
                    With Design1
                        .Rows = 1
                        .Rows = 2
                    End With

                    If Ta1 = 1 Then
                        ChangeRDitchInVer = True
                    ElseIf Ta1 = 2 Then
                        ChangeLDitchInVer = True
                    End If

                Case 3
                    With Utilities
                        .Rows = 1
                        .Rows = 2
                        ' The new blank utilities row is renumbered at once; the other grids are
                        ' not.
                        Fillnum10(Utilities)
                    End With

                Case Else
                    With AlternativeDes
                        .Rows = 1
                        .Rows = 2
                    End With


            End Select

            ' The -5000.55 sentinel lets the next test see whether ZoomInitiate changed the
            ' coordinates. ZoomEnd runs only in that case.
            Lastx1 = -5000.55
            Lasty1 = -5000.55
            VerticalAlignmentPic.Pic.ZoomInitiate(Lastx1, Lasty1)
            ' From here to the end of the sub, errors in the refresh and drawing steps are
            ' skipped.
            On Error Resume Next
            If Lastx1 <> -5000.55 Then VerticalAlignmentPic.Pic.ZoomEnd()
            VerticalAlignmentPic.Pic.ZoomFunction = 1
            VerticalAlignmentPic.Pic.Refresh("strErr")

            If RoadsVAList.Sel3.SelectedIndex = 1 Or RoadsVAList.Sel3.SelectedIndex = 2 Then Call RoadsVAList.UpdateLongeTud(1)
            If AcadVersion Then
                ' The drawing is erased only when the active document is not acadDoc; the document
                ' is locked around the command.
                If acadapp.ActiveDocument.Name <> acadDoc.Name Then

                    Call Lockyours(False, 1, 1, Doc1)

                    acadapp.ActiveDocument.SendCommand("erase" & Chr(13) & "all" & Chr(13) & Chr(13) & "regen" & Chr(13) & Chr(13))

                    Call Lockyours(False, False, False, Doc1)
                End If
            End If
            Call RoadsVAList.OkNoGet()

        End If

        ' Runs whether or not the user confirmed.
        ProgressBarFinish()


    End Sub
    ''' <summary>
    ''' Works like DesClear5 for the topography grids: Topo when Ta1 is 0, Topo1 when Ta1 is 1 or 2.
    ''' For any other Ta1 no grid is emptied, but the list, gas and drawing updates still run after
    ''' confirmation.
    ''' </summary>
    Public Sub TopoClear5()

        Dim param As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(param)

        Dim neck As Object
        neck = MsgBox(convertstring("About to erase all topography data  !!", param.lang) & " ", MsgBoxStyle.OkCancel, convertstring("warning", param.lang))
        If neck = MsgBoxResult.Ok Then

            Select Case Ta1
                Case 0
                    Topo.Rows = 1
                    Topo.Rows = 2
                Case 1, 2

                    Topo1.Rows = 1
                    Topo1.Rows = 2
            End Select

            Call RoadsVAList.UpdateLongeTud(0)

            Call RGas.UpdateGas()

            If AcadVersion Then
                If acadapp.ActiveDocument.Name <> acadDoc.Name Then

                    Call Lockyours(1, 1, False, Doc1)

                    ' Unlike DesClear5, this command sequence ends with an Escape character
                    ' instead of a second carriage return.
                    acadapp.ActiveDocument.SendCommand("erase" & Chr(13) & "all" & Chr(13) & Chr(13) & "regen" & Chr(27))

                    Call Lockyours(False, False, False, Doc1)
                End If
            End If
            Call RoadsVAList.OkNoGet()
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Highlights the clicked row through PaintROW, using column 0.
    ''' </summary>
    Private Sub AlternativeDes_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlternativeDes.ClickEvent
        With AlternativeDes
            Call PaintROW(AlternativeDes, .row, 0)
        End With
    End Sub

    ''' <summary>
    ''' Double-clicking marks the form as changed whatever cell is hit.
    ''' </summary>
    Private Sub AlternativeDes_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlternativeDes.DblClick
        flagChange = True
        With AlternativeDes

            Select Case .col
                Case 0, 1, 2, 3

            End Select

        End With
    End Sub

    ''' <summary>
    ''' Acts only on Enter and steps the cursor across columns 1 to 4, recalculating slopes on the
    ''' way. Any error jumps to the end of the sub.
    ''' </summary>
    Private Sub AlternativeDes_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles AlternativeDes.KeyPressEvent
        On Error GoTo UI

        With AlternativeDes


            Dim CurRow As Short


            CurRow = .row
            Dim KeyAscii As Short = eventArgs.KeyAscii
            Select Case KeyAscii

                Case Asc(vbCr)


                    ' Only Enter in columns 1 to 3 counts as an edit.
                    If AlternativeDes.col > 0 And AlternativeDes.col < 4 Then FlagChange3 = 1

                    ' Enter in column 0 inserts a blank row: it is appended and selected on the
                    ' last row, or inserted at the current index otherwise. Both cases renumber
                    ' the grid.
                    If .col = 0 Then
                        .col = 1
                        If .row = .Rows - 1 Then
                            .AddItem((""))
                            .row = .row + 1
                            Fillnum10(AlternativeDes)
                        Else
                            .AddItem((""), .row)
                            Fillnum10(AlternativeDes)
                        End If
                    ElseIf AlternativeDes.col = 4 Then
                        AlternativeDes.col = 1
                        If Not (AlternativeDes.row = .Rows - 1) Then AlternativeDes.row = AlternativeDes.row + 1
                    ElseIf AlternativeDes.col = 3 Then

                        ' yy keeps the row because the slope routines can move the cursor; the
                        ' cursor then returns to that row in the next column.
                        yy = AlternativeDes.row
                        updatebyslopeLong(AlternativeDes)
                        AlternativeDes.row = yy
                        AlternativeDes.col = 4
                    ElseIf .col = 2 Then
                        yy = .row
                        updateallslopesLong(AlternativeDes)
                        .row = yy
                        .col = 3

                    ElseIf .col = 1 Then
                        .col = 2

                    Else
                        Exit Sub

                    End If

                Case Else
                    Exit Sub
            End Select



            With AlternativeDes


                ' Scrolls one row when the cursor is between the second row and the last and
                ' TopRow is above |row-5|. For example, row 3 gives a limit of 2, so TopRow 3
                ' scrolls to 4.
                If Not (.row >= .Rows - 1) And .row > 1 Then
                    If .TopRow > Math.Abs(.row - 5) Then
                        .TopRow = .TopRow + 1
                    End If
                End If
            End With
            Exit Sub
        End With
UI:

    End Sub
    Private Sub AlternativeDes_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlternativeDes.LeaveCell
        ' FLAG5 works once: it is cleared before the update, so only the first cell left after it
        ' is set gets recalculated.
        If FLAG5 Then
            FLAG5 = False
            AlternativeDes.Redraw = False
            ' Redraw is off during the update so the intermediate cursor moves are not painted.
            ' Leaving column 3 renumbers the grid; leaving column 2 moves the cursor to column 3.
            If AlternativeDes.col = 3 Then
                yy = AlternativeDes.row
                updatebyslopeLong(AlternativeDes)

                AlternativeDes.row = yy
                Fillnum10(AlternativeDes)


            ElseIf AlternativeDes.col = 2 Then
                yy = AlternativeDes.row
                updateallslopesLong(AlternativeDes)

                AlternativeDes.row = yy
                AlternativeDes.col = 3
            End If
            AlternativeDes.Redraw = True
        End If

    End Sub
End Class
