Option Strict Off
Option Explicit On

''' <summary>
''' Distomats Data: total-station readings reduced to coordinates. The data are text lines in the
''' column layout of the distomat settings (station line: station, instrument height; observation
''' line: point, horizontal and vertical angle as DDDMMSS degrees, slope distance, prism height,
''' code); without settings, the layout Mdistomat.SDRtoIDAN writes. The station's coordinates come
''' from the topography points list, and its first observation to a known point orients the
''' horizontal circle (without one the readings are azimuths). Frozen lines are left out.
''' Grid columns: 1 station, 2 code, 3 point, 4 H, 5 V, 6 slope distance, 7 height, 8 "fr" when
''' frozen, 9-11 the computed X, Y, Z.
''' </summary>
Partial Friend Class Distomat1

    ''' <summary>The data lines; line k is grid row k + 1.</summary>
    Public Raw As New List(Of String)
    Private Const FindColor As Integer = &HC0FFFF, FreezeColor As Integer = &HC0C0C0

    Private Sub Distomat1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Grid.Cols = 12
        Grid.FormatString = "#|Station|Code|Point|H|V|Sd|Height|Fr|X|Y|Z"
        For c As Integer = 1 To 11 : Grid.set_ColWidth(c, If(c = 8, 400, 1000)) : Next
        updatelines()
        Raw.Clear()
        If System.IO.File.Exists(project & ".dis") Then Raw.AddRange(System.IO.File.ReadAllLines(project & ".dis"))
        FillGrid()
    End Sub

    ''' <summary>Start (0-based column) and end of a field from the settings, or the default layout.</summary>
    Private Function Field(ByVal Line As String, ByVal S As Short, ByVal E As Short, ByVal DefS As Short, ByVal DefE As Short, ByVal Configured As Boolean) As String
        If Not Configured Then S = DefS : E = DefE
        If E < S Or Len(Line) <= S Then Return ""
        Return Trim(Mid(Line, S + 1, E - S + 1))
    End Function

    ''' <summary>Splits the data lines into the grid's columns.</summary>
    Public Sub FillGrid()
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim c As Boolean = (p.dsts <> 0)
        Grid.Rows = Raw.Count + 1
        For i As Integer = 0 To Raw.Count - 1
            Dim l As String = Raw(i), r As Integer = i + 1
            For k As Integer = 1 To 11 : Grid.TextMatrix(r, k) = "" : Next
            Grid.TextMatrix(r, 0) = CStr(r)
            If Field(l, p.ddis, p.ddie, 30, 39, c) = "" Then
                ' A line without a slope distance is a station line (or empty).
                Grid.TextMatrix(r, 1) = Field(l, p.dsts, p.dste, 0, 19, c)
                Grid.TextMatrix(r, 7) = Field(l, p.dhes, p.dhee, 20, 29, c)
            Else
                Grid.TextMatrix(r, 3) = Field(l, p.dnos, p.dnoe, 0, 9, c)
                Grid.TextMatrix(r, 4) = Field(l, p.DHS, p.DHE, 10, 19, c)
                Grid.TextMatrix(r, 5) = Field(l, p.dvs, p.dve, 20, 29, c)
                Grid.TextMatrix(r, 6) = Field(l, p.ddis, p.ddie, 30, 39, c)
                Grid.TextMatrix(r, 7) = Field(l, p.dprs, p.dpre, 40, 49, c)
                Grid.TextMatrix(r, 2) = Field(l, p.DCs, p.dcen, 50, 59, c And p.DCs <> 0)
            End If
        Next
    End Sub

    ''' <summary>A DDDMMSS reading as radians; -1 when empty or not an angle.</summary>
    Private Function Reading(ByVal Text As String) As Double
        If Trim(Text) = "" Then Return -1
        Dim dms As String = degreestrans(Trim(Text))
        If dms = "EOF" Then Return -1
        Return Val(geom.Beta(1, dms)) * Math.PI / 180
    End Function

    ''' <summary>Finds the named point in the topography list; False when it is not there.</summary>
    Private Function Known(ByVal Name As String, ByRef X As Double, ByRef Y As Double, ByRef Z As Double) As Boolean
        For Each pt As MyTopo.TDpoints In MyTopo.Tpontslist
            CoorFindFromList(pt)
            If findn <> "" AndAlso UCase(findn) = UCase(Trim(Name)) AndAlso findx <> -5000.555 Then
                X = findx : Y = findY : Z = If(findh = -5000, -5000, findh)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>Reduces every observation to X, Y (and Z when the station has a height).</summary>
    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim sx, sy, sz, hi, orient As Double, station As Boolean, oriented As Boolean
        For r As Integer = 1 To Grid.Rows - 1
            If Grid.TextMatrix(r, 1) <> "" Then
                station = Known(Grid.TextMatrix(r, 1), sx, sy, sz)
                hi = Grid.TextMatrix(r, 7).ToDouble()
                oriented = False
                Continue For
            End If
            For k As Integer = 9 To 11 : Grid.TextMatrix(r, k) = "" : Next
            If Not station Or CheckFreeze(r) Or Grid.TextMatrix(r, 6) = "" Then Continue For
            Dim h As Double = Reading(Grid.TextMatrix(r, 4)), v As Double = Reading(Grid.TextMatrix(r, 5))
            Dim sd As Double = Grid.TextMatrix(r, 6).ToDouble(), bx, by, bz, x, y As Double
            If h < 0 Then Continue For
            If Not oriented Then
                ' The first observation of a station orients the circle when its point is known.
                orient = If(Known(Grid.TextMatrix(r, 3), bx, by, bz), Azimuth(sx, sy, bx, by) - h, 0)
                oriented = True
            End If
            Dim hd As Double = If(v > 0, sd * Math.Sin(v), sd)
            Polar(sx, sy, orient + h, hd, x, y)
            Grid.TextMatrix(r, 9) = makeC(x)
            Grid.TextMatrix(r, 10) = makeC(y)
            If sz <> -5000 Then Grid.TextMatrix(r, 11) = makeC(sz + If(v > 0, sd * Math.Cos(v), 0) + hi - Grid.TextMatrix(r, 7).ToDouble())
        Next
    End Sub

    ''' <summary>Adds the computed points that are not yet in the topography list.</summary>
    Private Sub addbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles addbutton.Click
        Dim x, y, z As Double
        surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography, False)
        For r As Integer = 1 To Grid.Rows - 1
            If Grid.TextMatrix(r, 9) = "" Or CheckFreeze(r) Or Known(Grid.TextMatrix(r, 3), x, y, z) Then Continue For
            Dim h As Single = If(Grid.TextMatrix(r, 11) = "", -999, Grid.TextMatrix(r, 11).ToSingle())
            surfaceFrm.AddRowToList(Grid.TextMatrix(r, 3), Grid.TextMatrix(r, 9).ToDouble(), Grid.TextMatrix(r, 10).ToDouble(), h, Grid.TextMatrix(r, 2))
        Next
        Try
            cil(LayersName("Topopointsnames")) = True
        Catch ex As Exception
        End Try
        gchange = True
    End Sub

    ''' <summary>Loads a data file (an SDR file is converted to the default layout first).</summary>
    Private Sub Loadbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Loadbutton.Click
        Using d As New OpenFileDialog
            d.Filter = "Distomat data (*.*)|*.*"
            If d.ShowDialog() <> DialogResult.OK Then Exit Sub
            LoadFile(d.FileName)
        End Using
    End Sub

    Public Sub LoadFile(ByVal FileName As String)
        If UCase(Strings.Right(FileName, 4)) = ".SDR" Then
            SDRtoIDAN(FileName)
            If Not bExist Then Exit Sub
            FileName = FileName & "m"
        End If
        Raw.Clear()
        Raw.AddRange(System.IO.File.ReadAllLines(FileName))
        FillGrid()
    End Sub

    Private Sub Freezebutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Freezebutton.Click
        Dim r As Integer = Grid.Row
        If r < 1 Then Exit Sub
        If CheckFreeze(r) Then
            Grid.TextMatrix(r, 8) = ""
            MakeLineNormal(r)
        Else
            MakeFreeze(r)
        End If
    End Sub

    Private Sub PaintRow(ByVal Row As Single, ByVal Color As Color)
        If Row < 1 Or Row > Grid.Rows - 1 Then Exit Sub
        Dim keepRow As Short = Grid.Row, keepCol As Short = Grid.Col
        Grid.Row = CShort(Row)
        For c As Short = 1 To CShort(Grid.Cols - 1)
            Grid.Col = c
            Grid.CellBackColor = Color
        Next
        Grid.Row = keepRow : Grid.Col = keepCol
    End Sub

    Public Sub MakeFindLine(ByVal Row As Single)
        PaintRow(Row, ColorTranslator.FromOle(FindColor))
    End Sub

    Public Sub MakeFreeze(ByVal Row As Single)
        If Row < 1 Or Row > Grid.Rows - 1 Then Exit Sub
        Grid.TextMatrix(CInt(Row), 8) = "fr"
        PaintRow(Row, ColorTranslator.FromOle(FreezeColor))
    End Sub

    Public Sub MakeLineNormal(ByVal Row As Single)
        PaintRow(Row, Grid.BackColor)
    End Sub

    Public Function CheckFreeze(ByVal Row As Single) As Boolean
        If Row < 1 Or Row > Grid.Rows - 1 Then Return False
        Return Grid.TextMatrix(CInt(Row), 8) = "fr"
    End Function

    Private Sub exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles exitbutton.Click
        SaveDistomatV2()
        Close()
    End Sub
End Class
