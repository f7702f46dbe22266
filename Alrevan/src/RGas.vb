Option Strict Off
Option Explicit On

''' <summary>
''' Gas lines laid as roads (a road whose name starts with "gas" in the gas version): GlobalGas is
''' 1 while such a road is the current one.
''' </summary>
Module RGas

    Public GlobalGas As Short

    ''' <summary>
    ''' For a gas road, puts the gas pipe into the utilities of each cross section: on the centre
    ''' line, its invert level the design level of the station less the cover (H, cm) and its
    ''' diameter E. Does nothing for other roads.
    ''' </summary>
    Public Sub UpdateGas()
        If GlobalGas <> 1 Then Exit Sub
        On Error GoTo L0
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim st() As Single = Nothing, el() As Single = Nothing, n As Short, level As Single
        ROADS.GetLong2(st, el, n, "longdes", ROADS.Globalvalue)
        If n < 2 Then Exit Sub
        Dim road As String = Trim(ROADS.Globalvalue)
        Dim rs As DAO.Recordset = ROADS.db.OpenRecordset("select st from " & road & "names", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Dim stations As New List(Of String)
        Do While Not rs.EOF
            stations.Add(Trim(pipes.Nz(rs.Fields("st").Value)))
            rs.MoveNext()
        Loop
        rs.Close()
        Dim q As DAO.QueryDef = ROADS.db.CreateQueryDef("", "PARAMETERS [p0] Text ( 255 ); delete * from " & road & "utilities where st = [p0] and Name1 = 'GAS'")
        Dim u As DAO.Recordset = ROADS.db.OpenRecordset(road & "utilities", DAO.RecordsetTypeEnum.dbOpenTable)
        For Each s As String In stations
            Dim found As Short
            pipes.OnLongp(st, el, n, ROADS.PortVal(s), level, found)
            If found = 0 Then Continue For
            q.Parameters("p0").Value = s
            q.Execute()
            u.AddNew()
            u.Fields("st").Value = s
            u.Fields("Name1").Value = "GAS"
            u.Fields("offset").Value = 0
            u.Fields("ilevel").Value = level - p.GasH / 100
            u.Fields("depth").Value = p.GasH / 100
            u.Fields("diam").Value = p.GasE
            u.Update()
        Next
        u.Close()
L0:
    End Sub

End Module
