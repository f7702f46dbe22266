' Shifts the x positions of a grid caption and its tick marks by xbase, leaving y values
' unchanged, and passes them with layer names to kav1 and pText. AddGridCaption also writes the
' caption text to file number 3, which must already be open. Both routines rethrow any exception
' unchanged.
Partial Module PipesSectionDrawPipes
    'GRID LAYER
    Private Sub AddGridCaption(ByVal layerNameFrame As String, ByVal x1 As Double, ByVal x2 As Double, ByVal xbase As Double, ByVal y1 As Double, ByVal layerNameData As String, ByVal xp As Double, ByVal yp As Double, ByVal d As Single, ByVal dxf As Short, ByVal num2 As Short, ByVal designGridCaption As String)
        Try
            Dim lx1, lx2 As Double
            lx1 = x1 + xbase
            lx2 = x2 + xbase
            Dim a, b As Single
            a = 0 : b = 0
            kav1(layerNameFrame, lx1, y1, lx2, y1, a, b)
            pText(layerNameData, xp + xbase, yp, d, 0, 3, dxf, "")
            PrintLine(3, designGridCaption)
        Catch ex As Exception
            Throw

        End Try
    End Sub

    Private Sub AddVerticalLines(ByVal layerNameFrame As String, ByVal x1 As Double, ByVal x2 As Double, ByVal y3 As Double, ByVal xbase As Double, ByVal scale As Single)
        Try
            Dim p1(1), p2(1) As Double
            ' Each tick spans from y3 - 0.015*scale up to y3; for example, scale 100 gives a
            ' length of 1.5 units.
            p1(1) = y3 - 0.015 * scale : p2(1) = y3
            p1(0) = x1 + xbase : p2(0) = x1 + xbase
            Dim a, b As Single
            a = 0 : b = 0
            kav1(layerNameFrame, p1(0), p1(1), p2(0), p2(1), a, b)
            p2(0) = x2 + xbase : p1(0) = x2 + xbase
            b = 0 : a = 0
            ' Both x entries now equal x2 + xbase, so swapping the x arguments and a/b still
            ' passes equal x ends and zeros, as in the first call.
            kav1(layerNameFrame, p2(0), p1(1), p1(0), p2(1), b, a)
        Catch ex As Exception
            Throw

        End Try
    End Sub

End Module
