''' <summary>
''' Refresh all (File › Refresh all) can recheck the break lines against the points: each line
''' point keeps the name of the topography or design point it was taken from, and takes that
''' point's current coordinates and height again.
''' </summary>
Module BreaklinesRecheck

    ''' <summary>
    ''' list 0 rechecks the topography lines of project.Tbl against the topography points, 1 the
    ''' design lines of project.Dbl against the design points, 2 the lines held by the open break
    ''' lines panel against the points of its kind. A line file that changed is written back in the
    ''' layout savetbreak writes, and the lines' layer is marked for redrawing. A missing or
    ''' unreadable file is left as it is.
    ''' </summary>
    Public Sub UpdateBreaklinesByList(ByVal list As Short)
        Dim lines() As breakline_type
        Dim count As Integer
        Dim fileName As String
        Dim design As Boolean = (list = 1)
        Dim changed As Boolean
        Dim version As String

        On Error GoTo Err_
        If list = 2 Then
            design = (Tbreakline.SenderCheck.CheckState = CheckState.Checked)
            For i As Integer = 1 To tbreaknum
                If RecheckLine(tbreak(i), design) Then changed = True
            Next
        Else
            fileName = project & IIf(design, ".Dbl", ".Tbl")
            If DecimalComma Then convertCivil.ConvertFileCommatoPeriod(fileName)
            FileClose(1)
            FileOpen(1, fileName, OpenMode.Input)
            Input(1, version)
            Input(1, count)
            ReDim lines(count)
            For i As Integer = 1 To count
                With lines(i)
                    Input(1, .Main) : Input(1, .Linetype) : Input(1, .Linewidth) : Input(1, .Linelayer)
                    Input(1, .closed) : Input(1, .BreakLine) : Input(1, .numberofcoor)
                    ReDim .CoorName(.numberofcoor) : ReDim .Coorx(.numberofcoor) : ReDim .Coory(.numberofcoor)
                    ReDim .CoorH(.numberofcoor) : ReDim .Coorrad(.numberofcoor)
                    For k As Integer = 1 To .numberofcoor
                        Input(1, .CoorName(k)) : Input(1, .Coorx(k)) : Input(1, .Coory(k)) : Input(1, .CoorH(k)) : Input(1, .Coorrad(k))
                    Next
                End With
                If RecheckLine(lines(i), design) Then changed = True
            Next
            FileClose(1)
            If changed Then
                FileOpen(1, fileName, OpenMode.Output)
                PrintLine(1, version)
                PrintLine(1, count)
                For i As Integer = 1 To count
                    With lines(i)
                        PrintLine(1, .Main) : PrintLine(1, .Linetype) : PrintLine(1, .Linewidth) : PrintLine(1, .Linelayer)
                        PrintLine(1, .closed) : PrintLine(1, .BreakLine) : PrintLine(1, .numberofcoor)
                        For k As Integer = 1 To .numberofcoor
                            PrintLine(1, .CoorName(k)) : PrintLine(1, .Coorx(k)) : PrintLine(1, .Coory(k)) : PrintLine(1, .CoorH(k)) : PrintLine(1, .Coorrad(k))
                        Next
                    End With
                Next
                FileClose(1)
            End If
        End If
        If changed Then cil(LayersName(IIf(design, "Designbreak", "Topobreak"))) = True
        Exit Sub
Err_:
        FileClose(1)
    End Sub

    ''' <summary>Gives every named point of the line the coordinates of the point of that name; True when one moved.</summary>
    Private Function RecheckLine(ByRef line As breakline_type, ByVal design As Boolean) As Boolean
        Dim points As List(Of MyTopo.TDpoints) = IIf(design, MyTopo.Dpontslist, MyTopo.Tpontslist)
        For k As Integer = 1 To line.numberofcoor
            Dim name As String = line.CoorName(k)
            If Trim(name) = "" Then Continue For
            For Each p As MyTopo.TDpoints In points
                If p.name <> name Then Continue For
                Dim x As Double = Val(p.x), y As Double = Val(p.y)
                Dim h As Single = IIf(p.z <> "", Val(p.z), line.CoorH(k))
                If x <> line.Coorx(k) Or y <> line.Coory(k) Or h <> line.CoorH(k) Then
                    line.Coorx(k) = x : line.Coory(k) = y : line.CoorH(k) = h
                    RecheckLine = True
                End If
                Exit For
            Next
        Next
    End Function
End Module
