' Adds elevation labels to contour polylines stored as DXF code/value line pairs in per-layer
' files named project & ".l" & number. addcontoursheight builds a grid of vertical break segments
' over the working extents and passes each contour layer file to AddBreakToLine. AddBreakToLine
' copies that file through a temporary file, cutting a gap wherever a polyline crosses a break
' segment; Break writes the aligned TEXT for that gap to file slot 1 (the .l501 or .l502 label
' file) and splits the polyline in slot 3. Addheights instead labels the crossings of one user
' line, reading segments through readuntilentities and readnextline, while Addheights2 breaks
' contours at a picked line. The routines share VB file numbers 1, 2 and 3 and the module fields
' fsmooth and ang, so slot 1 must be open on the label file before any label is written.
' ReorderFileHeight afterwards moves each TEXT entity into the contour file of its layer.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Math

Module AddH

    ''' <summary>
    ''' Set by Break to 180 when the label must be turned half a turn, otherwise to 180/PI (about
    ''' 57.3); only the comparison with 180 in Break reads it.
    ''' </summary>
    Private ang As Single
    ''' <summary>
    ''' Copy of the smooth argument of the last addcontoursheight call; LineLine4 reads it, so
    ''' Addheights2 runs with whatever value the previous addcontoursheight call left (0 before any
    ''' call).
    ''' </summary>
    Private fsmooth As Short

    ''' <summary>
    ''' Splits and labels every contour layer of the current group (statussender) along a grid of
    ''' vertical lines; returns True when the whole pass ran and False after any runtime error.
    ''' Layers whose elevation flag is 1 go through AddBreakToLine with Pick 0, the others through
    ''' Convert3DPolyTo2D.
    ''' </summary>
    Public Function addcontoursheight(ByRef smooth As Short) As Boolean

        On Error GoTo ErrorHandler
        Dim param As GeneralParameters.Parameters
        generalParam.readparameters(param)

        fsmooth = smooth

        Dim errore As Boolean
        Dim extm As LogRECT
        Dim p As Integer

        ' With a14 set, the working extents are the box lx..rx by ly..ry grown by a fifth of its
        ' size on each side, e.g. lx=0, rx=100 gives left -20 and right 120; otherwise the full
        ' drawing extents are used.
        If a14 = True Then
            Dim Epsilonx, Epsilony As Single
            Epsilonx = (rx - lx) / 5
            Epsilony = (ry - ly) / 5
            extm.left_Renamed = lx - Epsilonx
            extm.right_Renamed = rx + Epsilonx
            extm.Top = ry + Epsilony
            extm.bottom = ly - Epsilony
        Else
            extm = EXTENTS_MAX
        End If

        printstatus(convertstring("Adding heights...", param.lang), -1)

        Dim m As Integer

        Dim Scl() As Single
        Dim t1() As mybreak
        Dim stopbar() As Short

        ' stopbar holds one flag per contour layer (0 to 4); a 1 means that layer gets labels.
        If statussender = LayersName.Item("Topocontours0") Then
            ArrayCopy(param.Televations, stopbar)
        Else
            ArrayCopy(param.Delevations, stopbar)
        End If

        ' Progress updates are skipped whenever the bar already reads 55.
        If Not My.Forms.ew.ProgressBar.Value = 55 Then My.Forms.ew.ProgressBar.Value = 32

        Dim i As Short = 0

        If Not My.Forms.ew.ProgressBar.Value = 55 Then My.Forms.ew.ProgressBar.Value = 35

        If p = 0 Then p = 1

        ReDim Preserve Scl(p - 1)

        Dim interval As Single

        ' When dosntload returns False the interval is read from the Tcontours form; otherwise
        ' param.tci is used for both contour groups.
        If Not dosntload("Tcountours") Then

            interval = CSng(Tcontours.intervals.Text)

        Else

            Select Case statussender
                Case LayersName.Item("Topocontours0") : interval = param.tci
                Case LayersName.Item("Designcontours0")
                    interval = param.tci
            End Select

        End If

        Dim deltaax As Single
        Dim deltaBreak As Single
        deltaax = extm.right_Renamed - extm.left_Renamed
        ' Default grid spacing is a tenth of the extents width in whole units, never below 40;
        ' e.g. width 1000 gives 100, so 11 x positions and 22 endpoints, indices 0 to 21 of t1.
        deltaBreak = Int(deltaax / (10))


        If param.DistanceReshet = 0 Then

            If deltaBreak < 40 Then deltaBreak = 40
            ' The last element of t1 is where AddBreakToLine stores each break point it finds.
            ReDim t1(22)

        Else

            ' A fixed spacing from DistanceReshet replaces the default.
            deltaBreak = param.DistanceReshet

            ' The warning appears for an interval of at most 1 when the grid would exceed 50
            ' columns and 40 rows; e.g. a 6000 by 5000 area at spacing 100 gives 60 by 50 and
            ' warns.
            If statussender = LayersName("Topocontours0") And PortVal(interval) <= 1 Or statussender = LayersName("Designcontours0") And PortVal(interval) <= 1 Then

                If ((extm.right_Renamed - extm.left_Renamed) / deltaBreak) > 50 And ((extm.Top - extm.bottom) / deltaBreak) > 40 Then
                    MsgBox(convertstring("According to the current size of project", param.lang) + " " + convertstring("and display intervals,", param.lang) + vbCr + convertstring("create contours will need a lot of system's resources", param.lang) + vbCr + convertstring("and therefore might take a long time.", param.lang), MsgBoxStyle.Exclamation, convertstring("Warning!", param.lang))
                End If

            End If


            ' Two endpoints per column plus two extra; e.g. width 1000 at spacing 100 sizes t1 to
            ' upper bound 22, leaving index 22 free for the break point.
            ReDim t1((Int(deltaax / deltaBreak) * 2 + 2))

            deltaBreak = param.DistanceReshet

        End If

        Dim A2 As Single

        ' Each column becomes one segment from bottom to top at x = A2, stored as entries i and
        ' i+1; AddBreakToLine reads t1 in these pairs.
        For A2 = extm.left_Renamed To extm.right_Renamed Step deltaBreak
            t1(i).X = A2
            t1(i).Y = extm.bottom
            t1(i + 1).X = A2
            t1(i + 1).Y = extm.Top
            i = i + 2
        Next
        ' Slot 1 is closed so that AddBreakToLine can open it on the label file in append mode.
        FileClose(1)

        If Not My.Forms.ew.ProgressBar.Value = 55 Then
            My.Forms.ew.ProgressBar.Value = 36
            percent = 36
        End If
        ' The label file of this group (.l501 for topographic, .l502 otherwise) is deleted and
        ' recreated by Dxftable, so each run starts its labels afresh.
        If statussender = LayersName.Item("Topocontours0") Then
            If Dir(project & ".l501") <> "" Then Kill(project & ".l501")
            Dxftable(501)
        Else
            If Dir(project & ".l502") <> "" Then Kill(project & ".l502")
            Dxftable(502)
        End If
        ' The five layer files of the group are numbered statussender to statussender+4.
        For m = 0 To 4

            Dim file1 As String = project & ".l" & Trim(Str(statussender + m))
            ' file2 is the bare extension; AddBreakToLine and Convert3DPolyTo2D prefix project
            ' themselves.
            Dim file2 As String = ".l" & Trim(Str(statussender + m))

            If Dir(file1) <> "" Then
                ' For layer numbers 11 and 26 the file is first probed by reading up to 50 fields
                ' from slot 2 and closed again; both branches then pass zero coordinates and Pick
                ' 0, so only the t1 grid decides where lines are broken.
                If statussender + m = 11 Or statussender + m = 26 Then
                    FileClose(2)
                    FileOpen(2, file1, OpenMode.Input)

                    Dim v As Short = 0
                    Do While v <= 49 And Not EOF(2)
                        Input(2, file1)
                        v = v + 1
                    Loop

                    If EOF(2) Then file1 = "POLYLINE"
                    FileClose(2)

                    If stopbar(m) = 1 Then
                        Dim x11 As Single = 0, y11 As Single = 0, x22 As Single = 0, y22 As Single = 0
                        Dim Pick As Short = 0
                        AddBreakToLine(file2, t1, x11, y11, x22, y22, Pick)
                    Else
                        Convert3DPolyTo2D(file2)
                    End If

                Else

                    If stopbar(m) = 1 Then

                        Dim x11 As Single = 0, y11 As Single = 0, x22 As Single = 0, y22 As Single = 0
                        Dim Pick As Short = 0
                        AddBreakToLine(file2, t1, x22, y22, x11, y11, Pick)
                    Else
                        Convert3DPolyTo2D(file2)
                    End If
                End If

            End If

            ' Progress runs from 36 to 40 only for the topographic group.
            If statussender = LayersName.Item("Topocontours0") Then
                My.Forms.ew.ProgressBar.Value = 36 + m
                percent = 36 + m
            End If

        Next m

        ' Reached only when every step ran without error; the handler below then just clears the
        ' status line.
        errore = True

ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox(("AddCountoursHeight() :") & (Err.Description), MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxSetForeground)
            ' The function then ends after the message and returns False.
            Err.Clear()
        End If
        printstatus("", -1)
        Return errore
    End Function
    ''' <summary>
    ''' Writes a DXF TEXT entity as code/value lines to file slot 1, which the caller must have
    ''' open: layer (8), insertion point (10, 20) with h as its Z (30), text height d (40), rotation
    ''' A in degrees (50), the string (1) and the text style (7). Addheights passes the rounded
    ''' elevation as h.
    ''' </summary>
    Public Sub AddHeightlabel(ByRef X As Single, ByRef Y As Single, ByRef h As Single, ByRef d As Single, ByRef A As Single, ByRef hprintout As String, ByRef Layer As String, ByRef style As String)
        PrintLine(1, "0")
        PrintLine(1, "TEXT")
        PrintLine(1, "8")
        PrintLine(1, Layer)
        PrintLine(1, "10")
        PrintLine(1, X)
        PrintLine(1, "20")
        PrintLine(1, Y)
        PrintLine(1, "30")
        PrintLine(1, h)
        PrintLine(1, "40")
        PrintLine(1, d)
        PrintLine(1, "50")
        PrintLine(1, A)
        PrintLine(1, "1")
        PrintLine(1, hprintout)
        PrintLine(1, "7")
        PrintLine(1, style)
    End Sub
    ''' <summary>
    ''' Same TEXT entity as AddHeightlabel plus a second alignment point (11, 21, 31) and
    ''' justification codes 72 = 1 (centre) and 73 = 2 (middle), so the text is placed centred on
    ''' x2, y2; Break passes the break point there, centring the label in the gap it cuts.
    ''' </summary>
    Public Sub AddHeightlabel1(ByRef X As Double, ByRef Y As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef h As Single, ByRef d As Single, ByRef A As Single, ByRef hprintout As String, ByRef Layer As String, ByRef style As String)
        PrintLine(1, "0")
        PrintLine(1, "TEXT")
        PrintLine(1, "8")
        PrintLine(1, Layer)
        PrintLine(1, "10")
        PrintLine(1, X)
        PrintLine(1, "20")
        PrintLine(1, Y)
        PrintLine(1, "30")
        PrintLine(1, h)

        ' aligned
        PrintLine(1, "11")
        PrintLine(1, x2)
        PrintLine(1, "21")
        PrintLine(1, y2)
        PrintLine(1, "31")
        PrintLine(1, h)

        PrintLine(1, "40")
        PrintLine(1, d)
        PrintLine(1, "50")
        PrintLine(1, A)
        PrintLine(1, "1")
        PrintLine(1, hprintout)
        PrintLine(1, "7")
        PrintLine(1, style)

        PrintLine(1, "73")
        PrintLine(1, "2") 'center text
        PrintLine(1, "72")
        PrintLine(1, "1") 'center text
    End Sub

    ''' <summary>
    ''' Labels the elevations of contour segments crossed by the line x1,y1 to x2,y2 and returns
    ''' True once done, False when cancelled with Escape or after any error other than 53. With many
    ''' set, autoelevations picks the layers; otherwise a layer is read only if the open CAD
    ''' document has it unfrozen. Labels go to layer statussender+nx11+1; when any were written and
    ''' many is False, that file is imported into the CAD document and its layer locked.
    ''' </summary>
    Public Function Addheights(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single, ByVal many As Boolean, ByVal barracks As Short, ByVal nformat As Short, ByVal Scales As Short, ByRef autoelevations() As Short) As Boolean


        On Error GoTo ErrorHandler

        Dim param As GeneralParameters.Parameters
        generalParam.readparameters(param)

        printstatus(convertstring("Adding heights...", param.lang), 11)

        Dim hprintout As String, layer1 As String, label As String
        Dim access As Boolean
        Dim nextline, nextline1 As Boolean
        Dim i As Integer
        Dim found As Boolean
        Dim nx11 As Short
        Dim c1 As Integer
        Dim minx1, miny1, maxb1, minx As Single, miny As Single, mina As Single
        Dim Scl As Single, maxy2, minx2, maxb2 As Single
        Dim maxy7, minx7 As Single
        Dim maxb1a, miny1a As Single
        Dim mina3, minx3 As Single
        Dim nz2, maxx3, minx5, miny6 As Single
        Dim crossX, crossY As Double
        Dim xpan(2) As Double
        Dim mins, maxs As Single
        Dim textheight As Single
        Dim getOutput As String
        Dim acadlayers As Object

        Dim layerNames(3000) As String

        Dim found1 As Boolean

        ' Contour groups read five layers (0 to 4) and put labels in the layer right after them;
        ' other groups read layers 0 and 1.
        If (statussender = LayersName.Item("Topocontours0") Or statussender = LayersName.Item("Designcontours0")) Then
            nx11 = 4
        Else
            nx11 = 1
        End If

        ' Bounding box of the user line, used to keep only crossings that lie on it.
        minx1 = System.Math.Min(x1, x2)
        maxb1 = System.Math.Max(x1, x2)
        miny1 = System.Math.Min(y1, y2)
        maxy2 = System.Math.Max(y1, y2)

        hprintout = ".l" & Trim(Str(statussender + nx11 + 1))
        FileClose(1)

        ' Dxftable creates the label file with its header when it is missing.
        If Dir(project & hprintout) = "" Then Dxftable(statussender + nx11 + 1)

        FileOpen(1, project & hprintout, OpenMode.Append)
' The error handler reopens the label file and returns here after error 53 (file not found).
nextentity:
        layer1 = "LAYER" & Trim(Str(statussender + nx11 + 1))

        InNum = 2

        Dim RAD2DEG As Double = 180.0# / PI
        ' A Scales index below 1 lets scale_check choose the scale from the drawing extents;
        ' otherwise scale_c maps the index.
        If Scales < 1 Then
            Scl = scale_check((EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed), (EXTENTS_MAX.Top - EXTENTS_MAX.bottom))
        Else
            Scl = scale_c(Scales)
        End If

        ' Labels are 0.004 of the scale high; e.g. Scl 500 gives text 2 units high.
        textheight = Scl * 0.004

        For c1 = 0 To nx11

            access = False
            If many Then
                If autoelevations(c1) = 1 Then access = True
            Else

                ' Looking up a layer the document lacks raises an error; Resume Next lets it pass,
                ' and the layer counts only when no error was raised and it is not frozen.
                On Error Resume Next
                Err.Clear()
                Dim layer As Object = acadapp.ActiveDocument.Layers.Item(layersNamesGlobal(statussender + c1))
                Dim freeze As Boolean = layer.freeze
                If ErrorToString(Err.Number) = "" Then
                    If freeze = False Then
                        access = True
                    End If
                End If
                On Error GoTo ErrorHandler

            End If

            If access Then
                If Dir(project & ".l" & Trim(Str(statussender + c1))) <> "" Then

                    FileClose(2)

                    FileOpen(2, project & ".l" & Trim(Str(statussender + c1)), OpenMode.Input)

                    ' Positions slot 2 just after the ENTITIES section header.
                    nextline1 = readuntilentities(2)


                    Do While Not EOF(2)

                        ' Pressing Escape closes both files and leaves with False; labels already
                        ' appended to slot 1 stay in the file.
                        If GetAsyncKeyState(System.Windows.Forms.Keys.Escape) < 0 Then
                            printstatus("<Cancel>", 0)
                            FileClose(2)
                            FileClose(1)
                            Exit Function
                        End If


                        ' After a POLYLINE the next segment runs from the previous end point to
                        ' the next vertex; at SEQEND readnextline moves on to the next LINE or
                        ' POLYLINE. Here minx5, miny6 hold the segment start and maxy7, minx7 its
                        ' end, with nz2 the elevation.
                        If nextline Then
                            minx5 = maxy7
                            miny6 = minx7
                            If Read_next_vertex(2, maxy7, minx7, nz2) = "SEQEND" Then
                                nextline1 = readnextline(minx5, miny6, maxy7, minx7, nz2, 2, nextline)
                            End If
                        Else
                            nextline1 = readnextline(minx5, miny6, maxy7, minx7, nz2, 2, nextline)

                        End If

                        If nextline1 Then

                            ' mins..maxs and maxb1a..miny1a are the segment's x and y ranges.
                            mins = System.Math.Min(minx5, maxy7)
                            maxs = System.Math.Max(minx5, maxy7)
                            maxb1a = System.Math.Min(miny6, minx7)
                            miny1a = System.Math.Max(miny6, minx7)
                            ' A crossing counts when LineLine leaves found False and crossX,
                            ' crossY lie inside both the segment's box and the user line's box.
                            LineLine(found, x1, y1, x2, y2, minx5, miny6, maxy7, minx7, crossX, crossY)
                            minx = crossX
                            miny = crossY
                            access = False

                            If Not found Then

                                If minx >= mins And minx <= maxs Then
                                    If miny >= maxb1a And miny <= miny1a Then
                                        If minx >= minx1 And minx <= maxb1 Then
                                            If miny >= miny1 And miny <= maxy2 Then

                                                access = True
                                                found1 = True

                                            End If
                                        End If
                                    End If
                                End If

                            End If

                            If access Then

                                ' Rounds to two decimals, half up: nz2 = 123.456 gives 12345.6,
                                ' plus 0.5 is 12346.1, Int gives 12346, so 123.46.
                                mina = nz2 * 100

                                mina = Int(mina + 5.0E-01)

                                mina = mina / 100

                                ' nformat 1 forces two decimals (123.4 prints as 123.40);
                                ' otherwise Str drops trailing zeros and LTrim removes its leading
                                ' sign space.
                                If nformat = 1 Then
                                    getOutput = Format(mina, "0.00")

                                Else
                                    getOutput = LTrim(Str(mina))

                                End If

                                ' barracks 1 wraps the label in square brackets.
                                If barracks = 1 Then
                                    label = "[" & getOutput & "]"
                                Else
                                    label = getOutput
                                End If

                                maxx3 = (minx5 - maxy7)
                                minx3 = (miny6 - minx7)

                                ' Angle of the segment; adding 1e-10 avoids division by zero on
                                ' vertical segments, which come out near +/-90 degrees.
                                mina3 = CSng(Math.Atan(minx3 / (maxx3 + (10 ^ -10))))

                                If maxx3 < 0 Then
                                    minx2 = minx5
                                    maxb2 = miny6
                                Else
                                    minx2 = maxy7
                                    maxb2 = minx7

                                End If

                                ' Shifts the label 0.001 of the scale perpendicular to the
                                ' segment; e.g. at Scl 500 a horizontal segment's label moves 0.5
                                ' units straight up.
                                minx = CSng(minx - 0.001 * Scl * (Math.Sin(mina3)))
                                miny = CSng(miny + 0.001 * Scl * (Math.Cos(mina3)))

                                Dim A As Single
                                A = CSng(mina3 * RAD2DEG)

                                ' The label goes to layer1 with the rounded elevation as Z; i
                                ' counts the labels written.
                                AddHeightlabel(minx, miny, mina, textheight, A, label, layer1, layerNames(CInt(Trim(Str(statussender + c1)))))


                                i = i + 1


                            End If
                        End If
                    Loop
                    FileClose(2)
                End If
            End If
        Next c1

        FileClose(1)

        ' Only a single-line run with at least one label imports the result; an empty name from
        ' Prepare_Dxf1Layer or a failed import leaves with False.
        If i > 0 And Not many Then


            Dim tslot As Short = statussender + nx11 + 1
            Dim hprintout1 As String = project & ".l" & Trim(Str(tslot))
            Dim hprintout2 As String = Prepare_Dxf1Layer(tslot, hprintout1)

            If hprintout2 = "" Then GoTo exitloop

            AcadImport(hprintout2, xpan, 1)
            If Err.Number <> 0 Then GoTo exitloop

            ' A short pause, then the layer is marked on and locked in the CAD document, with
            ' errors there ignored.
            Sleep(100)
            isLayerOn(tslot) = 1

            On Error Resume Next

            acadlayers = acadapp.ActiveDocument.Layers
            Dim layeraux As Object = acadlayers.Item(layersNamesGlobal(tslot))
            layeraux.Lock = True

            On Error GoTo ErrorHandler

        End If

        Addheights = True

exitloop:
        printstatus("", 0)
        Exit Function

ErrorHandler:
        ' Error 53 means the label file was missing: it is created, reopened for append and
        ' processing restarts at nextentity; any other error returns False with the default
        ' cursor.
        Select Case Err.Number

            Case 53
                Dxftable(statussender + nx11 + 1)
                FileClose(1)
                FileOpen(1, project & hprintout, OpenMode.Append)
                Resume nextentity

        End Select


        Cursor.Current = Cursors.Default
    End Function

    ''' <summary>
    ''' Breaks and labels the contours of each used layer whose elevation flag is 1 where they cross
    ''' the line x1,y1 to x2,y2, through AddBreakToLine with Pick 1; t1 element 0 receives the break
    ''' point found. Any error ends the sub quietly.
    ''' </summary>
    Sub Addheights2(ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        Dim arrelevations() As Short
        Dim t1(1) As mybreak
        Dim pick As Short
        Dim extension1 As String, extension2 As String
        Dim i As Short
        Dim totaltscales As Short = 0

        On Error GoTo nocontours

        pick = 1

        t1(0).X = 0
        t1(0).Y = 0

        Dim param As GeneralParameters.Parameters
        generalParam.readparameters(param)


        Dim c As GeneralParameters.contourslayertype()
        If statussender = LayersName.Item("Topocontours0") Then
            ArrayCopy(param.Televations, arrelevations)
            ArrayCopy(param.Tcla, c)
        Else
            ArrayCopy(param.Delevations, arrelevations)
            ArrayCopy(param.Dcla, c)
        End If


        For i = 0 To 4


            ' Layers marked Unused = 1 in the contour layer table are skipped, as are layers
            ' without a file.
            If c(i).Unused <> 1 Then

                extension1 = project & ".l" & Trim(Str(statussender + i))
                extension2 = ".l" & Trim(Str(statussender + i))

                If Dir(extension1) <> "" Then

                    If arrelevations(i) = 1 Then
                        totaltscales = totaltscales + 1


                        ' The group's label file is created on first need so AddBreakToLine can
                        ' append to it.
                        If statussender = LayersName.Item("Topocontours0") And Dir(project & ".l501") = "" Then
                            Dxftable(501)
                        ElseIf statussender = LayersName.Item("Designcontours0") And Dir(project & ".l502") = "" Then
                            Dxftable(502)
                        End If

                        AddBreakToLine(extension2, t1, x1, y1, x2, y2, pick)

                    Else

                    End If

                End If

            End If

        Next i

        Exit Sub
nocontours:

    End Sub

    ''' <summary>
    ''' Reads from slot the next LINE or POLYLINE entity and returns True with its first segment:
    ''' start x1a, y1a, end x2a, y2a, and h1a from the start's code 30. Values are stored in ot by
    ''' group code, so a code above 500 raises an error that returns False. For a POLYLINE it sets
    ''' isPolyLineReaded, so Addheights fetches the following vertices with Read_next_vertex.
    ''' </summary>
    Public Function readnextline(ByRef x1a As Single, ByRef y1a As Single, ByRef x2a As Single, ByRef y2a As Single, ByRef h1a As Single, ByVal slot As Short, ByRef isPolyLineReaded As Boolean) As Boolean

        On Error GoTo exitloop
        Dim ot(500) As String
        Dim pointdef As Boolean
        Dim c, k As String
        isPolyLineReaded = False
        Do While Not EOF(slot) And pointdef = False
            ' Pairs are read until a code 0 line is followed by LINE or POLYLINE; other entities
            ' are skipped.
            Do While (PortVal(c) <> "0" Or (k <> "LINE" And k <> "POLYLINE")) And Not EOF(slot)
                c = LineInput(slot)
                k = LineInput(slot)
            Loop
            If Not EOF(slot) Then
                If k = "LINE" Then
                    ' A LINE is read up to its code 31 pair, after which codes 10/20/30 and 11/21
                    ' hold both ends.
                    Do While Not EOF(slot) And Not PortVal(c) = 31
                        c = LineInput(slot)
                        k = LineInput(slot)
                        ot(PortVal(c)) = k
                    Loop
                    x1a = CSng(PortVal(ot(10)))
                    y1a = CSng(PortVal(ot(20)))
                    h1a = CSng(PortVal(ot(30)))
                    x2a = CSng(PortVal(ot(11)))
                    y2a = CSng(PortVal(ot(21)))
                    pointdef = True
                Else
                    isPolyLineReaded = True
                    ' Single lines are skipped until one reads VERTEX, then pairs up to code 70 or
                    ' 32 fill the first vertex.
                    Do While Not EOF(slot) And c <> "VERTEX"
                        c = LineInput(slot)
                    Loop
                    Do While Not EOF(slot) And (PortVal(c) <> 70 And PortVal(c) <> 32)
                        c = LineInput(slot)
                        k = LineInput(slot)
                        ot(PortVal(c)) = k
                    Loop
                    x1a = CSng(PortVal(ot(10)))
                    y1a = CSng(PortVal(ot(20)))
                    h1a = CSng(PortVal(ot(30)))
                    ' The second vertex is read the same way; its 10 and 20 overwrite the first
                    ' vertex's entries in ot.
                    Do While Not EOF(slot)
                        c = LineInput(slot)
                        k = LineInput(slot)
                        ot(PortVal(c)) = k
                        If PortVal(c) = 70 Or PortVal(c) = 32 Then Exit Do
                    Loop
                    x2a = CSng(PortVal(ot(10)))
                    y2a = CSng(PortVal(ot(20)))
                    pointdef = True
                End If
            End If
        Loop
        readnextline = pointdef
        Exit Function
exitloop:
        readnextline = False
    End Function

    ''' <summary>
    ''' Reads code/value pairs until a 0 SECTION pair is followed by 2 ENTITIES and returns True
    ''' with the file positioned after that header; at end of file without it the result is False.
    ''' </summary>
    Public Function readuntilentities(ByVal slot As Short) As Boolean
        Dim c, k As String
        Dim found As Object
        Do While Not EOF(slot) And Not found
            c = LineInput(slot)
            k = LineInput(slot)
            If PortVal(c) = 0 And k = "SECTION" Then
                c = LineInput(slot)
                k = LineInput(slot)
                If PortVal(c) = 2 And k = "ENTITIES" Then
                    readuntilentities = True
                    found = True
                End If
            End If
        Loop
    End Function

    ''' <summary>
    ''' Rewrites the contour file project &amp; ext through project.tmp, cutting a labelled gap into
    ''' each polyline segment that crosses a break line, then copies the temporary file over the
    ''' original. With Pick other than 1, pbreak holds break segments as pairs (0-1, 2-3, ...) and
    ''' its last element receives each break point; with Pick 1 the line nx1, ny1 to nx2, ny2 is
    ''' used and the point goes to pbreak(0). Vertices wait in package, a ring of 34 rows of four
    ''' code/value pairs (layer, x, y, next entity), so that those too close to a break can be
    ''' dropped before being written.
    ''' </summary>
    Private Sub AddBreakToLine(ByRef ext As String, ByRef pbreak() As mybreak, Optional ByRef nx1 As Single = 0, Optional ByRef ny1 As Single = 0, Optional ByRef nx2 As Single = 0, Optional ByRef ny2 As Single = 0, Optional ByRef Pick As Short = 0)
        On Error GoTo ErrorHandler

        Dim g1, ext1, g6 As String
        Dim OuterLoop As Short
        Dim b, BreakFactor, a1, CurrentIndex, Count As Short
        Dim ewb, packvertex, J, pick2, sltmx As Short
        Dim i As Short
        Dim F1 As Short
        Dim changed, newpoli As Boolean
        Dim hre As Single
        Dim dist1, dist2 As Single
        Dim eventsCount As Integer
        Dim package(,) As String
        Dim layer2 As String
        Dim ButtonNumbers As Short
        ' ButtonNumbers is the last ring index: rows 0 to 33.
        ButtonNumbers = 33
        ReDim package(ButtonNumbers, 7)
        Dim newVertexTextHeight, newPickVertexTextHeight As Single
        Dim OutPointX, OutPointY As Double
        Dim l1(3000) As String

        Dim param As GeneralParameters.Parameters
        generalParam.readparameters(param)
        OuterLoop = -1
        hre = 0
        Count = 0
        CurrentIndex = 0
        b = 0
        a1 = 0
        newpoli = False
        changed = False

        Dim cscale As Single

        ' A vertex record is 4 code/value pairs when Pick is 1 and 6 otherwise; pick2 is the last
        ' i of the loop that reads one record.
        If Pick = 1 Then
            pick2 = 7
        Else
            pick2 = 11
        End If

        If statussender = LayersName.Item("Topocontours0") Then
            cscale = layersScaleIndex(LayersName("Topocontours0"))
        Else
            cscale = layersScaleIndex(LayersName("Designcontours0"))
        End If

        Dim Scl As Single
        ' A layer scale index below 1 lets scale_check choose the scale from the drawing extents.
        If cscale < 1 Then
            Scl = scale_check((EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed), (EXTENTS_MAX.Top - EXTENTS_MAX.bottom))
        Else
            Scl = scale_c(CShort(cscale))
        End If

        ' With BestElevation 1, a break must lie 0.01 of the scale from both segment ends (when
        ' fsmooth is not 1) and vertices within that distance of the break are dropped; otherwise
        ' the end rule shrinks to 0.00001 of the scale while the drop distance stays 0.01. E.g.
        ' Scl 1000 gives 10 units.
        If param.BestElevation = 1 Then
            newVertexTextHeight = Scl * 0.01
            newPickVertexTextHeight = newVertexTextHeight
        Else
            newVertexTextHeight = Scl * 0.00001
            newPickVertexTextHeight = Scl * 0.01
        End If


        ' The layer number is the last two characters of ext, or the last one when those are not
        ' numeric; e.g. .l23 gives 23 and .l5 gives 5.
        layer2 = Right(ext, 2)
        If Not IsNumeric(layer2) Then
            layer2 = Right(ext, 1)
        End If

        g1 = project & ext
        ext1 = project & ".tmp"


        If Dir(g1) <> "" Then


            ' Slot 1 stays open on the group's label file while Break appends TEXT entities to it.
            If statussender = LayersName.Item("Topocontours0") Then
                FileOpen(1, project & ".l501", OpenMode.Append)
            Else
                FileOpen(1, project & ".l502", OpenMode.Append)
            End If

            FileClose(2)
            FileOpen(2, g1, OpenMode.Input)
            FileClose(3)
            FileOpen(3, ext1, OpenMode.Output)


            g6 = ""

            ' Everything up to the first POLYLINE is copied unchanged.
            Do While Not EOF(2) And g6 <> "POLYLINE"
                g1 = LineInput(2)
                g6 = LineInput(2)
                PrintLine(3, g1)
                PrintLine(3, g6)
            Loop

            ' The polyline header is skipped up to its first VERTEX; its code 30 gives the
            ' elevation hre, and changed makes the loop rewrite the header before the first
            ' vertex.
            Do While Not EOF(2) And g6 <> "VERTEX"
                g1 = LineInput(2)
                g6 = LineInput(2)
                If g1 = "30" Then
                    hre = CSng(PortVal(g6))
                End If
                changed = True
            Loop

            Do While Not EOF(2)
                packvertex = 0


                ' Every 5000 records DoEventsSafetly is called and the counter restarts at 1.
                eventsCount = eventsCount + 1
                If eventsCount Mod 5000 = 0 Then
                    DoEventsSafetly()
                    eventsCount = 1
                End If


                ' Reads one record: code 30 updates hre, code 70 is dropped, and the first four
                ' other pairs fill the current row; reaching a TEXT entity means the contours are
                ' over and jumps to exit_loop.
                For i = 0 To pick2 Step 2
                    g1 = LineInput(2)
                    g6 = LineInput(2)
                    If g6 = "TEXT" Then GoTo exit_loop
                    If g1 = "30" Then
                        hre = CSng(PortVal(g6))
                    Else
                        If g1 = "70" Then
                        Else
                            If packvertex < 8 Then
                                package(CurrentIndex, packvertex) = g1
                                package(CurrentIndex, packvertex + 1) = g6
                                packvertex = packvertex + 2
                            End If
                        End If
                    End If
                Next i

                ' Rewrites the skipped polyline header as layer, 66 = 1 and the elevation, then
                ' the VERTEX marker; each PrintLine here emits two lines through the embedded CR
                ' LF.
                If changed Then

                    PrintLine(3, "8" + Chr(13) + Chr(10) + "LAYER" & layer2)
                    PrintLine(3, "66" + Chr(13) + Chr(10) + "1")
                    PrintLine(3, "30" + Chr(13) + Chr(10) & CStr((hre)))
                    PrintLine(3, "0" + Chr(13) + Chr(10) + "VERTEX")
                    changed = False

                End If

                ' A row whose x slot holds POLYLINE means the record just read began a new
                ' polyline: the ring is flushed oldest first (CurrentIndex+1 to OuterLoop, then 0
                ' to CurrentIndex), the header elevation is read and written, and the ring
                ' restarts.
                If CStr(package(CurrentIndex, 3)) = "POLYLINE" Then
                    If OuterLoop = -1 Then
                        OuterLoop = CurrentIndex
                    Else
                        OuterLoop = ButtonNumbers
                    End If
                    For i = CurrentIndex + 1 To OuterLoop
                        For J = 0 To 7
                            PrintLine(3, package(i, J))
                        Next J
                    Next i
                    For i = 0 To CurrentIndex
                        For J = 0 To 7
                            PrintLine(3, package(i, J))
                        Next J
                    Next i

                    ' With Pick not 1 the next record is read into the current row, which then
                    ' moves to row 0; with Pick 1 one pair supplies code 30 and one more pair is
                    ' consumed after the VERTEX marker.
                    If Pick <> 1 Then

                        packvertex = 0

                        For i = 0 To pick2 Step 2
                            g1 = LineInput(2)
                            g6 = LineInput(2)
                            If g1 = "30" Then
                                hre = CSng(PortVal(g6))
                            Else
                                If g1 = "70" Then
                                Else
                                    If packvertex < 8 Then
                                        package(CurrentIndex, packvertex) = g1
                                        package(CurrentIndex, packvertex + 1) = g6
                                        packvertex = packvertex + 2
                                    End If
                                End If
                            End If
                        Next i

                    End If

                    If Pick = 1 Then
                        g1 = LineInput(2)
                        g6 = LineInput(2)


                        If g1 = "30" Then
                            hre = CSng(PortVal(g6))
                        End If

                    End If

                    PrintLine(3, "30" + Chr(13) + Chr(10) & CStr((hre)))
                    PrintLine(3, "0" + Chr(13) + Chr(10) + "VERTEX")

                    If Pick = 1 Then
                        g1 = LineInput(2)
                        g6 = LineInput(2)
                    End If

                    ' Pick 1 restarts the ring empty at -1; otherwise row 0 holds the record just
                    ' read.
                    If Pick = 1 Then
                        CurrentIndex = -1
                        BreakFactor = -1
                        OuterLoop = -1
                        b = -1
                        a1 = 0
                        F1 = 0

                    Else

                        For i = 0 To 7
                            package(0, i) = package(CurrentIndex, i)
                        Next i

                        CurrentIndex = 0
                        BreakFactor = -1
                        OuterLoop = -1

                        b = 0
                        a1 = 0
                        F1 = 0

                    End If


                    ' newpoli tells Break that the polyline has just begun.
                    newpoli = True

                End If


                ' Tests the segment from the previous row (BreakFactor) to the current row
                ' (CurrentIndex) once at least two rows of the polyline are buffered and both x
                ' values are numeric; after a break the loop repeats on the remaining piece, so
                ' one segment can be broken several times.
                Do While True

                    b = b + 1


                    If b >= 2 Then


                        If IsNumeric(package(BreakFactor, 3)) And IsNumeric(package(CurrentIndex, 3)) Then

                            If Pick <> 1 Then
                                ' Each break segment is pbreak(Count) to pbreak(Count+1); the last
                                ' element is never a start point and receives the break point.
                                sltmx = UBound(pbreak)
                                For Count = 0 To sltmx Step 2

                                    If Count < sltmx Then

                                        Dim AR(7) As Double
                                        AR(0) = package(BreakFactor, 3)
                                        AR(1) = package(BreakFactor, 5)
                                        AR(2) = package(CurrentIndex, 3)
                                        AR(3) = package(CurrentIndex, 5)
                                        AR(4) = pbreak(Count).X
                                        AR(5) = pbreak(Count).Y
                                        AR(6) = pbreak(Count + 1).X
                                        AR(7) = pbreak(Count + 1).Y

                                        ' F1 becomes 1 when the crossing lies on both segments
                                        ' and, unless fsmooth is 1, at least newVertexTextHeight
                                        ' from each end of the contour segment; dist1 is its
                                        ' distance from the previous vertex, which PointOnLine
                                        ' turns back into coordinates.
                                        LineLine4(AR(0), AR(1), AR(2), AR(3), AR(4), AR(5), AR(6), AR(7), dist1, dist2, F1, newVertexTextHeight)

                                    End If
                                    If F1 = 1 Then
                                        PointOnLine(F1, CDbl(package(BreakFactor, 3)), CDbl(package(BreakFactor, 5)), CDbl(package(CurrentIndex, 3)), CDbl(package(CurrentIndex, 5)), dist1, OutPointX, OutPointY)
                                        Count = sltmx
                                        pbreak(Count).X = OutPointX
                                        pbreak(Count).Y = OutPointY
                                        Exit For
                                    End If
                                Next Count

                            Else

                                LineLine4(CDbl(package(BreakFactor, 3)), CDbl(package(BreakFactor, 5)), CDbl(package(CurrentIndex, 3)), CDbl(package(CurrentIndex, 5)), nx1, ny1, nx2, ny2, dist1, dist2, F1, newVertexTextHeight)

                                If F1 = 1 Then
                                    PointOnLine(F1, CDbl(package(BreakFactor, 3)), CDbl(package(BreakFactor, 5)), CDbl(package(CurrentIndex, 3)), CDbl(package(CurrentIndex, 5)), dist1, OutPointX, OutPointY)
                                    Count = 0
                                    pbreak(Count).X = OutPointX
                                    pbreak(Count).Y = OutPointY
                                End If

                            End If

                            ' Buffered rows are written oldest first, except those within
                            ' newPickVertexTextHeight of the break point, so no vertex sits inside
                            ' the label gap.
                            If F1 = 1 Then

                                If OuterLoop = -1 Then
                                    OuterLoop = CurrentIndex
                                Else
                                    OuterLoop = ButtonNumbers
                                End If
                                For i = CurrentIndex + 1 To OuterLoop
                                    If (dist(package(i, 3), package(i, 5), pbreak(Count).X, pbreak(Count).Y) > newPickVertexTextHeight) Then
                                        For J = 0 To 7
                                            PrintLine(3, package(i, J))
                                        Next J
                                    End If
                                Next i
                                For i = 0 To CurrentIndex - 1
                                    If (dist(package(i, 3), package(i, 5), pbreak(Count).X, pbreak(Count).Y) > newPickVertexTextHeight) Then
                                        For J = 0 To 7
                                            PrintLine(3, package(i, J))
                                        Next J
                                        newpoli = False
                                    End If
                                Next i

                                ' Following input records are skipped while they stay within that
                                ' distance of the break, stopping at SEQEND or a new POLYLINE.
                                Do While dist(package(CurrentIndex, 3), package(CurrentIndex, 5), pbreak(Count).X, pbreak(Count).Y) < newPickVertexTextHeight
                                    If package(CurrentIndex, 7) = "SEQEND" Then Exit Do

                                    packvertex = 0

                                    For i = 0 To pick2 Step 2
                                        g1 = LineInput(2)
                                        g6 = LineInput(2)
                                        If g1 = "30" Then
                                            hre = CSng(PortVal(g6))
                                        Else
                                            If g1 = "70" Then
                                            Else
                                                If packvertex < 8 Then
                                                    package(CurrentIndex, packvertex) = g1
                                                    package(CurrentIndex, packvertex + 1) = g6
                                                    packvertex = packvertex + 2
                                                End If
                                            End If
                                        End If
                                    Next i

                                    If package(CurrentIndex, 3) = "POLYLINE" Then Exit Do

                                Loop

                            End If

                            If F1 = 1 Then

                                ' Break writes the label and ends the polyline at the gap start;
                                ' row 0 then holds the gap end and row 1 the current vertex, and
                                ' with b = 1 the loop tests the segment from gap end to vertex
                                ' next.
                                Break(pbreak(Count).X, pbreak(Count).Y, package, BreakFactor, CurrentIndex, hre, ext, newpoli, l1(layer2))
                                ' At SEQEND the polyline is finished: the loop ends and row 0 and
                                ' the current row are written.
                                If package(CurrentIndex, 7) <> "SEQEND" Then
                                    If CurrentIndex = 0 Then
                                        CurrentIndex = 1
                                    End If
                                    For i = 0 To 7
                                        package(1, i) = package(CurrentIndex, i)
                                    Next i
                                    newpoli = True
                                    CurrentIndex = 1
                                    BreakFactor = 0
                                    OuterLoop = -1
                                    b = 1
                                    a1 = 0
                                    F1 = 0
                                Else
                                    Exit Do
                                End If

                            Else
                                GoTo exit_do
                            End If

                        Else
                            GoTo exit_do
                        End If

                    Else
                        GoTo exit_do_a
                    End If

                Loop

                ' Reached only through the SEQEND exit after a break; writes the gap end and the
                ' SEQEND row, then resets the ring.
                For i = 0 To 7
                    PrintLine(3, package(0, i))
                Next i

                For i = 0 To 7
                    PrintLine(3, package(CurrentIndex, i))
                Next i

                CurrentIndex = -1
                BreakFactor = -1
                OuterLoop = -1
                b = 0
                a1 = 0
                F1 = 0
exit_do:
exit_do_a:

                ' Advances the ring: once CurrentIndex reaches 33 the index wraps and a1 is set,
                ' and from then on the row about to be reused (ewb) is written first, so the ring
                ' acts as a 34-row delay line; e.g. at CurrentIndex 33, ewb is 0 and row 0 is
                ' written before index 0 is reused.
                If CurrentIndex >= ButtonNumbers Then
                    OuterLoop = 0
                    a1 = 1
                    ewb = (ButtonNumbers - CurrentIndex)
                    CurrentIndex = -1
                Else
                    If CurrentIndex = BreakFactor Then
                        ewb = CurrentIndex + 2
                    Else
                        ewb = CurrentIndex + 1
                    End If
                End If


                If a1 = 1 Then

                    For i = 0 To 7
                        PrintLine(3, package(ewb, i))
                    Next i
                    b = 1
                    newpoli = False
                End If

                ' BreakFactor trails CurrentIndex by one, also across the wrap, where row 33
                ' precedes row 0.
                CurrentIndex = CurrentIndex + 1
                If CurrentIndex = 1 Then
                    BreakFactor = 0
                Else
                    BreakFactor = BreakFactor + 1
                End If

            Loop


            FileClose(2)
            FileClose(3)

        End If

        ' Replaces the contour file with the rewritten copy.
        FileCopy(project & ".tmp", project & ext)
        Kill(project & ".tmp")

        FileClose(1)

        Exit Sub
' End of the contours (TEXT found or input exhausted): the ring is flushed oldest first, then the
' section and file are closed with ENDSEC and EOF.
exit_loop:

        If OuterLoop = -1 Then
            OuterLoop = CurrentIndex
        Else
            OuterLoop = ButtonNumbers
        End If
        For i = CurrentIndex + 1 To OuterLoop
            For J = 0 To 7
                PrintLine(3, package(i, J))
            Next J
        Next i
        For i = 0 To CurrentIndex - 1
            For J = 0 To 7
                PrintLine(3, package(i, J))
            Next J
        Next i

        ' The trailing layer line uses ext without its first two characters, e.g. .l23 gives
        ' LAYER23.
        PrintLine(3, "8" + Chr(13) + Chr(10) + "LAYER" & Mid(ext, 3, Len(ext) - 2))

        PrintLine(3, "0" + Chr(13) + Chr(10) + "ENDSEC")
        PrintLine(3, "0" + Chr(13) + Chr(10) + "EOF")

        FileClose(2)
        FileClose(3)
        FileClose(1)

        FileCopy(project & ".tmp", project & ext)
        Kill(project & ".tmp")

        Exit Sub

ErrorHandler:
        ' Subscript and type-mismatch errors (9 and 13) resume at the next statement; any other
        ' error ends the sub without replacing the contour file.
        If Err.Number = 9 Then
            Resume Next
        End If
        ' Error 62 (input past end of file; Mono's runtime numbers it 5) marks the last buffered row
        ' as SEQEND and closes the file through exit_loop.
        If Err.Number = 62 Or TypeOf Err.GetException() Is IO.EndOfStreamException Then
            If package(BreakFactor, 7) <> "SEQEND" Then
                package(BreakFactor, 7) = "SEQEND"
            End If
            GoTo exit_loop
        End If
        If Err.Number = 13 Then
            Resume Next
        End If

    End Sub

    ''' <summary>
    ''' Cuts a gap centred on the break point X, Y into the segment from row s to row i of arrtemp,
    ''' writes its elevation label to slot 1, and writes to slot 3 the end of the current polyline
    ''' and the header of a new one. The gap is as long as the label, DeltaX being half its length
    ''' along the segment. h is the contour elevation; scale, bracket and decimal settings come from
    ''' the topographic or design parameters.
    ''' </summary>
    Private Sub Break(ByRef X As Double, ByRef Y As Double, ByRef arrtemp(,) As String, ByRef s As Short, ByRef i As Short, ByRef h As Object, ByRef ext As String, ByRef newpoli As Boolean, ByRef style As String)
        On Error GoTo ErrorHandler

        Dim param As GeneralParameters.Parameters
        generalParam.readparameters(param)

        Dim A1, Scl As Single
        Dim DeltaY, Myx As Single
        Dim DeltaX As Single
        Dim Layer As String
        Dim n As Short
        Dim topoPrice As Single
        Dim powohide As Single
        Dim validElevations As Short
        Dim validDes As Short
        Dim height1, height2 As Single

        Dim layerscaleIndex1 As Single

        If statussender = LayersName.Item("Topocontours0") Then
            layerscaleIndex1 = layersScaleIndex(LayersName("Topocontours0"))
            validElevations = param.tcb
            validDes = param.Tnf
        Else
            layerscaleIndex1 = layersScaleIndex(LayersName("Designcontours0"))
            validElevations = param.dcb
            validDes = param.Dnf
        End If

        If layerscaleIndex1 < 1 Then
            Scl = scale_check((EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed), (EXTENTS_MAX.Top - EXTENTS_MAX.bottom))
        Else
            Scl = scale_c(CShort(layerscaleIndex1))
        End If

        ' Text height is 0.004 of the scale; e.g. Scl 1000 gives 4.
        DeltaY = CSng(Scl * 4.0E-03)
        ' Same half-up rounding to two decimals as in Addheights.
        Myx = h * 100

        Myx = Int(Myx + 5.0E-01)

        Myx = Myx / 100

        Dim getOutput, hprintout As String

        If validDes = 1 Then
            getOutput = Format(Myx, "0.00")
        Else
            getOutput = LTrim(Str(Myx))
        End If

        If validElevations = 1 Then
            hprintout = "[" & getOutput & "]"
        Else
            hprintout = getOutput
        End If

        ' Half gap: for 8 characters such as [123.46], Scl*((8-3)*0.0022+0.004) = Scl*0.015, i.e.
        ' 15 at Scl 1000; up to 3 characters use Scl*0.0055.
        Dim length1 As Short = Len(hprintout)
        If length1 > 3 Then
            DeltaX = CSng(Scl * ((length1 - 3) * 2.2E-03 + 4.0E-03))
        Else
            DeltaX = CSng(Scl * 5.5E-03)
        End If

        Layer = Right(ext, 2)
        If Not IsNumeric(Layer) Then
            Layer = Right(ext, 1)
        End If

        Dim X1 As Double
        Dim Y1 As Double
        Dim x2 As Double
        Dim y2 As Double

        X1 = PortVal(arrtemp(s, 3))
        Y1 = PortVal(arrtemp(s, 5))
        x2 = PortVal(arrtemp(i, 3))
        y2 = PortVal(arrtemp(i, 5))

        Dim zminx As Double = x2 - X1
        Dim zminy As Double = y2 - Y1

        ' With no direction there is nothing to cut and nothing is written.
        If zminx = 0 And zminy = 0 Then
            ' same verices, for some reason
            Exit Sub
        End If

        ' Offsets along the unit direction of the segment; e.g. direction (3, 4) of length 5 with
        ' DeltaX 15 gives 9 and 12, so the gap runs from X-9, Y-12 to X+9, Y+12.
        Dim DeltaX2 = zminx * (1 * DeltaX / Math.Sqrt((zminy * zminy) + (zminx * zminx)))
        Dim DeltaY2 = zminy * (1 * DeltaX / Math.Sqrt((zminy * zminy) + (zminx * zminx)))
        X1 = X - DeltaX2
        Y1 = Y - DeltaY2
        x2 = X + DeltaX2
        y2 = Y + DeltaY2

        ' Segment angle; adding PI when it is below -45 degrees keeps A1 between -45 and 135
        ' degrees.
        A1 = CSng(Math.Atan(zminy / (zminx + (10 ^ -10))))
        If A1 < -(PI / 4) Then A1 = CSng(A1 + PI)
        Dim powoLayer As String

        powoLayer = "LAYER" & Layer

        ' Heights are sampled on both sides of the break, offset by di, dj perpendicular to the
        ' segment; a -5000 from Heights_finder means no value and the contour's own h is used.
        Heights_finder(CDbl(X + di * Math.Cos(A1 - PI / 2)), CDbl(Y + dj * Math.Sin(A1 - PI / 2)), topoPrice, powohide, 0)
        If statussender = LayersName.Item("Topocontours0") Then
            If topoPrice = -5000 Then
                height1 = h
            Else
                height1 = topoPrice
            End If
        Else
            If powohide = -5000 Then
                height1 = h
            Else
                height1 = powohide
            End If
        End If

        Heights_finder(CDbl(X - di * Math.Cos(A1 - PI / 2)), CDbl(Y - dj * Math.Sin(A1 - PI / 2)), topoPrice, powohide, 0)
        If statussender = LayersName.Item("Topocontours0") Then
            If topoPrice = -5000 Then
                height2 = h
            Else
                height2 = topoPrice
            End If
        Else
            If powohide = -5000 Then
                height2 = h
            Else
                height2 = powohide
            End If
        End If

        ' When the first side is not lower, ang is 180 and the label turns a further 180 degrees
        ' (a 30 degree segment gives 210); otherwise ang holds 180/PI and the segment angle is
        ' used as is.
        If height1 < height2 Then
            ang = CSng(180 / PI)
        Else
            ang = CSng(180)
        End If


        Dim angle As Single

        If ang = 180 Then
            angle = CSng(A1 * 180 / PI + ang)
        Else
            angle = CSng(A1 * 180 / PI)
        End If

        ' The label's Z is the numeric value of getOutput, i.e. the rounded elevation without
        ' brackets.
        AddHeightlabel1(X1, Y1, X, Y, CSng(getOutput), DeltaY, angle, hprintout, powoLayer, style)

        ' The current piece ends at the gap start X1, Y1 (written twice when newpoli is set) with
        ' SEQEND, and a new POLYLINE with elevation h opens after the gap.
        If newpoli Then
            PrintLine(3, "8" + Chr(13) + Chr(10) + "LAYER" & Layer)
            PrintLine(3, "10" + Chr(13) + Chr(10) & CStr((X1)))
            PrintLine(3, "20" + Chr(13) + Chr(10) & CStr((Y1)))
            PrintLine(3, "0" + Chr(13) + Chr(10) + "VERTEX")
        End If

        PrintLine(3, "8" + Chr(13) + Chr(10) + "LAYER" & Layer)
        PrintLine(3, "10" + Chr(13) + Chr(10) & CStr((X1)))
        PrintLine(3, "20" + Chr(13) + Chr(10) & CStr((Y1)))
        PrintLine(3, "0" + Chr(13) + Chr(10) + "SEQEND")


        PrintLine(3, "8" + Chr(13) + Chr(10) + "LAYER" & Layer)
        PrintLine(3, "0" + Chr(13) + Chr(10) + "POLYLINE")
        PrintLine(3, "8" + Chr(13) + Chr(10) + "LAYER" & Layer)
        PrintLine(3, "66" + Chr(13) & Chr(10) & "1")
        PrintLine(3, "30" + Chr(13) + Chr(10) & h)
        PrintLine(3, "0" + Chr(13) + Chr(10) + "VERTEX")

        ' Prepares arrtemp for the caller: a vertex in row 0 is kept by copying it to row 1, and
        ' unless row i starts a new polyline, row 0 becomes the gap end x2, y2, the first vertex
        ' of the new piece.
        If i = 0 Then
            For n = 0 To 7
                arrtemp(1, n) = arrtemp(i, n)
            Next n
        End If
        If CStr(arrtemp(i, 3)) <> "POLYLINE" Then
            arrtemp(0, 0) = "8"
            arrtemp(0, 1) = "LAYER" & Layer
            arrtemp(0, 2) = "10"
            arrtemp(0, 3) = CStr((x2))
            arrtemp(0, 4) = "20"
            arrtemp(0, 5) = CStr((y2))
            arrtemp(0, 6) = "0"
            arrtemp(0, 7) = "VERTEX"
        End If


        Exit Sub
' Any error ends Break without further output.
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Rewrites the file project &amp; fileExtension in memory so each polyline keeps its elevation
    ''' only in its header: code 30 pairs and code 70 pairs valued 8 or 32 are dropped, and the
    ''' header is rebuilt as layer, 66 = 1, 30 = elevation and VERTEX. Any exception leaves the file
    ''' untouched, because the write is the last step.
    ''' </summary>
    Public Sub Convert3DPolyTo2D(ByVal fileExtension As String)
        Dim elevation As Single
        Dim newpoli As Boolean
        Try

            Dim layer2 As String
            layer2 = Right(fileExtension, 2)
            If Not IsNumeric(layer2) Then
                layer2 = Right(fileExtension, 1)
            End If
            Dim g1 As String = project & fileExtension
            Dim ext1 As String = project & ".tmp"

            Dim tmpString As List(Of String) = New List(Of String)

            Dim i As Integer = 0
            If Dir(g1) <> "" Then

                Dim g2() As String = File.ReadAllLines(g1)
                Dim c(0, 7) As String
                ' Lines come in code/value pairs: g2(i) is a code and g2(i+1) its value.
                While Not i >= g2.Length - 1

                    While Not i >= g2.Length - 1 AndAlso Not g2(i + 1) = "POLYLINE"
                        ' And binds tighter than Or, so a pair is dropped when it is 70 with value
                        ' 8 or 32, or when it is any 30 pair.
                        If g2(i) = "70" And (g2(i + 1) = "8" Or g2(i + 1) = "32") Or g2(i) = "30" Then

                        Else
                            tmpString.Add((g2(i)))
                            tmpString.Add((g2(i + 1)))
                        End If
                        i += 2
                    End While

                    If i < g2.Length - 1 AndAlso g2(i + 1) = "POLYLINE" Then
                        tmpString.Add((g2(i)))
                        tmpString.Add((g2(i + 1)))
                        i += 2
                    End If
                    ' Header pairs after POLYLINE are skipped; a code 30 sets elevation and
                    ' newpoli asks for the header to be rewritten.
                    While Not i >= g2.Length - 1 AndAlso g2(i + 1) <> ("VERTEX")
                        If g2(i) = ("30") Then
                            elevation = CStr(g2(i + 1))
                        End If
                        newpoli = True
                        i += 2
                    End While
                    If i > g2.Length - 1 Then
                        Exit While
                    End If
                    Dim j As Short = 0
                    Dim readfiles As Short = 0
                    ' The first vertex is taken as the six pairs after the VERTEX marker, minus
                    ' its 30 and 70; e.g. 8, 10, 20, 30, 70 and 0 leave four pairs in c.
                    Do
                        i += 2
                        If g2(i) = ("30") Then
                            elevation = CStr(g2(i + 1))
                        ElseIf g2(i) = ("70") Then

                        Else
                            c(0, j) = g2(i)
                            c(0, j + 1) = g2(i + 1)
                            j += 2
                        End If
                        readfiles += 2
                    Loop Until readfiles > 11

                    ' The rebuilt header is followed by the first vertex's pairs; the remaining
                    ' vertices flow through the copy loop above.
                    If newpoli Then
                        tmpString.Add(("8"))
                        tmpString.Add(("LAYER" + layer2))
                        tmpString.Add(("66"))
                        tmpString.Add(("1"))
                        tmpString.Add(("30"))
                        tmpString.Add((elevation))
                        tmpString.Add(("0"))
                        tmpString.Add(("VERTEX"))
                        For k As Short = 0 To 7
                            tmpString.Add(c(0, k))
                        Next
                        i += 2
                        newpoli = False
                    End If

                End While

                File.WriteAllLines(g1, tmpString)
            End If
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' A point in drawing units; arrays of it hold break segments as consecutive endpoint pairs,
    ''' and AddBreakToLine writes the found break point into one element.
    ''' </summary>
    Public Structure mybreak
        Dim X As Double
        Dim Y As Double
    End Structure

    ''' <summary>
    ''' Sets FOUND to 1 when segment a-b meets segment c-d, with dist1 and dist2 the distances of
    ''' the crossing from a and from c. LineLine3 gives the crossing of the two lines (non-zero i
    ''' means none); the point counts as on a segment when its two part lengths sum to the segment
    ''' length within 0.1 for a-b and 0.2 for c-d. E.g. a=(0,0), b=(10,0), crossing (4, 0.5): 4.031
    ''' + 6.021 = 10.052, off by 0.052, so accepted. Any runtime error leaves FOUND at 0.
    ''' </summary>
    Sub LineLine4(ByVal xa As Double, ByVal ya As Double, ByVal xb As Double,
                ByVal yb As Double, ByVal xc As Double, ByVal yc As Double,
                ByVal xd As Double, ByVal yd As Double, ByRef dist1 As Double,
                ByRef dist2 As Double, ByRef FOUND As Short,
                ByVal F2 As Single)
        ' Compute if line (X1, Y1) to (X2, Y2) and line (X3, Y3) to (X4, Y4)
        ' intersect.
        Dim x1, x2, x3, x4, X5, y1, y2, y3, y4, Y5 As Double
        Dim lineLength, L2 As Single
        Dim i As Short
        Dim errore As Single
        On Error GoTo nlimiterror

        FOUND = 0


        x1 = xa
        y1 = ya

        x2 = xb
        y2 = yb

        x3 = xc
        y3 = yc

        x4 = xd
        y4 = yd


        errore = 0

        LineLine3(i, x1, y1, x2, y2, x3, y3, x4, y4, X5, Y5, errore)


        If i <> 0 Then Exit Sub


        lineLength = dist(xa, ya, xb, yb)

        dist1 = dist(xa, ya, X5, Y5)
        L2 = dist(X5, Y5, xb, yb)

        If (Math.Abs(lineLength - dist1 - L2) > 0.1) Then Exit Sub

        'antismooth (from addcountours (smooth=0))
        If Not fsmooth = 1 Then
            'no break near the begin or end of the contour line
            If dist1 < F2 Or L2 < F2 Then Exit Sub
        End If

        'The 2nd line
        lineLength = dist(xc, yc, xd, yd)

        dist2 = dist(xc, yc, X5, Y5)
        L2 = dist(X5, Y5, xd, yd)

        If Math.Abs(lineLength - dist2 - L2) < 0.2 Then

            ' lines intersect

            FOUND = 1

        End If
        Exit Sub
nlimiterror:
        i = 0
    End Sub
    ''' <summary>
    ''' Moves the TEXT entities of the group's label file (.l501 or .l502) into the contour file of
    ''' the layer they name. Each used contour file is loaded without its closing ENDSEC/EOF, TEXT
    ''' entities are appended to the list picked by their layer number, and every file is written
    ''' back with ENDSEC and EOF restored. The label file itself is not changed.
    ''' </summary>
    Public Sub ReorderFileHeight()
        Dim lines(4) As List(Of String)
        Dim layer2 As Short
        Dim textlayer As String

        Dim sslayer As Short
        Dim param As GeneralParameters.Parameters
        generalParam.readparameters(param)

        Dim colopolates As GeneralParameters.contourslayertype()
        If statussender = LayersName.Item("Topocontours0") Then
            layer2 = LayersName.Item("Topocontours0")
            sslayer = layer2
            ArrayCopy(param.Tcla, colopolates)
        ElseIf statussender = LayersName.Item("Designcontours0") Then
            layer2 = LayersName.Item("Designcontours0")
            sslayer = layer2
            ArrayCopy(param.Dcla, colopolates)
        End If

        lines(0) = New List(Of String)
        lines(1) = New List(Of String)
        lines(2) = New List(Of String)
        lines(3) = New List(Of String)
        lines(4) = New List(Of String)

        For i = 0 To 4

            If Not colopolates(i).Unused = 1 Then
                If Dir(project & ".l" & Trim(Str(layer2 + i))) <> "" Then

                    Dim line_file As String
                    Try

                        line_file = project & ".l" & Trim(Str(layer2 + i))

                        Dim lines1() As String = File.ReadAllLines(line_file)

                        Dim tlayer As String = lines1(0)
                        Dim tlayer1 As String = lines1(1)

                        Dim k = 2

                        ' Pairs are copied; an ENDSEC pair is kept unless the next pair is EOF,
                        ' which ends the file's content.
                        While Not k > lines1.Length - 1

                            If tlayer1 = "ENDSEC" Then
                                Dim tlayer2 = lines1(k)
                                k += 1
                                Dim tlayer3 = lines1(k)
                                k += 1
                                If tlayer3 <> "EOF" Then
                                    lines(i).Add(tlayer)
                                    lines(i).Add(tlayer1)
                                    lines(i).Add(tlayer2)
                                    lines(i).Add(tlayer3)
                                Else
                                    Exit While
                                End If
                            Else
                                lines(i).Add(tlayer)
                                lines(i).Add(tlayer1)
                            End If
                            tlayer = lines1(k)
                            k += 1
                            tlayer1 = lines1(k)
                            k += 1
                        End While
                    Catch ex As Exception
                        ' A read past the end of the array lands here; the list keeps what was
                        ' read so far.
                        Dim err1 = Err.Number
                    End Try
                End If
            End If
        Next i

        If statussender = LayersName.Item("Topocontours0") Then
            textlayer = ".l501"

        ElseIf statussender = LayersName.Item("Designcontours0") Then
            textlayer = ".l502"

        End If

        If Dir(project & textlayer) <> "" Then


            Dim g1 As String = project & textlayer

            Dim l As Integer = 0
            Dim file1() As String = File.ReadAllLines(g1)
            If file1.Length < 2 Then
                Return
            End If

            Dim g2 As String = file1(l)
            l += 1
            Dim g3 As String = file1(l)
            l += 1

            ' Skips to the first TEXT entity; a label file without one leaves every contour file
            ' unchanged.
            Do While Not g3 = "TEXT"
                If l >= (file1.Length - 1) Then
                    Exit Sub
                End If
                g2 = file1(l)
                l += 1
                g3 = file1(l)
                l += 1
            Loop
            Try

                Dim g4 As String = file1(l)
                l += 1
                Dim g5 As String = file1(l)
                l += 1
                Do While Not l > (file1.Length - 1)

                    ' g5 is the layer name after code 8; its number minus sslayer picks the list,
                    ' e.g. LAYER23 with sslayer 20 goes to list 3. All pairs up to the next TEXT
                    ' belong to this entity.
                    If UCase(Left(g5, 5)) = "LAYER" Then

                        Dim layertemp = CShort(PortVal(Mid(g5, 6, Len(g5) - 5)) - sslayer)
                        lines(layertemp).Add(g2)
                        lines(layertemp).Add(g3)
                        lines(layertemp).Add(g4)
                        lines(layertemp).Add(g5)
                        g2 = file1(l)
                        l += 1

                        g3 = file1(l)
                        l += 1
                        While Not g3 = "TEXT"
                            lines(layertemp).Add(g2)
                            lines(layertemp).Add(g3)
                            g2 = file1(l)
                            l += 1
                            g3 = file1(l)
                            l += 1
                        End While

                        g4 = file1(l)
                        l += 1
                        g5 = file1(l)
                        l += 1
                    End If

                Loop
            Catch ex As Exception
                ' Running past the end of the array inside the scan ends it here, keeping what was
                ' added.
                Dim err1 = Err.Number
            End Try

        End If

        ' ENDSEC and EOF close each rewritten file; a failure for one layer does not stop the
        ' others.
        For i = 0 To 4
            Try

                If Not colopolates(i).Unused = 1 Then

                    If Dir(project & ".l" & Trim(Str(layer2 + i))) <> "" Then

                        lines(i).Add(("0"))
                        lines(i).Add(("ENDSEC"))
                        lines(i).Add(("0"))
                        lines(i).Add(("EOF"))
                        File.WriteAllLines(project & ".l" & Trim(Str(layer2 + i)), lines(i))

                    End If
                End If
            Catch ex As Exception

            End Try
        Next i
    End Sub

End Module
