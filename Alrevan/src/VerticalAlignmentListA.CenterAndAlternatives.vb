' Manages the vertical profile grids on this form. It trims the last grade to a typed station and
' copies and pastes grid rows between the centerline design and the alternative design grid. It
' also creates, auto-generates and deletes named centerline alternatives, which are kept both in
' the Sel3 and templist lists and in the alternatives table prefixed by Globalvalue. Sel3 entries
' from index 4 on are treated as alternatives. Before a new or automatic alternative is made, the
' selected alternative is saved with UpdateAlternative and the alternative grid is cleared. There
' are two separate copy buffers, so CopyCenter pairs with PasteCenter and CopyCentertoAlternative
' pairs with PasteCenterlinetoAlternative, and Option Compare Text makes string matches such as
' AutoDesign ignore case.
Option Compare Text
Imports SDFGrid
Imports VB = Microsoft.VisualBasic.Compatibility.VB6
Imports VBA = Microsoft.VisualBasic

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

#If Not CALCULATOR Then
    ''' <summary>
    ''' Scanning upward, this finds the last row that has a station. If that row has a grade and its
    ''' station is beyond Dist1, the row's elevation is recomputed from the previous row along that
    ''' grade and its station is moved to Dist1. Example: previous station 100, elevation 50, grade
    ''' 2 and Dist1 150 give 2*(150-100)/100+50 = 51. A Dist1 at or beyond the last station changes
    ''' nothing.
    ''' </summary>
    Public Sub CutLength()
        ' Any error, including a non-numeric Dist1 failing CSng, jumps to the label that only sets
        ' ret_ and then ends quietly.
        On Error GoTo err_Renamed
        Dim param As GeneralParameters.Parameters
        Call generalParam.readparameters(param)
        ' An empty or zero distance is treated as no request.
        If Val(Dist1.Text) = 0 Then
            Exit Sub
        End If
        Dim err_Renamed As Object
        Dim ret_ As Object
        Dim dd As Short
        Dim ll As Object
        ' Index 0 edits the Design grid and indices 1 to 3 edit Design1; any other index is left
        ' untouched.
        Select Case (Sel3.SelectedIndex)
            Case 0
                With Longtdu.Design
                    For dd = .Rows - 1 To 1 Step -1
                        .row = dd
                        If .TextMatrix(dd, 1) <> vbNullString Then
                            ' Row 1 has no previous row to interpolate from, so a single-point
                            ' profile is never cut.
                            If dd = 1 Then Exit For
                            If .TextMatrix(dd, 3) <> vbNullString And CSng(Dist1.Text) < CSng(.TextMatrix(dd, 1)) Then
                                ll = .TextMatrix(dd, 3)
                                .TextMatrix(dd, 2) = makeC(ll * (CSng(Dist1.Text) - CSng(.TextMatrix(dd - 1, 1))) / 100 + CSng(.TextMatrix(dd - 1, 2)))
                                .TextMatrix(dd, 1) = Dist1.Text
                                ' Marks the profile as changed, and AutoStarter runs only when
                                ' AcadVersion is set.
                                FlagChange3 = 1
                                If AcadVersion Then err_Renamed = Longtdu.AutoStarter()
                            End If
                            Exit For
                        End If
                    Next
                End With
            Case 1, 2, 3
                With Longtdu.Design1
                    For dd = .Rows - 1 To 1 Step -1
                        .row = dd
                        If .TextMatrix(dd, 1) <> vbNullString Then
                            If dd = 1 Then Exit For
                            If .TextMatrix(dd, 3) <> vbNullString And CSng(Dist1.Text) < CSng(.TextMatrix(dd, 1)) Then
                                ll = .TextMatrix(dd, 3)
                                .TextMatrix(dd, 2) = makeC(ll * (CSng(Dist1.Text) - CSng(.TextMatrix(dd - 1, 1))) / 100 + CSng(.TextMatrix(dd - 1, 2)))
                                .TextMatrix(dd, 1) = Dist1.Text
                                FlagChange3 = 1
                                If AcadVersion Then err_Renamed = Longtdu.AutoStarter()
                            End If
                            Exit For
                        End If
                    Next
                End With
        End Select
        Exit Sub
err_Renamed:
        ret_ = 0
    End Sub
    ''' <summary>
    ''' Opens the LongSetCenter form; any error is re-raised to the caller with the same number.
    ''' </summary>
    Private Sub SetAsCenter()
        On Error GoTo err_handle
        LongSetCenter.Show()
        Exit Sub
err_handle:
        Err.Raise(Err.Number)
    End Sub

    ''' <summary>
    ''' Loads the stored "longexist" profile and runs AutoDesign on it with a previous slope and
    ''' curve length of zero. The arrays AutoDesign fills are then written to the alternatives
    ''' table, and errors are re-raised so AutoAlternative shows them.
    ''' </summary>
    Private Sub BuildAutoAlternative()
        On Error GoTo err_handle
        Dim ch As Object
        Dim dd() As Single, dp() As Single, dg() As Single, num As Short
        Dim ddx() As Single, ddy() As Single, num1 As Short
        Call GetLong2(ddx, ddy, num1, "longexist", Globalvalue)
        Dim vprevslope As Single = 0
        Dim vCurveLength As Single = 0
        AutoDesign(ddx, ddy, num1, dd, dp, dg, num, vprevslope, vCurveLength)
        AddAlternativeCLtoDB(dd, dp, dg, num, Globalvalue)
        Exit Sub
err_handle:
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' Copies rows 1 through Rows-2, skipping header row 0 and the trailing blank row, and leaves
    ''' index 0 of each buffer unused. With 5 rows, rows 1 to 3 are copied and NumCopySt is 3. With
    ''' 2 or fewer rows the buffers stay cleared, so PasteCenter does nothing.
    ''' </summary>
    Public Sub CopyCenter()
        'copy center alternative slopes
        On Error GoTo err_handle
        Dim i As Object
        Copyst = Nothing
        CopyTT = Nothing
        Copyele = Nothing
        CopySlope = Nothing
        NumCopySt = 0
        Dim Longt As Object
        ' The source grid is picked from RoadsVAList's Sel3 rather than this form's Sel3.
        If RoadsVAList.Sel3.SelectedIndex = 0 Then
            Longt = Longtdu.Design
        Else
            Longt = Longtdu.AlternativeDes
        End If
        With Longt
            If .rows > 2 Then
                ReDim Copyst(.rows - 2), Copyele(.rows - 2), CopySlope(.rows - 2), CopyTT(.rows - 2)
                NumCopySt = .rows - 2
                For i = 1 To NumCopySt
                    Copyst(i) = .TextMatrix(i, 1)
                    Copyele(i) = .TextMatrix(i, 2)
                    CopySlope(i) = .TextMatrix(i, 3)
                    CopyTT(i) = .TextMatrix(i, 4)
                Next
            End If
        End With
        Exit Sub
err_handle:
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' Replaces the whole target grid: it shrinks to the header row, adds one numbered row per
    ''' buffered entry and ends with a blank row, which is the layout CopyCenter reads back.
    ''' </summary>
    Public Sub PasteCenter()
        On Error GoTo err_handle
        Dim i As Object
        If NumCopySt > 0 Then
            Dim Longt As Object
            If RoadsVAList.Sel3.SelectedIndex = 0 Then
                Longt = Longtdu.Design
            Else
                Longt = Longtdu.AlternativeDes
            End If
            With Longt
                .rows = 1
                For i = 1 To NumCopySt
                    .AddItem("")
                    .TextMatrix(i, 0) = i
                    .TextMatrix(i, 1) = Copyst(i)
                    .TextMatrix(i, 2) = Copyele(i)
                    .TextMatrix(i, 3) = CopySlope(i)
                    .TextMatrix(i, 4) = CopyTT(i)
                Next
                .AddItem("")
            End With
        End If
        Exit Sub
err_handle:
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' Always copies from Design into the separate CentCopy buffers, so the CopyCenter buffers are
    ''' left as they were.
    ''' </summary>
    Public Sub CopyCentertoAlternative()
        'copy center alternative slopes
        On Error GoTo err_
        Dim i As Object
        CentCopyst = Nothing
        CentCopyTT = Nothing
        CentCopyele = Nothing
        CentCopySlope = Nothing
        CentNumCopySt = 0
        With Longtdu.Design
            If .rows > 2 Then
                ReDim CentCopyst(.rows - 2), CentCopyele(.rows - 2), CentCopySlope(.rows - 2), CentCopyTT(.rows - 2)
                CentNumCopySt = .rows - 2
                For i = 1 To CentNumCopySt
                    CentCopyst(i) = .TextMatrix(i, 1)
                    CentCopyele(i) = .TextMatrix(i, 2)
                    CentCopySlope(i) = .TextMatrix(i, 3)
                    CentCopyTT(i) = .TextMatrix(i, 4)
                Next
            End If
        End With
' The normal path also falls through this label, and an error here ends the routine without a
' message.
err_:
        Exit Sub
err_handle:
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' Overwrites AlternativeDes using the same row layout; nothing happens until
    ''' CopyCentertoAlternative has stored at least one row.
    ''' </summary>
    Public Sub PasteCenterlinetoAlternative()
        On Error GoTo err_handle
        Dim i As Object
        If CentNumCopySt > 0 Then
            With Longtdu.AlternativeDes
                .rows = 1
                For i = 1 To CentNumCopySt
                    .AddItem("")
                    .TextMatrix(i, 0) = i
                    .TextMatrix(i, 1) = CentCopyst(i)
                    .TextMatrix(i, 2) = CentCopyele(i)
                    .TextMatrix(i, 3) = CentCopySlope(i)
                    .TextMatrix(i, 4) = CentCopyTT(i)
                Next
                .AddItem("")
            End With
        End If
        Exit Sub
err_handle:
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' Works only when Sel3 holds alternatives beyond the first four entries, and asks for
    ''' confirmation before deleting every row of the alternatives table.
    ''' </summary>
    Private Sub DeleteAlternatives()

        On Error GoTo err_handle
        Dim i As Object
        If Sel3.Items.Count > 4 Then
            Dim ch As String
            Dim index As Short = Sel3.SelectedIndex
            ch = MsgBox("This action will erase all centerline alternatives!", MsgBoxStyle.OkCancel, AppVerName)
            If ch = vbOK Then
                db.Execute("delete * from " & Globalvalue & "Verticalalternatives")
                ' Removes from the end so the remaining indices stay valid during the loop.
                For i = Sel3.Items.Count - 1 To 4 Step -1
                    Sel3.Items.RemoveAt(i)
                Next i
                ' If the selected entry was removed, the selection falls back to index 3.
                If index > 3 Then
                    Sel3.SelectedIndex = 3
                End If
            Else
                Exit Sub
            End If
        End If
        Exit Sub
err_handle:
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' Single quotes in the name are doubled so it stays a valid SQL literal. After removal, the
    ''' entry that moved into the same index is selected, or the previous one if the removed entry
    ''' was last. Example: with 6 entries and index 5 selected, the count drops to 5, so index 4 is
    ''' selected.
    ''' </summary>
    Private Sub EraseAlternative()
        On Error GoTo err_handle
        Dim ch As String
        Dim index As Short = Sel3.SelectedIndex
        ch = MsgBox("This action will erase the current centerline alternative!", MsgBoxStyle.OkCancel, AppVerName)
        If ch = vbOK Then
            db.Execute("delete * from " & Globalvalue & "Verticalalternatives where namea ='" & Replace(VB.GetItemString(Sel3, Sel3.SelectedIndex), "'", "''") & "'")
            Sel3.Items.RemoveAt(Sel3.SelectedIndex)
            If index < Sel3.Items.Count Then
                Sel3.SelectedIndex = index
            Else
                Sel3.SelectedIndex = index - 1
            End If
        Else
            Exit Sub
        End If
        Exit Sub
err_handle:
        Err.Raise(Err.Number)
    End Sub
    ''' <summary>
    ''' After building the new alternative, any earlier AutoDesign entry is removed from Sel3 and
    ''' templist before the fresh one is added and selected, so only one AutoDesign entry remains.
    ''' </summary>
    Private Sub AutoAlternative()
        On Error GoTo err_handle
        Dim i As Object
        Dim buff As String
        buff = "AutoDesign"
        If Not FindDbTable(Globalvalue & "VerticalAlternatives") Then
            CreateAlternativeCenterlines(Globalvalue)
        End If
        If Sel3.SelectedIndex > 3 Then
            UpdateAlternative("")
            ' Leaves a single empty row numbered 1 so the grid is blank before the new alternative
            ' is selected.
            Longtdu.AlternativeDes.rows = 2
            Longtdu.AlternativeDes.TextMatrix(1, 1) = ""
            Longtdu.AlternativeDes.TextMatrix(1, 2) = ""
            Longtdu.AlternativeDes.TextMatrix(1, 3) = ""
            Longtdu.AlternativeDes.TextMatrix(1, 0) = 1
        End If

        Call BuildAutoAlternative()
        ' Only the first match is removed, and with Option Compare Text the match ignores case.
        For i = 0 To Sel3.Items.Count - 1
            If VB.GetItemString(Sel3, i) = "AutoDesign" Then
                Sel3.Items.RemoveAt(i)
                Exit For
            End If
        Next i
        For i = 0 To templist.Items.Count - 1
            If VB.GetItemString(templist, i) = "AutoDesign" Then
                templist.Items.RemoveAt(i)
                Exit For
            End If
        Next i
        Sel3.Items.Add(buff)
        templist.Items.Add(buff)
        Sel3.SelectedIndex = Sel3.Items.Count - 1
        Exit Sub
' Errors from BuildAutoAlternative are re-raised there and shown here.
err_handle:
        ' The toolbar's click handler has no handler of its own, so the error is shown here.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppVerName)
    End Sub
    ''' <summary>
    ''' A cancelled or empty name exits before anything changes.
    ''' </summary>
    Private Sub NewAlternative()
        On Error GoTo err_handle
        Dim buff As String
        Dim rs, rs1 As DAO.Recordset
        Dim indx As Short
        buff = InputBox("Enter name of centerline alternative", "Name of centerline alterntive")
        If buff = vbNullString Then Exit Sub
        If Not FindDbTable(Globalvalue & "VerticalAlternatives") Then
            CreateAlternativeCenterlines(Globalvalue)
        End If
        If Sel3.SelectedIndex > 3 Then
            UpdateAlternative("")
            Longtdu.AlternativeDes.rows = 2
            Longtdu.AlternativeDes.TextMatrix(1, 1) = ""
            Longtdu.AlternativeDes.TextMatrix(1, 2) = ""
            Longtdu.AlternativeDes.TextMatrix(1, 3) = ""
            Longtdu.AlternativeDes.TextMatrix(1, 0) = 1
        End If
        Sel3.Items.Add(buff)
        templist.Items.Add(buff)
        Sel3.SelectedIndex = Sel3.Items.Count - 1
        rs = db.OpenRecordset(Globalvalue & "VerticalAlternatives")
        ' indx stays 0 on an empty table, so the first alternative gets indexalt 1; if the highest
        ' stored value is 3, the new row gets 4.
        If rs.RecordCount > 0 Then
            rs1 = db.OpenRecordset("select * from " & Globalvalue & "VerticalAlternatives order by indexalt")
            ' The query sorts ascending, so the last record holds the largest indexalt.
            rs1.MoveLast()
            indx = rs1.Fields("indexalt").Value
            rs1.Close()
            rs1 = Nothing
        End If
        rs.AddNew()
        rs.Fields("nameA").Value = buff
        rs.Fields("indexalt").Value = indx + 1
        rs.Update()
        rs.Close()
        rs = Nothing

        Exit Sub
err_handle:
        Err.Raise(Err.Number)
    End Sub
#End If

End Class
