Option Strict Off
Option Explicit On

''' <summary>
''' The reports pane of the pipelines: the manholes data, the quantities of pipes by diameter and
''' depth (Reports.Pquantities, water supply Pquantities2) or the pipe lengths by material
''' (Reports.LenPipes) of the chosen pipelines of one type, written to the project's report file
''' (project.erp) and shown.
''' </summary>
Friend Class Pipes_reportsA
    Inherits System.Windows.Forms.Form

    Public Const ManholesHeader As String = "| MANHOLES DATA                                                                                                                   |"

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub Pipes_reportsA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        PipelinesDB.OpenpipesDB(pipes.pipesdb)
        PipelinesDB.Check_pipesDB(pipes.pipesdb)
        cmbType.Items.AddRange(pipes.PipeTypeNames)
        cmbReport.SelectedIndex = 0
        cmbType.SelectedIndex = 0
    End Sub

    Private Sub Pipes_reportsA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        PipelinesDB.Closepipesdb(pipes.pipesdb)
    End Sub

    ''' <summary>Lists the pipelines of the chosen type, all chosen.</summary>
    Private Sub cmbType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbType.SelectedIndexChanged
        listPipes.Items.Clear()
        Dim rs As DAO.Recordset = pipes.PipRows(pipes.pipesdb, "PARAMETERS [p0] Short; select pipes_name from pipes_list where pipes_type = [p0] order by pipes_id", cmbType.SelectedIndex)
        Do While Not rs.EOF
            listPipes.Items.Add(pipes.Nz(rs.Fields(0).Value), True)
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    Private Sub Reportbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Reportbutton.Click
        Dim names(listPipes.CheckedItems.Count) As String
        For i As Integer = 0 To listPipes.CheckedItems.Count - 1
            names(i) = CStr(listPipes.CheckedItems(i))
        Next
        Dim sel As Short = listPipes.CheckedItems.Count
        If sel = 0 Then Exit Sub
        MODULE11.Pipe_Report_Name = cmbType.Text
        Select Case cmbReport.SelectedIndex
            Case 0
                ManholesReport(names, sel)
            Case 1
                Dim bands() As String = txtDepths.Text.Split(";"c)
                Dim depth(bands.Length) As Single, num As Short
                For Each b As String In bands
                    If IsNumeric(b) Then num += 1 : depth(num) = ROADS.PortVal(b)
                Next
                ReDim Preserve depth(num)
                If cmbType.SelectedIndex = 2 Then Reports.Pquantities2(depth, num, names, sel) Else Reports.Pquantities(depth, num, names, sel)
            Case 2
                If Dir(AppPath & "\Lpipe.prt") = "" Then
                    MsgBox("The report template Lpipe.prt is missing.", MsgBoxStyle.Exclamation, MODULE11.AppVerName)
                    Exit Sub
                End If
                Reports.LenPipes(pipes.pipesdb, cmbType.SelectedIndex)
        End Select
        FileClose(3)
        txtReport.Text = If(Dir(MODULE11.project & ".erp") <> "", IO.File.ReadAllText(MODULE11.project & ".erp"), "")
    End Sub

    ''' <summary>
    ''' The manholes of the pipelines: name, station, ground, invert level, depth, slope (%) of the
    ''' pipe arriving, pipe diameter and manhole size.
    ''' </summary>
    Private Sub ManholesReport(ByVal names() As String, ByVal sel As Short)
        Dim W = Function(s As Object) CStr(s).PadLeft(10)
        FileClose(3)
        FileOpen(3, MODULE11.project & ".erp", OpenMode.Output)
        PrintLine(3, ManholesHeader)
        For i As Integer = 0 To sel - 1
            PrintLine(3, "")
            PrintLine(3, "  " & names(i))
            PrintLine(3, W("Name") & W("St.") & W("Ground") & W("I.L.") & W("Depth") & W("Slope(%)") & W("Diam.") & W("Size"))
            Dim rs As DAO.Recordset = pipes.ManholeRows(pipes.pipesdb, pipes.GetpipesID(pipes.pipesdb, names(i)))
            Do While Not rs.EOF
                Dim il As String = Trim(pipes.Nz(rs.Fields("il_lt").Value)), ground As Object = rs.Fields("ground").Value
                PrintLine(3, W(pipes.Nz(rs.Fields("manholes_name").Value)) & W(makestring(pipes.Nz(rs.Fields("manholes_st").Value, 0))) &
                    W(If(IsDBNull(ground), "", makestring(ground))) & W(If(IsNumeric(il), makestring(il, True), "")) &
                    W(If(IsNumeric(il) And Not IsDBNull(ground), makestring(pipes.Nz(ground, 0) - ROADS.PortVal(il)), "")) &
                    W(If(IsDBNull(rs.Fields("slope").Value), "", makestring(rs.Fields("slope").Value))) &
                    W(pipes.Nz(rs.Fields("diameter").Value)) & W(Trim(pipes.Nz(rs.Fields("size").Value))))
                rs.MoveNext()
            Loop
            rs.Close()
        Next
        PrintLine(3, "***")
        FileClose(3)
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Me.Close()
    End Sub
End Class
