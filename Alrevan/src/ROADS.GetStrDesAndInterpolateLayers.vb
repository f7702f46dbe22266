Option Strict Off
Option Explicit On

Partial Module ROADS

    ' Set while the sections are being saved as text (ROADS.91), for the list that asks which table.
    Public SaveOpenTXT As Boolean

    ' The stations of the current road (names table) as stored, in order of their value.
    Private Function NamesStations() As List(Of String)
        Dim l As New List(Of String)
        Dim rs As DAO.Recordset = db.OpenRecordset("select st from [" & Globalvalue & "names]")
        Do While Not rs.EOF
            l.Add(Trim(rs.Fields("st").Value & ""))
            rs.MoveNext()
        Loop
        rs.Close()
        Return l.OrderBy(Function(s) MyCsng(s)).ToList()
    End Function

    ''' <summary>
    ''' The design (basin1, into outdes1) and structure (structure1, into outdes2) sections of
    ''' every station of the current road, 0-based in order of station; point k of a section is
    ''' at index indexput - 1. SlopeIN holds the slope column as stored, -5000 where none.
    ''' </summary>
    Public Sub Getstrdes(ByRef outdes1() As SectionDes3, ByRef outdes2() As SectionDes3)
        Dim sts As List(Of String) = NamesStations()
        outdes1 = ReadSects(Globalvalue & "basin1", sts)
        outdes2 = ReadSects(Globalvalue & "structure1", sts)
    End Sub

    Private Function ReadSects(ByVal table As String, ByVal sts As List(Of String)) As SectionDes3()
        Dim o(Math.Max(sts.Count - 1, 0)) As SectionDes3
        Dim pos As New Dictionary(Of Single, Integer)
        For i As Integer = 0 To o.Length - 1
            o(i).Initialize()
            o(i).RoadName = Globalvalue
            For k As Integer = 0 To 80
                o(i).SlopeIN(k) = -5000
            Next
            If i < sts.Count Then
                o(i).st = MyCsng(sts(i))
                pos(o(i).st) = i
            End If
        Next
        Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & table & "]")
        Do While Not rs.EOF
            Dim p As Integer, k As Integer = Val(rs.Fields("indexput").Value & "")
            If pos.TryGetValue(MyCsng(Trim(rs.Fields("st").Value & "")), p) And k >= 1 And k <= 81 Then
                With o(p)
                    .offset(k - 1) = MyCsng(rs.Fields("offset").Value & "")
                    .Elev(k - 1) = MyCsng(rs.Fields("elevation").Value & "")
                    .INDEXPUT(k - 1) = k
                    .Cover(k - 1) = Val(rs.Fields("Cover").Value & "")
                    .WALL(k - 1) = rs.Fields("wallblock").Value & ""
                    If Trim(rs.Fields("Slope").Value & "") <> "" Then .SlopeIN(k - 1) = MyCsng(rs.Fields("Slope").Value & "")
                    .Full = True
                    .count += 1
                End With
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        Return o
    End Function

    ''' <summary>The sections' point slopes (percent, -5000 = none) as ratios, 0 where none.</summary>
    Public Sub fillsl(ByRef outdes() As SectionDes3)
        If outdes Is Nothing Then Exit Sub
        For i As Integer = 0 To UBound(outdes)
            If outdes(i).SlopeIN Is Nothing Then Continue For
            For k As Integer = 0 To UBound(outdes(i).SlopeIN)
                outdes(i).SlopeIN(k) = If(outdes(i).SlopeIN(k) = -5000, 0, outdes(i).SlopeIN(k) / 100)
            Next
        Next
    End Sub

    ''' <summary>
    ''' For each section (in order of station) that has point OldIndex, 1-based as ValElev pairs
    ''' them with its points: the neighbouring point towards the centre (41) - its offset and
    ''' level - and the slope (ratio) of point OldIndex from it.
    ''' </summary>
    Public Sub Findnext(ByVal OldIndex As Short, ByRef VolleNext() As vollet, ByRef outdes() As SectionDes3)
        Dim nx As Short = If(OldIndex < 41, OldIndex + 1, OldIndex - 1)
        Dim l As New List(Of vollet)
        l.Add(New vollet)
        If outdes IsNot Nothing And OldIndex >= 1 And OldIndex <= 81 Then
            For Each s As SectionDes3 In outdes
                If s.INDEXPUT Is Nothing OrElse s.INDEXPUT(OldIndex - 1) = 0 Then Continue For
                Dim v As New vollet
                v.Station = s.st
                v.Index = nx
                v.offset = s.offset(nx - 1)
                v.Elev = s.Elev(nx - 1)
                v.Slope = s.SlopeIN(OldIndex - 1)
                l.Add(v)
            Next
        End If
        VolleNext = l.ToArray()
    End Sub

    ''' <summary>The first station of a sections file (Sec / CS-out: station in columns 13-20, hundredths), "" when none.</summary>
    Public Function ReturnFirstStationFromOut(ByVal FileName As String) As String
        Try
            For Each line As String In IO.File.ReadLines(FileName)
                If Trim(line) <> "" And Len(line) > 12 Then Return Trim(Mid(line, 13, 8))
            Next
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Fills the stations that lack a section layer (sectLayers: name, type typeL) from the nearest
    ''' stations before and after that have it: each point (indexput) both have, offset and level in
    ''' proportion to the station.
    ''' </summary>
    Public Sub InterPolateLayers(ByVal level As Short, ByVal typeL As Short, ByVal LayerName As String, ByVal leftx As Single, ByVal rightx As Single)
        Try
            Dim sts As List(Of String) = NamesStations()
            Dim pts As New Dictionary(Of Single, Dictionary(Of Integer, Single()))
            Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pL Text, pT Short; select * from [" & Globalvalue & "sectLayers] where nameL=[pL] and typeL=[pT]")
            q.Parameters(0).Value = LayerName : q.Parameters(1).Value = typeL
            Dim rs As DAO.Recordset = q.OpenRecordset()
            Do While Not rs.EOF
                Dim s As Single = MyCsng(Trim(rs.Fields("st").Value & ""))
                If Not pts.ContainsKey(s) Then pts(s) = New Dictionary(Of Integer, Single())
                pts(s)(Val(rs.Fields("indexput").Value & "")) = {MyCsng(rs.Fields("offset").Value & ""), MyCsng(rs.Fields("elev").Value & "")}
                rs.MoveNext()
            Loop
            rs.Close()
            Dim have As List(Of Single) = pts.Keys.OrderBy(Function(v) v).ToList()
            If have.Count < 2 Then Exit Sub
            Dim w As DAO.Recordset = db.OpenRecordset(Globalvalue & "sectLayers", DAO.RecordsetTypeEnum.dbOpenTable)
            For Each st As String In sts
                Dim s As Single = MyCsng(st)
                If pts.ContainsKey(s) Then Continue For
                Dim a As Single = have.LastOrDefault(Function(v) v < s), b As Single = have.FirstOrDefault(Function(v) v > s)
                If Not (have(0) < s And have(have.Count - 1) > s) Then Continue For
                Dim t As Single = (s - a) / (b - a)
                For Each k As Integer In pts(a).Keys.Where(Function(i) pts(b).ContainsKey(i)).OrderBy(Function(i) i)
                    w.AddNew()
                    w.Fields("st").Value = st
                    w.Fields("offset").Value = makestring(pts(a)(k)(0) + t * (pts(b)(k)(0) - pts(a)(k)(0)), False)
                    w.Fields("elev").Value = makeC(pts(a)(k)(1) + t * (pts(b)(k)(1) - pts(a)(k)(1)))
                    w.Fields("slope").Value = ""
                    w.Fields("nameL").Value = LayerName
                    w.Fields("typeL").Value = typeL
                    w.Fields("indexput").Value = k
                    w.Update()
                Next
            Next
            w.Close()
        Catch ex As Exception
            Logger.LogError("InterPolateLayers: " & ex.Message)
        End Try
    End Sub

End Module
