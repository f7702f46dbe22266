Option Strict Off
Option Explicit On

''' <summary>
''' The road visibility options (table RoadsVisibility: eye offset and height, direction, object
''' height, view delay and object offset) and the sight distance along the chosen road: every 20 m,
''' how far ahead (direction 1) or back (-1) an object of the given height stays visible from the
''' eye over the design profile (longdes, with its vertical curves), up to 500 m.
''' </summary>
Partial Friend Class RoadVisibility
    Inherits System.Windows.Forms.Form
    Private pst(), pel(), ptt() As Double, np As Integer
    Private Road As String

    Private Sub RoadVisibility_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters, ids() As String = Nothing, n As Short
        On Error GoTo L0
        GlobalParams.generalParam.readparameters(p)
        Roadselect.Items.Clear()
        ROADS.RodOpen()
        ROADS.GetAllRoads(ids, n)
        For i As Integer = 1 To n
            Roadselect.Items.Add(ROADS.RoadUserName(ids(i)))
        Next
        If Roadselect.Items.Count > 0 Then Roadselect.SelectedIndex = Math.Max(0, Roadselect.Items.IndexOf(p.currentroadname))
L0:
        Err.Clear()
    End Sub

    Private Sub Roadselect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect.SelectedIndexChanged
        Dim v As ROADS.VisibilityOptions
        Road = ROADS.getroadid(Roadselect.Text)
        ROADS.GetVisibilityOptions(v, Road)
        Dim vals() As Single = {v.offset, v.height, v.direction, v.ObHeight, v.ViewDelay, v.ObOffset}
        For i As Integer = 0 To 5
            OptBox(i).Text = makestring(vals(i), False)
        Next
        LoadProfile()
    End Sub

    Private Function Opts() As ROADS.VisibilityOptions
        Dim v As ROADS.VisibilityOptions
        v.offset = ROADS.PortVal(OptBox(0).Text) : v.height = ROADS.PortVal(OptBox(1).Text) : v.direction = IIf(ROADS.PortVal(OptBox(2).Text) < 0, -1, 1)
        v.ObHeight = ROADS.PortVal(OptBox(3).Text) : v.ViewDelay = ROADS.PortVal(OptBox(4).Text) : v.ObOffset = ROADS.PortVal(OptBox(5).Text)
        Return v
    End Function

    ''' <summary>The design profile of the road: its points of intersection and vertical curve lengths.</summary>
    Private Sub LoadProfile()
        Dim qd As DAO.QueryDef, rs As DAO.Recordset
        np = 0
        ReDim pst(0), pel(0), ptt(0)
        qd = ROADS.db.CreateQueryDef("", "PARAMETERS pRoad Text ( 255 ); select * from longdes where road = [pRoad] order by indexput")
        qd.Parameters("pRoad").Value = Road
        rs = qd.OpenRecordset()
        Do While Not rs.EOF
            If IsNumeric(rs.Fields("st").Value & "") Then
                np += 1
                ReDim Preserve pst(np), pel(np), ptt(np)
                pst(np) = ROADS.PortVal(rs.Fields("st").Value) : pel(np) = ROADS.PortVal(rs.Fields("elevation").Value) : ptt(np) = ROADS.PortVal(rs.Fields("tt").Value & "")
            End If
            rs.MoveNext()
        Loop
        rs.Close()
    End Sub

    ''' <summary>The design level at station s: straight grades, and at each inner point a parabola of its curve length.</summary>
    Public Function Level(ByVal s As Double) As Double
        If np = 0 Then Return 0
        For k As Integer = 2 To np - 1
            If ptt(k) > 0 AndAlso Math.Abs(s - pst(k)) < ptt(k) / 2 Then
                Dim g1 As Double = (pel(k) - pel(k - 1)) / (pst(k) - pst(k - 1)), g2 As Double = (pel(k + 1) - pel(k)) / (pst(k + 1) - pst(k))
                Dim x As Double = s - (pst(k) - ptt(k) / 2)
                Return pel(k) - g1 * ptt(k) / 2 + g1 * x + (g2 - g1) * x * x / (2 * ptt(k))
            End If
        Next
        For k As Integer = 2 To np
            If s <= pst(k) Or k = np Then Return RoadLayout.inter(pst(k - 1), pel(k - 1), pst(k), pel(k), s)
        Next
        Return pel(1)
    End Function

    ''' <summary>How far from station s, going dir, an object ho high stays visible from an eye he high (1 m steps, up to maxd).</summary>
    Public Function SightDistance(ByVal s As Double, ByVal dir As Integer, ByVal he As Double, ByVal ho As Double, ByVal maxd As Double) As Double
        Dim ze As Double = Level(s) + he
        For d As Double = 1 To maxd
            Dim t As Double = s + dir * d
            If t < pst(1) Or t > pst(np) Then Return d - 1
            Dim zo As Double = Level(t) + ho
            For m As Double = 1 To d - 1
                If ze + (zo - ze) * m / d < Level(s + dir * m) Then Return d - 1
            Next
        Next
        Return maxd
    End Function

    Private Sub Computebutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Computebutton.Click
        Dim v As ROADS.VisibilityOptions = Opts()
        ResultGrid.Rows = 1
        If np >= 2 Then
            For s As Double = pst(1) To pst(np) Step 20
                ResultGrid.AddItem(makestring(s, False) & vbTab & makestring(SightDistance(s, v.direction, v.height, v.ObHeight, 500), False))
            Next
        End If
        ResultGrid.AddItem("")
    End Sub

    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim v As ROADS.VisibilityOptions = Opts()
        ROADS.SetVisibilityOptions(v, Road)
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class
