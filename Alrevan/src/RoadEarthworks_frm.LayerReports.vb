Option Strict Off
Option Explicit On

''' <summary>
''' The earthworks pane's report routines: the cross earthworks report of a road with its totals,
''' the road's extra section layers (&lt;road&gt;sectLayers) in the section and summary reports, and
''' the number text of the section table's columns.
''' </summary>
Partial Friend Class RoadEarthworks_frm

    ''' <summary>The road whose layers were last loaded.</summary>
    Public SelectRoad As String = ""
    ''' <summary>The report shown is the summary one.</summary>
    Public SummarReport As Boolean
    ''' <summary>The loaded road has extra section layers to report.</summary>
    Public LayersSelected As Boolean
    ''' <summary>Only the main layers are reported.</summary>
    Public OnlyBasicLayersSelect As Boolean

    ''' <summary>A number's text with a trailing minus sign put on the left ("2.50-" gives "-2.50").</summary>
    Public Function MinusLeft(ByVal Value As Object) As String
        Dim s As String = Trim(If(IsDBNull(Value) OrElse Value Is Nothing, "", CStr(Value)))
        If s.EndsWith("-") Then s = "-" & s.TrimEnd("-"c)
        Return s
    End Function

    ''' <summary>A level as MinusLeft gives it, right-aligned in the 10 characters of a level column.</summary>
    Public Function MinusLeft2(ByVal Value As Object) As String
        Return MinusLeft(Value).PadLeft(10)
    End Function

    ''' <summary>Loads the road's layer list; LayersSelected tells whether it has any extra layer.</summary>
    Public Sub GetLayersSelected(ByVal Road As String)
        LayersSelected = LayerNames(Road).Count > 0
    End Sub

    Private Function LayerNames(ByVal Road As String) As List(Of String)
        LayerNames = New List(Of String)
        GetLayersRoad(Road)
        For Each a As RoadSect.SectLayer() In {RoadSect.AllLayers, RoadSect.AllDesignLayers, RoadSect.AllStructureLayers}
            If OnlyBasicLayersSelect And a Is RoadSect.AllLayers Then Continue For
            For i As Integer = 1 To UBound(a)
                If a(i).LayerName <> "" AndAlso Not LayerNames.Contains(a(i).LayerName) Then LayerNames.Add(a(i).LayerName)
            Next
        Next
    End Function

    ''' <summary>The points (offset, level) of a layer at a station, by offset.</summary>
    Private Function LayerPoints(ByVal Road As String, ByVal st As Single, ByVal layer As String) As List(Of Single())
        LayerPoints = New List(Of Single())
        Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Text, pL Text; select * from [" & Road & "sectLayers] where trim(st)=[pSt] and nameL=[pL] order by indexput")
        q.Parameters(0).Value = Trim(CStr(st)) : q.Parameters(1).Value = layer
        Dim rs As DAO.Recordset = q.OpenRecordset()
        Do While Not rs.EOF
            If Trim(rs.Fields("offset").Value & "") <> "" And Trim(rs.Fields("elev").Value & "") <> "" Then
                LayerPoints.Add(New Single() {CSng(Val(rs.Fields("offset").Value & "")), CSng(Val(rs.Fields("elev").Value & ""))})
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        LayerPoints.Sort(Function(a, b) a(0).CompareTo(b(0)))
    End Function

    ''' <summary>Writes the layers of one section (offset and level of their points) to AppPath\LayerTableS.</summary>
    Public Sub ReportLayerSection(ByVal Road As String, ByVal st As Single, ByVal SectName As String, ByVal SL As Short, ByVal i As Short)
        Dim f As Short = FreeFile()
        FileOpen(f, AppPath & "\LayerTableS", OpenMode.Output)
        Try
            For Each l As String In LayerNames(Road)
                Dim p As List(Of Single()) = LayerPoints(Road, st, l)
                If p.Count = 0 Then Continue For
                PrintLine(f, "+--------------------------------+")
                PrintLine(f, "| " & Strings.Left(l & " (" & SectName & ")" & Space(30), 30) & " |")
                PrintLine(f, "+---------------+----------------+")
                For Each pt As Single() In p
                    PrintLine(f, "|" & MinusLeft2(pt(1)).PadLeft(14) & " |" & MinusLeft(pt(0)).PadLeft(15) & " |")
                Next
                PrintLine(f, "+---------------+----------------+")
            Next
        Catch
        End Try
        FileClose(f)
    End Sub

    ''' <summary>
    ''' The plan area of each extra layer along the road: its width (first to last offset) at each
    ''' section, by average end area between sections. Written to .rd3, or added to .rdall when
    ''' several roads are reported.
    ''' </summary>
    Public Sub TotalReportLayers(ByVal Road As String, ByVal nameall As Boolean)
        Dim SectH() As String = Nothing, ysect() As Single = Nothing, n As Short
        Dim f As Short = FreeFile()
        SectArray(Road, SectH, ysect, n, False)
        FileOpen(f, project & If(nameall, ".rdall", ".rd3"), If(nameall, OpenMode.Append, OpenMode.Output))
        PrintLine(f, Roadindid(Road))
        PrintLine(f, "+--------------------+------------+------------+")
        PrintLine(f, "|Layer               |Length      |Area        |")
        PrintLine(f, "+--------------------+------------+------------+")
        For Each l As String In LayerNames(Road)
            Dim len As Single, area As Single, lastW As Single = -1, lastY As Single
            For j As Integer = 1 To n
                Dim p As List(Of Single()) = LayerPoints(Road, ysect(j), l)
                Dim w As Single = If(p.Count > 1, p(p.Count - 1)(0) - p(0)(0), -1)
                If w >= 0 And lastW >= 0 Then
                    len += ysect(j) - lastY
                    area += (w + lastW) / 2 * (ysect(j) - lastY)
                End If
                lastW = w : lastY = ysect(j)
            Next
            PrintLine(f, "|" & Strings.Left(l & Space(20), 20) & "|" & makestring(len).PadLeft(12) & "|" & makestring(area).PadLeft(12) & "|")
        Next
        PrintLine(f, "+--------------------+------------+------------+")
        If Not nameall Then PrintLine(f, "***")
        FileClose(f)
    End Sub

    ''' <summary>
    ''' The cross earthworks report of a road into .rd3 (added to .rdall when several roads are
    ''' reported): per section its fill and cut areas after stripping (stfill and stcut depths), per
    ''' interval the volumes by average end areas, and the totals: earthworks cut and fill, stripping
    ''' in cut and fill. The ditches lie inside the sections, so vol and VolE (ditches) stay 0.
    ''' accur tells that the road has no two sections to report.
    ''' </summary>
    Public Sub RoadReport(ByVal Road As String, ByVal nameall As Boolean, ByRef cut As Single, ByRef fill As Single, _
                          ByRef stripC As Single, ByRef stripF As Single, ByRef vol As Single, ByRef VolE As Single, ByRef accur As Boolean)
        Dim SectH() As String = Nothing, ysect() As Single = Nothing, n As Short
        Dim A1(80), A2(80), A3(80), A6(80), A15(80), A16(80), A4(4) As Single, Casse(80) As Short
        Dim Util2 As RoadSect.Utilit
        Dim cA, fA, sA, w, lastC, lastF, lastSC, lastSF As Object
        Dim cPara As GeneralParameters.Parameters
        accur = True
        cut = 0 : fill = 0 : stripC = 0 : stripF = 0 : vol = 0 : VolE = 0
        If Trim(Road) = "" Then Exit Sub
        SectArray(Road, SectH, ysect, n, False)
        If n < 2 Then Exit Sub
        accur = False
        generalParam.readparameters(cPara)
        Dim Scut As Single = Val(stcut.Text), Sfill As Single = Val(stfill.Text)
        Dim f As Short = FreeFile()
        FileOpen(f, project & ".rd3", OpenMode.Output)
        PrintLine(f, Today)
        PrintLine(f, Roadindid(Road))
        PrintLine(f, convertstring("Cross earthworks", cPara.lang) & "  (" & convertstring("stripping", cPara.lang) & ": " & stfill.Text & " / " & stcut.Text & ")")
        Dim line As String = "+--------+----------+----------+----------+----------+------------+------------+"
        PrintLine(f, line)
        PrintLine(f, "|Section |Station   |Fill area |Cut area  |Length    |Fill vol.   |Cut vol.    |")
        PrintLine(f, line)
        For j As Integer = 1 To n
            GetSectallData(Road, ysect(j), A1, A2, A3, A6, Casse, A4, db, A15, A16, 0)
            Util2.Initialize()
            GetUtil(Road, ysect(j), Util2)
            RoadSect.SectArea2(0, Scut, 0, 2, A1, A2, A3, A6, Casse, Util2, cA, fA, sA, w, 0, False)
            Dim sC As Single = sA, c As Single = cA
            RoadSect.SectArea2(0, 0, Sfill, 2, A1, A2, A3, A6, Casse, Util2, cA, fA, sA, w, 0, False)
            Dim sF As Single = sA, fl As Single = fA
            Dim dl As Single = 0, vF As Single = 0, vC As Single = 0
            If j > 1 Then
                dl = ysect(j) - ysect(j - 1)
                vF = (fl + lastF) / 2 * dl : vC = (c + lastC) / 2 * dl
                fill += vF : cut += vC
                stripF += (sF + lastSF) / 2 * dl : stripC += (sC + lastSC) / 2 * dl
            End If
            PrintLine(f, "|" & Strings.Left(SectH(j) & Space(8), 8) & "|" & makestring(ysect(j)).PadLeft(10) & "|" & makestring(fl).PadLeft(10) & "|" & makestring(c).PadLeft(10) & "|" & _
                      makestring(dl).PadLeft(10) & "|" & makestring(vF).PadLeft(12) & "|" & makestring(vC).PadLeft(12) & "|")
            lastF = fl : lastC = c : lastSF = sF : lastSC = sC
        Next
        PrintLine(f, line)
        PrintLine(f, "|Total" & Space(47) & "|" & makestring(fill).PadLeft(12) & "|" & makestring(cut).PadLeft(12) & "|")
        PrintLine(f, line)
        PrintLine(f, convertstring("Stripping", cPara.lang) & ":  " & makestring(stripF) & " (fill)  " & makestring(stripC) & " (cut)")
        PrintLine(f, "***")
        FileClose(f)
        If nameall Then
            FileOpen(f, project & ".rdall", OpenMode.Append)
            For Each s As String In IO.File.ReadAllLines(project & ".rd3", System.Text.Encoding.Default)
                If s <> "***" Then PrintLine(f, s)
            Next
            FileClose(f)
            loader = AllRoadEarthWorks_report
        Else
            loader = RoadEarthWorks_report
        End If
    End Sub
End Class
