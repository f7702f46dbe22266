Option Strict Off
Option Explicit On

''' <summary>The roads of the project to tick for the earthworks reports; the ticked ones fill the earthworks panel's Roadssel list.</summary>
Partial Friend Class RoadRepTag
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub RoadRepTag_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        RoadsList.Items.Clear()
        If RoadRbt Is Nothing Then Exit Sub
        For Each r As String In RoadRbt.Roadselect.Items
            If r <> "Selected..." Then RoadsList.Items.Add(r, RoadRbt.Roadssel.Items.Contains(RoadNames(r)))
        Next
    End Sub

    Private Sub RoadsList_ItemCheck(ByVal sender As Object, ByVal e As ItemCheckEventArgs) Handles RoadsList.ItemCheck
        If RoadRbt Is Nothing Then Exit Sub
        Dim r As Object = RoadNames(CStr(RoadsList.Items(e.Index)))
        If e.NewValue = CheckState.Checked Then
            If Not RoadRbt.Roadssel.Items.Contains(r) Then RoadRbt.Roadssel.Items.Add(r)
        Else
            RoadRbt.Roadssel.Items.Remove(r)
        End If
        ' Roads ticked put the pane in its "Selected..." mode (every road in Roadssel); a road picked in its box is one road again.
        If RoadRbt.Roadssel.Items.Count > 0 Then
            If Not RoadRbt.Roadselect.Items.Contains("Selected...") Then RoadRbt.Roadselect.Items.Add("Selected...")
            RoadRbt.Roadselect.SelectedItem = "Selected..."
        End If
    End Sub

    Private Sub RoadRepTag_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        PanesRightSelectRoads = Nothing
    End Sub
End Class
