' Code behind the wall part of the vertical alignment form: it fills the wall grid from an array,
' and it merges the grid's wall rows with the stations of the polylines on layer "VerEdit". It
' also draws those polylines from the walldata table, closes the menu, and loads or saves the
' wall's lowest level (Wbas2). SetYMinimum and RedrawVerEdit share Wbas2: a load sets it, and
' RedrawVerEdit subtracts it from every wall top, so a load should come before a redraw.
' GetWallPolyLine reads back the polylines that RedrawVerEdit adds. Option Compare Text makes the
' string tests below ignore case.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies Wtab into grid ob1. Wtab is indexed (column, row) and is 1-based in both. Each
    ''' nonblank cell goes through ConvertPoint and makestring, and each blank cell gives empty
    ''' text. Afterwards UpdateWall and Fillnum10 refresh the rest of the form.
    ''' </summary>
    Public Sub FillWdata(ByRef Wtab As Object, ByRef ntab As Short, ByRef ob1 As Object)
        'No Error!

        On Error GoTo ErrF
        Dim i As Object, j As Object, h As Object
        Dim dummy As Object
        h = ob1
        ' Row 0 is the header, so ntab data rows need ntab+1 rows. With ntab of 0 or less the row
        ' count is kept and the loop is skipped, but UpdateWall and Fillnum10 still run.
        If ntab > 0 Then
            ob1.rows = ntab + 1
        End If
        For i = 1 To ntab
            h.row = i
            h.Col = 1
            For j = 0 To 4
                ' The j = 0 pass writes nothing, so only grid columns 1 to 4 are filled.
                If j = 0 Then Continue For
                If j = 1 Then
                    h.Col = 1
                    If Trim(Wtab(1, i)) <> "" Then
                        h.Text = makestring(ConvertPoint(Wtab(1, i)))
                    Else
                        h.Text = ""
                    End If
                ElseIf j = 2 Then
                    h.Col = 2
                    If Trim(Wtab(2, i)) <> "" Then
                        h.Text = makestring(ConvertPoint(Wtab(2, i)))
                    Else
                        h.Text = ""
                    End If
                ElseIf j = 3 Then
                    h.Col = 3
                    If Trim(Wtab(3, i)) <> "" Then
                        h.Text = makestring(ConvertPoint(Wtab(3, i)))
                    Else
                        h.Text = ""
                    End If
                ElseIf j = 4 Then
                    h.Col = 4
                    If Trim(Wtab(4, i)) <> "" Then
                        h.Text = makestring(ConvertPoint(Wtab(4, i)))
                    Else
                        h.Text = ""
                    End If
                End If
            Next
        Next
        h = Nothing
        UpdateWall()
        Fillnum10(ob1)
        Exit Sub
ErrF:
        dummy = 0
        ' On a type mismatch (13), only the failing Text assignment is skipped, so that cell keeps
        ' its earlier text. Any other error leaves the sub before UpdateWall and Fillnum10.
        If Err.Number = 13 Then
            Resume Next
        End If
    End Sub

    ''' <summary>
    ''' Merges the stations of the VerEdit polylines (s holds stations, C holds the column 2 values)
    ''' with the wall rows of sdflexWallData into one list ordered by station. It then rewrites the
    ''' grid from that list.
    ''' </summary>
    Private Sub GetWallPolyLine()
        Dim s(), C() As String
        Dim nup, nnl As Double
        Dim t As Short
        Dim nup2, nnl2, nnr2 As String
        Dim nrod As Short
        Dim tabwall(,), tabAll(,) As Object

        ' While the grid's Change flag is set, one call is skipped and the flag is cleared.
        If Longtdu.sdflexWallData.Change Then
            Longtdu.sdflexWallData.Change = False
            Exit Sub
        End If

        Dim i, j As Short
        nrod = GetPolylines(s, C, Doc1, "VerEdit")
        If nrod > 0 Then
            On Error GoTo errormsg
            ' From here nrod is the last index of s, not the count of polylines.
            nrod = UBound(s)
            j = 0
            With Longtdu.sdflexWallData
                ' The grid's last row is left out. .Rows - 2 is used both as the row count read
                ' and as the upper bound, so tabwall always has one spare slot.
                If .Rows - 2 > 0 Then
                    ReDim tabwall(.Rows - 2, 3)
                    For i = 1 To .Rows - 2
                        .row = i
                        For t = 1 To .Cols - 1
                            ' Column 2 is not read from the grid; the merge fills it from C.
                            If t = 2 Then
                            Else
                                .col = t
                                Select Case t
                                    Case 1
                                        nup2 = .Text
                                    Case 3
                                        nnl2 = .Text
                                    Case 4
                                        nnr2 = .Text
                                End Select
                            End If
                        Next
                        ' A row is kept only if it has a station and at least one value in column
                        ' 3 or 4. A blank station after kept rows leaves an empty slot in tabwall,
                        ' which the merge later treats as non-numeric.
                        If Len(nup2) > 0 Then
                            If Len(nnl2) > 0 Or Len(nnr2) > 0 Then
                                tabwall(j, 0) = nup2
                                tabwall(j, 2) = nnl2
                                tabwall(j, 3) = nnr2
                                j = j + 1
                            End If
                        Else
                            If j > 0 Then j = j + 1
                        End If
                    Next
                Else
                    ReDim tabwall(0, 0)
                End If
            End With

            If j > 0 Then
                ' tabAll has room for every wall slot plus every polyline station.
                ReDim tabAll(UBound(tabwall) + nrod, UBound(tabwall, 2))
            Else
                ' With no wall rows kept, tabwall shrinks to one slot, so UBound(tabwall) = 0 and
                ' every pass goes to the append branch.
                ReDim tabAll(nrod, Longtdu.sdflexWallData.Cols - 2)
                ReDim tabwall(0, 0)
            End If
            Dim c1, c2 As Short
            c1 = 0
            c2 = 0
            nrod = UBound(tabAll)
            For i = 0 To nrod
                ' This is a two-pointer merge: c1 walks s and c2 walks tabwall. Its ordering holds
                ' only if both lists are already ascending by station.
                If UBound(tabwall) > 0 And c2 <= UBound(tabwall) And c1 <= UBound(s) Then
                    If IsNumeric(s(c1)) And IsNumeric(tabwall(c2, 0)) And Not IsNothing(tabwall(c2, 0)) Then
                        nnl = CDbl(tabwall(c2, 0))
                        nup = CDbl(s(c1))
                        ' Example with s = {0, 20} and wall stations {10, 20}. At i=0 the
                        ' polyline's 0 is taken, since 0 < 10. At i=1 the wall's 10 is taken,
                        ' since 20 > 10. At i=2 the stations are equal, so the polyline's station
                        ' and column 2 are joined with the wall's columns 3 and 4 in one row.
                        If nup > nnl Then
                            tabAll(i, 0) = tabwall(c2, 0)
                            tabAll(i, 2) = tabwall(c2, 2)
                            tabAll(i, 3) = tabwall(c2, 3)
                            c2 = c2 + 1
                        ElseIf nup < nnl Then
                            tabAll(i, 0) = s(c1)
                            tabAll(i, 1) = C(c1)
                            c1 = c1 + 1
                        ElseIf nup = nnl Then
                            tabAll(i, 0) = s(c1)
                            tabAll(i, 1) = C(c1)
                            tabAll(i, 2) = tabwall(c2, 2)
                            tabAll(i, 3) = tabwall(c2, 3)
                            c2 = c2 + 1
                            c1 = c1 + 1
                        End If
                    Else
                        ' When only one side is numeric, that side's row is taken. When neither
                        ' is, both pointers advance and tabAll(i) stays empty.
                        If IsNumeric(s(c1)) Then
                            tabAll(i, 0) = s(c1)
                            tabAll(i, 1) = C(c1)
                            c1 = c1 + 1
                        ElseIf IsNumeric(tabwall(c2, 0)) And Not IsNothing(tabwall(c2, 0)) Then
                            tabAll(i, 0) = tabwall(c2, 0)
                            tabAll(i, 2) = tabwall(c2, 2)
                            tabAll(i, 3) = tabwall(c2, 3)
                            c2 = c2 + 1
                        Else
                            c2 = c2 + 1
                            c1 = c1 + 1
                        End If
                    End If
                Else
                    ' Once either list is used up, the remaining stations of the other list are
                    ' appended and the loop ends.
                    If c1 > UBound(s) Then
                        ' Here i is incremented by hand, and Exit For keeps its value, so
                        ' afterwards i is the number of merged rows.
                        While UBound(tabwall) > 0 And c2 <= UBound(tabwall)
                            If IsNumeric(tabwall(c2, 0)) And Not IsNothing(tabwall(c2, 0)) Then
                                tabAll(i, 0) = tabwall(c2, 0)
                                tabAll(i, 2) = tabwall(c2, 2)
                                tabAll(i, 3) = tabwall(c2, 3)
                                i = i + 1
                            End If
                            c2 = c2 + 1
                        End While
                        Exit For
                    End If
                    While c1 <= UBound(s)
                        tabAll(i, 0) = s(c1)
                        tabAll(i, 1) = C(c1)
                        c1 = c1 + 1
                        i = i + 1
                    End While
                    Exit For
                End If
            Next
            With Longtdu.sdflexWallData
                .Redraw = False
                .Rows = 1
                ' Setting Rows to 1 first clears the old data rows. The new count is the header
                ' plus i rows; in the example above, i = 3 gives 4 rows.
                .Rows = i + 1
                For i = 1 To .Rows - 1
                    .row = i
                    ' This skips grid rows past the end of tabAll, so the read stays inside the
                    ' array.
                    If Not i - 1 > UBound(tabAll) Then
                        For j = 1 To 4
                            .col = j
                            Select Case j
                                Case 1
                                    .Text = tabAll(i - 1, j - 1)
                                Case 2
                                    .Text = tabAll(i - 1, j - 1)
                                Case 3
                                    .Text = tabAll(i - 1, j - 1)
                                Case 4
                                    .Text = tabAll(i - 1, j - 1)
                            End Select
                        Next
                    End If

                    ' The progress bar moves one step per row, and .Rows - 2 is given as the
                    ' total.
                    AdvanceProgBar(.Rows - 2)
                Next
                .Redraw = True
            End With
            tabwall = Nothing
            tabAll = Nothing
        End If
ErrF1:
        tabwall = Nothing
        tabAll = Nothing
        s = Nothing
        C = Nothing
        Exit Sub
errormsg:
        ' Subscript (9) and type-mismatch (13) errors clear the arrays. Every error then goes to
        ' ErrF1, which clears them again and leaves the sub.
        If Err.Number = 9 Or Err.Number = 13 Then
            s = Nothing
            C = Nothing
            tabwall = Nothing
            tabAll = Nothing
        End If
        Resume ErrF1
    End Sub

    Private Sub frWallsList_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles frWallsList.Paint
    End Sub

    ''' <summary>
    ''' Reads the walldata rows of the current road (SpecialValue) in indexput order and draws each
    ''' run of valid stations as one lightweight polyline on layer "VerEdit".
    ''' </summary>
    Private Sub RedrawVerEdit()

        Dim top() As String
        Dim ibot() As String
        Dim pl As Double, pr As Double
        Dim tabrod() As Object, i As Short
        Dim eline() As Double
        Dim Rd1 As DAO.Recordset
        If FindDbTable("walldata", "") Then
            Dim n1 As String
            n1 = "select * from walldata"
            ' Doubling each quote keeps a road name that contains a quote as a literal inside the
            ' SQL.
            n1 = n1 & " where road='" & Replace(SpecialValue, "'", "''") & "'"
            n1 = n1 & " order by indexput asc"

            Rd1 = db.OpenRecordset(n1)
            If Rd1.RecordCount > 0 Then
                i = 0
                Rd1.MoveFirst()
                While Rd1.EOF = False
                    ReDim Preserve ibot(i), top(i)
                    ' A missing walltop takes the previous top. On the first record it takes
                    ' wallbase instead, or "0" if that is also missing. A null st sets both arrays
                    ' to Nothing, which later splits the polyline.
                    If Not IsDBNull(Rd1.Fields("st").Value) Then
                        ibot(i) = Rd1.Fields("st").Value
                        If Not IsDBNull(Rd1.Fields("walltop").Value) Then
                            top(i) = Rd1.Fields("walltop").Value
                        Else
                            If i > 0 Then
                                top(i) = top(i - 1)
                            Else
                                If Not IsDBNull(Rd1.Fields("wallbase").Value) Then
                                    top(i) = Rd1.Fields("wallbase").Value
                                Else
                                    top(i) = "0"
                                End If
                            End If
                        End If
                    Else
                        top(i) = Nothing
                        ibot(i) = Nothing
                    End If
                    Rd1.MoveNext()
                    i = i + 1
                End While
                Rd1.Close()
                Rd1 = Nothing
                Dim ni, nm As Short

                ni = 0
                i = 0
                nm = 0
                For i = 0 To UBound(ibot)
                    If IsNumeric(ibot(i)) Then
                        ' eline grows by two values per point, so after k points its UBound is 2k
                        ' - 1.
                        ReDim Preserve eline(ni + 1)
                        pl = CDbl(ibot(i))
                        pr = CDbl(top(i))

                        ' The x value is the station and the y value is (top - Wbas2) *
                        ' VerticalScale. For example, with top 5, Wbas2 2 and VerticalScale 10,
                        ' station 0 becomes (0, 30).
                        pr = (CDbl(top(i)) - Wbas2) * VerticalScale
                        eline(ni) = pl
                        ni = ni + 1
                        eline(ni) = pr
                        ni = ni + 1
                    Else
                        ' UBound > 2 means the run has at least two points. A single point is
                        ' dropped, and the run restarts after the break.
                        If UBound(eline) > 2 Then
                            ReDim Preserve tabrod(nm)
                            tabrod(nm) = VB6.CopyArray(eline)
                            nm = nm + 1
                        End If
                        ni = 0
                        ReDim eline(0)
                    End If
                Next
                ' The last run uses the same two-point test (ni = 4 for two points), since no
                ' break follows it.
                If ni > 2 Then
                    ReDim Preserve tabrod(nm)
                    tabrod(nm) = VB6.CopyArray(eline)
                    nm = nm + 1
                End If
                For i = 0 To nm - 1
                    eline = tabrod(i)
                    Dim ob1 As Object
                    ' Each stored run becomes its own polyline; these are the polylines
                    ' GetWallPolyLine reads back.
                    ob1 = Doc1.ModelSpace.AddLightWeightPolyline(eline)
                    ob1.Layer = "VerEdit"
                Next

            Else
                ' With no records for the road, nothing is drawn.
                Rd1.Close()
                Exit Sub
            End If
        End If
        ibot = Nothing
        top = Nothing
        eline = Nothing
        tabrod = Nothing
    End Sub

    Private Sub exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles exitbutton.Click

        CloseVertivalAlignment()
    End Sub

    ''' <summary>
    ''' Closes the vertical alignment menu. If changes were applied only to the vertical alignment
    ''' (VertApply = 1), the user must confirm first.
    ''' </summary>
    Public Sub CloseVertivalAlignment()
        Try
            VerticalAlignmentPic.UnloadNow = True
            If VertApply = 1 Then
                Dim k As Short
                k = MsgBox("Please note that the changes were applied only to the vertical alignment." & vbCrLf & "Click OK to exit without setting changes to the cross sections or Cancel to remain in Vertical alignment menu (click Apply and then select Update all)", vbOKCancel, AppVerName)
                ' Cancel returns 2 and keeps the menu open, but UnloadNow is already set by then.
                If k = 2 Then Exit Sub
            End If
            VertApply = 0
            ' ExitFromVerAlig is set before Sel3 goes back to 0, so it already holds when the
            ' index changes.
            If Sel3.SelectedIndex = 1 Or Sel3.SelectedIndex = 2 Then
                ExitFromVerAlig = True
                Sel3.SelectedIndex = 0
            End If
            RoadsVAList.Close()
            ' The edit-station arrays and their counts are cleared for the next time the menu
            ' opens.
            Estationl = Nothing
            Estationr = Nothing
            Eelevl = Nothing
            Eelevr = Nothing
            Enuml = 0
            Enumr = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads (IsLoad True) or saves Wbas2, the wall's lowest level, in WallsList.WallYMin for the
    ''' wall named by SpecialValue. A load also copies it to iYZeroLevel.
    ''' </summary>
    Private Sub SetYMinimum(ByVal IsLoad As Boolean)
        ' The database is always reopened; an open one is closed first, so the handles are fresh.
        If (DbOpen = False) Then
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".rod")
        Else
            db.Close()
            ws.Close()
            db = Nothing
            ws = Nothing
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".rod")
        End If
        DbOpen = True
        Dim WT As DAO.TableDef, FLM As DAO.Field
        WT = db.TableDefs("wallslist")
        If FindDbTable("wallslist", "wallYmin") = True Then
            Dim sea, sea1 As String

            sea = "select WallYMin from WallsList"
            sea = sea & " where name = '" & Replace(SpecialValue, "'", "''") & "'"
            Dim r1 As DAO.Recordset
            r1 = db.OpenRecordset(sea)
            ' On a load a null WallYMin is written back as 0, so later loads find a value. On a
            ' save the stored value is replaced by Wbas2.
            If r1.RecordCount > 0 Then
                If IsLoad Then
                    If Not IsDBNull(r1.Fields.Item(0).Value) Then
                        ' CShort rounds a fractional level to a whole number.
                        Wbas2 = CShort(r1.Fields("WallYMin").Value)
                    Else
                        Wbas2 = 0
                        r1.Edit()
                        r1.Fields.Item(0).Value = Wbas2
                        r1.Update()
                    End If
                Else
                    r1.Edit()
                    r1.Fields.Item(0).Value = Wbas2
                    r1.Update()
                End If
            Else
                ' With no matching wall, a load gives 0 and a save writes nothing.
                If IsLoad Then Wbas2 = 0
            End If
            r1.Close()
            r1 = Nothing
        Else
            If IsLoad Then Wbas2 = 0
            ' An older database without the column gets it added. A load gives level 0; a save
            ' stores the level in the new column.
            FLM = WT.CreateField("WallYMin", DAO.DataTypeEnum.dbInteger)
            WT.Fields.Append(FLM)
            If Not IsLoad Then
                ' The parameters carry the wall name and level without building SQL text. CShort
                ' matches the 16-bit dbInteger column that was just created.
                Dim qdY As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pY Short, pWall Text ( 255 ); update WallsList set WallYMin = [pY] where name = [pWall]")
                qdY.Parameters("pY").Value = CShort(Wbas2)
                qdY.Parameters("pWall").Value = SpecialValue
                qdY.Execute()
            End If
        End If
        ' Only a load updates iYZeroLevel; a save leaves it unchanged.
        If IsLoad Then iYZeroLevel = Wbas2
        WT = Nothing

        Exit Sub
Err_:
        Resume Next
    End Sub
End Class
