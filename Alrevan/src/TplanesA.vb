Option Strict Off
Option Explicit On

Imports System.IO

''' <summary>
''' Topography planes: parcels whose corners are survey points, kept in Planes() and the
''' project's .tpl file and drawn on the topoplanes and topodata layers.
''' </summary>
Friend Class TplanesA

    Private lastx As Double = -5000.55, lasty As Double = -5000.55

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>Reads the .tpl file (the records SAVING.savetplanes writes) into Planes() and the list.</summary>
    Private Sub TplanesA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Planeslist.Items.Clear()
        ReDim Planes(-1)
        Try
            If File.Exists(project & ".tpl") Then
                Dim v() As String = File.ReadAllLines(project & ".tpl")
                Dim k As Integer = 0
                Dim nextValue = Function() As String
                                    k += 1
                                    Return If(k - 1 < v.Length, Trim(v(k - 1)), "0")
                                End Function
                Do While k < v.Length
                    If nextValue() <> "3.6" Then Continue Do
                    Dim pl As planes_type
                    pl.Initialize()
                    pl.Name = nextValue() : pl.plane_scale = Val(nextValue()) : pl.Fill = Val(nextValue())
                    pl.Contours = Val(nextValue()) : pl.Names = Val(nextValue()) : pl.area = Val(nextValue())
                    pl.Perimeter = Val(nextValue()) : pl.Distances = Val(nextValue()) : pl.Bearings = Val(nextValue())
                    pl.coor_names = Val(nextValue()) : pl.Coor_elevations = Val(nextValue()) : pl.Coor_circled = Val(nextValue())
                    pl.Coor_border = Val(nextValue()) : pl.DistanceLocation = Val(nextValue()) : pl.BearingsLocation = Val(nextValue())
                    pl.BearingsStatus = Val(nextValue()) : pl.BorderNamesLocation = Val(nextValue()) : pl.hectdisplay = Val(nextValue())
                    pl.CircleTrimm = Val(nextValue()) : pl.DoubleBorderLines = Val(nextValue()) : pl.DoubleBorderOffset = Val(nextValue())
                    pl.ShowPointinCircle = Val(nextValue()) : pl.BorderFrame = Val(nextValue()) : pl.numberofcoor = Val(nextValue())
                    For j As Integer = 1 To pl.numberofcoor
                        pl.CoorName(j) = nextValue() : pl.Coorx(j) = Val(nextValue()) : pl.Coory(j) = Val(nextValue())
                        pl.CoorH(j) = Val(nextValue()) : pl.Coorrad(j) = Val(nextValue())
                    Next
                    ReDim Preserve Planes(Planes.Length)
                    Planes(Planes.Length - 1) = pl
                    Planeslist.Items.Add(pl.Name)
                Loop
            End If
        Catch ex As Exception
            Logger.LogError("TplanesA_Load: " & ex.Message)
        End Try
        If Planeslist.Items.Count > 0 Then Planeslist.SetSelected(0, True)
    End Sub

    Private Sub TplanesA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        savetplanes()
    End Sub

    ''' <summary>Shows the points of plane index in the points list (none when clear is set).</summary>
    Public Sub update_plane(ByVal index As Integer, ByVal clear As Boolean)
        Coorlist.Items.Clear()
        lastx = -5000.55 : lasty = -5000.55
        If clear Or Planes Is Nothing OrElse index < 0 OrElse index >= Planes.Length Then Exit Sub
        With Planes(index)
            For j As Integer = 1 To .numberofcoor
                Coorlist.Items.Add(.CoorName(j))
            Next
            If .numberofcoor > 0 Then lastx = .Coorx(.numberofcoor) : lasty = .Coory(.numberofcoor)
        End With
    End Sub

    Private Sub Planeslist_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Planeslist.SelectedIndexChanged
        update_plane(Planeslist.SelectedIndex, False)
    End Sub

    Private Sub NewPlane_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewPlane.Click
        Dim pl As planes_type
        pl.Initialize()
        pl.Name = If(Trim(PlaneName.Text) <> "", Trim(PlaneName.Text), CStr(Planeslist.Items.Count + 1))
        pl.Names = 1 : pl.area = 1
        If Planes Is Nothing Then ReDim Planes(-1)
        ReDim Preserve Planes(Planes.Length)
        Planes(Planes.Length - 1) = pl
        Planeslist.Items.Add(pl.Name)
        Planeslist.ClearSelected()
        Planeslist.SetSelected(Planeslist.Items.Count - 1, True)
        PlaneName.Text = ""
        Coordeal.Focus()
    End Sub

    Private Sub ErasePlane_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ErasePlane.Click
        Dim i As Integer = Planeslist.SelectedIndex
        If i < 0 Then Exit Sub
        Dim rest As New List(Of planes_type)(Planes)
        rest.RemoveAt(i)
        Planes = rest.ToArray()
        Planeslist.Items.RemoveAt(i)
        update_plane(-1, True)
    End Sub

    Private Sub Coordeal_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Coordeal.KeyDown
        Dim i As Integer = Planeslist.SelectedIndex
        If e.KeyCode <> Keys.Enter Or Trim(Coordeal.Text) = "" Or i < 0 Then Exit Sub
        a14keydown_press(Coordeal, Coorlist, Planes(i).Coorx, Planes(i).Coory, Planes(i).CoorH, Planes(i).CoorName, lastx, lasty, Tpontslist)
        Planes(i).numberofcoor = Coorlist.Items.Count
    End Sub

    Private Sub ErasePoint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ErasePoint.Click
        Dim i As Integer = Planeslist.SelectedIndex
        If i < 0 Then Exit Sub
        a14erasepoint(Coorlist, Planes(i).Coorx, Planes(i).Coory, Planes(i).CoorH, Planes(i).CoorName)
        Planes(i).numberofcoor = Coorlist.Items.Count
        update_plane(i, False)
    End Sub

    Private Sub Apply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Apply.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            planeslayer()
            savetplanes()
            isLayerOn(LayersName("topoplanes")) = 1
            isLayerOn(LayersName("topodata")) = 1
            UpdateLayers()
            ACADrefresh("")
        Catch ex As Exception
            Logger.LogError("TplanesA Apply: " & ex.Message)
        End Try
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close_Pane()
        Close()
    End Sub

End Class
