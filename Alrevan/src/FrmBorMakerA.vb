Option Strict Off
Option Explicit On

''' <summary>
''' Frames Maker: the drawing's sheet frames (bordercor2.Border, four corners each, kept in the
''' project's .bor). Add places a frame of the page size (Options: page, scale) with its lower
''' left corner at a picked point; Apply draws the frames on the Frame layer with their numbers
''' and a cross at every grid point of the frame's steps. borlist lists the frames; the Options
''' dialog sets the scale and steps of the frames selected in it.
''' </summary>
Partial Friend Class FrmBorMakerA

    Private Sub FrmBorMakerA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim f As Integer = FreeFile()
        With Border
            .cnt = 0
            Try
                FileOpen(f, project & ".bor", OpenMode.Input)
                Input(f, .ArrowBlockName) : Input(f, .TableBlockName) : Input(f, .sscale) : Input(f, .Steps) : Input(f, .cnt)
                ReDim .X(.cnt * 4 - 1), .Y(.cnt * 4 - 1), .CustomScale(.cnt * 4 - 1), .CustomSteps(.cnt * 4 - 1)
                For i As Integer = 0 To .cnt * 4 - 1
                    Input(f, .X(i)) : Input(f, .Y(i)) : Input(f, .CustomScale(i)) : Input(f, .CustomSteps(i))
                Next
            Catch ex As Exception
                .cnt = 0
            Finally
                FileClose(f)
            End Try
        End With
        FillList()
    End Sub

    Private Sub FrmBorMakerA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        SaveBorders(1)
    End Sub

    Private Sub FillList()
        borlist.Items.Clear()
        For i As Integer = 1 To Border.cnt
            borlist.Items.Add("Frame " & i)
        Next
    End Sub

    ''' <summary>The sheet's width and height in drawing units: the page (mm) at the frame scale.</summary>
    Private Sub FrameSize(ByVal sc As Single, ByRef w As Double, ByRef h As Double)
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim pages(,) As Single = {{297, 210}, {420, 297}, {594, 420}, {841, 594}, {1189, 841}, {279.4, 215.9}}
        If p.TypePageFrame >= 0 And p.TypePageFrame <= 5 Then
            w = pages(p.TypePageFrame, 0) : h = pages(p.TypePageFrame, 1)
        Else
            w = GlobalParams.FramesMakerPageWidth : h = GlobalParams.FramesMakerPageHeight
        End If
        w = w * sc / 1000 : h = h * sc / 1000
    End Sub

    Private Function FrameScale() As Single
        Dim layer As Short = LayersName.Item("Frame")
        If Border.sscale > 0 Then Return Border.sscale
        Return If(layersScaleIndex(layer) < 1, scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom), scale_c(layersScaleIndex(layer)))
    End Function

    Private Sub Addbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Addbutton.Click
        Dim x0, y0 As Object, w, h As Double
        If Not a14tablepick(x0, y0) Then Exit Sub
        Dim sc As Single = FrameScale()
        FrameSize(sc, w, h)
        If w <= 0 Or h <= 0 Then Exit Sub
        With Border
            Dim n As Integer = .cnt * 4
            ReDim Preserve .X(n + 3) : ReDim Preserve .Y(n + 3)
            ReDim Preserve .CustomScale(n + 3) : ReDim Preserve .CustomSteps(n + 3)
            Dim cx() As Double = {x0, x0 + w, x0 + w, x0}, cy() As Double = {y0, y0, y0 + h, y0 + h}
            For k As Integer = 0 To 3
                .X(n + k) = cx(k) : .Y(n + k) = cy(k)
                .CustomScale(n + k) = CStr(sc) : .CustomSteps(n + k) = .Steps
            Next
            .cnt += 1
        End With
        FillList()
    End Sub

    Private Sub Deletebutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Deletebutton.Click
        For i As Integer = borlist.Items.Count - 1 To 0 Step -1
            If Not borlist.GetSelected(i) Then Continue For
            With Border
                For j As Integer = i * 4 To .cnt * 4 - 5
                    .X(j) = .X(j + 4) : .Y(j) = .Y(j + 4) : .CustomScale(j) = .CustomScale(j + 4) : .CustomSteps(j) = .CustomSteps(j + 4)
                Next
                .cnt -= 1
            End With
        Next
        FillList()
    End Sub

    Private Sub reportbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles reportbutton.Click
        Dim layer As Short = LayersName.Item("Frame")
        Dim ln As String = "LAYER" & Trim(Str(layer))
        Dim d As Single = FrameScale() * 0.004
        Dxftable(layer)
        FileClose(1)
        FileOpen(1, project & ".l" & Trim(Str(layer)), OpenMode.Append)
        With Border
            For i As Integer = 0 To .cnt - 1
                For k As Integer = 0 To 3
                    makeline(.X(i * 4 + k), .Y(i * 4 + k), .X(i * 4 + (k + 1) Mod 4), .Y(i * 4 + (k + 1) Mod 4), ln)
                Next
                makerotgridtext(.X(i * 4) + d, .Y(i * 4) + d, d * 2, 0, CStr(i + 1), ln, 1, "ALREVANMAIN")
                Dim st As Double = PortVal(.CustomSteps(i * 4))
                If st <= 0 Then Continue For
                Dim xa As Double = .X(i * 4), xb As Double = .X(i * 4 + 2), ya As Double = .Y(i * 4), yb As Double = .Y(i * 4 + 2)
                If (xb - xa) / st * (yb - ya) / st > 100000 Then Continue For
                For gx As Double = Math.Ceiling(xa / st) * st To xb Step st
                    For gy As Double = Math.Ceiling(ya / st) * st To yb Step st
                        makeline(gx - d, gy, gx + d, gy, ln) : makeline(gx, gy - d, gx, gy + d, ln)
                    Next
                Next
            Next
        End With
        PrintLine(1, "0") : PrintLine(1, "ENDSEC") : PrintLine(1, "0") : PrintLine(1, "EOF")
        FileClose(1)
        SaveBorders(1)
        isLayerOn(layer) = 1 : cil(layer) = True
        UpdateLayers()
        ACADrefresh("")
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Close()
    End Sub
End Class
