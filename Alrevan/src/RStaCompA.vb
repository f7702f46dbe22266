Option Strict Off
Option Explicit On

''' <summary>
''' The Coordinates Computations pane: on the chosen road's centre line, a station and offset
''' (negative to the left) give the point's coordinates, and coordinates give the station and
''' offset; Pick adds a point picked in the drawing.
''' </summary>
Partial Friend Class RStaCompA
    Inherits System.Windows.Forms.Form
    Private ip() As String, X() As Double, Y() As Double, clo() As Single, r() As Single, clo2() As Single, nIP As Short

    Private Sub RStaCompA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters, ids() As String = Nothing, n As Short
        On Error GoTo L0
        GlobalParams.generalParam.readparameters(p)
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
        nIP = 0
        If Not ROADS.GEtRoadData(ip, X, Y, clo, r, clo2, nIP, ROADS.getroadid(Roadselect.Text)) Then nIP = 0
    End Sub

    Private Function Cell(ByVal row As Integer, ByVal col As Integer, ByRef v As Double) As Boolean
        Dim s As String = ConvertPoint(CoordGrid.get_TextMatrix(row, col))
        If Not IsNumeric(s) Then Return False
        v = ROADS.PortVal(s)
        Return True
    End Function

    ''' <summary>Each row with a station gets the coordinates of its station and offset (0 when empty).</summary>
    Public Sub ComputeCoordinates()
        Dim st, off As Double, px, py, tot As Object
        If nIP < 2 Then Exit Sub
        For i As Integer = 1 To CoordGrid.Rows - 1
            If Not Cell(i, 1, st) Then Continue For
            If Not Cell(i, 2, off) Then off = 0
            RoadCenterLine.OnCenterLine(X, Y, clo, r, clo2, nIP, st, -off, px, py, tot)
            CoordGrid.set_TextMatrix(i, 3, makestring(px, False)) : CoordGrid.set_TextMatrix(i, 4, makestring(py, False))
        Next
    End Sub

    ''' <summary>Each row with coordinates gets the station and offset of its point.</summary>
    Public Sub ComputeStations()
        Dim px, py As Double, st, off, inside As Object
        If nIP < 2 Then Exit Sub
        For i As Integer = 1 To CoordGrid.Rows - 1
            If Not (Cell(i, 3, px) And Cell(i, 4, py)) Then Continue For
            RoadCenterLine.Oncenterline2A(X, Y, clo, r, clo2, nIP, px, py, st, off, inside)
            CoordGrid.set_TextMatrix(i, 1, makestring(st, False)) : CoordGrid.set_TextMatrix(i, 2, makestring(off, False))
        Next
    End Sub

    Private Sub ToCoord_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToCoord.Click
        ComputeCoordinates()
    End Sub

    Private Sub ToStation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ToStation.Click
        ComputeStations()
    End Sub

    ''' <summary>Adds a row for a point picked in the drawing, with its station and offset.</summary>
    Private Sub Pickbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Pickbutton.Click
        Dim pt As Object
        On Error GoTo L0
        RestoreACADWindow(100)
        pt = acadapp.ActiveDocument.Utility.GetPoint(, "Pick point" & vbCrLf)
        CoordGrid.AddItem("P" & CoordGrid.Rows & vbTab & vbTab & vbTab & makestring(pt(0), False) & vbTab & makestring(pt(1), False), CoordGrid.Rows - 1)
        ComputeStations()
L0:
        Err.Clear()
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class
