Option Strict Off
Option Explicit On

''' <summary>
''' The Roads Lots pane: the lots between roads (table RoadLots). Filter takes closed polylines from
''' the drawing as lots (General Filtering in lots mode); Report computes the cut and fill of the
''' selected lots (all when none is selected) at the given interval; Save stores the lots.
''' </summary>
Partial Friend Class RoadsLots
    Inherits System.Windows.Forms.Form
    Private Lots() As ROADS.RoadLots
    Private numL As Short

    Private Sub RoadsLots_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ROADS.RodOpen()
        numL = 0
        ReDim Lots(0)
        ROADS.GetRoadlots(Lots, numL)
        Planeslist.Items.Clear()
        For i As Integer = 1 To numL
            Planeslist.Items.Add(CStr(Lots(i).LotId))
        Next
    End Sub

    ''' <summary>
    ''' Takes the lots last filtered (FilteredLots) into the pane's lots: the lots become those the list
    ''' now shows (a filter that overwrites empties it, one that adds numbers its lots after it), a
    ''' filtered lot taking the place of a lot of the same number.
    ''' </summary>
    Private Sub TakeFiltered()
        If FilteredLots Is Nothing Then Exit Sub
        Dim all As New List(Of ROADS.RoadLots)(New ROADS.RoadLots() {Nothing})
        For Each s As Object In Planeslist.Items
            all.AddRange(FilteredLots.Skip(1).Concat(Lots.Skip(1).Take(numL)).Where(Function(t) CStr(t.LotId) = CStr(s) And t.numP > 2).Take(1))
        Next
        Lots = all.ToArray() : numL = all.Count - 1
        FilteredLots = Nothing
    End Sub

    Private Sub Filterbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Filterbutton.Click
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        currentFilterType = GlobalEnums.FilterType.RoadsLots
        If PanesRightFilt Is Nothing Then
            EditFilt = New EditFiltA
            GlobalPanesHandleFilt = EditFilt.Handle.ToInt32
            EditFilt.Show()
            PanesRightFilt = ew.DockingPaneManager.CreatePane(2, 179, 170, XtremeDockingPane.DockingDirection.DockLeftOf, Nothing)
            PanesRightFilt.Title = convertstring("Filtering", p.lang)
            PanesRightFilt.Options = XtremeDockingPane.PaneOptions.PaneNoHideable
            PanesRightFilt.AttachTo(PanesRight)
        Else
            PanesRightFilt.Select()
        End If
    End Sub

    ''' <summary>The cut and fill report of the selected lots, or of all lots when none is selected.</summary>
    Public Sub reportbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles reportbutton.Click
        TakeFiltered()
        Dim sel(numL) As ROADS.RoadLots, n As Short
        For i As Integer = 1 To numL
            If Planeslist.SelectedItems.Count = 0 OrElse Planeslist.SelectedItems.Contains(CStr(Lots(i).LotId)) Then n += 1 : sel(n) = Lots(i)
        Next
        Dim stp As Single = ROADS.PortVal(StepBox.Text)
        If stp <= 0 Then stp = 5
        If n > 0 Then ROADS.RoadsLotsEarthworks(sel, n, stp)
    End Sub

    Private Sub Deletebutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Deletebutton.Click
        TakeFiltered()
        For Each s As Object In New ArrayList(Planeslist.SelectedItems)
            For i As Integer = numL To 1 Step -1
                If CStr(Lots(i).LotId) = CStr(s) Then
                    For k As Integer = i To numL - 1
                        Lots(k) = Lots(k + 1)
                    Next
                    numL -= 1
                End If
            Next
            Planeslist.Items.Remove(s)
        Next
        ' The lots stay numbered by their place, as the filter numbers the lots it adds.
        For i As Integer = 1 To numL
            Lots(i).LotId = i : Planeslist.Items(i - 1) = CStr(i)
        Next
    End Sub

    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        TakeFiltered()
        ROADS.RodOpen()
        ROADS.SetRoadlots(Lots, numL)
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class
