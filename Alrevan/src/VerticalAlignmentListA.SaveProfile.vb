Option Strict Off
Option Explicit On

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    ''' <summary>Writes the rows of a profile grid (station 1, level 2, and column 4 as tt when given) to a profile table of the current road.</summary>
    Friend Sub SaveProfile(ByVal g As Object, ByVal table As String, ByVal withTT As Boolean)
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pR Text; delete * from " & table & " where road=[pR]")
        q.Parameters(0).Value = Globalvalue : q.Execute()
        Dim rs As DAO.Recordset = db.OpenRecordset(table, DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim k As Integer = 0
        For r As Integer = 1 To g.Rows - 1
            Dim st As String = Trim(g.get_TextMatrix(r, 1) & "")
            If st = "" Then Continue For
            k += 1
            rs.AddNew()
            rs.Fields("road").Value = Globalvalue
            rs.Fields("st").Value = st
            rs.Fields("elevation").Value = g.get_TextMatrix(r, 2) & ""
            rs.Fields("indexput").Value = k
            If withTT Then
                Dim t As String = Trim(g.get_TextMatrix(r, 4) & "")
                ' Column 4 shows R when RT2 is 1: stored as the curve length 2T = R * |grade out - grade in|.
                If p.RT2 = 1 And t <> "" And r > 1 And r < g.Rows - 1 Then
                    Try
                        Dim s0 As Double = MyCsng(g.get_TextMatrix(r - 1, 1)), s2 As Double = MyCsng(g.get_TextMatrix(r + 1, 1))
                        Dim e0 As Double = MyCsng(g.get_TextMatrix(r - 1, 2)), e1 As Double = MyCsng(g.get_TextMatrix(r, 2)), e2 As Double = MyCsng(g.get_TextMatrix(r + 1, 2))
                        t = makestring(MyCsng(t) * Math.Abs((e2 - e1) / (s2 - MyCsng(st)) - (e1 - e0) / (MyCsng(st) - s0)), False)
                    Catch
                        t = ""
                    End Try
                End If
                ' No curve is stored as 0: the readers take tt as a number (CSng, CStr), not blank or Null.
                rs.Fields("tt").Value = If(t = "", "0", t)
            End If
            rs.Update()
        Next
        rs.Close()
    End Sub

    ''' <summary>
    ''' Saves the profile being edited to the roads database: the centre line's ground and design
    ''' (LONGEXIST, LONGDES with the curve lengths) or, for the right and left sides, their ground
    ''' and design tables.
    ''' </summary>
    Public Sub UpdateLongeTud(ByVal n As Short)
        On Error GoTo e
        If Globalvalue = "" Or db Is Nothing Then Exit Sub
        Select Case Sel3.SelectedIndex
            Case 1
                SaveProfile(Longtdu.Topo1, "LONGEXISTR", False)
                SaveProfile(Longtdu.Design1, "LONGDESR", False)
            Case 2
                SaveProfile(Longtdu.Topo1, "LONGEXISTL", False)
                SaveProfile(Longtdu.Design1, "LONGDESL", False)
            Case 0, 3
                SaveProfile(Longtdu.Topo, "LONGEXIST", False)
                If Sel3.SelectedIndex = 0 Then SaveProfile(Longtdu.Design, "LONGDES", True)
        End Select
        Exit Sub
e:
        Err.Clear()
    End Sub

    ''' <summary>Saves the wall being edited: ground, design, wall data and levels grids of the current wall.</summary>
    Public Sub UpdateWall()
        On Error GoTo e
        If SpecialValue = "" Then Exit Sub
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        CreateWallDB()
        Dim keep As String = Globalvalue
        Globalvalue = SpecialValue
        SaveProfile(Longtdu.sdflexExist, If(p.FormatWall = 0, "WaLLExist", "wallfrontdes"), False)
        SaveProfile(Longtdu.sdflexBasin, "wallDES", False)
        SaveProfile(Longtdu.sdflexElevations, "wallelev", False)
        Globalvalue = keep
        Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pR Text; delete * from walldata where road=[pR]")
        q.Parameters(0).Value = SpecialValue : q.Execute()
        Dim rs As DAO.Recordset = db.OpenRecordset("walldata", DAO.RecordsetTypeEnum.dbOpenDynaset)
        With Longtdu.sdflexWallData
            For r As Integer = 1 To .Rows - 1
                If Trim(.get_TextMatrix(r, 1) & "") = "" Then Continue For
                rs.AddNew()
                rs.Fields("road").Value = SpecialValue
                For c As Integer = 1 To 4
                    rs.Fields(c).Value = .get_TextMatrix(r, c) & ""
                Next
                rs.Fields("indexput").Value = r
                rs.Update()
            Next
        End With
        rs.Close()
        Exit Sub
e:
        Err.Clear()
    End Sub

    ''' <summary>Colours the wall profile's layers (ground, design, wall) from the stored wall line colours.</summary>
    Public Sub SetWallColors()
        On Error Resume Next
        ReadCOLOReS(Color1)
        Dim pic As Object = VerticalAlignmentPic.Pic
        With pic
            For i As Integer = 1 To .Layers.count
                Select Case LCase(.Layers(i).LayerName)
                    Case "ground", "exist" : .Layers(i).layercolor = Color1.WGL
                    Case "design", "basin" : .Layers(i).layercolor = Color1.WDL
                    Case "wall", "walltop", "wallbase" : .Layers(i).layercolor = Color1.Wsl
                    Case Else : .Layers(i).layercolor = 16777215
                End Select
            Next
        End With
    End Sub
End Class
