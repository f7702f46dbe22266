' Computes a rectangle of length LenFrame and width WidFrame, aligned with the line from (xst,
' yst) towards (Xfin, Yfin) and placed just beyond the ArrBorder2 points on whichever side of that
' line they reach furthest. Kivun reports the side chosen, and the four trans2 results go into the
' last four columns of FrameBor.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module ROADS
	
    Sub CreateFrameBorder(ByRef xst As Double, ByRef yst As Double, ByRef Xfin As Double, ByRef Yfin As Double, ByRef max As Short, ByRef FrameBor(,) As Double, ByRef ArrBorder2(,) As Double, ByRef St1 As Short, ByRef st2 As Short, ByRef LenFrame As Single, ByRef WidFrame As Single, ByRef Kivun As Short, ByRef CenterPlus As Single, ByRef NoBorderFlag As Boolean)
        Dim degAngle As Single
        Dim k As Short
        Dim X0, X1, y0, y1 As Double
        Dim xnew As Double
        Dim ynew As Double
        Dim YMAX As Single
        Dim ymin As Single
        Dim hmax_h, hmin_h As Single
        Dim Ko As Single
        Dim ua, ub As Single


        ' ReDim Preserve can only change the last bound, so FrameBor must already have a first
        ' bound of 2, and max must be at least 3 for the writes below.
        ReDim Preserve FrameBor(2, max)
        degAngle = alfa(xst, yst, Xfin, Yfin)
        YMAX = -10000000000.0 : ymin = 10000000000.0
        For k = St1 * 2 + 1 To st2 * 2 'sagol akhron
            If k Mod 2 <> 0 Then
                ' Ko is the point's signed offset across the line through (xst, yst) at degAngle;
                ' even rows are shifted by CenterPlus before being measured.
                Ko = (ArrBorder2(k, 2) - yst) * Math.Cos(degAngle) - (ArrBorder2(k, 1) - xst) * Math.Sin(degAngle)
            Else
                Ko = (ArrBorder2(k, 2) - yst + CenterPlus) * Math.Cos(degAngle) - (ArrBorder2(k, 1) - xst) * Math.Sin(degAngle)
            End If
            If Ko > YMAX Then
                YMAX = Ko
            End If
            If Ko < ymin Then
                ymin = Ko
            End If
        Next k
        hmax_h = YMAX
        hmin_h = ymin
        ymin = 10000000000.0
        YMAX = -10000000000.0
        ' This second pass repeats the scan without CenterPlus. These unshifted extremes set the
        ' frame edge, while the first pass only picks the side.
        For k = St1 * 2 + 1 To st2 * 2 'sagol akhron
            Ko = (ArrBorder2(k, 2) - yst) * Math.Cos(degAngle) - (ArrBorder2(k, 1) - xst) * Math.Sin(degAngle)
            If Ko > YMAX Then
                YMAX = Ko
            End If
            If Ko < ymin Then
                ymin = Ko
            End If
        Next k
        ' For example, extremes of 1 and -5 pick the negative side, so ymin of -5 becomes -7 and a
        ' WidFrame of 10 makes YMAX 3.
        If Math.Abs(hmax_h) < Math.Abs(hmin_h) Then
            If NoBorderFlag Then
                ymin = ymin - 2
            Else
                ymin = ymin - 2
            End If
            YMAX = WidFrame + ymin
            Kivun = 1
        Else
            If NoBorderFlag Then
                YMAX = YMAX + 2
            Else
                YMAX = YMAX + 2
            End If
            ymin = YMAX - WidFrame
            Kivun = 2
        End If
        trans2(xst, yst, 0, ymin, degAngle, X0, y0)
        trans2(xst, yst, 0, YMAX, degAngle, X1, y1)
        trans2(xst, yst, LenFrame, ymin, degAngle, xnew, ynew)
        FrameBor(1, max - 3) = X0
        FrameBor(2, max - 3) = y0
        FrameBor(1, max - 2) = X1
        FrameBor(2, max - 2) = y1
        FrameBor(1, max - 1) = xnew
        FrameBor(2, max - 1) = ynew
        trans2(xst, yst, LenFrame, YMAX, degAngle, xnew, ynew)
        FrameBor(1, max) = xnew
        FrameBor(2, max) = ynew
    End Sub
End Module
