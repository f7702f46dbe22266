Option Strict Off
Option Explicit On

''' <summary>
''' Asks which table (and layer) a sections or profile command works on. Each caller brings to
''' the front the list it needs; OK sets that list's global: Which - W19 (0 existing, 1 design,
''' 2 structure, 3 left ditch, 4 right ditch) and W191 (the layer: 0 the main one, 100 an added
''' "All levels"), WhichInter - W20 (as interpolate8 reads it: 2 all tables, 3 existing, 0 design, 1 structure), WhichRamps - Which1, Longs - W22, WhichLong - W23,
''' WhichWall2 / cmbWallScan - W25. Cancel sets it to -55.
''' </summary>
Partial Friend Class RoadWich
    Inherits System.Windows.Forms.Form

    Private WhichKind() As Short, WhichSlot() As Short

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim k As New List(Of Short), s As New List(Of Short)
        Dim add = Sub(t As String, kind As Short, slot As Short)
                      Which.Items.Add(t) : k.Add(kind) : s.Add(slot)
                  End Sub
        add(convertstring("Existing G.L.", p.lang), 0, 0)
        If RoadSectLayers.WhichType Then AddLayers(RoadSect.AllLayers, 0, add)
        add(convertstring("Designed G.L.", p.lang), 1, 0)
        If RoadSectLayers.WhichType Then AddLayers(RoadSect.AllDesignLayers, 1, add)
        add(convertstring("Structure", p.lang), 2, 0)
        If RoadSectLayers.WhichType Then AddLayers(RoadSect.AllStructureLayers, 2, add)
        add(convertstring("Left ditch", p.lang), 3, 0)
        add(convertstring("Right ditch", p.lang), 4, 0)
        WhichKind = k.ToArray() : WhichSlot = s.ToArray()
        WhichInter.Items.AddRange(New Object() {convertstring("All tables", p.lang), convertstring("Existing G.L.", p.lang), convertstring("Designed G.L.", p.lang), convertstring("Structure", p.lang)})
        For i As Integer = 0 To 30
            If RoadSect.AllLayers(i).LayerName <> "" Then WhichRamps.Items.Add(RoadSect.AllLayers(i).LayerName)
        Next
        Longs.Items.AddRange(New Object() {convertstring("Existing G.L.", p.lang), convertstring("Designed G.L.", p.lang)})
        WhichLong.Items.AddRange(New Object() {convertstring("Existing G.L.", p.lang), convertstring("Designed G.L.", p.lang)})
        For Each c As ComboBox In {WhichWall2, cmbWallScan}
            c.Items.AddRange(New Object() {convertstring("Existing G.L.", p.lang), convertstring("Designed G.L.", p.lang), convertstring("Wall levels", p.lang), convertstring("All", p.lang)})
        Next
        For Each c As ComboBox In Lists()
            If c.Items.Count > 0 Then c.SelectedIndex = 0
        Next
    End Sub

    Private Shared Sub AddLayers(ByVal a() As RoadSect.SectLayer, ByVal kind As Short, ByVal add As Action(Of String, Short, Short))
        For i As Short = 1 To 30
            If a(i).LayerName <> "" Then add(a(i).LayerName, kind, i)
        Next
    End Sub

    Private Function Lists() As ComboBox()
        Return {Which, WhichInter, WhichRamps, Longs, WhichLong, WhichWall2, cmbWallScan}
    End Function

    ''' <summary>The list the caller brought to the front (the first of the form's controls).</summary>
    Private Function ShownList() As ComboBox
        Return Lists().OrderBy(Function(c) Controls.GetChildIndex(c)).First()
    End Function

    Private Sub SetResult(ByVal ok As Boolean)
        Dim c As ComboBox = ShownList()
        Dim i As Short = If(ok, CShort(c.SelectedIndex), -55S)
        Select Case c.Name
            Case "Which"
                If Not ok Or i < 0 Then
                    W19 = -55
                ElseIf i >= WhichKind.Length Then
                    W19 = If(WhichKind.Length > 0, WhichKind(0), 0S) : W191 = 100
                Else
                    W19 = WhichKind(i) : W191 = WhichSlot(i)
                End If
            Case "WhichInter" : W20 = If(i < 0, i, CShort({2, 3, 0, 1}(i))) : W19 = If(ok, CShort(Math.Max(i - 1, 0)), -55S)
            Case "WhichRamps" : Which1 = i : W19 = If(ok, 0S, -55S)
            Case "Longs" : W22 = i
            Case "WhichLong" : W23 = i
            Case Else : W25 = i
        End Select
    End Sub

    Private Done As Boolean

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        SetResult(True)
        Done = True
        Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        SetResult(False)
        Done = True
        Close()
    End Sub

    Private Sub RoadWich_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Not Done Then SetResult(False)
    End Sub
End Class
