Option Strict Off
Option Explicit On

''' <summary>
''' The bridges and tunnels of the current road (table RoadBridges of the roads database): each is
''' a stretch of stations where the road is carried ("Bridge") or runs underground ("Tunnel").
''' BridgesR is used from 1 to nBridges.
''' </summary>
Public Module RoadBridges

    Public Structure Bridge
        Dim Name As String
        Dim type As String
        Dim Fromst As Single
        Dim Tost As Single
    End Structure

    Public BridgesR() As Bridge
    Public nBridges As Short

    Private Sub MakeTable()
        ROADS.RodOpen()
        If Not FindAnyDbTable(ROADS.db, "RoadBridges", "road") Then
            ROADS.db.Execute("CREATE TABLE RoadBridges (road TEXT(20) COLLATE NOCASE, INDEXPUT SMALLINT, Name TEXT(50) COLLATE NOCASE, type TEXT(20) COLLATE NOCASE, Fromst TEXT(20) COLLATE NOCASE, Tost TEXT(20) COLLATE NOCASE)")
        End If
    End Sub

    ''' <summary>Reads the bridges and tunnels of Road into BridgesR.</summary>
    Public Sub GetBridges(ByVal Road As String)
        Dim qd As DAO.QueryDef, rs As DAO.Recordset
        nBridges = 0
        ReDim BridgesR(0)
        MakeTable()
        qd = ROADS.db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select * from RoadBridges where road = [pRoad] order by indexput")
        qd.Parameters("pRoad").Value = Road
        rs = qd.OpenRecordset()
        Do While Not rs.EOF
            nBridges += 1
            ReDim Preserve BridgesR(nBridges)
            With BridgesR(nBridges)
                .Name = rs.Fields("Name").Value & "" : .type = rs.Fields("type").Value & ""
                .Fromst = MyCsng(ConvertPoint(rs.Fields("Fromst").Value & "")) : .Tost = MyCsng(ConvertPoint(rs.Fields("Tost").Value & ""))
            End With
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>Replaces the bridges and tunnels of Road in the database by BridgesR.</summary>
    Public Sub SetBridges(ByVal Road As String)
        Dim qd As DAO.QueryDef, rs As DAO.Recordset
        MakeTable()
        qd = ROADS.db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); delete * from RoadBridges where road = [pRoad]")
        qd.Parameters("pRoad").Value = Road
        qd.Execute()
        rs = ROADS.db.OpenRecordset("RoadBridges", DAO.RecordsetTypeEnum.dbOpenDynaset)
        For i As Integer = 1 To nBridges
            rs.AddNew()
            rs.Fields("road").Value = Road : rs.Fields("INDEXPUT").Value = i
            rs.Fields("Name").Value = BridgesR(i).Name : rs.Fields("type").Value = BridgesR(i).type
            rs.Fields("Fromst").Value = makestring(BridgesR(i).Fromst, False) : rs.Fields("Tost").Value = makestring(BridgesR(i).Tost, False)
            rs.Update()
        Next
        rs.Close()
    End Sub

End Module
