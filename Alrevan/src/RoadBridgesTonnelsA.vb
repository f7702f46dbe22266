Option Strict Off
Option Explicit On

''' <summary>
''' The Bridges/Tunnels pane: for the chosen road, the stretches of stations carried by a bridge or
''' run in a tunnel (RoadBridges).
''' </summary>
Partial Friend Class RoadBridgesTonnelsA
    Inherits System.Windows.Forms.Form

    Private Sub RoadBridgesTonnelsA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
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
        RoadBridges.GetBridges(ROADS.getroadid(Roadselect.Text))
        BridgesGrid.Rows = 1
        For i As Integer = 1 To RoadBridges.nBridges
            With RoadBridges.BridgesR(i)
                BridgesGrid.AddItem(.Name & vbTab & .type & vbTab & makestring(.Fromst, False) & vbTab & makestring(.Tost, False))
            End With
        Next
        BridgesGrid.AddItem("")
    End Sub

    ''' <summary>Stores the grid's rows with both stations; a type starting with T is a tunnel, any other a bridge.</summary>
    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        RoadBridges.nBridges = 0
        ReDim RoadBridges.BridgesR(BridgesGrid.Rows)
        For i As Integer = 1 To BridgesGrid.Rows - 1
            If Not (IsNumeric(BridgesGrid.get_TextMatrix(i, 2)) And IsNumeric(BridgesGrid.get_TextMatrix(i, 3))) Then Continue For
            RoadBridges.nBridges += 1
            With RoadBridges.BridgesR(RoadBridges.nBridges)
                .Name = BridgesGrid.get_TextMatrix(i, 0)
                .type = IIf(UCase(Strings.Left(BridgesGrid.get_TextMatrix(i, 1), 1)) = "T", "Tunnel", "Bridge")
                .Fromst = ROADS.PortVal(BridgesGrid.get_TextMatrix(i, 2)) : .Tost = ROADS.PortVal(BridgesGrid.get_TextMatrix(i, 3))
            End With
        Next
        RoadBridges.SetBridges(ROADS.getroadid(Roadselect.Text))
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class
