Option Strict Off
Option Explicit On

''' <summary>
''' Earthworks Contours: the lines of equal cut or fill depth (design minus topography, from the
''' earthworks grid .g) every Interval, on the EWcontours0 layer, with their depths on
''' EWcontoursH when Elevations is checked (earthworkgrid.EarthworksContourCreate). The interval,
''' elevations and brackets settings are eci, ece and ecb.
''' </summary>
Partial Friend Class EcontoursA

    Private Sub EcontoursA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Intervals.Text = If(p.eci > 0, makestring(p.eci, False), "1")
        Elevations.CheckState = p.ece
        Barracks.CheckState = p.ecb
        FillScalesArray()
        Scales.Items.Add("0")
        For i As Short = 1 To UBound(Scale_Gl_Val)
            Scales.Items.Add(CStr(Scale_Gl_Val(i)))
        Next
        Scales.SelectedIndex = Math.Max(0, Math.Min(layersScaleIndex(LayersName.Item("EWcontours0")), Scales.Items.Count - 1))
    End Sub

    Private Sub EcontoursA_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        p.eci = PortVal(Intervals.Text)
        p.ece = Elevations.CheckState
        p.ecb = Barracks.CheckState
        generalParam.writeparameters(p)
    End Sub

    Private Sub reportbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles reportbutton.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Dim interval As Single = PortVal(Intervals.Text)
        If interval <= 0 Or Nx = 0 Or ny = 0 Or Not IO.File.Exists(project & ".g") Then
            MsgBox(convertstring("Error message", p.lang), MsgBoxStyle.Information, AppVerName)
            Exit Sub
        End If
        ' The depths in hundredths; nodes without topography get a value no contour reaches. The
        ' extra rows and columns keep the tracing's look-ahead inside the array.
        Dim g(Nx + 1, ny + 1) As Integer, rec As two_longs
        For j As Integer = 0 To ny + 1
            For i As Integer = 0 To Nx + 1
                g(i, j) = -32768
            Next
        Next
        Dim f As Integer = FreeFile()
        FileOpen(f, project & ".g", OpenMode.Random, , , 8)
        For j As Integer = 0 To ny
            For i As Integer = 0 To Nx
                FileGet(f, rec, j * (Nx + 1) + i + 1)
                If rec.first_number > -25100 Then g(i, j) = rec.second_number - rec.first_number
            Next
        Next
        FileClose(f)
        Dim layers(4) As GeneralParameters.contourslayertype, auto(4) As Short
        For i As Integer = 0 To 4
            layers(i).Unused = 1
        Next
        layers(0).Unused = 0 : layers(0).intervals = interval
        auto(0) = 1
        Dim first As Short = LayersName.Item("EWcontours0")
        Cursor.Current = Cursors.WaitCursor
        If EarthworksContourCreate(g, first, interval, Elevations.CheckState, layers, auto, Barracks.CheckState, Scales.SelectedIndex, 1) Then
            isLayerOn(first) = 1 : cil(first) = True
            If Elevations.Checked Then isLayerOn(LayersName.Item("EWcontoursH")) = 1 : cil(LayersName.Item("EWcontoursH")) = True
            UpdateLayers()
            ACADrefresh("")
        End If
        Cursor.Current = Cursors.Default
        printstatus("", -1)
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Close()
    End Sub
End Class
