Option Strict Off
Option Explicit On

''' <summary>
''' The extra section layers of the current road (&lt;road&gt;layers): name, type (existing, design,
''' structure) and shown or not. OK writes the list (each type numbered from 1 in list order; the
''' stripping row is kept), reads it back into the layer lists and refreshes the sections screen's
''' layer combos.
''' </summary>
Partial Friend Class LayersManager
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub LayersManager_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        GetLayersRoad(Globalvalue)
        For Each t In {New Object() {RoadSect.AllLayers, 0}, New Object() {RoadSect.AllDesignLayers, 1}, New Object() {RoadSect.AllStructureLayers, 2}}
            Dim a() As RoadSect.SectLayer = t(0)
            For i As Integer = 1 To 30
                If a(i).LayerName <> "" And a(i).LayerName <> "Stripping" Then LayersGrid.Rows.Add(a(i).LayerName, CType(LayersGrid.Columns("TypeL"), DataGridViewComboBoxColumn).Items(t(1)), a(i).Visible)
            Next
        Next
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Try
            Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pL Text; delete * from [" & Globalvalue & "layers] where nameL<>[pL]")
            q.Parameters(0).Value = "Stripping" : q.Execute()
            Dim rs As DAO.Recordset = db.OpenRecordset(Globalvalue & "layers", DAO.RecordsetTypeEnum.dbOpenTable)
            Dim cnt(2) As Integer
            Dim types As DataGridViewComboBoxColumn = LayersGrid.Columns("TypeL")
            For Each r As DataGridViewRow In LayersGrid.Rows
                If r.IsNewRow OrElse Trim(r.Cells(0).Value & "") = "" Then Continue For
                Dim t As Integer = Math.Max(0, types.Items.IndexOf(r.Cells(1).Value & ""))
                cnt(t) += 1
                If cnt(t) > 30 Then Continue For
                rs.AddNew()
                rs.Fields("nameL").Value = Trim(r.Cells(0).Value & "")
                rs.Fields("typeL").Value = t
                rs.Fields("visible").Value = If(CBool(If(r.Cells(2).Value, False)), 1, 0)
                rs.Fields("indexput").Value = cnt(t)
                rs.Fields("numLayer").Value = cnt(t)
                rs.Update()
            Next
            rs.Close()
            GetLayersRoad(Globalvalue)
            RoadSection.LeftT_SelectedIndexChanged(RoadSection.LeftT, New EventArgs())
            RoadSection.RightT_SelectedIndexChanged(RoadSection.RightT, New EventArgs())
        Catch
        End Try
        Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close()
    End Sub
End Class
