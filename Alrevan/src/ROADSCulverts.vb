Option Strict Off
Option Explicit On

''' <summary>
''' The culverts of a road (the Roads Culverts pane; saved in RoadCulverts by GetRoadCulverts and
''' SetRoadCulverts). Each culvert's flow by the rational method, Q [m3/s] = C i A / 3600, with
''' the runoff coefficient C, the rainfall intensity i [mm/hr] and the drained area A [dunam].
''' With "Compute rainfall (i)" checked (ComputeCulvertsFriq False) i comes from the storm
''' frequency 1:T [years] and the rain duration t [min]: i = 500 T^0.2 / (t + 10)^0.75. The
''' optional dimensions are 1, 2 or 3 pipes of the smallest diameter that carries its share of Q
''' flowing full (Manning, n = 0.013, slope 1%), an option kept only when its diameter is smaller
''' than the one before; diameter is the single pipe's.
''' </summary>
Partial Module ROADS

    Public Structure rCulvert
        Dim Name As String
        Dim Station As Single
        Dim LastStation As Single
        Dim wArea As Single
        Dim StreamLength As Single
        Dim StreamDrop As Single
        Dim RainDurance As Short
        Dim Rainfall As Short
        Dim diameter As Single
        <VBFixedArray(9)> Dim Dimensions() As String
        Sub Initialize()
            ReDim Dimensions(9)
        End Sub
    End Structure

    ''' <summary>A road's culverts, 1 to num of CulvertsArray (0 to 50).</summary>
    Public Structure rCulverts
        Dim RoadId As String
        Dim num As Short
        <VBFixedArray(50)> Dim CulvertsArray() As rCulvert
        Sub Initialize()
            ReDim CulvertsArray(50)
        End Sub
    End Structure

    Private ReadOnly CulvertDiameters() As Short = {60, 80, 100, 125, 150, 180, 200}

    ''' <summary>The flow [m3/s] of culvert c; sets its rainfall when it is computed.</summary>
    Public Function CulvertFlow(ByRef c As rCulvert, ByRef p As GeneralParameters.Parameters) As Double
        If Not p.ComputeCulvertsFriq And c.RainDurance > 0 Then
            c.Rainfall = CShort(500 * p.CulvertsFrequency ^ 0.2 / (c.RainDurance + 10) ^ 0.75)
        End If
        Return p.CulvertsCoof * c.Rainfall * c.wArea / 3600
    End Function

    ''' <summary>Fills the culvert's optional dimensions and diameter for its flow.</summary>
    Private Sub CulvertSize(ByRef c As rCulvert, ByRef p As GeneralParameters.Parameters)
        Dim q As Double = CulvertFlow(c, p)
        Dim k, n As Short, last As Short = 0
        c.Initialize()
        c.diameter = 0
        For n = 1 To 3
            For Each dm As Short In CulvertDiameters
                Dim dd As Double = dm / 100
                If n * Math.PI * dd * dd / 4 * (dd / 4) ^ (2 / 3) * Math.Sqrt(0.01) / 0.013 >= q Then
                    If n = 1 Then c.diameter = dm
                    If last = 0 Or dm < last Then
                        c.Dimensions(k) = n & " x D" & dm
                        k += 1
                        last = dm
                    End If
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>Names and sizes the culverts 1 to num and saves them under their road.</summary>
    Public Sub CulvertsUpdate(ByRef Culverts As rCulverts)
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim i As Short
        For i = 1 To Culverts.num
            Culverts.CulvertsArray(i).Name = Mid(Culverts.RoadId, 2) & "." & ns1(i)
            CulvertSize(Culverts.CulvertsArray(i), p)
        Next
        SetRoadCulverts(Culverts.RoadId, Culverts)
    End Sub

    ''' <summary>
    ''' Sizes and saves the road's culverts, then draws each one across the road at its station
    ''' (the culvert width of the options, 30 when unset) with its name, into the culverts layer
    ''' file, and its flow and first dimension into the data layer file. The files hold their
    ''' table section already (GetLayer); the entities and the end of the file are appended.
    ''' </summary>
    Public Sub CulvertsNew(ByVal RoadId As String, ByRef X() As Double, ByRef Y() As Double, ByRef clo() As Single, ByRef r() As Single, ByRef clout() As Single, ByVal nIP As Short, ByVal culvFile As String, ByVal culvLayer As String, ByVal dataFile As String, ByVal dataLayer As String, ByRef Culverts As rCulverts)
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Culverts.RoadId = RoadId
        CulvertsUpdate(Culverts)
        Dim sca As Object = 0
        GetScale(RoadId, p, sca)
        Dim h As Double = IIf(sca > 0, sca / 500, 1)
        Dim w As Double = IIf(p.Road_culv_width = 0, 30, p.Road_culv_width) / 2
        Dim files() As String = {culvFile, dataFile}, layers() As String = {culvLayer, dataLayer}
        Dim f, i As Short
        For f = 0 To 1
            FileClose(3)
            FileOpen(3, files(f), OpenMode.Append)
            For i = 1 To Culverts.num
                Dim st As Double = Culverts.CulvertsArray(i).Station
                Dim x1, y1, x2, y2 As Object, total As Object = 0
                If nIP < 2 Then Exit For
                RoadCenterLine.OnCenterLine(X, Y, clo, r, clout, nIP, st, w, x1, y1, total)
                If st < 0 Or st > total Then Continue For
                RoadCenterLine.OnCenterLine(X, Y, clo, r, clout, nIP, st, -w, x2, y2, total)
                Dim rot As Double = Math.Atan2(y1 - y2, x1 - x2) * 180 / Math.PI
                If f = 0 Then
                    RoadLayout.kav1(layers(f), x1, y1, x2, y2)
                    RoadLayout.Text(layers(f), x1, y1, 2 * h, rot)
                    PrintLine(3, Culverts.CulvertsArray(i).Name)
                Else
                    RoadLayout.Text(layers(f), x2, y2, h, rot)
                    PrintLine(3, "Q=" & makeC(CulvertFlow(Culverts.CulvertsArray(i), p)) & " m3/s " & Culverts.CulvertsArray(i).Dimensions(0))
                End If
            Next
            PrintLine(3, "0") : PrintLine(3, "ENDSEC") : PrintLine(3, "0") : PrintLine(3, "EOF")
            FileClose(3)
        Next
    End Sub

    ''' <summary>Writes the road's culverts report (the report window's culverts report file).</summary>
    Public Sub CulvertsReport(ByVal RoadName As String, ByRef Culverts As rCulverts)
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim lines As New List(Of String)
        Dim row As String = "{0,-10}{1,10}{2,10}{3,11}{4,9}{5,11}  {6}"
        lines.Add(convertstring("Culverts report", p.lang) & " - " & convertstring("Road:", p.lang) & " " & RoadName)
        lines.Add(convertstring("Runoff Coef.:", p.lang) & " " & p.CulvertsCoof & "   " & convertstring("Storm frequency:", p.lang) & " 1:" & p.CulvertsFrequency)
        lines.Add("")
        lines.Add(String.Format(row, "No.", "St.", "A [du.]", "i [mm/hr]", "t [min]", "Q [m3/s]", convertstring("Optional dimensions:", p.lang)))
        Dim i As Short
        For i = 1 To Culverts.num
            CulvertSize(Culverts.CulvertsArray(i), p)
            With Culverts.CulvertsArray(i)
                lines.Add(String.Format(row, .Name, makestring(.Station), makestring(.wArea), .Rainfall, .RainDurance, makeC(CulvertFlow(Culverts.CulvertsArray(i), p)), String.Join(", ", .Dimensions.Where(Function(s) s <> "").ToArray())))
            End With
        Next
        lines.Add("")
        lines.Add("***")
        IO.File.WriteAllLines(greport.ReportFile(Culverts_Report), lines.ToArray(), System.Text.Encoding.Default)
    End Sub
End Module
