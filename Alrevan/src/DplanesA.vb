Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Design planes: areas of the design whose corners are design points (typed, located or
''' picked in the CAD, or a selected polyline), kept in deplanes and the project's .dpl file and
''' drawn on the Designplanes and DesignData layers. A slope plane (type 1) is set in DplanesSlopeA.
''' </summary>
Friend Class DplanesA

    Private lastx As Double = -5000.55, lasty As Double = -5000.55

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend Sub SetLastPoint(ByVal x As Double, ByVal y As Double)
        lastx = x : lasty = y
    End Sub

    ''' <summary>Reads the .dpl file (the records SAVING.savedplanes writes after "Ver 1.1") into deplanes and the list.</summary>
    Private Sub DplanesA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Planeslist.Items.Clear()
        deplanes = Nothing
        Modebox.SelectedIndex = 0
        Try
            If File.Exists(project & ".dpl") Then
                Dim v() As String = File.ReadAllLines(project & ".dpl")
                Dim k As Integer = 1
                Dim nextValue = Function() As String
                                    k += 1
                                    Return If(k - 1 < v.Length, Trim(v(k - 1)), "0")
                                End Function
                Do While k < v.Length
                    Dim pl As dplanes_type
                    pl.Initialize()
                    pl.Planetype = Val(nextValue()) : pl.Name = nextValue() : pl.plane_scale = Val(nextValue())
                    pl.Fill = Val(nextValue()) : pl.Contours = Val(nextValue()) : pl.Names = Val(nextValue())
                    pl.CutVol = Val(nextValue()) : pl.FillVol = Val(nextValue()) : pl.area = Val(nextValue())
                    pl.Perimeter = Val(nextValue()) : pl.Distances = Val(nextValue()) : pl.coor_names = Val(nextValue())
                    pl.Coor_elevations = Val(nextValue()) : pl.Coor_circled = Val(nextValue()) : pl.Coor_border = Val(nextValue())
                    pl.Coor_topo = Val(nextValue()) : pl.Coor_Hintervals = Val(nextValue()) : pl.Bearings = Val(nextValue())
                    pl.Coor_location = Val(nextValue()) : pl.frompoint = nextValue() : pl.topoint = nextValue()
                    pl.fromx = Val(nextValue()) : pl.fromy = Val(nextValue()) : pl.fromh = Val(nextValue())
                    pl.tox = Val(nextValue()) : pl.toy = Val(nextValue()) : pl.toh = Val(nextValue())
                    pl.cutslope = nextValue() : pl.fillslope = nextValue() : pl.showContours = Val(nextValue())
                    pl.numberofcoor = Val(nextValue())
                    For j As Integer = 1 To Math.Min(pl.numberofcoor, 400)
                        pl.CoorName(j) = nextValue() : pl.Coorx(j) = Val(nextValue()) : pl.Coory(j) = Val(nextValue()) : pl.CoorH(j) = Val(nextValue())
                    Next
                    Dim n As Integer = If(deplanes Is Nothing, 0, deplanes.Length)
                    ReDim Preserve deplanes(n)
                    deplanes(n) = pl
                    Planeslist.Items.Add(pl.Name)
                Loop
            End If
        Catch ex As Exception
            Logger.LogError("DplanesA_Load: " & ex.Message)
        End Try
        If Planeslist.Items.Count > 0 Then Planeslist.SetSelected(0, True)
    End Sub

    Private Sub DplanesA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        savedplanes()
    End Sub

    Private Function Current() As Integer
        Dim i As Integer = Planeslist.SelectedIndex
        If deplanes Is Nothing OrElse i > UBound(deplanes) Then Return -1
        Return i
    End Function

    Private Sub Planeslist_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Planeslist.SelectedIndexChanged
        lastx = -5000.55 : lasty = -5000.55
        update_plane(Planeslist.SelectedIndex, False)
    End Sub

    Private Sub NewPlane_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewPlane.Click
        Dim pl As dplanes_type
        pl.Initialize()
        pl.Name = If(Trim(PlaneName.Text) <> "", Trim(PlaneName.Text), CStr(Planeslist.Items.Count + 1))
        pl.Names = 1
        Dim n As Integer = If(deplanes Is Nothing, 0, deplanes.Length)
        ReDim Preserve deplanes(n)
        deplanes(n) = pl
        Planeslist.Items.Add(pl.Name)
        Planeslist.ClearSelected()
        Planeslist.SetSelected(n, True)
        PlaneName.Text = ""
    End Sub

    Private Sub ErasePlane_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ErasePlane.Click
        Dim i As Integer = Current()
        If i < 0 Then Exit Sub
        Dim rest As New List(Of dplanes_type)(deplanes)
        rest.RemoveAt(i)
        deplanes = If(rest.Count = 0, Nothing, rest.ToArray())
        Planeslist.Items.RemoveAt(i)
        update_plane(-1, True)
    End Sub

    Private Sub Coordeal_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Coordeal.KeyDown
        Dim i As Integer = Current()
        If e.KeyCode <> Keys.Enter Or Trim(Coordeal.Text) = "" Or i < 0 Then Exit Sub
        a14keydown_press(Coordeal, Coorlist, deplanes(i).Coorx, deplanes(i).Coory, deplanes(i).CoorH, deplanes(i).CoorName, lastx, lasty, Dpontslist)
        deplanes(i).numberofcoor = Coorlist.Items.Count
    End Sub

    Private Sub ErasePoint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ErasePoint.Click
        Dim i As Integer = Current()
        If i < 0 Then Exit Sub
        a14erasepoint(Coorlist, deplanes(i).Coorx, deplanes(i).Coory, deplanes(i).CoorH, deplanes(i).CoorName)
        deplanes(i).numberofcoor = Coorlist.Items.Count
    End Sub

    Private Sub Modebox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Modebox.SelectedIndexChanged
        Dim i As Integer = Current()
        If i < 0 Then Exit Sub
        Try
            Select Case Modebox.SelectedIndex
                Case 1
                    AcadCommnadsMode.CommandLocateMode(ParentControlType.designPlanes, Coorlist, deplanes(i).Coorx, deplanes(i).Coory, deplanes(i).CoorH, deplanes(i).CoorName, lastx, lasty, False, "Pick point/Close/(Esc)nd:", "Close", True)
                Case 2
                    AcadCommnadsMode.CommandPickMode(ParentControlType.designPlanes, Coorlist, deplanes(i).Coorx, deplanes(i).Coory, deplanes(i).CoorH, deplanes(i).CoorName, lastx, lasty, "Pick point/Close/(Esc)nd:", "Close", False, True, LayersName("Designpointsnames"))
                Case 3
                    Dim filter() As Short = {-4, 0, 0, -4}
                    Dim data() As Object = {"<or", "LWPOLYLINE", "POLYLINE", "or>"}
                    AcadCommnadsMode.CommandSelectMode(ParentControlType.designPlanes, deplanes(i).Coorx, deplanes(i).Coory, deplanes(i).CoorH, lastx, lasty, True, filter, data)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>A point picked in the CAD (x, y hold the plane's corners so far) goes into the list at selectedIndex.</summary>
    Public Sub UpdatePickMode(ByVal updateUp As Boolean, ByVal updateBottom As Boolean, ByVal x() As Double, ByVal y() As Double, ByVal pointName As String, ByVal selectedIndex As Integer, ByVal findPointIndex As Integer)
        Dim i As Integer = Current()
        If i < 0 Then Exit Sub
        If selectedIndex < Coorlist.Items.Count Then Coorlist.Items.Insert(selectedIndex, pointName) Else Coorlist.Items.Add(pointName)
        For j As Integer = 1 To Math.Min(Coorlist.Items.Count, If(x Is Nothing, 0, UBound(x)))
            deplanes(i).Coorx(j) = x(j) : deplanes(i).Coory(j) = y(j) : deplanes(i).CoorName(j) = Coorlist.Items(j - 1)
        Next
        deplanes(i).numberofcoor = Coorlist.Items.Count
        If updateBottom And findPointIndex >= 0 Then surfaceFrm.SelectedRowByIndex(findPointIndex, False)
    End Sub

    ''' <summary>A design point located in the CAD goes into the list, with its height, at selectedIndex.</summary>
    Public Sub UpdateLocateMode(ByVal pointName As String, ByVal selectedIndex As Integer, ByVal findPointIndex As Integer)
        Dim i As Integer = Current()
        If i < 0 Or findPointIndex < 0 Or findPointIndex >= Dpontslist.Count Then Exit Sub
        CoorFindFromList(Dpontslist(findPointIndex))
        Dim k As Integer = Math.Min(selectedIndex, Coorlist.Items.Count) + 1
        With deplanes(i)
            For j As Integer = .numberofcoor To k Step -1
                .Coorx(j + 1) = .Coorx(j) : .Coory(j + 1) = .Coory(j) : .CoorH(j + 1) = .CoorH(j) : .CoorName(j + 1) = .CoorName(j)
            Next
            .Coorx(k) = findx : .Coory(k) = findY : .CoorH(k) = findh : .CoorName(k) = pointName
            .numberofcoor += 1
        End With
        Coorlist.Items.Insert(k - 1, pointName)
        lastx = findx : lasty = findY
        surfaceFrm.SelectedRowByIndex(findPointIndex, False)
    End Sub

    ''' <summary>The corners of a selected polyline become the plane's corners.</summary>
    Public Sub UpdateSelectMode(ByVal pselection As Object, ByVal closePoly As Boolean)
        Dim i As Integer = Current()
        If i < 0 Then Exit Sub
        Dim xs(), ys() As Double, hs() As Single, n As Short
        UpdateSelectModeGeneric(pselection, closePoly, xs, ys, hs, n)
        Coorlist.Items.Clear()
        With deplanes(i)
            .numberofcoor = Math.Min(n, 400)
            For j As Integer = 1 To .numberofcoor
                .Coorx(j) = xs(j) : .Coory(j) = ys(j) : .CoorH(j) = hs(j) : .CoorName(j) = "<Noname>"
                Coorlist.Items.Add("<Noname>")
            Next
        End With
    End Sub

    ''' <summary>End of a CAD mode: the last point is kept, and Close draws the closing side.</summary>
    Public Sub ModeBoxClose(ByVal closePoly As Boolean, ByVal m_lastx As Double, ByVal m_lasty As Double)
        Dim i As Integer = Current()
        If m_lastx <> -5000.55 Then lastx = m_lastx : lasty = m_lasty
        If closePoly And i >= 0 AndAlso deplanes(i).numberofcoor > 2 Then CurrentPolyline(lastx, lasty, deplanes(i).Coorx(1), deplanes(i).Coory(1))
        Modebox.SelectedIndex = 0
    End Sub

    Private Sub Slope_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Slope.Click
        If Current() < 0 Then Exit Sub
        DplanesSlope = New DplanesSlopeA
        DplanesSlope.Plane = Current()
        DplanesSlope.ShowDialog()
    End Sub

    Private Sub Apply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Apply.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            savedplanes()
            If dplaneslayer() Then
                isLayerOn(LayersName("Designplanes")) = 1
                isLayerOn(LayersName("DesignData")) = 1
            End If
            UpdateLayers()
            ACADrefresh("")
        Catch ex As Exception
            Logger.LogError("DplanesA Apply: " & ex.Message)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close_Pane()
        Close()
    End Sub

End Class
