Option Strict Off
Option Explicit On

''' <summary>
''' Coordinates Frame: the rectangle between two corners (typed, or the extent of a selected
''' polyline) drawn on the Frame layer with its outline (genbor), a cross at every grid point of
''' Steps inside it (gencros) and the grid coordinates along its edges. The corners are kept in
''' FcX, FcY, ECX, ECY for the session.
''' </summary>
Partial Friend Class BordcoraA

    Private Sub BordcoraA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Frameborder.CheckState = p.genbor
        Crosses.CheckState = p.gencros
        If FcX <> ECX Then
            X1.Text = makestring(FcX, False) : Y1.Text = makestring(FcY, False)
            X2.Text = makestring(ECX, False) : Y2.Text = makestring(ECY, False)
        End If
        If Steps.Text = "" Then Steps.Text = "100"
        Modebox.SelectedIndex = 0
    End Sub

    Private Sub BordcoraA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        p.genbor = Frameborder.CheckState
        p.gencros = Crosses.CheckState
        generalParam.writeparameters(p)
    End Sub

    Private Sub reportbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles reportbutton.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim xa As Double = Math.Min(PortVal(X1.Text), PortVal(X2.Text)), xb As Double = Math.Max(PortVal(X1.Text), PortVal(X2.Text))
        Dim ya As Double = Math.Min(PortVal(Y1.Text), PortVal(Y2.Text)), yb As Double = Math.Max(PortVal(Y1.Text), PortVal(Y2.Text))
        Dim st As Double = PortVal(Steps.Text)
        If xb - xa <= 0 Or yb - ya <= 0 Or st <= 0 Or (xb - xa) / st * (yb - ya) / st > 100000 Then
            MsgBox(convertstring("Error in Grid. Please check coordinates", p.lang), MsgBoxStyle.Information, convertstring("Error message", p.lang))
            Exit Sub
        End If
        FcX = xa : FcY = ya : ECX = xb : ECY = yb
        Dim layer As Short = LayersName.Item("Frame")
        Dim ln As String = "LAYER" & Trim(Str(layer))
        Dim sc As Single = If(layersScaleIndex(layer) < 1, scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom), scale_c(layersScaleIndex(layer)))
        Dim d As Single = sc * 0.004
        Dxftable(layer)
        FileClose(1)
        FileOpen(1, project & ".l" & Trim(Str(layer)), OpenMode.Append)
        If Frameborder.Checked Then
            makeline(xa, ya, xb, ya, ln) : makeline(xb, ya, xb, yb, ln)
            makeline(xb, yb, xa, yb, ln) : makeline(xa, yb, xa, ya, ln)
        End If
        Dim gx As Double = Math.Ceiling(xa / st) * st
        Do While gx <= xb
            makerotgridtext(gx + d / 2, ya + d / 2, d, 90, makestring(gx, False), ln, 1, "ALREVANMAIN")
            Dim gy As Double = Math.Ceiling(ya / st) * st
            Do While gy <= yb
                If gx = Math.Ceiling(xa / st) * st Then makerotgridtext(xa + d / 2, gy + d / 2, d, 0, makestring(gy, False), ln, 1, "ALREVANMAIN")
                If Crosses.Checked Then
                    makeline(gx - d, gy, gx + d, gy, ln) : makeline(gx, gy - d, gx, gy + d, ln)
                End If
                gy += st
            Loop
            gx += st
        Loop
        PrintLine(1, "0") : PrintLine(1, "ENDSEC") : PrintLine(1, "0") : PrintLine(1, "EOF")
        FileClose(1)
        isLayerOn(layer) = 1 : cil(layer) = True
        UpdateLayers()
        ACADrefresh("")
    End Sub

    Private Sub Modebox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Modebox.SelectedIndexChanged
        If Modebox.SelectedIndex <> 1 Then Exit Sub
        Dim x(10), y(10) As Double, h(10) As Single
        Dim code() As Short = {-4, 0, 0, -4}
        Dim value() As Object = {"<or", "LWPOLYLINE", "POLYLINE", "or>"}
        RestoreACADWindow(100)
        AcadCommands.AcadCommnadsMode.CommandSelectMode(AcadCommands.ParentControlType.generalCoordinatesFrame, x, y, h, lastx, lasty, False, code, value)
    End Sub

    ''' <summary>The extent of the selected polyline as the frame's corners.</summary>
    Sub UpdateSelectMode(ByVal pselection As Object, ByVal closepoly As Boolean)
        Dim x(), y() As Double, h() As Single, n As Short
        Try
            AcadCommands.UpdateSelectModeGeneric(pselection, closepoly, x, y, h, n)
            If n >= 2 Then
                Dim xs() As Double = x.Skip(1).Take(n).ToArray(), ys() As Double = y.Skip(1).Take(n).ToArray()
                X1.Text = makestring(xs.Min(), False) : Y1.Text = makestring(ys.Min(), False)
                X2.Text = makestring(xs.Max(), False) : Y2.Text = makestring(ys.Max(), False)
            End If
        Catch ex As Exception
        End Try
        Modebox.SelectedIndex = 0
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Close()
    End Sub
End Class
