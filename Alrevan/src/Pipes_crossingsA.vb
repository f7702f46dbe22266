Option Strict Off
Option Explicit On

''' <summary>
''' The crossings pane: the utilities that cross a pipeline in plan. The lines chosen in the
''' drawing through the filter (CheckLines) are cut with the pipeline's line of manholes; each cut
''' gives a crossing at a station with its level (the line's height there), and the user sets its
''' diameter and type (Crossings_status lists the types and their minimum clearances). Apply
''' writes the pipeline's crossings. Grid: 0 station, 1 level (I.L.), 2 diameter, 3 type,
''' 4 ground, 5 minimum clearance, 6 dH (level less the pipe's invert there), 7 x, 8 y, 9 layer,
''' 10 entity kind, 11 entity handle.
''' </summary>
Friend Class Pipes_crossingsA
    Inherits System.Windows.Forms.Form

    Private pipeId As Integer

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub Pipes_crossingsA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        PipelinesDB.OpenpipesDB(pipes.pipesdb)
        PipelinesDB.Check_pipesDB(pipes.pipesdb)
        Dim rs As DAO.Recordset = pipes.pipesdb.OpenRecordset("select pipes_name from pipes_list order by pipes_id", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rs.EOF
            Combo1.Items.Add(pipes.Nz(rs.Fields(0).Value))
            rs.MoveNext()
        Loop
        rs.Close()
        If Combo1.Items.Count > 0 Then Combo1.SelectedIndex = 0
    End Sub

    Private Sub Pipes_crossingsA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        PipelinesDB.Closepipesdb(pipes.pipesdb)
    End Sub

    ''' <summary>Shows the crossings stored for the chosen pipeline.</summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Combo1.SelectedIndexChanged
        pipeId = pipes.GetpipesID(pipes.pipesdb, Combo1.Text)
        listcross.Rows = 1
        listcross.Rows = 2
        Dim rs As DAO.Recordset = pipes.PipRows(pipes.pipesdb, "PARAMETERS [p0] Long; select * from crossings where pipes_id = [p0] order by station", pipeId)
        Dim fields() As String = {"station", "i_l", "diameter", "type", "ground", "cross_min", "dh", "X", "Y", "layerName", "entityName", "Entity"}
        Dim r As Integer = 0
        Do While Not rs.EOF
            r += 1
            listcross.Rows = r + 2
            For c As Integer = 0 To fields.Length - 1
                Dim v As Object = rs.Fields(fields(c)).Value
                If Not IsDBNull(v) Then listcross.set_TextMatrix(r, c, If(TypeOf v Is String, v, makestring(v, c = 1)))
            Next
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>The pipeline's line of manholes: x, y and station, 1 to n.</summary>
    Private Sub PipeLine(ByRef X() As Double, ByRef Y() As Double, ByRef st() As Double, ByRef il() As Double, ByRef n As Integer)
        Dim rs As DAO.Recordset = pipes.ManholeRows(pipes.pipesdb, pipeId)
        ReDim X(rs.RecordCount), Y(rs.RecordCount), st(rs.RecordCount), il(rs.RecordCount)
        n = 0
        Do While Not rs.EOF
            If Not IsDBNull(rs.Fields("manholes_x").Value) And Not IsDBNull(rs.Fields("manholes_y").Value) Then
                n += 1
                X(n) = rs.Fields("manholes_x").Value : Y(n) = rs.Fields("manholes_y").Value
                st(n) = pipes.Nz(rs.Fields("manholes_st").Value, 0)
                il(n) = If(IsNumeric(pipes.Nz(rs.Fields("il_lt").Value)), ROADS.PortVal(rs.Fields("il_lt").Value), Double.NaN)
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>
    ''' Adds a crossing for each cut of the chosen lines (lines, light polylines, polylines, as
    ''' the filter's kinds allow) with the pipeline's line of manholes, in station order; a cut
    ''' already listed is not added again.
    ''' </summary>
    Public Sub CheckLines(ByVal selection As Object, ByVal kinds As GlobalStructures.FilteringEntitiesSelected)
        Dim X() As Double = Nothing, Y() As Double = Nothing, st() As Double = Nothing, il() As Double = Nothing, n As Integer
        PipeLine(X, Y, st, il, n)
        If n < 2 Then Exit Sub
        Dim gs() As Single = Nothing, gl() As Single = Nothing, ng As Short, level As Single, found As Short
        pipes.GetdatGround(pipes.pipesdb, pipeId, ng, gs, gl, GlobalEnums.SurfacesType.Topography)
        For i As Integer = 0 To selection.Count - 1
            Dim ent As Object = selection.Item(i)
            Dim pts As New List(Of Double())
            Select Case ent.ObjectName
                Case "AcDbLine"
                    If kinds.Lines Then pts.Add(ent.StartPoint) : pts.Add(ent.EndPoint)
                Case "AcDbPolyline"
                    If kinds.LWPolyline Then
                        Dim c() As Double = ent.Coordinates
                        For k As Integer = 0 To c.Length - 2 Step 2
                            pts.Add(New Double() {c(k), c(k + 1), ent.Elevation})
                        Next
                    End If
                Case "AcDb2dPolyline", "AcDb3dPolyline"
                    If kinds.Polylines Then
                        Dim c() As Double = ent.Coordinates
                        For k As Integer = 0 To c.Length - 3 Step 3
                            pts.Add(New Double() {c(k), c(k + 1), c(k + 2)})
                        Next
                    End If
            End Select
            For k As Integer = 1 To pts.Count - 1
                Dim a() As Double = pts(k - 1), b() As Double = pts(k)
                For j As Integer = 1 To n - 1
                    Dim d As Double = (b(0) - a(0)) * (Y(j + 1) - Y(j)) - (b(1) - a(1)) * (X(j + 1) - X(j))
                    If d = 0 Then Continue For
                    Dim t As Double = ((X(j) - a(0)) * (Y(j + 1) - Y(j)) - (Y(j) - a(1)) * (X(j + 1) - X(j))) / d
                    Dim u As Double = ((X(j) - a(0)) * (b(1) - a(1)) - (Y(j) - a(1)) * (b(0) - a(0))) / d
                    If t < 0 Or t > 1 Or u < 0 Or u > 1 Then Continue For
                    Dim station As Double = st(j) + u * (st(j + 1) - st(j))
                    Dim z As Double = a(2) + t * (b(2) - a(2))
                    If HasCrossing(station, ent.Handle) Then Continue For
                    Dim r As Integer = listcross.Rows - 1
                    If listcross.get_TextMatrix(r, 0) <> "" Then listcross.Rows += 1 : r += 1
                    listcross.set_TextMatrix(r, 0, makestring(station))
                    If z <> 0 Then listcross.set_TextMatrix(r, 1, makestring(z, True))
                    pipes.OnLongp(gs, gl, ng, station, level, found)
                    If found > 0 Then listcross.set_TextMatrix(r, 4, makestring(level))
                    listcross.set_TextMatrix(r, 7, makestring(a(0) + t * (b(0) - a(0)), True))
                    listcross.set_TextMatrix(r, 8, makestring(a(1) + t * (b(1) - a(1)), True))
                    listcross.set_TextMatrix(r, 9, ent.Layer)
                    listcross.set_TextMatrix(r, 10, ent.ObjectName)
                    listcross.set_TextMatrix(r, 11, CStr(ent.Handle))
                Next
            Next
        Next
        listcross.col = 0
        listcross.Sort = 3
    End Sub

    Private Function HasCrossing(ByVal station As Double, ByVal handle As Object) As Boolean
        For r As Integer = 1 To listcross.Rows - 1
            If listcross.get_TextMatrix(r, 11) = CStr(handle) AndAlso Math.Abs(ROADS.PortVal(listcross.get_TextMatrix(r, 0)) - station) < 0.01 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Writes the pipeline's crossings: a type's minimum clearance where none is given, and dH, the
    ''' crossing's level less the pipe's invert at its station.
    ''' </summary>
    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        If pipeId = 0 Then Exit Sub
        Dim X() As Double = Nothing, Y() As Double = Nothing, st() As Double = Nothing, il() As Double = Nothing, n As Integer
        PipeLine(X, Y, st, il, n)
        Dim mins As New Dictionary(Of String, Single)
        Dim rt As DAO.Recordset = pipes.pipesdb.OpenRecordset("select * from cross_type", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rt.EOF
            mins(Trim(pipes.Nz(rt.Fields("type").Value))) = pipes.Nz(rt.Fields("cross_min").Value, 0.3)
            rt.MoveNext()
        Loop
        rt.Close()
        pipes.PipQuery(pipes.pipesdb, "PARAMETERS [p0] Long; Delete * from crossings where pipes_id = [p0]", pipeId).Execute()
        Dim rs As DAO.Recordset = pipes.pipesdb.OpenRecordset("crossings", DAO.RecordsetTypeEnum.dbOpenTable)
        For r As Integer = 1 To listcross.Rows - 1
            If Not IsNumeric(listcross.get_TextMatrix(r, 0)) Then Continue For
            Dim station As Double = ROADS.PortVal(listcross.get_TextMatrix(r, 0)), type As String = Trim(listcross.get_TextMatrix(r, 3))
            If Not IsNumeric(listcross.get_TextMatrix(r, 5)) And mins.ContainsKey(type) Then listcross.set_TextMatrix(r, 5, makestring(mins(type)))
            If IsNumeric(listcross.get_TextMatrix(r, 1)) Then
                For j As Integer = 1 To n - 1
                    If station >= st(j) And station <= st(j + 1) And Not Double.IsNaN(il(j)) And Not Double.IsNaN(il(j + 1)) And st(j + 1) > st(j) Then
                        listcross.set_TextMatrix(r, 6, makestring(ROADS.PortVal(listcross.get_TextMatrix(r, 1)) - (il(j) + (il(j + 1) - il(j)) * (station - st(j)) / (st(j + 1) - st(j)))))
                    End If
                Next
            End If
            rs.AddNew()
            rs.Fields("pipes_id").Value = pipeId
            rs.Fields("station").Value = station
            For Each c As String() In {New String() {"i_l", "1"}, New String() {"diameter", "2"}, New String() {"ground", "4"}, New String() {"cross_min", "5"}, New String() {"dh", "6"}, New String() {"X", "7"}, New String() {"Y", "8"}}
                Dim t As String = listcross.get_TextMatrix(r, CInt(c(1)))
                rs.Fields(c(0)).Value = If(IsNumeric(t), ROADS.PortVal(t), DBNull.Value)
            Next
            rs.Fields("type").Value = type
            rs.Fields("layerName").Value = listcross.get_TextMatrix(r, 9)
            rs.Fields("entityName").Value = listcross.get_TextMatrix(r, 10)
            rs.Fields("Entity").Value = listcross.get_TextMatrix(r, 11)
            rs.Update()
        Next
        rs.Close()
    End Sub

    ''' <summary>Starts the filter of the drawing's lines; its result comes back to CheckLines.</summary>
    Private Sub Filterbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Filterbutton.Click
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        currentFilterType = GlobalEnums.FilterType.PipesCrossings
        If PanesRightFilt Is Nothing Then
            EditFilt = New EditFiltA
            GlobalPanesHandleFilt = EditFilt.Handle.ToInt32
            EditFilt.Show()
            PanesRightFilt = ew.DockingPaneManager.CreatePane(2, 179, 170, XtremeDockingPane.DockingDirection.DockLeftOf, Nothing)
            PanesRightFilt.Title = convertstring("Filtering", p.lang)
            PanesRightFilt.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
            PanesRightFilt.AttachTo(PanesRight)
        Else
            PanesRightFilt.Select()
        End If
    End Sub

    Private Sub Typesbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Typesbutton.Click
        Dim f As New Crossings_status
        f.ShowDialog()
    End Sub

    Private Sub Deletebutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Deletebutton.Click
        If listcross.Rows > 2 And listcross.row > 0 Then listcross.RemoveItem(listcross.row)
    End Sub

    Private Sub Clearallbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Clearallbutton.Click
        listcross.Rows = 1
        listcross.Rows = 2
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Me.Close()
    End Sub
End Class
