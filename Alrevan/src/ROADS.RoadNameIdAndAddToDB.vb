Option Strict Off
Option Explicit On

Partial Module ROADS

    ''' <summary>The road's name as the user gave it (roadslist.RoadName) from its id (r1, r2 ...).</summary>
    Public Function RoadUserName(ByVal Road As String) As String
        Return Roadindid(Road)
    End Function

    ''' <summary>The road's id (roadslist.road) from its name.</summary>
    Public Function getroadid(ByVal RoadName As String) As String
        Return Roadindname(RoadName)
    End Function

    ''' <summary>Opens the project's roads database as ROADS.db when it is not open.</summary>
    Friend Sub RodOpen()
        If db Is Nothing Then
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".rod")
            DbOpen = True
        End If
    End Sub

    ''' <summary>True while the Escape key is down (the user cancels a pick or prompt).</summary>
    Public Function EscPress() As Boolean
        Return GetAsyncKeyState(Keys.Escape) < 0
    End Function

    ''' <summary>
    ''' The selection filter (group 0, the entity types) for the horizontal alignment picks:
    ''' "line" takes lines and polylines, "arc" arcs and circles, "alignment" both; any other name
    ''' leaves the filter empty.
    ''' </summary>
    Public Sub HorzArrangeFilter(ByRef grCode() As Short, ByRef grVal() As Object, ByRef FilterName As String)
        Dim types As String = ""
        Select Case LCase(FilterName)
            Case "line" : types = "LINE,LWPOLYLINE,POLYLINE"
            Case "arc" : types = "ARC,CIRCLE"
            Case "alignment" : types = "LINE,LWPOLYLINE,POLYLINE,ARC"
        End Select
        If types = "" Then
            grCode = Nothing : grVal = Nothing
            Exit Sub
        End If
        ReDim grCode(0) : ReDim grVal(0)
        grCode(0) = 0 : grVal(0) = types
    End Sub

    ''' <summary>
    ''' Brings an older roads database up to the tables the program writes: the copy of the
    ''' previous centre lines (Oldcenterlines, laid out as centerlines) and the culverts table.
    ''' </summary>
    Public Sub AddToDB()
        On Error GoTo L0
        RodOpen()
        If Not FindAnyDbTable(db, "Oldcenterlines", "road") Then
            db.Execute("CREATE TABLE Oldcenterlines (road TEXT(20) COLLATE NOCASE, ip TEXT(20) COLLATE NOCASE, x TEXT(20) COLLATE NOCASE, y TEXT(20) COLLATE NOCASE, radius TEXT(20) COLLATE NOCASE, INDEXPUT SMALLINT, clot TEXT(20) COLLATE NOCASE, clotout TEXT(20) COLLATE NOCASE)")
        End If
        If Not FindAnyDbTable(db, "RoadCulverts", "RoadId") Then
            db.Execute("CREATE TABLE RoadCulverts (RoadId TEXT(20) COLLATE NOCASE, Station TEXT(20) COLLATE NOCASE, wArea TEXT(20) COLLATE NOCASE, StreamLength TEXT(20) COLLATE NOCASE, StreamDrop TEXT(20) COLLATE NOCASE, RainDurance TEXT(20) COLLATE NOCASE, Rainfall TEXT(20) COLLATE NOCASE, LastStation TEXT(20) COLLATE NOCASE, diameter TEXT(20) COLLATE NOCASE, Dimensions TEXT(20) COLLATE NOCASE, INDEXPUT SMALLINT)")
        End If
        Exit Sub
L0:
        Err.Clear()
    End Sub

End Module
