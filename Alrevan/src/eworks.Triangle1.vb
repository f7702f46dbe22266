' Computes cut and fill volumes and areas for one triangle whose vertex heights h1 to h3 are
' signed, with negative counting as cut and positive as fill. It also computes the triangle's
' sloped surface area A3d. Volumes use the passed-in plan area Area1, while A3d is rebuilt from x,
' y and z.
Imports System.Data.OleDb
Imports alrevan.IFCItem
Imports Microsoft.VisualBasic
Imports System.Math
Partial Module eworks

    Public Sub triangle1(ByRef Area1, ByRef x1, ByRef y1, ByRef z1, ByRef h1, ByRef x2, ByRef y2, ByRef z2, ByRef h2, ByRef x3, ByRef y3, ByRef z3, ByRef h3, ByRef cut1, ByRef fil1, ByRef Afill, ByRef Acut, ByRef A3d)
        Dim xa(3) As Double, ya(3) As Double, l3 As Object, l2 As Object, l1 As Object

        ' Outputs start at zero, so all-zero heights skip the volume block and only A3d is set.
        cut1 = 0 : fil1 = 0 : Afill = 0 : Acut = 0
        If h1 <> 0 Or h2 <> 0 Or h3 <> 0 Then 'triangle1 non eccentric
            If h1 <= 0 And h2 <= 0 And h3 <= 0 Then         'only  cuts/ no fills
                ' Volume is mean depth times area: heights -1, -2 and -3 on Area1 6 give cut1 12.
                cut1 = Abs(h1 + h2 + h3) * Area1 / 3
                Acut = Area1
                Afill = 0
            ElseIf h1 >= 0 And h2 >= 0 And h3 >= 0 Then         'only fills / no cuts
                fil1 = (h1 + h2 + h3) * Area1 / 3
                Acut = 0
                Afill = Area1
            Else                                             'fills and cuts exist
                ' Each branch finds the lone vertex whose sign differs from the other two. It puts
                ' its height in l3 and its neighbours in l2 and l1, and takes zero-height points
                ' on its two edges.
                If (h1 * h2 < 0) And (h1 * h3 <= 0) Then     'crossing is on h1 to  h2 and  h1 to h3 sides
                    xa(1) = x1 : ya(1) = y1
                    xa(2) = inter(h1, x1, h2, x2, 0) : ya(2) = inter(h1, y1, h2, y2, 0)
                    xa(3) = inter(h1, x1, h3, x3, 0) : ya(3) = inter(h1, y1, h3, y3, 0)
                    l3 = h1 : l2 = h2 : l1 = h3
                ElseIf (h2 * h1 < 0) And (h2 * h3 < 0) Then 'crossing is on h1 to  h2 and h2 to h3 sides
                    xa(1) = x2 : ya(1) = y2
                    xa(2) = inter(h2, x2, h1, x1, 0) : ya(2) = inter(h2, y2, h1, y1, 0)
                    xa(3) = inter(h2, x2, h3, x3, 0) : ya(3) = inter(h2, y2, h3, y3, 0)
                    l3 = h2 : l2 = h1 : l1 = h3
                Else 'crossing is on h3 to  h1 and  h3 to h2 sides
                    xa(1) = x3 : ya(1) = y3
                    xa(2) = inter(h3, x3, h1, x1, 0) : ya(2) = inter(h3, y3, h1, y1, 0)
                    xa(3) = inter(h3, x3, h2, x2, 0) : ya(3) = inter(h3, y3, h2, y2, 0)
                    l3 = h3 : l2 = h1 : l1 = h2
                End If

                ' Shoelace plan area of the lone vertex's small triangle, whose pyramid volume is
                ' area times height over three.
                Afill = Abs((xa(1) * ya(2) - ya(1) * xa(2) + xa(2) * ya(3) - ya(2) * xa(3) + xa(3) * ya(1) - ya(3) * xa(1)) / 2)
                fil1 = Abs(l3) * Afill / 3
                Acut = Area1 - Afill
                ' The remainder has corner heights l2, l1, 0 and 0, so mean depth is their sum
                ' over four.
                cut1 = Abs(l2 + l1) * Acut / 4
                If l3 < 0 Then SWAP(cut1, fil1) : SWAP(Acut, Afill)
            End If
        End If
        Dim sa, sb, sc, s3 As Single
        ' Heron's formula on the 3D side lengths.
        sa = Sqrt((x1 - x2) ^ 2 + (y1 - y2) ^ 2 + (z1 - z2) ^ 2)
        sb = Sqrt((x2 - x3) ^ 2 + (y2 - y3) ^ 2 + (z2 - z3) ^ 2)
        sc = Sqrt((x3 - x1) ^ 2 + (y3 - y1) ^ 2 + (z3 - z1) ^ 2)
        s3 = (sa + sb + sc) / 2
        A3d = Sqrt(s3 * (s3 - sa) * (s3 - sb) * (s3 - sc))
    End Sub

End Module
