Option Strict Off
Option Explicit On

''' <summary>
''' The Roads List pane: the roads of the project (table roadslist) with their names and section
''' widths. New adds road r&lt;N&gt; with its section tables, Delete removes a road with its rows and
''' tables, Save stores the names and widths. The Standard toolbar's road list follows.
''' </summary>
Partial Friend Class EditCenterA
    Inherits System.Windows.Forms.Form

    ''' <summary>The tables that hold rows of every road, and the column naming the road.</summary>
    Private ReadOnly RoadRows(,) As String = {{"centerlines", "road"}, {"longexist", "road"}, {"longdes", "road"}, {"LongexistR", "road"}, {"LongdesR", "road"},
        {"LongexistL", "road"}, {"LongdesL", "road"}, {"LongOffsetL", "road"}, {"LongOffsetR", "road"}, {"VertShowSlopes", "RoadIndex"},
        {"RoadsVisibility", "ROADIND"}, {"RoadCulverts", "RoadId"}, {"Oldcenterlines", "road"}, {"RoadJunctions", "road"}, {"RoadBridges", "road"}, {"roadslist", "road"}}

    Private Sub EditCenterA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        FillList()
    End Sub

    ''' <summary>Fills the grid with the roads in their order (indexput).</summary>
    Public Sub FillList()
        Dim rs As DAO.Recordset
        On Error GoTo L0
        ROADS.RodOpen()
        RoadsGrid.Rows = 1
        rs = ROADS.db.OpenRecordset("select * from Roadslist order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rs.EOF
            RoadsGrid.AddItem(rs.Fields("indexput").Value & vbTab & rs.Fields("road").Value & vbTab & rs.Fields("RoadName").Value & vbTab & rs.Fields("Left5").Value & vbTab & rs.Fields("Right5").Value)
            rs.MoveNext()
        Loop
        rs.Close()
L0:
        If RoadsGrid.Rows = 1 Then RoadsGrid.AddItem("")
        Err.Clear()
    End Sub

    ''' <summary>Adds road r&lt;N&gt; ("Road&lt;N&gt;"), N one more than the highest road number, and creates its section tables.</summary>
    Public Function AddRoad() As String
        Dim p As GeneralParameters.Parameters, rs As DAO.Recordset, N As Integer
        GlobalParams.generalParam.readparameters(p)
        ROADS.RodOpen()
        rs = ROADS.db.OpenRecordset("select * from Roadslist", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Do While Not rs.EOF
            N = Math.Max(N, CInt(Val(Mid(rs.Fields("road").Value & "", 2))))
            rs.MoveNext()
        Loop
        N += 1
        Dim road As String = "r" & N
        rs.AddNew()
        rs.Fields("road").Value = road
        rs.Fields("RoadName").Value = "Road" & N
        rs.Fields("indexput").Value = N
        rs.Fields("Right5").Value = IIf(p.r1 = 0, "20", makestring(p.r1, False))
        rs.Fields("Left5").Value = IIf(p.l1 = 0, "-20", makestring(p.l1, False))
        rs.Fields("Ipnum").Value = makestring(p.start1, False)
        rs.Fields("dese").Value = p.DesOrE
        rs.Update()
        rs.Close()
        ROADS.CreateSectTables(road, ROADS.db)
        Return road
    End Function

    ''' <summary>Removes the road: its rows in the shared tables and its own tables (r&lt;N&gt;...).</summary>
    Public Sub DeleteRoad(ByVal road As String)
        Dim qd As DAO.QueryDef, names As New List(Of String)
        ROADS.RodOpen()
        For i As Integer = 0 To RoadRows.GetUpperBound(0)
            If FindAnyDbTable(ROADS.db, RoadRows(i, 0), RoadRows(i, 1)) Then
                qd = ROADS.db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); delete * from " & RoadRows(i, 0) & " where " & RoadRows(i, 1) & " = [pRoad]")
                qd.Parameters("pRoad").Value = road
                qd.Execute()
            End If
        Next
        For Each t As DAO.TableDef In ROADS.db.TableDefs
            ' r1names belongs to r1, r12names to r12: the road's id followed by a letter.
            If t.Name.Length > road.Length AndAlso LCase(Strings.Left(t.Name, road.Length)) = LCase(road) AndAlso Char.IsLetter(t.Name(road.Length)) Then names.Add(t.Name)
        Next
        For Each t As String In names
            ROADS.db.TableDefs.Delete(t)
        Next
    End Sub

    Private Sub Newbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Newbutton.Click
        AddRoad()
        FillList()
        ew.change_control()
    End Sub

    Private Sub Deletebutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Deletebutton.Click
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim road As String = RoadsGrid.get_TextMatrix(RoadsGrid.Row, 1)
        If road = "" Then Exit Sub
        If MsgBox(convertstring("Delete road", p.lang) & " " & RoadsGrid.get_TextMatrix(RoadsGrid.Row, 2) & "?", MsgBoxStyle.YesNo, AppVerName) <> MsgBoxResult.Yes Then Exit Sub
        DeleteRoad(road)
        FillList()
        ew.change_control()
    End Sub

    ''' <summary>Stores the names and the left and right widths of the grid's roads.</summary>
    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim qd As DAO.QueryDef
        ROADS.RodOpen()
        For i As Integer = 1 To RoadsGrid.Rows - 1
            If RoadsGrid.get_TextMatrix(i, 1) = "" Then Continue For
            qd = ROADS.db.CreateQueryDef("", "PARAMETERS pName Text ( 255 ), pLeft Text ( 255 ), pRight Text ( 255 ), pRoad Text ( 255 ); update roadslist set RoadName = [pName], Left5 = [pLeft], Right5 = [pRight] where road = [pRoad]")
            qd.Parameters("pName").Value = RoadsGrid.get_TextMatrix(i, 2)
            qd.Parameters("pLeft").Value = RoadsGrid.get_TextMatrix(i, 3)
            qd.Parameters("pRight").Value = RoadsGrid.get_TextMatrix(i, 4)
            qd.Parameters("pRoad").Value = RoadsGrid.get_TextMatrix(i, 1)
            qd.Execute()
        Next
        ew.change_control()
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class
