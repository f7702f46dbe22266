' Handles the OK action of the vertical alignment form by saving the offset and scale settings,
' tidying the obd design-point grid, and redrawing the longitudinal profile. Ground points are
' read from ObT and design data comes from getdesigndata. When AcadVersion is false,
' RoadLongt.longROAD2 is given the long5.dxf path, the viewer loads that file, and the zoom saved
' at the start is put back. When AcadVersion is true, the drawing goes through the AutoCAD
' document, and a snapshot of the Design grid taken beforehand is compared afterwards to set
' flagChange. Option Compare Text makes every string comparison here, including the window-title
' check, case-insensitive.
Option Compare Text
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Double

Partial Friend Class VerticalAlignmentListA
	Inherits System.Windows.Forms.Form
    Sub OkNoGet()
        On Error GoTo err_Renamed
        Dim i As Short
        Dim scaleL As Single
        Dim scaleh As Short
        Dim roadssectionsRet As Short
        Dim m, TotalCol, o As Object
        Dim l, k, Tr, MEthod, NeoA4 As Object
        Dim Sapo As String
        Dim LengLast As Single
        Dim Lastdistant As Single
        Dim Lastdistant2 As Double
        Dim longes, OFffset As Single
        Dim z As Short
        Dim trans2555(2) As Double
        Dim trans2556(2) As Double
        Dim AA0015(1) As Double
        Dim L21015(2) As Double
        Dim L21016(2) As Double
        Dim myrows() As Single
        Dim myrows2() As Single
        Dim origpos As Boolean
        Dim contourstoinclude() As String
        Dim contcutots() As Single
        Dim counter As Short
        Dim smoothmethod99 As Short
        Dim minx, miny, maxx, maxy As Single
        Dim function1 As String
        Dim posx(), motion(), varp() As Single
        Dim count As Short
        Dim Obstans() As Single
        Dim Obstans2() As String
        Dim prtial() As Single
        Dim posy(), posy2() As Single
        Dim AA484(), AA485() As Double
        Dim StartingCh(), AA486(), t() As Single
        Dim Ajust As Boolean
        Dim parameters As GeneralParameters.Parameters
        Dim origrowOBD As Short
        ' The selected obd row is saved here and restored near the end, because the row removals
        ' and sorts below move the current row.
        origrowOBD = obd.row
        ROADS.OffsetL = CSng(Lef1.Text)
        ROADS.OffsetR = CSng(Ret1.Text)
        GlobalParams.generalParam.readparameters(parameters)
        parameters.UncheckDatumParam = UlockDatum.CheckState
        ' If either field is zero, both fields fall back to 1000 long and 100 height before being
        ' written, so a single zero also discards the other field's value.
        If CSng(Height5.Text) = 0 Or CSng(Long1.Text) = 0 _
            Then
            Long1.Text = CStr(1000)
            Height5.Text = CStr(100)
        End If
        parameters.HeightVerParam = CSng(Height5.Text)
        parameters.LongVerParam = CSng(Long1.Text)
        GlobalParams.generalParam.writeparameters(parameters)

        ' Single quotes in the road name are doubled so that the name stays inside the SQL string
        ' literal.
        If UlockDatum.CheckState = System.Windows.Forms.CheckState.Unchecked And AcadVersion Then
            Min5 = 0
            db.Execute("update roadslist set roadslist.minsaved=" & Min5 & "  where road='" & _
           Replace(Globalvalue, "'", "''") & "' ;")


        End If

        'save t2
        GET2t(t22, st22)
        If AcadVersion Then
            With Longtdu.Design
                'get new height and long values
                ReDim myrows(.Rows - 1)
                ' Takes a snapshot of Design columns 1 and 2, with index 0 left unused. After
                ' drawing, the loop at 274 compares this snapshot with the grid to set flagChange.
                ReDim myrows2(.Rows - 1)
                For m = 1 To .Rows - 1
                    myrows(m) = .TextMatrix(m, 1)
                    myrows2(m) = .TextMatrix(m, 2)
                    .row = m
                Next m

            End With
            If acadapp.ActiveDocument.WindowTitle <> Doc1.WindowTitle Then
                acadapp.ActiveDocument.Application.WindowState = 1
                Doc1.Application.WindowState = 1

            End If
        Else
            ' Stores the current view window in left2..bottom2 so that the same window can be
            ' re-zoomed after the new DXF is loaded.
            origpos = VerticalAlignmentPic.Pic.GetCurrentZoom(left2, top2, right2, bottom2)
        End If
        Select Case MEthod
            Case 2
                updateallslopesLong(obd)
            Case 3
                updatebyslopeLong(obd)
        End Select
        MEthod = 0

            Fact.Text = Math.Abs(CSng(Fact.Text))
            Insert5 = False
            Dim m78 As Short = 0
            Insert5 = False
            ' Runs only after a pick on Longtdu that has not yet been sorted. Pick8 is cleared so
            ' the pick is handled once, and the pick's end point becomes LastxEnd.
            If VASorted = False And Longtdu.Pick8 Then

                Longtdu.Pick8 = False
                LastxEnd = Longtdu.Lastx1
                LastyEnd = Longtdu.Lasty1

                obd.Col = 1
                For m = 1 To obd.rows - 1
                    ' Any row marked "*" in column 5 enables clearing of the unmarked points
                    ' inside the picked span.
                    If obd.TextMatrix(m, 5) = "*" Then
                        TotalCol = True
                    End If
                Next m
                If TotalCol = True Then
                    For m = 1 To obd.rows - 1
                        If m >= obd.rows - 1 Then
                            Exit For
                        End If
                        ' And binds tighter than Or, so the test means LastxStart <= chainage <=
                        ' LastxEnd and the row is unmarked. For example, with a span of 100 to
                        ' 200, unmarked rows at 100, 150 and 200 have columns 1 to 4 blanked,
                        ' while a marked row at 150 is kept.
                        If (CSng(obd.TextMatrix(m, 1)) > LastxStart And CSng(obd.TextMatrix(m, 1)) < LastxEnd Or CSng(obd.TextMatrix(m, 1)) = LastxStart Or CSng(obd.TextMatrix(m, 1)) = LastxEnd) And Not (obd.TextMatrix(m, 5) = "*") Then
                            For o = 1 To 4
                                obd.TextMatrix(m, o) = ""
                            Next
                        End If
                    Next m
                End If
                If Sel3.SelectedIndex = 0 Then


                    ' This pass removes marks and deletes rows with an empty chainage, but keeps
                    ' row 1. After each removal l steps back so the row that moved up gets
                    ' checked. The For bound was fixed at loop start, so the Exit For stops the
                    ' loop once it reaches the shrinking last row.
                    For l = 1 To obd.rows - 1
                        If obd.TextMatrix(l, 5) = "*" Then
                            obd.TextMatrix(l, 5) = ""
                        End If
                        If obd.TextMatrix(l, 1) = "" And Not (l = 1) Then
                            obd.RemoveItem(l)
                            l = l - 1

                        End If
                        If l >= obd.rows - 1 Then
                            Exit For
                        End If
                    Next l
                End If
                Sort88(obd)
                ' Adds a row when the last one holds a chainage, so the grid always ends with a
                ' blank entry row.
                If obd.TextMatrix(obd.rows - 1, 1) <> "" Then
                    obd.AddItem(obd.rows - 1)
                End If
                Sort88(obd)
                PaintROW(obd, 2, 1)
                Fillnum10(obd)
                Sort88(obd)
                If Sel3.SelectedIndex = 0 Then

                    ' Unlike the first pass, this pass can also remove row 1 when its chainage is
                    ' empty.
                    For l = 1 To obd.rows - 1
                        If obd.TextMatrix(l, 5) = "*" Then
                            obd.TextMatrix(l, 5) = ""
                        End If
                        If obd.TextMatrix(l, 1) = "" Then
                            obd.RemoveItem(l)
                            l = l - 1

                        End If
                        If l >= obd.rows - 1 Then
                            Exit For
                        End If
                    Next l
                End If
                Sort88(obd)
                updateallslopesLong(obd)

            End If

            'check if the rest blu lines
            If Sel3.SelectedIndex = 0 Then

                ' Repeats the mark and empty-row cleanup in every mode 0 case, including when no
                ' pick was pending.
                For l = 1 To obd.rows - 1
                    If obd.TextMatrix(l, 5) = "*" Then
                        obd.TextMatrix(l, 5) = ""
                    End If
                    If obd.TextMatrix(l, 1) = "" And Not (l = 1) Then
                        obd.RemoveItem(l)
                        l = l - 1
                    End If
                    If l >= obd.rows - 1 Then
                        Exit For
                    End If
                Next l
            End If
            Longtdu.Modebox.SelectedIndex = 0
        On Error GoTo err_Renamed

        ' An empty end chainage defaults to the Dist1 value.
        If To1.text = "" Then To1.text = Dist1.text
        Me.Refresh()

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Longtdu.Refresh()

        'update obd& design&manual
        With Longtdu.Design
            ' Keeps a blank last row in Design by adding one when column 0 of the last row has
            ' text.
            .row = .Rows - 1
            .Col = 0
            If Not .Text = "" Then
                .AddItem("")
            End If

            .Col = 1
        End With
        If z = 1 Then z = 0
        Dim m1 As Short
        m1 = 0
        If Sel3.SelectedIndex = 1 Or Sel3.SelectedIndex = 2 Then
            UpdateLongeTud(l)
        End If

        With ObT
            .row = 1
            ' Collects every non-empty ObT chainage and its column-2 value into 1-based posy and
            ' posy2, with m1 as the count. For example, chainages "0", "" and "50" give posy(1)=0,
            ' posy(2)=50 and m1=2.
            For k = 1 To .rows - 1
                .Col = 1
                If Not .Text = "" Then
                    m1 = m1 + 1
                    ReDim Preserve posy(m1)
                    posy(m1) = .Text
                    .Col = 2
                    ReDim Preserve posy2(m1)
                    posy2(m1) = .Text
                End If
                ' The row only advances while a next row exists, so the last row is never moved
                ' past.
                If .row + 1 < .rows Then
                    .row = .row + 1
                End If
            Next k
        End With

        If AcadVersion Then
            Tr = Longtdu.AutoStarter()
        End If

        getdesigndata(posx, motion, varp, count, Sel3.SelectedIndex, Obstans, Obstans2, i, prtial)

        ' With at most one ground point and no design points there is nothing to draw, so the
        ' cursor is reset and the method returns.
        If m1 <= 1 And count = 0 Then
            'reset cursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        Sapo = AppPath & "\long5.dxf"
        If RoadsVAList.To1.Text = "" Then RoadsVAList.To1.Text = posy(m1)
        longes = CSng(RoadsVAList.To1.Text)
        OFffset = CSng(RoadsVAList.From1.Text)
        ' The end chainage is clamped to the last ground chainage. For example, To1 = 1200 with
        ' posy(m1) = 1000 gives longes = 1000.
        If longes > posy(m1) Then
            longes = posy(m1)
        End If
        LengLast = longes - OFffset
        ' The profile length is scaled as 10 * L^0.86. For example, L = 1000 gives about 10 * 380
        ' = 3800, which GetSca turns into scaleL.
        Lastdistant = 10 * LengLast ^ 0.86
        GetSca(Lastdistant, scaleL)
        Dim ll As String = ""
        GetSmoot(roadssectionsRet, function1, scaleh, smoothmethod99, ll)
        SectArray(Globalvalue, contourstoinclude, contcutots, counter, False)
        'print all profile line to screen
        If Not AcadVersion Then
            ' Receives every collected array plus the DXF path that the viewer loads next.
            ' Lastdistant2 comes back and is stored in gmin.
            RoadLongt.longROAD2(Sapo, roadssectionsRet, contcutots, contourstoinclude, counter, posy, posy2, m1, posx, motion, varp, count, AA484, AA485, StartingCh, AA486, t, z, Lastdistant, scaleL, Lastdistant2, OFffset, longes, parameters.dx, parameters.Prtial1)

            gmin = Lastdistant2
        Else
            If Tr = False Then
                Longtdu.AutoStarter()
            End If
            If AcadVersion = True And Ajust = True Then
                Doc1.Application.ZoomAll()
                Doc1.Application.ZoomExtents()
            End If
            Dim wrongDesign As SDFGrid.SDFlexGrid = Longtdu.Design

            ' Any difference from the pre-draw snapshot in columns 1 or 2 sets flagChange.
            For m = 1 To UBound(myrows)
                If myrows(m) <> wrongDesign.TextMatrix(m, 1) Or myrows2(m) <> wrongDesign.TextMatrix(m, 2) Then flagChange = True
                myrows2(m) = wrongDesign.TextMatrix(m, 2)
                wrongDesign.row = m
            Next
        End If
        If Not AcadVersion Then
            origpos = VerticalAlignmentPic.Pic.GetCurrentZoom(minx, miny, maxx, maxy)

            VerticalAlignmentPic.Pic.filename = Sapo
            ' When the viewer reports a nonzero window and SND is not 5, the window saved at 90 is
            ' converted with CvtX and CvtY and replayed as a zoom window.
            If Not (minx = 0) And Not (miny = 0) And Not (maxx = 0) And Not (maxy = 0) And Not (SND = 5) Then
                VerticalAlignmentPic.Pic.Regen()

                left3 = VerticalAlignmentPic.Pic.CvtX(left2)
                top3 = VerticalAlignmentPic.Pic.CvtY(top2)
                right3 = VerticalAlignmentPic.Pic.CvtX(right2)
                bottom3 = VerticalAlignmentPic.Pic.CvtY(bottom2)
                VerticalAlignmentPic.Pic.ZoomFunction = DXFINPro51.ZoomFunctionEnum.zmZoomWindow
                VerticalAlignmentPic.Pic.ZoomInitiate(left3, top3)
                VerticalAlignmentPic.Pic.ZoomFeedback(right3, bottom3)
                VerticalAlignmentPic.Pic.ZoomEnd()
            Else
                ' SND = 5 is consumed here: it is reset to 0 and the view goes to extents instead
                ' of the saved window.
                If SND = 5 Then
                    SND = 0
                    VerticalAlignmentPic.Pic.ZoomExtents()
                    VerticalAlignmentPic.Pic.Regen()
                End If
            End If
            SetColorLONG(VerticalAlignmentPic.Pic)
        End If
        VerticalAlignmentPic.Pic.Refresh(1)

        If AcadVersion Then
            ' Writes back the t22 and st22 values that GET2t read at the start.
            put2t(t22, st22)
        End If
        Longtdu.Design.Redraw = True

        Fillnum10(ObT)
        Fillnum10(obd)

        ObT.Redraw = True
        obd.Redraw = True
        ProgressBarFinish()
        Longtdu.Refresh()

        RoadsVAList.Refresh()

        Longtdu.BringToFront()
        ' Puts back the obd row saved at entry.
        obd.row = origrowOBD


        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
' Any runtime error finishes the progress bar, and Resume Next continues at the statement after
' the one that failed, so the rest of the redraw still runs.
err_Renamed:

        ProgressBarFinish()
        Resume Next

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        NeoA4 = 0
    End Sub
End Class
