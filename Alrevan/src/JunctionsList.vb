Option Strict Off
Option Explicit On

''' <summary>
''' The Junctions Definition pane: the junctions of the chosen road (RoadJunctions). Find lists the
''' roads that start or end on it; Save stores the grid and keeps it in RJunctions.
''' </summary>
Partial Friend Class JunctionsList
    Inherits System.Windows.Forms.Form

    Private Sub JunctionsList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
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

    Private Function RoadNum(ByVal road As String) As Integer
        Return CInt(Val(Mid(road, 2)))
    End Function

    Private Sub Roadselect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect.SelectedIndexChanged
        Dim road As String = ROADS.getroadid(Roadselect.Text)
        RoadJunctions.GetCCJunctions(RoadJunctions.RJunctions(RoadNum(road)), road)
        Fill(RoadJunctions.RJunctions(RoadNum(road)))
    End Sub

    Private Sub Fill(ByRef J As RoadJunctions.RoadJunc)
        JuncGrid.Rows = 1
        For i As Integer = 1 To J.JuncNum
            With J.Jdata(i)
                JuncGrid.AddItem(makestring(.X, False) & vbTab & makestring(.Y, False) & vbTab & makestring(.Fromst, False) & vbTab & makestring(.Tost, False) & vbTab &
                                 ROADS.RoadUserName(.LeftRoad) & vbTab & .Ldirection & vbTab & ROADS.RoadUserName(.RightRoad) & vbTab & .Rdirection & vbTab & IIf(.Main, "1", "0"))
            End With
        Next
        JuncGrid.AddItem("")
    End Sub

    Private Sub Findbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Findbutton.Click
        Fill(RoadJunctions.FindJunctions(ROADS.getroadid(Roadselect.Text)))
    End Sub

    ''' <summary>Stores the grid's rows that have both stations as the road's junctions.</summary>
    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim road As String = ROADS.getroadid(Roadselect.Text), J As RoadJunctions.RoadJunc
        ReDim J.Jdata(JuncGrid.Rows)
        For i As Integer = 1 To JuncGrid.Rows - 1
            If Not (IsNumeric(JuncGrid.get_TextMatrix(i, 2)) And IsNumeric(JuncGrid.get_TextMatrix(i, 3))) Then Continue For
            J.JuncNum += 1
            With J.Jdata(J.JuncNum)
                .X = ROADS.PortVal(JuncGrid.get_TextMatrix(i, 0)) : .Y = ROADS.PortVal(JuncGrid.get_TextMatrix(i, 1))
                .Fromst = ROADS.PortVal(JuncGrid.get_TextMatrix(i, 2)) : .Tost = ROADS.PortVal(JuncGrid.get_TextMatrix(i, 3))
                .LeftRoad = IIf(JuncGrid.get_TextMatrix(i, 4) = "", "", ROADS.getroadid(JuncGrid.get_TextMatrix(i, 4))) : .Ldirection = Val(JuncGrid.get_TextMatrix(i, 5))
                .RightRoad = IIf(JuncGrid.get_TextMatrix(i, 6) = "", "", ROADS.getroadid(JuncGrid.get_TextMatrix(i, 6))) : .Rdirection = Val(JuncGrid.get_TextMatrix(i, 7))
                .Main = Val(JuncGrid.get_TextMatrix(i, 8)) <> 0
            End With
        Next
        RoadJunctions.SetCCJunctions(J, road)
        RoadJunctions.RJunctions(RoadNum(road)) = J
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class
