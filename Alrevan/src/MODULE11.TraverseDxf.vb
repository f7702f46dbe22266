' Holds module-wide arrays and three routines, the largest of which, TraverseDxf, writes a
' traverse plot to Traverse.dxf. It reads points and lines through ReadForDxfTraverse and shortens
' lines longer than the configured maximum. It then shifts every coordinate so the minimum becomes
' 0,0 and divides by 1000. It writes a framed grid with labelled ticks, the lines with arrowheads,
' a symbol and name for each point and a north arrow. Ellipse2 draws the symbol for unknown points
' that have both axes set, and DoEventsSafetly lets the UI process messages with autosave
' suspended.
Option Strict Off
Option Explicit On
Imports log4net

Partial Module MODULE11
    
    ''' <summary>
    ''' In VB an upper bound of 3000 gives 3001 slots, indexed 0 to 3000, and the parallel arrays on
    ''' the next lines share that bound.
    ''' </summary>
    Public cil(3000) As Boolean
    Public protocol(3000) As String, isLayerOn(3000) As Short, layersScaleIndex(3000) As Short

    Public layersNamesGlobal(3000) As String
    Public AlreVanLayersNames(3000) As String
    Public globalLayersList As New Dictionary(Of String, GlobalStructures.GlobalLayers)
    Public pipelinesLayersList As New Dictionary(Of String, GlobalStructures.GlobalLayers)
    
    Public attachednumber(3000) As Short
    
    Public checker(70) As Short
    Public arcolor(3) As Integer
    
    Public zooms(10) As DXFINVB.LogRECT, waschanged(4) As Boolean
    Public ControlRecent(3) As XtremeCommandBars.CommandBarControl
    Public transarr(2500, 3) As String

    Public Scale_Gl(59) As Single
    Public Scale_Gl_Val(59) As Single
    Public LayersName As New Collection
    Public Rod_Lr As Short = 38
    Public locallayer(4) As GeneralParameters.contourslayertype
    Public Dlocallayer(4) As GeneralParameters.contourslayertype
    Public Elevv(4) As Short
    Public DElev(4) As Short
    
    ''' <summary>
    ''' Autosave is switched off in the stored parameters only for the duration of
    ''' Application.DoEvents, then restored, so events handled during the pump see autosave as
    ''' false. The function never assigns its return value, so callers get 0.
    ''' </summary>
    Public Function DoEventsSafetly() As Short
        Dim generalParameters As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(generalParameters)
        Dim currentAutosaveStatus As Boolean
        currentAutosaveStatus = generalParameters.autosave
        
        ' The parameters are written back only when autosave was on, so a call with autosave off
        ' does no writes.
        If generalParameters.autosave Then
            generalParameters.autosave = False
            GlobalParams.generalParam.writeparameters(generalParameters)
        End If
        System.Windows.Forms.Application.DoEvents()
        
        If currentAutosaveStatus Then
            generalParameters.autosave = True
            GlobalParams.generalParam.writeparameters(generalParameters)
        End If
    End Function
    
    ''' <summary>
    ''' Draws an elongated ellipse outline from two half-circle arcs of radius D2, whose centres lie
    ''' ±Dy from X,Y along the axis, joined by two straight lines. For example, d1 = 10 and D2 = 4
    ''' give Dy = 3.
    ''' </summary>
    Sub Ellipse2(ByRef l As String, ByRef X As Object, ByRef Y As Object, ByRef d1 As Object, ByRef D2 As Object, ByRef az As Object)
        Dim Dy As Object
        Dim dy2 As Double
        Dy = (d1 - D2) / 2
        ' first half
        Dim altstart As Double, altfin As Double, alt As Object
        Dim startnx As Double, startny As Double, finnx As Double, finny As Double, xst As Double, yst As Double
        Dim xfn As Double, yfn As Double
        Dim alt2 As Double
        ' Converts the azimuth az from degrees into a math angle measured from the X axis. For az
        ' = 0 this gives alt = pi/2, so the long axis runs along +Y.
        alt = 1.570796326795 - (az / 180) * 3.14159265359
        altstart = alt - 1.570796326795
        altfin = alt + 1.570796326795
        
        ' Centre of the first arc, offset +Dy from X,Y along alt. The arc spans from alt - pi/2 to
        ' alt + pi/2.
        RoadLayout.trans2a(X, Y, Dy, 0, alt, xst, yst)
        
        RoadCenterLine.arcSe(l, xst, yst, CDbl(D2), altstart, altfin, 0)
        
        
        ' The end points of the first arc are kept so they can be joined to the second arc.
        RoadLayout.trans2a(xst, yst, D2, 0, altstart, startnx, startny)
        RoadLayout.trans2a(xst, yst, D2, 0, altfin, finnx, finny)
        ' second half
        RoadLayout.trans2a(X, Y, -Dy, 0, alt, xst, yst)
        
        ' The second arc is centred -Dy along the axis, and its angles are given in the opposite
        ' order to the first.
        RoadCenterLine.arcSe(l, xst, yst, CDbl(D2), altfin, altstart, 0)
        
        RoadLayout.trans2a(xst, yst, D2, 0, altfin, xfn, yfn)
        ' dy2 and alt2 receive the X and Y of this arc end point, not a distance or an angle.
        RoadLayout.trans2a(xst, yst, D2, 0, altstart, dy2, alt2)
        'kava
        RoadLayout.kav1(l, startnx, startny, dy2, alt2, 0, 0)
        RoadLayout.kav1(l, finnx, finny, xfn, yfn, 0, 0)
    End Sub
    
    ''' <summary>
    ''' XminA and YminA are returned as the original minimum coordinates, so callers can map drawing
    ''' units back to source units. Yzoom caps the text size used for point names.
    ''' </summary>
    Public Sub TraverseDxf(ByRef XminA As Double, ByRef YminA As Double, Optional ByVal Yzoom As Single = 0)
        Dim i As Short, ii As Short, D As Object
        Dim pol As PolygonPoints
        Dim lin As PolygonLines
        Dim tot As Single
        Dim XmaxA As Double, YmaxA As Double, h As Single, alf As Object
        Dim ntot As Object
        Dim rat As Single
        Dim generl As GeneralParameters.Parameters
        
        On Error GoTo everror
        GlobalParams.generalParam.readparameters(generl)
        Dim mxdst As Single
        mxdst = generl.MaxDistance
        ' A MaxDistance of 0 in the parameters means no setting, and the default of 2000 source
        ' units is used.
        If mxdst = 0 Then mxdst = 2000

        ReadForDxfTraverse(pol, lin)

        Dim ll(lin.count) As Single, minl As Single, mdis As Single
        For i = 1 To lin.count
            mdis = geom.dist(lin.xst(i), lin.yst(i), lin.Xfn(i), lin.Yfn(i))
            ' For a line longer than mxdst, its end is pulled back to mxdst from the start. The
            ' point whose X equals the line's end X is moved there and retyped FarPoint, and only
            ' the first point with that X is changed.
            If mdis > mxdst Then
                For ii = 1 To pol.count
                    If pol.X(ii) = lin.Xfn(i) Then
                        pol.Types(ii) = "FarPoint"
                        geom.PointOnLine(D, lin.xst(i), lin.yst(i), lin.Xfn(i), lin.Yfn(i), mxdst, lin.Xfn(i), lin.Yfn(i))
                        pol.X(ii) = lin.Xfn(i)
                        pol.Y(ii) = lin.Yfn(i)
                        Exit For
                    End If
                Next ii
            End If
        Next i

        'find max min
        Dim xmax As Double
        xmax = -10000000000.0#
        Dim xmin As Double
        xmin = 10000000000.0#
        Dim ymax As Double
        ymax = -10000000000.0#
        Dim ymin As Double
        ymin = 10000000000.0#
        For i = 1 To pol.count
            If pol.X(i) < xmin Then xmin = pol.X(i)
            If pol.X(i) > xmax Then xmax = pol.X(i)
            If pol.Y(i) < ymin Then ymin = pol.Y(i)
            If pol.Y(i) > ymax Then ymax = pol.Y(i)
        Next i
        ' Coordinates become (value - min) / 1000, so the lower-left corner is 0,0. A point 2500
        ' units right of xmin ends at x = 2.5.
        For i = 1 To pol.count
            pol.X(i) = (pol.X(i) - xmin) / 1000
            pol.Y(i) = (pol.Y(i) - ymin) / 1000
        Next i
        ' minl starts at 1, so it records the shortest non-zero scaled line only when that line is
        ' shorter than 1. Otherwise it stays 1.
        minl = 1
        ReDim ll(lin.count)
        For i = 1 To lin.count
            lin.xst(i) = (lin.xst(i) - xmin) / 1000
            lin.yst(i) = (lin.yst(i) - ymin) / 1000
            lin.Xfn(i) = (lin.Xfn(i) - xmin) / 1000
            lin.Yfn(i) = (lin.Yfn(i) - ymin) / 1000
            ll(i) = geom.dist(lin.xst(i), lin.yst(i), lin.Xfn(i), lin.Yfn(i))
            If ll(i) > tot Then tot = ll(i)
            If ll(i) < minl And ll(i) <> 0 Then minl = ll(i)
        Next i
        ' translate to 0
        ' TRANSLATE ALL TO 0,0
        Dim t As String, tLeft As String, tRight As String
        h = xmax - xmin  ' the largest between the 2
        If ymax - ymin > h Then h = ymax - ymin
        Dim Yl As Single, Yhigh As Single, Ystep As Single
        ' h is measured in source units. For example, h = 850 picks a grid spacing of 50, h = 100
        ' picks 20 and h = 1500 picks 100.
        Select Case h
            Case Is <= 100
                Ystep = 20
            Case Is <= 1000
                Ystep = 50
            Case Else
                Ystep = 100
        End Select
        ' Yl, the height for point names, is the smaller of minl and Yzoom / 70. With the default
        ' Yzoom of 0 it ends as 0.
        Yl = minl
        If minl > Yzoom / 70 Then
            Yl = Yzoom / 70
        End If
        ' Yhigh, the frame and label unit, is h / 80000 unless that exceeds minl, in which case it
        ' is minl / 2. For example, h = 800 and minl = 0.05 give 0.01.
        If minl > (h / 80) / 1000 Then
            Yhigh = (h / 80) / 1000
        Else
            Yhigh = minl / 2
        End If
        XminA = xmin : YminA = ymin
        XmaxA = xmax : YmaxA = ymax
        xmax = (xmax - xmin) / 1000 'm
        ymax = (ymax - ymin) / 1000
        xmin = 0 : ymin = 0

        ' Channel 3 is closed first in case an earlier run left it open, then Traverse.dxf is
        ' opened for output in AppPath.
        FileClose(3)
        FileOpen(3, AppPath & "\Traverse.dxf", OpenMode.Output)

        ' Only an ENTITIES section is written, with no HEADER or TABLES.
        PrintLine(3, "0")
        PrintLine(3, "SECTION")
        PrintLine(3, "2")
        PrintLine(3, "ENTITIES")
        
        l = "Frame"
        ' The inner frame sits 10 Yhigh outside the data on the left, bottom and top and 20 Yhigh
        ' on the right. The outer frame adds 4 more on each side, and grid ticks run between the
        ' two frames.
        Qstart(l, 0)
        vertex(l, xmin - Yhigh * 10, ymin - Yhigh * 10, 0, 0)
        vertex(l, xmax + Yhigh * 20, ymin - Yhigh * 10, 0, 0)
        vertex(l, xmax + Yhigh * 20, ymax + Yhigh * 10, 0, 0)
        vertex(l, xmin - Yhigh * 10, ymax + Yhigh * 10, 0, 0)
        vertex(l, xmin - Yhigh * 10, ymin - Yhigh * 10, 0, 0)
        qend(l, 0)

        Qstart(l, 0)
        vertex(l, xmin - Yhigh * 14, ymin - Yhigh * 14, 0, 0)
        vertex(l, xmax + Yhigh * 24, ymin - Yhigh * 14, 0, 0)
        vertex(l, xmax + Yhigh * 24, ymax + Yhigh * 14, 0, 0)
        vertex(l, xmin - Yhigh * 14, ymax + Yhigh * 14, 0, 0)
        vertex(l, xmin - Yhigh * 14, ymin - Yhigh * 14, 0, 0)
        qend(l, 0)

        ' Revision 06-09-2000: Added the int() function to truncate decimals out of ymin
        rat = Yhigh / 4
        Dim gridX As Object, gridY As Object
        Dim xsy As Double, ysx As Double
        ' The first grid value is the multiple of Ystep nearest XminA, and the upper limit adds
        ' Ystep / 2 so the multiple just past XmaxA is included.
        For gridX = Int(XminA / Ystep + 0.5) * Ystep To XmaxA + Ystep / 2 Step Ystep
            xsy = (gridX - XminA) / 1000
            ysx = ymin - 10.7 * Yhigh
            If gridX > 0 Then
                ' A label is split into its last three characters and the rest, each padded with
                ' zeros to three. If ns1 returns "12345", the two parts are "012" and "345". Text
                ' is given an empty string, and the PrintLine that follows supplies the label.
                t = ns1(Int(CDbl(gridX)))
                tRight = Right(t, 3)
                tLeft = Left(t, Len(t) - Len(tRight))
                While Len(tLeft) < 3
                    tLeft = "0" & tLeft
                End While
                While Len(tRight) < 3
                    tRight = "0" & tRight
                End While
                ' X labels are rotated -90 degrees. Labels appear only for values above 0, but the
                ' tick below is drawn for every value.
                Text(l, xsy + rat, ysx, Yhigh, -90, 0, 0, "")
                PrintLine(3, tLeft)
                Text(l, xsy - rat - Yhigh, ysx, Yhigh, -90, 0, 0, "")
                PrintLine(3, tRight)
            End If
            kav(l, xsy, -Yhigh * 14, xsy, -Yhigh * 10, 0)
            ysx = ymax + 13.3 * Yhigh
            If gridX > 0 Then
                t = ns1(Int(CDbl(gridX)))
                tRight = Right(t, 3)
                tLeft = Left(t, Len(t) - Len(tRight))
                While Len(tLeft) < 3
                    tLeft = "0" & tLeft
                End While
                While Len(tRight) < 3
                    tRight = "0" & tRight
                End While
                Text(l, xsy + rat, ysx, Yhigh, -90, 0, 0, "")
                PrintLine(3, tLeft)
                Text(l, xsy - rat - Yhigh, ysx, Yhigh, -90, 0, 0, "")
                PrintLine(3, tRight)
            End If
            kav(l, xsy, ymax + Yhigh * 14, xsy, ymax + Yhigh * 10, 0)
        Next gridX

        ' Revision 06-09-2000: Added the int() function to truncate decimals out of ymin
        For gridY = Int(YminA / Ystep + 0.5) * Ystep To YmaxA + Ystep / 2 Step Ystep
            xsy = -13.3 * Yhigh
            ysx = (gridY - YminA) / 1000
            If gridY > 0 Then
                t = ns1(Int(CDbl(gridY)))
                tRight = Right(t, 3)
                tLeft = Left(t, Len(t) - Len(tRight))
                While Len(tLeft) < 3
                    tLeft = "0" & tLeft
                End While
                While Len(tRight) < 3
                    tRight = "0" & tRight
                End While
                Text(l, xsy, ysx + rat, Yhigh, 0, 0, 0, "")
                PrintLine(3, tLeft)
                Text(l, xsy, ysx - rat - Yhigh, Yhigh, 0, 0, 0, "")
                PrintLine(3, tRight)
            End If
            kav(l, -Yhigh * 14, ysx, xmin - Yhigh * 10, ysx, 0)
            xsy = xmax + 20.7 * Yhigh
            If gridY > 0 Then
                t = ns1(Int(CDbl(gridY)))
                tRight = Right(t, 3)
                tLeft = Left(t, Len(t) - Len(tRight))
                While Len(tLeft) < 3
                    tLeft = "0" & tLeft
                End While
                While Len(tRight) < 3
                    tRight = "0" & tRight
                End While
                Text(l, xsy, ysx + rat, Yhigh, 0, 0, 0, "")
                PrintLine(3, tLeft)
                Text(l, xsy, ysx - rat - Yhigh, Yhigh, 0, 0, 0, "")
                PrintLine(3, tRight)
            End If
            kav(l, xmax + Yhigh * 24, ysx, xmax + Yhigh * 20, ysx, 0)
        Next gridY

        l = "lines"
        For i = 1 To lin.count
            kav(l, lin.xst(i), lin.yst(i), lin.Xfn(i), lin.Yfn(i), 0)
        Next i

        'put arrows
        Dim xx As Double, YY As Double
        rat = Yhigh
        For i = 1 To lin.count
            ' alf points from the line end back to its start. The two strokes form an arrowhead at
            ' the end point, starting 0.1 Yhigh back from it and reaching 1.3 Yhigh back, spread
            ' ±Yhigh / 4 sideways.
            alf = geom.alfa(lin.Xfn(i), lin.Yfn(i), lin.xst(i), lin.yst(i))

            trans2a(lin.Xfn(i), lin.Yfn(i), 0.1 * rat, 0, alf, xsy, ysx)

            trans2a(lin.Xfn(i), lin.Yfn(i), 1.3 * rat, rat / 4, alf, xx, YY)
            kav(l, xsy, ysx, xx, YY, 0)
            trans2a(lin.Xfn(i), lin.Yfn(i), 1.3 * rat, -rat / 4, alf, xx, YY)
            kav(l, xsy, ysx, xx, YY, 0)
        Next i

        ' From here on, point symbols use the name text height Yl instead of the frame unit.
        Yhigh = Yl
        Dim rat2 As Single
        ' rat2 scales ellipses so that the first non-zero A, starting at index 0, is drawn Yhigh
        ' long. If every A is 0, rat2 stays 0.
        For i = 0 To pol.count
            If pol.A(i) <> 0 Then
                rat2 = 1 / pol.A(i)
                Exit For
            End If
        Next i

        For i = 1 To pol.count
            ' Known points get a triangle of side Yhigh centred on the point. Unknown points get a
            ' circle when either axis is 0, otherwise an ellipse. Any other type, including
            ' FarPoint, gets only its name on the FarPoint layer.
            If UCase(pol.Types(i)) = "KNOWN" Then
                l = "Pknown"
                kav(l, pol.X(i), pol.Y(i) + Yhigh / 2, pol.X(i) - Yhigh / 2, pol.Y(i) - Yhigh / 2, 0)
                kav(l, pol.X(i) - Yhigh / 2, pol.Y(i) - Yhigh / 2, pol.X(i) + Yhigh / 2, pol.Y(i) - Yhigh / 2, 0)
                kav(l, pol.X(i) + Yhigh / 2, pol.Y(i) - Yhigh / 2, pol.X(i), pol.Y(i) + Yhigh / 2, 0)

            ElseIf UCase(pol.Types(i)) = "UNKNOWN" Then
                l = "Punknown"
                If pol.A(i) = 0 Or pol.B(i) = 0 Then
                    DXFDrawCircle(l, pol.X(i), pol.Y(i), pol.h(i), Yhigh / 2, 3, 0)
                Else
                    Ellipse2(l, pol.X(i), pol.Y(i), pol.A(i) * Yhigh * rat2, pol.B(i) * Yhigh * rat2, pol.az(i))
                End If
            Else
                l = "FarPoint"
            End If
            ' The name is shifted left by its length times Yl and down by 2 Yl, and it carries the
            ' point's h as a Text argument.
            xsy = pol.X(i) - Len(pol.Names(i)) * Yl
            ysx = pol.Y(i) - Yl * 2
            Text(l, xsy, ysx, Yl, 0, pol.h(i), 0, "")
            PrintLine(3, pol.Names(i))

        Next i

        l = "north"
        ' The north arrow shaft rises 5 Yhigh from mid-height, 4 Yhigh right of the data. Its
        ' solid head is 2 Yhigh wide and 2 Yhigh tall.
        ysx = ymax / 2 + 5 * Yhigh
        xsy = xmax + 4 * Yhigh
        Qstart2(l, Yhigh / 3, 0, 0, 0)
        vertex(l, xsy, ymax / 2, 0, 0)
        vertex(l, xsy, ysx, 0, 0)
        qend(l, 0)
        DXFDrawSolidLine(l, xsy - Yhigh, ysx, xsy + Yhigh, ysx, xsy, ysx + 2 * Yhigh, xsy, ysx + 2 * Yhigh)

        ' This is the group code 0 that must precede ENDSEC.
        PrintLine(3, "0")

        PrintLine(3, "ENDSEC")
        PrintLine(3, "0")
        PrintLine(3, "EOF")
        FileClose(3)
        Exit Sub
' Any runtime error closes channel 3, leaving a partial Traverse.dxf, and shows the error text.
' XminA and YminA may already have been set by then.
everror:
        ntot = 0
        FileClose(3)
        MsgBox(Err.Description)
    End Sub
End Module
