Option Strict Off
Option Explicit On

''' <summary>Air valves of water supply lines: a valve at a station and the orifice it needs.</summary>
Module PipesDorot

    Public Structure Valve
        Dim Station As Single
        Dim Elevation As Single
        Dim Vtype As String
        Dim VtypeB As String
        Dim Device As String
        Dim size As Single
        Dim CoSize As String
        Dim count As Short
    End Structure

    ''' <summary>
    ''' The orifice diameter (mm) that lets the flow rate (m³/h) of air through with the discharge
    ''' coefficient cd at the design pressure difference of 0.05 bar (air at 1.2 kg/m³). 0 for no flow.
    ''' </summary>
    Public Function orfice(ByVal flowRate As Object, ByVal cd As Double) As Single
        Dim q As Double = ROADS.PortVal(flowRate) / 3600
        If q <= 0 Or cd <= 0 Then Return 0
        Dim v As Double = Math.Sqrt(2 * 5000 / 1.2)
        Return CSng(1000 * Math.Sqrt(4 * q / (Math.PI * cd * v)))
    End Function

    ''' <summary>
    ''' The valves entered in the design grid of the sections form (columns 13 type, 14 second
    ''' type, 15 size, 16 coupling size, 17 device), with the station (1) and level (3) of their
    ''' rows, 1 to count.
    ''' </summary>
    Public Sub ValvesFromListDesign(ByRef valves() As Valve, ByRef count As Short, ByVal fromGrid As Boolean)
        Dim g As SDFGrid.SDFlexGrid = PipesSectionsAcad_frm.listdesign
        count = 0
        ReDim valves(g.Rows)
        For r As Integer = 1 To g.Rows - 1
            If IsNumeric(g.get_TextMatrix(r, 1)) And (Trim(g.get_TextMatrix(r, 13)) <> "" Or Trim(g.get_TextMatrix(r, 14)) <> "") Then
                count += 1
                valves(count).Station = ROADS.PortVal(g.get_TextMatrix(r, 1))
                valves(count).Elevation = ROADS.PortVal(g.get_TextMatrix(r, 3))
                valves(count).Vtype = Trim(g.get_TextMatrix(r, 13))
                valves(count).VtypeB = Trim(g.get_TextMatrix(r, 14))
                valves(count).size = ROADS.PortVal(g.get_TextMatrix(r, 15))
                valves(count).CoSize = g.get_TextMatrix(r, 16)
                valves(count).Device = g.get_TextMatrix(r, 17)
                valves(count).count = 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the valves (1 to count) into the design rows of the pipeline at their stations and,
    ''' with clearOthers, clears the valve fields of the other rows.
    ''' </summary>
    Public Sub UpdateValvesInDB(ByVal valves() As Valve, ByVal count As Short, ByVal pipesid As Integer, ByVal clearOthers As Boolean)
        Dim rs As DAO.Recordset = pipes.PipRows(pipes.pipesdb, "PARAMETERS [p0] Long; select * FROM design WHERE pipes_id=[p0] ORDER BY station ASC", pipesid)
        Do While Not rs.EOF
            Dim k As Integer = 0
            For i As Integer = 1 To count
                If Math.Abs(valves(i).Station - pipes.Nz(rs.Fields("station").Value, 0)) < 0.005 Then k = i : Exit For
            Next
            If k > 0 Or clearOthers Then
                rs.Edit()
                rs.Fields("Valve1").Value = If(k > 0, valves(k).Vtype, "")
                rs.Fields("Valve2").Value = If(k > 0, valves(k).VtypeB, "")
                rs.Fields("size").Value = If(k > 0, valves(k).size, 0)
                rs.Fields("cosize").Value = If(k > 0, valves(k).CoSize, "")
                rs.Fields("compdevice").Value = If(k > 0, valves(k).Device, "")
                rs.Update()
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

End Module
