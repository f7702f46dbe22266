Option Strict Off
Option Explicit On

''' <summary>
''' The units of each pipeline type's sizes (pipe diameter, manhole size, population, wall
''' thickness): Mm, Cm or Inches, kept in the Units table of the .pip database.
''' </summary>
Friend Class PipesListUnitsControl
    Inherits System.Windows.Forms.Form

    Private ReadOnly kinds() As GlobalEnums.UnitType = {GlobalEnums.UnitType.PipeDiameter, GlobalEnums.UnitType.ManholeSize, GlobalEnums.UnitType.ManholePop, GlobalEnums.UnitType.WallThickness}

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub PipesListUnitsControl_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        pipes.LoadUnits()
        listUnits.Rows = 1 + pipes.PipeTypeNames.Length * kinds.Length
        Dim r As Integer = 0
        For t As Short = 0 To pipes.PipeTypeNames.Length - 1
            For Each k As GlobalEnums.UnitType In kinds
                r += 1
                listUnits.set_TextMatrix(r, 0, pipes.PipeTypeNames(t))
                listUnits.set_TextMatrix(r, 1, k.ToString)
                listUnits.set_TextMatrix(r, 2, pipes.GetDiamUnitByPipeType(t, k))
                listUnits.SetComboList(2, r, True)
            Next
        Next
        listUnits.ComboAddItem(2, New List(Of String) From {"Mm", "Cm", "Inches"})
    End Sub

    ''' <summary>Replaces the Units table by the grid and reloads the units in use.</summary>
    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        pipes.pipesdb.Execute("Delete * from Units")
        Dim rs As DAO.Recordset = pipes.pipesdb.OpenRecordset("Units", DAO.RecordsetTypeEnum.dbOpenTable)
        For r As Integer = 1 To listUnits.Rows - 1
            If Trim(listUnits.get_TextMatrix(r, 2)) = "" Then Continue For
            rs.AddNew()
            rs.Fields("index").Value = CStr(r)
            rs.Fields("pipelinesType").Value = listUnits.get_TextMatrix(r, 0)
            rs.Fields("unitType").Value = listUnits.get_TextMatrix(r, 1)
            rs.Fields("unit").Value = Trim(listUnits.get_TextMatrix(r, 2))
            rs.Update()
        Next
        rs.Close()
        pipes.LoadUnits()
        Me.Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub
End Class
