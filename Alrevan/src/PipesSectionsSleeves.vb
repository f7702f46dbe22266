Option Strict Off
Option Explicit On

''' <summary>
''' The sleeves of a pipeline (Sleeves table): from and to station, diameter, wall thickness and
''' material of each. The quantities report totals them by diameter and by material.
''' </summary>
Friend Class PipesSectionsSleeves
    Inherits System.Windows.Forms.Form

    Private ReadOnly pipelineName As String
    Private ReadOnly fields() As String = {"fromStation", "toStation", "diameter", "wallthickness", "material"}

    Public Sub New(ByVal pipelineName As String)
        InitializeComponent()
        Me.pipelineName = pipelineName
        Text = " Sleeves - " & pipelineName
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub PipesSectionsSleeves_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim rs As DAO.Recordset = pipes.PipRows(pipes.pipesdb, "PARAMETERS [p0] Long; select * from Sleeves where pipes_id = [p0] order by fromStation", pipes.GetpipesID(pipes.pipesdb, pipelineName))
        Dim r As Integer = 0
        Do While Not rs.EOF
            r += 1
            listSleeves.Rows = r + 2
            For c As Integer = 0 To 4
                listSleeves.set_TextMatrix(r, c, CStr(pipes.Nz(rs.Fields(fields(c)).Value)))
            Next
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>Replaces the pipeline's sleeves by the grid's rows that have both stations.</summary>
    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim id As Integer = pipes.GetpipesID(pipes.pipesdb, pipelineName)
        pipes.PipQuery(pipes.pipesdb, "PARAMETERS [p0] Long; Delete * from Sleeves where pipes_id = [p0]", id).Execute()
        Dim rs As DAO.Recordset = pipes.pipesdb.OpenRecordset("Sleeves", DAO.RecordsetTypeEnum.dbOpenTable)
        For r As Integer = 1 To listSleeves.Rows - 1
            If Not (IsNumeric(listSleeves.get_TextMatrix(r, 0)) And IsNumeric(listSleeves.get_TextMatrix(r, 1))) Then Continue For
            rs.AddNew()
            rs.Fields("pipes_id").Value = id
            For c As Integer = 0 To 3
                rs.Fields(fields(c)).Value = ROADS.PortVal(listSleeves.get_TextMatrix(r, c))
            Next
            rs.Fields("material").Value = Trim(listSleeves.get_TextMatrix(r, 4))
            rs.Update()
        Next
        rs.Close()
        Me.Close()
    End Sub

    Private Sub listSleeves_KeyPressEvent(ByVal sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listSleeves.KeyPressEvent
        If e.keyAscii = System.Windows.Forms.Keys.Enter And listSleeves.row = listSleeves.Rows - 1 Then listSleeves.AddItem("", 0)
    End Sub

    Private Sub Deletebutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Deletebutton.Click
        If listSleeves.Rows > 2 And listSleeves.row > 0 Then listSleeves.RemoveItem(listSleeves.row)
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub
End Class
