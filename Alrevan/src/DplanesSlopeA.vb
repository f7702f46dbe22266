Option Strict Off
Option Explicit On

''' <summary>
''' A slope plane (type 1) of the design planes: the plane through its first three corners,
''' falling from one design point to another, with the cut and fill slopes of its sides. On OK
''' the other corners take their heights from that plane.
''' </summary>
Friend Class DplanesSlopeA

    ''' <summary>The design plane (index in deplanes) being set.</summary>
    Public Plane As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub DplanesSlopeA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        With deplanes(Plane)
            FromPoint.Text = .frompoint : ToPoint.Text = .topoint
            CutSlope.Text = .cutslope : FillSlope.Text = .fillslope
        End With
    End Sub

    Private Sub Locate_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Locate.CheckedChanged
        If Locate.Checked Then AcadCommnadsMode.CommandLocateMode(ParentControlType.designPlanesSlope, Nothing, Nothing, Nothing, Nothing, Nothing, -5000.55, -5000.55, False, "Locate point/(Esc)nd:", "", True)
    End Sub

    ''' <summary>A design point located in the CAD fills From point, then To point.</summary>
    Public Sub UpdateLocateMode(ByVal pointName As String, ByVal selectedIndex As Integer, ByVal findPointIndex As Integer)
        If FromPoint.Text = "" Or ToPoint.Text <> "" Then FromPoint.Text = pointName : ToPoint.Text = "" Else ToPoint.Text = pointName
    End Sub

    Public Sub ModeBoxClose()
        Locate.Checked = False
    End Sub

    Private Function FindPoint(ByVal name As String, ByRef x As Double, ByRef y As Double, ByRef h As Double) As Boolean
        For Each p As MyTopo.TDpoints In Dpontslist
            CoorFindFromList(p)
            If findn = Trim(name) And findx <> -5000.555 Then x = findx : y = findY : h = findh : Return True
        Next
        Return False
    End Function

    Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK.Click
        With deplanes(Plane)
            .Planetype = 1
            .frompoint = Trim(FromPoint.Text) : .topoint = Trim(ToPoint.Text)
            FindPoint(.frompoint, .fromx, .fromy, .fromh)
            FindPoint(.topoint, .tox, .toy, .toh)
            .cutslope = Trim(CutSlope.Text) : .fillslope = Trim(FillSlope.Text)
            If .numberofcoor >= 3 Then
                ' The plane z = a x + b y + c through corners 1, 2 and 3.
                Dim x1 = .Coorx(1), y1 = .Coory(1), z1 As Double = .CoorH(1)
                Dim ux = .Coorx(2) - x1, uy = .Coory(2) - y1, uz = .CoorH(2) - z1
                Dim vx = .Coorx(3) - x1, vy = .Coory(3) - y1, vz = .CoorH(3) - z1
                Dim nz As Double = ux * vy - uy * vx
                If nz <> 0 Then
                    Dim a As Double = -(uy * vz - uz * vy) / nz, b As Double = -(uz * vx - ux * vz) / nz
                    For j As Integer = 4 To .numberofcoor
                        .CoorH(j) = CSng(z1 + a * (.Coorx(j) - x1) + b * (.Coory(j) - y1))
                    Next
                End If
            End If
        End With
        Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel.Click
        Close()
    End Sub

End Class
