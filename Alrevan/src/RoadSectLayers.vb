Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' The extra layers of a road's cross sections: existing (type 0), design (1) and structure (2)
''' layers, listed in &lt;road&gt;layers and with their points per station in &lt;road&gt;sectLayers
''' (st, offset, elev, slope, nameL, typeL, indexput = grid row), the side slopes of existing layers
''' (&lt;road&gt;slopeLayer), the stripping depth, the flags that the ditch profiles must be made again
''' from the sections or the profile, and the layer text files.
''' Section grids hold 81 rows: 1-40 left of the centre (row 41), 42-81 right of it.
''' </summary>
Module RoadSectLayers

    ''' <summary>The stripping depths in cut and fill and the existing layer stripped (-1: design).</summary>
    Public Structure StrippingDepth
        Dim Cdepth As Single
        Dim Fdepth As Single
        Dim numLayerExist As Short
    End Structure

    ''' <summary>A layer's section points copied from the screen: offsets and levels of rows 1..79.</summary>
    Public Structure CopyLayer
        Dim NameL As String
        Dim Xsub() As String
        Dim Hsub() As String
        Sub Initialize()
            ReDim Xsub(80) : ReDim Hsub(80)
        End Sub
    End Structure

    Public ChangeLDitch, ChangeRDitch As Boolean
    Public ChangeLDitchInCross, ChangeRDitchInCross As Boolean
    Public ChangeLDitchInVer, ChangeRDitchInVer As Boolean
    Public ChangeLDitchFill As Boolean
    Public LoadSection As Boolean
    Public WhichType As Boolean
    Public DeltaProg As Single
    Public DesCopyLayers() As CopyLayer
    Public StructCopyLayers() As CopyLayer

    Private Function Qd(ByVal sql As String, ByVal ParamArray v() As Object) As DAO.QueryDef
        Qd = db.CreateQueryDef("", sql)
        For i As Integer = 0 To v.Length - 1
            Qd.Parameters(i).Value = v(i)
        Next
    End Function

    ''' <summary>Reads the road's layers list into RoadSect.AllLayers / AllDesignLayers / AllStructureLayers (slot = indexput).</summary>
    Public Sub GetLayersRoad(ByVal Road As String)
        RoadSect.ResetLayers()
        Try
            If Not FindDbTable(Road & "layers", "") Then Exit Sub
            Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Road & "layers] order by indexput")
            Do While Not rs.EOF
                Dim i As Integer = Val(rs.Fields("indexput").Value & "")
                If i >= 1 And i <= 30 Then
                    Dim l As RoadSect.SectLayer
                    l.LayerName = rs.Fields("nameL").Value & ""
                    l.Visible = Val(rs.Fields("visible").Value & "") <> 0
                    l.layercolor = Val(rs.Fields("color").Value & "")
                    Select Case Val(rs.Fields("typeL").Value & "")
                        Case 0 : RoadSect.AllLayers(i) = l
                        Case 1 : RoadSect.AllDesignLayers(i) = l : RoadSect.DesTypePointer = Math.Max(RoadSect.DesTypePointer, i)
                        Case 2 : RoadSect.AllStructureLayers(i) = l : RoadSect.StructTypePointer = Math.Max(RoadSect.StructTypePointer, i)
                    End Select
                End If
                rs.MoveNext()
            Loop
            rs.Close()
        Catch
        End Try
    End Sub

    ''' <summary>The number of named layers of a type (0 existing, 1 design, 2 structure) the road has besides its main one.</summary>
    Public Function ExistLayersRoad(ByVal Road As String, ByVal typeL As Short) As Short
        GetLayersRoad(Road)
        Dim a() As RoadSect.SectLayer = If(typeL = 1, RoadSect.AllDesignLayers, If(typeL = 2, RoadSect.AllStructureLayers, RoadSect.AllLayers))
        For i As Integer = 1 To UBound(a)
            If a(i).LayerName <> "" Then ExistLayersRoad += 1
        Next
    End Function

    ''' <summary>Fills a section grid with the points of a layer at a station.</summary>
    Public Sub GetSectLayers(ByVal Road As String, ByRef g As Object, ByVal st As String, ByVal layer As String, ByVal typeL As Short)
        Try
            g.Rows = 1
            g.Rows = 82
            Dim rs As DAO.Recordset = Qd("PARAMETERS pSt Text, pL Text, pT Short; select * from [" & Road & "sectLayers] where st=[pSt] and nameL=[pL] and typeL=[pT] order by indexput", Trim(st), layer, typeL).OpenRecordset()
            Do While Not rs.EOF
                Dim r As Integer = Val(rs.Fields("indexput").Value & "")
                If r >= 1 And r < g.Rows Then
                    g.set_TextMatrix(r, 1, rs.Fields("offset").Value & "")
                    g.set_TextMatrix(r, 2, rs.Fields("elev").Value & "")
                    g.set_TextMatrix(r, 3, rs.Fields("slope").Value & "")
                End If
                rs.MoveNext()
            Loop
            rs.Close()
        Catch
        End Try
    End Sub

    ''' <summary>Writes the points of a section grid as a layer at a station.</summary>
    Public Sub PutSectLayers(ByVal Road As String, ByRef g As Object, ByVal st As String, ByVal layer As String, ByVal typeL As Short)
        Try
            Qd("PARAMETERS pSt Text, pL Text, pT Short; delete * from [" & Road & "sectLayers] where st=[pSt] and nameL=[pL] and typeL=[pT]", Trim(st), layer, typeL).Execute()
            Dim rs As DAO.Recordset = db.OpenRecordset(Road & "sectLayers", DAO.RecordsetTypeEnum.dbOpenTable)
            For r As Integer = 1 To g.Rows - 1
                If Trim(g.get_TextMatrix(r, 1) & "") = "" Or Trim(g.get_TextMatrix(r, 2) & "") = "" Then Continue For
                rs.AddNew()
                rs.Fields("st").Value = Trim(st)
                rs.Fields("offset").Value = g.get_TextMatrix(r, 1) & ""
                rs.Fields("elev").Value = g.get_TextMatrix(r, 2) & ""
                rs.Fields("slope").Value = g.get_TextMatrix(r, 3) & ""
                rs.Fields("nameL").Value = layer
                rs.Fields("typeL").Value = typeL
                rs.Fields("indexput").Value = r
                rs.Update()
            Next
            rs.Close()
        Catch
        End Try
    End Sub

    ''' <summary>Writes the sampled points (offsets ox, levels oy, 1-based, 0 = none) of a layer at a station, from the centre out.</summary>
    Public Sub UpdateSectLayers(ByRef ox As Object, ByRef oy As Object, ByVal st As Object, ByVal layer As String, ByVal typeL As Short)
        Try
            Dim pts As New List(Of Double())
            For i As Integer = 1 To UBound(ox)
                If ox(i) <> 0 Or oy(i) <> 0 Then pts.Add(New Double() {ox(i), oy(i)})
            Next
            Dim g As New SDFGrid.SDFlexGrid
            g.Cols = 4 : g.Rows = 82
            Dim l As Integer = 41, r As Integer = 41
            For Each p As Double() In pts.OrderBy(Function(q) Math.Abs(q(0)))
                Dim row As Integer
                If p(0) < 0 Then l -= 1 : row = l Else If p(0) = 0 Then row = 41 Else r += 1 : row = r
                If row >= 1 And row <= 81 Then g.set_TextMatrix(row, 1, makestring(p(0), False)) : g.set_TextMatrix(row, 2, makeC(p(1)))
            Next
            PutSectLayers(Globalvalue, g, makestring(st, False), layer, typeL)
        Catch
        End Try
    End Sub

    Private Function SlopeBoxes(ByVal side As Short) As Object()
        With RoadSection
            If side = 0 Then Return New Object() { .txtCL, .txtFL, .txtRC, .txtRF }
            Return New Object() { .txtCLR, .txtFLR, .txtRCR, .txtRFR }
        End With
    End Function

    ''' <summary>Reads the side slopes of the shown existing layer (left cut, left fill, right cut, right fill) from the screen.</summary>
    Public Sub getSlopeLayerScreen(ByRef s() As Single, ByVal side As Short)
        Dim b() As Object = SlopeBoxes(side)
        For i As Integer = 0 To 3
            s(i) = MyCsng(ConvertPoint(b(i).Text & ""))
        Next
    End Sub

    Public Sub PutSlopeLayerScreen(ByRef s() As Single, ByVal side As Short)
        Dim b() As Object = SlopeBoxes(side)
        For i As Integer = 0 To 3
            b(i).Text = makestring(s(i), False)
        Next
    End Sub

    ''' <summary>Writes the side slopes of an existing layer at a station (&lt;road&gt;slopeLayer).</summary>
    Public Sub PutSlopeLayerE(ByRef s() As Single, ByVal st As Object, ByVal layer As String)
        Try
            Dim t As String = Globalvalue & "slopeLayer"
            Qd("PARAMETERS pSt Text, pL Text; delete * from [" & t & "] where st=[pSt] and nameL=[pL]", makestring(st, False), layer).Execute()
            Dim rs As DAO.Recordset = db.OpenRecordset(t, DAO.RecordsetTypeEnum.dbOpenTable)
            rs.AddNew()
            rs.Fields("st").Value = makestring(st, False)
            rs.Fields("EslopeLC").Value = CStr(s(0)) : rs.Fields("EslopeLF").Value = CStr(s(1))
            rs.Fields("EslopeRC").Value = CStr(s(2)) : rs.Fields("EslopeRF").Value = CStr(s(3))
            rs.Fields("nameL").Value = layer
            rs.Update()
            rs.Close()
        Catch
        End Try
    End Sub

    ''' <summary>Reads the side slopes of an existing layer at a station; 0 when none are stored.</summary>
    Public Sub GetSlopeLayerE(ByRef s() As Single, ByVal st As Object, ByVal layer As String)
        For i As Integer = 0 To 3
            s(i) = 0
        Next
        Try
            Dim rs As DAO.Recordset = Qd("PARAMETERS pSt Text, pL Text; select * from [" & Globalvalue & "slopeLayer] where st=[pSt] and nameL=[pL]", makestring(MyCsng(ConvertPoint(st & "")), False), layer).OpenRecordset()
            If Not rs.EOF Then
                s(0) = MyCsng(rs.Fields("EslopeLC").Value & "") : s(1) = MyCsng(rs.Fields("EslopeLF").Value & "")
                s(2) = MyCsng(rs.Fields("EslopeRC").Value & "") : s(3) = MyCsng(rs.Fields("EslopeRF").Value & "")
            End If
        Catch
        End Try
    End Sub

    ''' <summary>The stripping depths of the current road (cut, fill) and the existing layer stripped, from its layers list (name "Stripping").</summary>
    Public Sub GetStripDepth(ByRef Cdepth As Single, ByRef Fdepth As Single, ByRef numLayer As Short)
        Try
            Dim rs As DAO.Recordset = Qd("PARAMETERS pL Text; select * from [" & Globalvalue & "layers] where nameL=[pL]", "Stripping").OpenRecordset()
            If Not rs.EOF Then
                Cdepth = MyCsng(rs.Fields("cDepth").Value & "") : Fdepth = MyCsng(rs.Fields("fDepth").Value & "")
                numLayer = Val(rs.Fields("numLayer").Value & "")
            End If
        Catch
        End Try
    End Sub

    Public Sub UpdateStripDepth(ByVal Cdepth As Single, ByVal Fdepth As Single, ByVal numLayer As Short)
        Try
            Dim rs As DAO.Recordset = Qd("PARAMETERS pL Text; select * from [" & Globalvalue & "layers] where nameL=[pL]", "Stripping").OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            If rs.EOF Then
                rs.AddNew()
                rs.Fields("nameL").Value = "Stripping" : rs.Fields("typeL").Value = 0 : rs.Fields("indexput").Value = 0 : rs.Fields("visible").Value = 0
            Else
                rs.Edit()
            End If
            rs.Fields("cDepth").Value = CStr(Cdepth) : rs.Fields("fDepth").Value = CStr(Fdepth) : rs.Fields("numLayer").Value = numLayer
            rs.Update()
        Catch
        End Try
    End Sub

    ''' <summary>Levels given as height differences (dH) from the centre become absolute levels: the centre row's level is added.</summary>
    Public Sub DHToAbsolute(ByRef g As Object)
        Shift(g, 1)
    End Sub

    Public Sub AbsoluteToDH(ByRef g As Object)
        Shift(g, -1)
    End Sub

    Private Sub Shift(ByRef g As Object, ByVal sign As Integer)
        On Error Resume Next
        Dim c As Single = RoadSect.CentreLevel()
        For r As Integer = 1 To g.Rows - 1
            If Trim(g.get_TextMatrix(r, 2) & "") <> "" Then g.set_TextMatrix(r, 2, makeC(MyCsng(ConvertPoint(g.get_TextMatrix(r, 2))) + sign * c))
        Next
    End Sub

    ''' <summary>Keeps the points of a layer at a station in order of offset (indexput from the left).</summary>
    Public Sub ArrangeInLayerNeg(ByVal st As Object, ByVal table As String, ByVal layer As String)
        Try
            Dim rs As DAO.Recordset = Qd("PARAMETERS pSt Text, pL Text; select * from [" & table & "] where st=[pSt] and nameL=[pL]", st & "", layer).OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            Dim rows As New List(Of Double)
            Do While Not rs.EOF
                rows.Add(MyCsng(rs.Fields("offset").Value & ""))
                rs.MoveNext()
            Loop
            rows.Sort()
            If rows.Count = 0 Then Exit Sub
            rs.MoveFirst()
            Do While Not rs.EOF
                rs.Edit()
                rs.Fields("indexput").Value = 41 + rows.IndexOf(MyCsng(rs.Fields("offset").Value & "")) - rows.FindIndex(Function(v) v >= 0)
                rs.Update()
                rs.MoveNext()
            Loop
        Catch
        End Try
    End Sub

    ''' <summary>Saves the design side slopes of every section of the current road into its layers' slope table.</summary>
    Public Sub SaveAllDesignSlope()
        Try
            Dim nm() As String, st() As Single, n As Short, s(3) As Single
            SectArray(Globalvalue, nm, st, n, False)
            Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Globalvalue & "names]")
            Do While Not rs.EOF
                For i As Integer = 0 To 3
                    s(i) = MyCsng(rs.Fields(3 + i).Value & "")
                Next
                PutSlopeLayerE(s, MyCsng(rs.Fields("st").Value & ""), RoadSect.AllDesignLayers(0).LayerName)
                rs.MoveNext()
            Loop
        Catch
        End Try
    End Sub

    ''' <summary>True when a layer name holds Hebrew letters, which a CAD layer name cannot.</summary>
    Public Function CheckLayerNameH(ByVal name As String) As Boolean
        Return name.Any(Function(c) c >= ChrW(&H5D0) And c <= ChrW(&H5EA))
    End Function

    ''' <summary>A layer name with each Hebrew letter written as the Latin letter of its place (alef = A ...).</summary>
    Public Function ConverHebrewLayerN(ByVal name As String) As String
        Return New String(name.Select(Function(c) If(c >= ChrW(&H5D0) And c <= ChrW(&H5EA), ChrW(AscW("A"c) + (AscW(c) - &H5D0) Mod 26), c)).ToArray())
    End Function

    ''' <summary>The table and type of the list W19 (0 existing, 1 design, 2 structure).</summary>
    Private Function TypeTable(ByVal W19 As Short) As String
        Return If(W19 = 1, "basin1", If(W19 = 2, "structure1", "exist1"))
    End Function

    ''' <summary>Writes every layer of a type (W19) of the current road as text: layer, station, offset, level a line (main layer "").</summary>
    Public Sub SaveTXTAllLevel(ByVal file As String, ByVal W19 As Short)
        Try
            Using w As New StreamWriter(file)
                Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Globalvalue & TypeTable(W19) & "] order by indexput")
                Do While Not rs.EOF
                    w.WriteLine("," & rs.Fields("st").Value & "," & rs.Fields("offset").Value & "," & rs.Fields("elevation").Value)
                    rs.MoveNext()
                Loop
                rs = Qd("PARAMETERS pT Short; select * from [" & Globalvalue & "sectLayers] where typeL=[pT] order by indexput", W19).OpenRecordset()
                Do While Not rs.EOF
                    w.WriteLine(rs.Fields("nameL").Value & "," & rs.Fields("st").Value & "," & rs.Fields("offset").Value & "," & rs.Fields("elev").Value)
                    rs.MoveNext()
                Loop
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>Writes one layer (W191 of type W19; 0 = the main one) as text: station, offset, level a line.</summary>
    Public Sub SaveTXTLayersSection(ByVal file As String, ByVal W19 As Short, ByVal W191 As Short)
        Try
            Dim rs As DAO.Recordset
            If W191 = 0 Then
                rs = db.OpenRecordset("select * from [" & Globalvalue & TypeTable(W19) & "] order by indexput")
            Else
                Dim a() As RoadSect.SectLayer = If(W19 = 1, RoadSect.AllDesignLayers, If(W19 = 2, RoadSect.AllStructureLayers, RoadSect.AllLayers))
                rs = Qd("PARAMETERS pL Text, pT Short; select st, offset, elev as elevation from [" & Globalvalue & "sectLayers] where nameL=[pL] and typeL=[pT] order by indexput", a(W191).LayerName, W19).OpenRecordset()
            End If
            Using w As New StreamWriter(file)
                Do While Not rs.EOF
                    w.WriteLine(rs.Fields("st").Value & "," & rs.Fields("offset").Value & "," & rs.Fields("elevation").Value)
                    rs.MoveNext()
                Loop
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>Writes the left (W19 3) or right (4) ditches as text: the ditch table's fields a line.</summary>
    Public Sub SaveDitches(ByVal file As String, ByVal W19 As Short)
        Try
            Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Globalvalue & If(W19 = 3, "DITCHL1", "DITCHR1") & "]")
            Using w As New StreamWriter(file)
                w.WriteLine("DITCH")
                Do While Not rs.EOF
                    Dim v As New List(Of String)
                    For i As Integer = 0 To rs.Fields.Count - 1
                        v.Add(rs.Fields(i).Value & "")
                    Next
                    w.WriteLine(String.Join(",", v))
                    rs.MoveNext()
                Loop
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>Reads ditches written by SaveDitches into the left (W19 3) or right (4) ditch table.</summary>
    Public Sub LoadDitches(ByVal file As String, ByVal W19 As Short)
        Try
            Dim t As String = Globalvalue & If(W19 = 3, "DITCHL1", "DITCHR1")
            db.Execute("delete * from [" & t & "]")
            Dim rs As DAO.Recordset = db.OpenRecordset(t, DAO.RecordsetTypeEnum.dbOpenTable)
            For Each l As String In IO.File.ReadAllLines(file).Skip(1)
                Dim v() As String = l.Split(","c)
                rs.AddNew()
                For i As Integer = 0 To Math.Min(v.Length, rs.Fields.Count) - 1
                    If v(i) <> "" Then rs.Fields(i).Value = v(i)
                Next
                rs.Update()
            Next
            If W19 = 3 Then ChangeLDitchInCross = True Else ChangeRDitchInCross = True
        Catch
        End Try
    End Sub

    ''' <summary>Reads layers written by SaveTXTAllLevel (layer "" = the main table of the type) for type W19.</summary>
    Public Sub LoadTXTAllLevel(ByVal file As String, ByVal W19 As Short)
        FileClose(3)
        Try
            Dim main As DAO.Recordset = db.OpenRecordset(Globalvalue & TypeTable(W19), DAO.RecordsetTypeEnum.dbOpenTable)
            Dim lay As DAO.Recordset = db.OpenRecordset(Globalvalue & "sectLayers", DAO.RecordsetTypeEnum.dbOpenTable)
            Dim k As Integer = 0
            For Each l As String In IO.File.ReadAllLines(file)
                Dim v() As String = l.Split(","c)
                If v.Length < 4 Then Continue For
                k += 1
                If v(0) = "" Then
                    main.AddNew() : main.Fields("st").Value = v(1) : main.Fields("offset").Value = v(2) : main.Fields("elevation").Value = v(3) : main.Fields("indexput").Value = k : main.Update()
                Else
                    lay.AddNew() : lay.Fields("nameL").Value = v(0) : lay.Fields("typeL").Value = W19 : lay.Fields("st").Value = v(1)
                    lay.Fields("offset").Value = v(2) : lay.Fields("elev").Value = v(3) : lay.Fields("indexput").Value = k : lay.Update()
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>Reads every type's layers from a text file of lines "type,layer,station,offset,level".</summary>
    Public Sub LoadTxtAll(ByVal file As String)
        FileClose(3)
        Try
            For t As Short = 0 To 2
                Dim tmp As String = Path.GetTempFileName(), k As String = t & ","
                IO.File.WriteAllLines(tmp, IO.File.ReadAllLines(file).Where(Function(l) l.StartsWith(k)).Select(Function(l) l.Substring(l.IndexOf(","c) + 1)))
                LoadTXTAllLevel(tmp, t)
                IO.File.Delete(tmp)
            Next
        Catch
        End Try
    End Sub
End Module
