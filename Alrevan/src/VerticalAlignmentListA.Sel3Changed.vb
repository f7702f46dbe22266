' Switches the longitudinal-profile form between views when a Sel3 entry is chosen. It clears the
' active CAD drawing if it is not acadDoc, shows or hides labels and grids, points the shared ObT
' and obd references at the grids for that view, fills them, and sets which ToolAlt items are
' enabled. Indexes 0–3 are fixed views; any other index loads an alternative centerline through
' FillAlternativeGrid, which can turn tangent values into radii with TTtoRadius1. Sel3_Enter calls
' an update routine chosen by the selection that Sel3 holds when it gains focus.
Option Compare Text
Option Strict Off
Option Explicit On
Imports log4net

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports System.Math
Partial Friend Class VerticalAlignmentListA
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Each branch runs in the same order: clear the drawing, set which controls are visible, lay
	''' out and bind the grids, fill them, then enable tool items. Later code relies on ObT and obd,
	''' so each branch must set them before filling.
	''' </summary>
	Private Sub Sel3_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sel3.SelectedIndexChanged
		Dim Include As Object
        Dim mybuff As GeneralParameters.Parameters
        Dim st1() As Single, h1() As Single, TT1() As Single, TT2() As Single
        Dim i As Short, L As Short
        Dim st() As Single, h() As Single, TT() As Single
        Dim numst As Short
        Dim docLocked As Boolean
        ' Any runtime error jumps to ErrHandler, which releases the document lock if a branch took
        ' it and then leaves quietly.
        On Error GoTo ErrHandler
        GlobalParams.generalParam.readparameters(mybuff)


        Restoreacadwindow(0)
        ' Ta1 is a shared field that keeps the chosen index for other routines.
        Ta1 = Sel3.SelectedIndex
        ' Destype is placed at Design's left edge plus Label2's width, level with Label2, and
        ' shows the chosen entry's text as a caption.
        With Longtdu.Destype
            .Left = Longtdu.Design.Left + Longtdu.Label2.Width
            .Top = Longtdu.Label2.Top
            .Text = VB6.GetItemString(Sel3, Sel3.SelectedIndex)
        End With
        Dim T As Object

        Select Case Sel3.SelectedIndex
            Case 0
                If Acadversion = True Then
                    ' Option Compare Text makes this name comparison case-insensitive. The drawing
                    ' is erased only when the active document differs from acadDoc.
                    If acadapp.ActiveDocument.Name = acadDoc.Name Then

                    Else
                        ' The lock is taken before sending commands, and docLocked records this so
                        ' the error handler can release it if SendCommand fails.
                        Lockyours(0, 1, 1, Doc1)
                        docLocked = True
                        If Acadversion = True Then
                            ' Sends erase, selects all, then sends an extra Enter to end object
                            ' selection and run the erase.
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr)
                        Else
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr & "regen" & vbCr & Chr(27))
                        End If

                        Lockyours(0, 0, 0, Doc1)
                        docLocked = False

                    End If
                End If
                Label2.Visible = True
                La3.Visible = False
                La4.Visible = False
                LeftE.Visible = False
                RightE.Visible = False

                ' Mode 0 pairs the Topo and Design grids. Cases 1 and 2 use mode 1 with Topo1 and
                ' Design1, case 3 uses mode 2 with Utilities, and other indexes use mode 5 with
                ' AlternativeDes.
                Arranget(0, 0, Longtdu.Topo, Longtdu.Design)
                Longtdu.Utilities.Visible = False


                Longtdu.Topo1.Visible = False
                Longtdu.Design1.Visible = False

                Longtdu.Topo.Visible = True
                Longtdu.Design.Visible = True
                Longtdu.AlternativeDes.Visible = False

                ' ObT and obd are form-level references that later calls (updateallslopesLong,
                ' redraw, okbutton_Click) treat as the current topography and design grids.
                ObT = Longtdu.Topo
                obd = Longtdu.Design
                ' When GlobalGas is 1, Include1 is not shown again here, so it keeps whatever
                ' visibility it already had.
                If GlobalGas <> 1 Then Include1.Visible = True
                Acc.Visible = True
                BySec.Visible = True
                ' In this view, tool items 4 and 6 are disabled and the others enabled. Cases 1–3
                ' enable only items 1 and 5, and the alternative view enables all six.
                ToolAlt.Items.Item(1).Enabled = True
                ToolAlt.Items.Item(2).Enabled = True
                ToolAlt.Items.Item(3).Enabled = True
                ToolAlt.Items.Item(4).Enabled = False
                ToolAlt.Items.Item(5).Enabled = True
                ToolAlt.Items.Item(6).Enabled = False


            Case 1
                If Acadversion = True Then
                    If acadapp.ActiveDocument.Name = acadDoc.Name Then

                    Else
                        Lockyours(0, 1, 1, Doc1)
                        docLocked = True
                        If Acadversion = True Then
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr)
                        Else
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr & "regen" & vbCr & Chr(27))
                        End If

                        Lockyours(0, 0, 0, Doc1)
                        docLocked = False
                    End If
                End If
                Include1.Visible = False
                If Not Include Is Nothing Then Include.Visible = False
                Acc.Visible = False
                BySec.Visible = False
                Label2.Visible = False
                La3.Visible = True
                La4.Visible = True
                LeftE.Visible = True
                RightE.Visible = True
                Arranget(1, 0, Longtdu.Topo1, Longtdu.Design1)

                Longtdu.Utilities.Visible = False
                Longtdu.Utilities.Visible = False
                Longtdu.Topo1.Visible = True
                Longtdu.Design1.Visible = True
                Longtdu.Topo.Visible = False
                Longtdu.Design.Visible = False
                Longtdu.AlternativeDes.Visible = False
                ObT = Longtdu.Topo1
                obd = Longtdu.Design1
                ' GetRS3 fills the station, height and two tangent arrays, and returns the two
                ' counts in L and i. This branch uses i with TT2 and h1; case 2 uses L with TT1
                ' and st1.
                GetRS3(st1, h1, TT1, TT2, L, i)

                ' With i = 0 there is no data for this side, so the grid is filled from edges
                ' instead of written by PutLongFromCross.
                If i > 0 Then
                    PutLongFromCross(TT2, h1, i, "LongDESR", False)
                    FillDitch()
                Else
                    FillEdges()
                End If
                ' Slopes are recalculated on obd (Design1 here) only after the grid has been
                ' filled, so they reflect the new rows.
                updateallslopesLong(obd)

                ' Redraw, zoom extents and regen make the picture show the refreshed grids in
                ' full.
                ObT.Redraw = True
                VerticalAlignmentPic.Pic.ZoomExtents()
                VerticalAlignmentPic.Pic.Regen(0)

                ToolAlt.Items.Item(1).Enabled = True
                ToolAlt.Items.Item(2).Enabled = False
                ToolAlt.Items.Item(3).Enabled = False
                ToolAlt.Items.Item(4).Enabled = False
                ToolAlt.Items.Item(5).Enabled = True
                ToolAlt.Items.Item(6).Enabled = False
            Case 2
                If Acadversion = True Then
                    If acadapp.ActiveDocument.Name = acadDoc.Name Then

                    Else
                        Lockyours(0, 1, 1, Doc1)
                        docLocked = True
                        If Acadversion = True Then
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr)
                        Else
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr & "regen" & vbCr & Chr(27))
                        End If

                        Lockyours(0, 0, 0, Doc1)
                        docLocked = False
                    End If
                End If
                Include1.Visible = False
                If Not Include Is Nothing Then Include.Visible = False
                Acc.Visible = False
                BySec.Visible = False
                Label2.Visible = False
                La3.Visible = True
                La4.Visible = True
                LeftE.Visible = True
                RightE.Visible = True
                Arranget(1, 0, Longtdu.Topo1, Longtdu.Design1)

                Longtdu.Topo1.Visible = True
                Longtdu.Design1.Visible = True
                Longtdu.Topo.Visible = False
                Longtdu.Design.Visible = False
                Longtdu.AlternativeDes.Visible = False
                ObT = Longtdu.Topo1
                obd = Longtdu.Design1

                GetRS3(st1, h1, TT1, TT2, L, i)
                ' Same as case 1, but with L > 0 the TT1/st1 data is written under "LongDESL".
                If L > 0 Then
                    PutLongFromCross(TT1, st1, L, "LongDESL", False)
                    FillDitch()
                Else
                    FillEdges()
                End If
                updateallslopesLong(obd)

                ObT.Redraw = True
                VerticalAlignmentPic.Pic.ZoomExtents()
                VerticalAlignmentPic.Pic.Regen(0)

                ToolAlt.Items.Item(1).Enabled = True
                ToolAlt.Items.Item(2).Enabled = False
                ToolAlt.Items.Item(3).Enabled = False
                ToolAlt.Items.Item(4).Enabled = False
                ToolAlt.Items.Item(5).Enabled = True
                ToolAlt.Items.Item(6).Enabled = False
            Case 3
                If Acadversion = True Then
                    If acadapp.ActiveDocument.Name = acadDoc.Name Then

                    Else
                        Lockyours(0, 1, 1, Doc1)
                        docLocked = True
                        If Acadversion = True Then
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr)
                        Else
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr & "regen" & vbCr & Chr(27))
                        End If

                        Lockyours(0, 0, 0, Doc1)
                        docLocked = False
                    End If
                End If
                If GlobalGas = 1 Then
                    Include1.Visible = False
                Else
                    Include1.Visible = True
                End If
                If Not Include Is Nothing Then Include.Visible = True
                Acc.Visible = True
                BySec.Visible = True
                Label2.Visible = True
                La3.Visible = False
                La4.Visible = False
                LeftE.Visible = False
                RightE.Visible = False
                ' This branch does not reassign obd, so obd still refers to whichever design grid
                ' an earlier selection set.
                Arranget(2, 0, Longtdu.Topo, Longtdu.Utilities)

                Longtdu.Topo1.Visible = False
                Longtdu.Design1.Visible = False

                Longtdu.Topo.Visible = True
                Longtdu.Design.Visible = False
                Longtdu.Utilities.Visible = True
                Longtdu.AlternativeDes.Visible = False
                ObT = Longtdu.Topo


                ' Only the topography grid is refilled for the utilities view.
                Fillnum10(ObT)
                ObT.Redraw = True
                VerticalAlignmentPic.Pic.ZoomExtents()
                VerticalAlignmentPic.Pic.Regen(0)
                ToolAlt.Items.Item(1).Enabled = True
                ToolAlt.Items.Item(2).Enabled = False
                ToolAlt.Items.Item(3).Enabled = False
                ToolAlt.Items.Item(4).Enabled = False
                ToolAlt.Items.Item(5).Enabled = True
                ToolAlt.Items.Item(6).Enabled = False
            ' Reached for any index above 3, and also for -1 when nothing is selected.
            Case Else
                If Acadversion = True Then
                    If acadapp.ActiveDocument.Name = acadDoc.Name Then

                    Else
                        Lockyours(0, 1, 1, Doc1)
                        docLocked = True
                        If Acadversion = True Then
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr)
                        Else
                            acadapp.ActiveDocument.SendCommand("erase" & vbCr & "all" & vbCr & vbCr & "regen" & vbCr & Chr(27))
                        End If

                        Lockyours(0, 0, 0, Doc1)
                        docLocked = False
                    End If
                End If

                ' The alternative view shows Topo next to AlternativeDes, and obd is bound to
                ' AlternativeDes so slope updates and okbutton_Click act on it.
                Arranget(5, 0, Longtdu.Topo, Longtdu.AlternativeDes)
                ObT = Longtdu.Topo
                obd = Longtdu.AlternativeDes
                Longtdu.AlternativeDes.Visible = True
                Longtdu.Utilities.Visible = False
                Longtdu.Topo1.Visible = False
                Longtdu.Design1.Visible = False

                Longtdu.Topo.Visible = True
                Longtdu.Design.Visible = False
                Longtdu.AlternativeDes.Visible = True
                ToolAlt.Items.Item(1).Enabled = True
                ToolAlt.Items.Item(2).Enabled = True
                ToolAlt.Items.Item(3).Enabled = True
                ToolAlt.Items.Item(4).Enabled = True
                ToolAlt.Items.Item(5).Enabled = True
                ToolAlt.Items.Item(6).Enabled = True

                ' The alternative centerline is looked up by Globalvalue and the entry's text.
                ' When numst is 0, the grid keeps its previous rows.
                GetAlternativeCenterline(Globalvalue, VB6.GetItemString(Sel3, Sel3.SelectedIndex), st, h, TT, numst)
                If numst > 0 Then
                    FillAlternativeGrid(st, h, TT, numst)
                End If

        End Select
        T = 0
        ' FromSel3 is raised only around the okbutton_Click call made when Fl is 5, so that
        ' routine can tell it was triggered by a selection change.
        FromSel3 = True
        If Fl = 5 Then
            okbutton_Click(okbutton, New System.EventArgs())
        End If
        FromSel3 = False
        Exit Sub
' The error is dropped. Only the lock is undone, so the form may be left partly switched.
ErrHandler:
        ' Resume Next
        If docLocked Then Lockyours(0, 0, 0, Doc1)
        T = 0
    End Sub

    ''' <summary>
    ''' Turns tangent values into radii at each interior vertex. It takes the grade of the segment
    ''' before and after point i, and sets r(i) = TT(i) / |grade after − grade before|. Example:
    ''' stations 0, 100, 200 with heights 10, 12, 11 give grades 0.02 and −0.01, a change of 0.03,
    ''' so TT(2) = 3 gives r(2) = 100.
    ''' </summary>
    Sub TTtoRadius1(ByRef TT() As Single, ByRef h() As Single, ByRef st() As Single, ByRef r() As Single, ByRef num As Short)
        Dim f As Object, SL1 As Object
        Dim H1a, H2a, s1, s2 As Single
        Dim y As Single, i As Object
        On Error GoTo ErrHandler
        If num > 0 Then
            ' ReDim without Preserve clears r to zeros over 0..num, so points 1 and num, which the
            ' loop skips, stay 0.
            ReDim r(num)
            For i = 2 To num - 1
                H1a = h(i - 1)
                s1 = st(i - 1)
                H2a = h(i)
                s2 = st(i)
                ' A zero-length segment skips the division, and the grade from the previous pass
                ' is used instead.
                If s2 - s1 = 0 Then

                Else
                    SL1 = (H2a - H1a) / (s2 - s1)
                End If
                H1a = h(i)
                s1 = st(i)
                H2a = h(i + 1)
                s2 = st(i + 1)
                If s2 - s1 = 0 Then

                Else
                    f = (H2a - H1a) / (s2 - s1)
                End If
                y = TT(i)
                ' Equal grades mean no vertical curve, so r(i) stays 0 instead of dividing by
                ' zero.
                If System.Math.Abs(f - SL1) <> 0 Then r(i) = y / System.Math.Abs(f - SL1)
            Next i
        End If

        Exit Sub
' On error the partly filled r is kept and the caller goes on without knowing.
ErrHandler: Err.Clear()
    End Sub

    ''' <summary>
    ''' Fills AlternativeDes with one row per station: the index in column 0, station in 1, height
    ''' in 2, and in column 4 either a radius (when RT2 is 1) or the raw tangent value. Zero values
    ''' leave column 4 blank.
    ''' </summary>
    Private Sub FillAlternativeGrid(ByRef st() As Single, ByRef h() As Single, ByRef TT() As Single, ByRef numst As Short)
        Dim i As Object
        Dim mybuff As GeneralParameters.Parameters
        Dim r() As Single
        Dim j As Object
        On Error GoTo ErrHandler
        GlobalParams.generalParam.readparameters(mybuff)
        If mybuff.RT2 = 1 Then TTtoRadius1(TT, h, st, r, numst)

        With Longtdu.AlternativeDes
            ' Setting Rows to 1 drops all data rows and keeps the header row, so AddItem at i
            ' places station i on row i.
            .Rows = 1
            For i = 1 To numst
                .AddItem("", i)
                .set_TextMatrix(i, 0, CStr(i))

                .set_TextMatrix(i, 1, CStr(st(i)))
                .set_TextMatrix(i, 2, CStr(h(i)))
                If mybuff.RT2 = 1 Then
                    If r(i) <> 0 Then .set_TextMatrix(i, 4, CStr(r(i)))
                Else
                    If TT(i) <> 0 Then .set_TextMatrix(i, 4, CStr(TT(i)))
                End If

            Next i
            j = Longtdu.AlternativeDes
            ' Slopes are recalculated once all stations are in, before the empty trailing row is
            ' added.
            updateallslopesLong(j)
            ' The blank last row is left open for entering a new point.
            .AddItem("", .Rows)
        End With
        Exit Sub
ErrHandler: Err.Clear()
    End Sub
    Private Sub Sel3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sel3.Enter
        Dim T As Object
        ' Option Compare Text makes the "design1" test case-insensitive. Index 3 and -1 trigger no
        ' update.
        If Sel3.SelectedIndex = 1 Or (Sel3.SelectedIndex = 2 And obd.Name = "design1") Then
            UpdateLongeTud(T)
        ElseIf Sel3.SelectedIndex > 3 Then
            UpdateAlternative("")
        End If

    End Sub

End Class
