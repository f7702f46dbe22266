Option Strict Off
Option Explicit On

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Apply: the section on screen is written to the database with the sections list, every
    ''' section marked for update is closed again on the ground (DikurrAllFast), and the section's
    ''' tables are read back and drawn.
    ''' </summary>
    Public Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        On Error GoTo e
        If db Is Nothing Or Globalvalue = "" Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        writetoDB()
        UpdateDBSections()
        DikurrAllFast()
        Clear1()
        FillAllTbls(db, "exist1", Exist)
        FillAllTbls(db, "STRUCTURE1", Structure_Renamed)
        FillAllTbls(db, "BASIN1", Basin)
        updateallslopes(Basin)
        updateallslopes(Structure_Renamed)
        Drawsect()
e:
        Cursor.Current = Cursors.Default
        ProgressBarFinish()
    End Sub

    ''' <summary>Leaving a road: the section on screen is saved first.</summary>
    Private Sub Roadselect_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect.Enter
        On Error Resume Next
        If db Is Nothing Or Globalvalue = "" Or Trim(station2.Text) = "" Then Exit Sub
        writetoDB()
        UpdateDBSections()
    End Sub

    ''' <summary>The combo never stays without a road: the current one is selected again.</summary>
    Private Sub Roadselect_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect.Leave
        If Roadselect.SelectedIndex < 0 And Roadselect.Items.Count > 0 Then Roadselect.SelectedIndex = Math.Min(Math.Max(CurrentRoad, 0), Roadselect.Items.Count - 1)
    End Sub

    ''' <summary>
    ''' A road chosen: it becomes the current road (Globalvalue, saved in the parameters), its
    ''' section limits and layers are read, its sections list is filled from &lt;road&gt;names with
    ''' the design level at each station, and the first section is shown.
    ''' </summary>
    Public Sub Roadselect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect.SelectedIndexChanged
        On Error GoTo e
        If db Is Nothing Or Roadselect.SelectedIndex < 0 Then Exit Sub
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pN Text; select * from roadslist where roadname=[pN]")
        q.Parameters(0).Value = Trim(RoadNames(Roadselect.Text))
        Dim rs As DAO.Recordset = q.OpenRecordset()
        If rs.EOF Then Exit Sub
        Globalvalue = rs.Fields(0).Value & ""
        Right5.Text = If(IsDBNull(rs.Fields(3).Value), "20", rs.Fields(3).Value & "")
        Left5.Text = If(IsDBNull(rs.Fields(4).Value), "-20", rs.Fields(4).Value & "")
        rs.Close()
        CurrentRoad = Roadselect.SelectedIndex
        currentroadname = Roadselect.Text
        p.CurrentRoad1 = CurrentRoad
        p.currentroadname = currentroadname
        GlobalParams.generalParam.writeparameters(p)
        GetLayersRoad(Globalvalue)
        NameLayerMain(0) : NameLayerMain(1) : NameLayerMain(2)
        rs = db.OpenRecordset("select * from [" & Globalvalue & "names] order by indexput")
        With SectionsList
            .Redraw = False
            .Rows = 1
            Do While Not rs.EOF
                If Not IsDBNull(rs.Fields(1).Value) Then
                    .Rows = .Rows + 1
                    Dim r As Integer = .Rows - 1
                    .set_TextMatrix(r, 1, rs.Fields(1).Value & "")
                    .set_TextMatrix(r, 2, rs.Fields(0).Value & "")
                    For c As Integer = 4 To 7
                        .set_TextMatrix(r, c, rs.Fields(c - 1).Value & "")
                    Next
                End If
                rs.MoveNext()
            Loop
            rs.Close()
            .Rows = .Rows + 1
            .Redraw = True
        End With
        SectionsList_Leave(SectionsList, New EventArgs())
        If SectionsList.Rows > 2 Then
            SectionsList.row = 1
            SectionsList.col = 1
            SectionsList_ClickEvent(SectionsList, New EventArgs())
        End If
        Exit Sub
e:
        Err.Clear()
    End Sub

    ''' <summary>Sets a grid row of the design and structure grids to the offsets xs(row) and levels ys(row), blank where both are 0.</summary>
    Private Sub FillDes(ByRef xs() As Single, ByRef ys() As Single, ByVal row As Short, ByRef g1 As Object, ByRef g2 As Object)
        On Error Resume Next
        For Each g As Object In {g1, g2}
            If row < g.Rows Then
                If xs(row) = 0 And ys(row) = 0 Then
                    g.set_TextMatrix(row, 1, "") : g.set_TextMatrix(row, 2, "") : g.set_TextMatrix(row, 3, "")
                Else
                    g.set_TextMatrix(row, 1, makestring(xs(row), False)) : g.set_TextMatrix(row, 2, makeC(ys(row)))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gives a side slope of the shown existing layer (the box b: txtCL/txtFL left, txtCLR/txtFLR
    ''' right, cut or fill) to every section of the road, when the user agrees.
    ''' </summary>
    Private Sub SendSlopeLayerForAll(ByVal b As Object, ByVal layer As String, ByVal value As Single)
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        If layer = "" Then Exit Sub
        If MsgBox(convertstring("Send to all sections?", p.lang), MsgBoxStyle.OkCancel, AppVerName) <> MsgBoxResult.Ok Then Exit Sub
        Dim k As Integer = If(b Is txtCL Or b Is txtCLR, 0, 1) + If(b Is txtCLR Or b Is txtFLR, 2, 0)
        Dim nm() As String, st() As Single, n As Short, s(3) As Single
        SectArray(Globalvalue, nm, st, n, False)
        For i As Integer = 1 To n
            GetSlopeLayerE(s, st(i), layer)
            s(k) = value
            PutSlopeLayerE(s, st(i), layer)
        Next
    End Sub

    ''' <summary>Fills the guard rail grid's slope column (3, percent) from its offsets (1) and heights (2), point to point.</summary>
    Private Sub UpdateAllGuradrailslope(ByRef g As Object)
        updateallslopesLong(g)
    End Sub

    ''' <summary>The side slopes of a station on the side slopes grid.</summary>
    Private Sub GetSide(ByRef v As RoadLayout.VarSlopes, ByVal st As String, ByRef g As Object)
        On Error Resume Next
        RoadSect.GetSideAt(MyCsng(ConvertPoint(st)), v)
        For k As Integer = 1 To Math.Min(5, g.Rows - 1)
            g.set_TextMatrix(k, 0, v.height1(k)) : g.set_TextMatrix(k, 1, v.Lslope1(k)) : g.set_TextMatrix(k, 2, v.Lslope2(k))
            g.set_TextMatrix(k, 3, v.Rslope1(k)) : g.set_TextMatrix(k, 4, v.Rslope2(k))
        Next
    End Sub

    ''' <summary>Draws the typical section on screen (design TpDes and structure TpStruc) as Drawsect draws a section.</summary>
    Public Sub ShowTypical()
        On Error Resume Next
        Dim b, s As Object
        b = Basin : s = Structure_Renamed
        Basin = TpDes : Structure_Renamed = TpStruc
        Drawsect()
        Basin = b : Structure_Renamed = s
    End Sub
End Class
