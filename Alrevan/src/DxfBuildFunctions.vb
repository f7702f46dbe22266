' Writes DXF text, as alternating group-code and value lines, either by printing to an
' already-open legacy file number or by adding lines to a caller-supplied List(Of String). The
' Dxftable overloads expand a layer-table template for one numbered layer. The PrepareDXF
' functions strip the closing "0/ENDSEC/0/EOF" lines from an existing drawing so that more
' entities can be appended. The remaining routines each emit one entity: polyline pieces, cross,
' circle, line, text, point or solid. A polyline must be built as DXFPolyHeader, then one
' DXFVertex per point, then DXFPolyEnd, all on the same file number or list.
Imports System.IO

Module DxfBuildFunctions



    'versione di layer.prt per altri STDTask
    Public Sub Dxftable(ByVal layer As String)
        ' File number 20 receives the output and 11 reads the template, so both are closed before
        ' opening in case an earlier call left them open. Any exception returns silently, keeping
        ' whatever lines were already written.
        Try
            Dim layertemp As String = Trim(Str(layer))
            Dim fileName As String = project & ".l" & layertemp
            FileClose(20)
            FileOpen(20, fileName, OpenMode.Output)
            FileClose(11)
            FileOpen(11, AppPath & "\DXFtable.prt", OpenMode.Input)
            Do Until EOF(11)
                Dim line1 As String = LineInput(11)
                ' Only lines that exactly match a placeholder are replaced, and every other
                ' template line is copied unchanged. The layer name becomes "LAYER" plus the given
                ' text, for example "LAYER12".
                Select Case line1
                    Case "(layername)"
                        line1 = "LAYER" + layertemp
                    Case "(layercolor)"
                        ' Val of the placeholder text "(layercolor)" is 0, so this line is always
                        ' written as 255.
                        If Val(line1) = 0 Then
                            line1 = Trim(Str(255))
                        End If
                    Case "(layerlinetype)"
                        line1 = "CONTINUOUS"
                End Select
                PrintLine(20, line1)
            Loop
            FileClose(20)
            FileClose(11)
        Catch ex As Exception
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Does the same expansion as the file-based overload but adds the lines to fileList. If
    ''' reading the template fails, nothing is added.
    ''' </summary>
    Sub Dxftable(ByVal layer As String, ByRef fileList As List(Of String))
        Try
            Dim layertemp As String = Trim(Str(layer))
            Dim data As String()
            data = File.ReadAllLines(AppPath & "\DXFtable.prt")

            Dim line1 As String
            Dim n As Integer
            For n = 0 To data.Length - 1
                line1 = data(n)
                Select Case data(n)
                    Case "(layername)"
                        line1 = "LAYER" + layertemp
                    Case "(layercolor)"
                        If Val(data(n)) = 0 Then
                            line1 = Trim(Str(255))
                        End If
                    Case "(layerlinetype)"
                        line1 = "CONTINUOUS"
                End Select
                fileList.Add(line1)
            Next n
        Catch ex As Exception
            Return
        End Try
    End Sub
    ''' <summary>
    ''' Loads fileName into the shared TopographySurface.allFileString and copies its lines into
    ''' fileList, leaving out a closing four-line trailer. Returns True once the copy finishes, or
    ''' the default False if reading throws.
    ''' </summary>
    Public Function PrepareDXFForAppend(ByVal fileName As String, ByRef fileList As List(Of String)) As Boolean
        Try
            TopographySurface.allFileString = File.ReadAllLines(fileName)

            Dim n As Integer
            For n = 0 To TopographySurface.allFileString.Length - 1
                If n = TopographySurface.allFileString.Length - 4 Then
                    If TopographySurface.allFileString(n) = "0" And TopographySurface.allFileString(n + 1) = "ENDSEC" _
                        And TopographySurface.allFileString(n + 2) = "0" And TopographySurface.allFileString(n + 3) = "EOF" Then
                        Exit For
                    End If
                End If
                fileList.Add(TopographySurface.allFileString(n))
            Next
            PrepareDXFForAppend = True

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Rewrites FileName without its final "0/ENDSEC/0/EOF" by streaming it into FileName &amp; "_"
    ''' and copying that file back over the original. The file is read two lines at a time, so group
    ''' codes must sit on even line offsets. An odd line count or any I/O error jumps to final, and
    ''' the function returns False.
    ''' </summary>
    Public Function PrepareDXF_forAppend(ByRef FileName As String, ByVal slot As Short) As Boolean

        On Error GoTo final
        Dim filedxf1 As Short
        Dim line1 As String = ""
        Dim line2 As String = ""
        Dim linet As String = ""
        Dim linet2 As String = ""
        filedxf1 = FreeFile()
        FileOpen(filedxf1, FileName, OpenMode.Input)
        FileClose(slot)
        FileOpen(slot, FileName & "_", OpenMode.Output)
        Do Until EOF(filedxf1)
            linet = LineInput(filedxf1)
            linet2 = LineInput(filedxf1)
            ' When a "0/ENDSEC" pair is not followed by "0/EOF", the ENDSEC pair is written here.
            ' The following pair then becomes current and is written below, so no pair is lost.
            If (linet = "0") And (linet2 = "ENDSEC") Then
                line1 = LineInput(filedxf1)
                line2 = LineInput(filedxf1)
                If (line1 = "0") And (line2 = "EOF") Then
                    FileClose(slot)
                    FileClose(filedxf1)
                    ' The original is replaced only when the trailer is found. Otherwise it stays
                    ' as it was, and the "_" file holds the copied lines.
                    Kill(FileName)
                    FileCopy(FileName & "_", FileName)
                    Exit Do
                Else
                    PrintLine(slot, linet & vbCrLf & linet2)
                    linet = line1
                    linet2 = line2
                End If
            End If
            PrintLine(slot, linet & vbCrLf & linet2)
        Loop
        PrepareDXF_forAppend = True
' Also reached after a normal finish. FileClose on numbers that are already closed does not raise
' an error.
final:
        FileClose(slot)
        FileClose(filedxf1)

    End Function
    'crea polilinea  (header di 1 riga)
    Public Sub DXFPolyHeader(ByVal fileNUM As Short, ByVal layer As String)
        PrintLine(fileNUM, "0")
        PrintLine(fileNUM, "POLYLINE")
        PrintLine(fileNUM, "8")
        PrintLine(fileNUM, layer)
        ' Group 66 = 1 announces that VERTEX entities follow, and group 70 = 8 flags a 3D
        ' polyline.
        PrintLine(fileNUM, "66")
        PrintLine(fileNUM, "1")
        PrintLine(fileNUM, "70")
        PrintLine(fileNUM, "8")
    End Sub

    ''' <summary>
    ''' Builds the same eight lines as the printing overload, added to fileList instead.
    ''' </summary>
    Public Sub DXFPolyHeader(ByVal fileNUM As Short, ByVal layerName As String, ByRef fileList As List(Of String))
        fileList.Add("0")
        fileList.Add("POLYLINE")
        fileList.Add("8")
        fileList.Add(layerName)
        fileList.Add("66")
        fileList.Add("1")
        fileList.Add("70")
        fileList.Add("8")
    End Sub
    Public Sub DXFVertex(ByVal fileNUM As Short, ByVal X As Double, ByVal Y As Double, ByVal h As Single, ByVal layerName As String)
        PrintLine(fileNUM, "0" & vbCrLf & "VERTEX" & vbCrLf & "8" & vbCrLf & layerName)
        PrintLine(fileNUM, "10" & vbCrLf & CStr(X))
        PrintLine(fileNUM, "20" & vbCrLf & CStr(Y))
        ' A height at or below -5000 omits the Z group entirely. For example, h = -9999 yields a
        ' vertex with only X and Y.
        If h > -5000 Then
            PrintLine(fileNUM, "30" & vbCrLf & CStr(h))
        End If
        ' Vertex flag 32 marks a 3D polyline vertex, matching the flag 8 written by DXFPolyHeader.
        PrintLine(fileNUM, "70" & vbCrLf & "32")
    End Sub
    Public Sub DXFVertex(ByVal fileNUM As Short, ByVal X As Double, ByVal Y As Double, ByVal h As Single, ByVal layerName As String, ByRef fileList As List(Of String))
        fileList.Add("0")
        fileList.Add("VERTEX")
        fileList.Add("8")
        fileList.Add(layerName)
        fileList.Add("10")

        fileList.Add(CStr(X))
        fileList.Add("20")
        fileList.Add(CStr(Y))

        If h > -5000 Then
            fileList.Add("30")
            fileList.Add(CStr(h))
        End If
        fileList.Add("70")
        fileList.Add("32")
    End Sub
    ''' <summary>
    ''' Closes the vertex sequence opened by DXFPolyHeader and must come after the last DXFVertex.
    ''' </summary>
    Public Sub DXFPolyEnd(ByVal fileNUM As Short, ByVal layerName As String)
        PrintLine(fileNUM, "0")
        PrintLine(fileNUM, "SEQEND")
        PrintLine(fileNUM, "8")
        PrintLine(fileNUM, layerName)
    End Sub
    Public Sub DXFPolyEnd(ByVal fileNUM As Short, ByRef layerName As String, ByRef fileList As List(Of String))
        fileList.Add("0")
        fileList.Add("SEQEND")
        fileList.Add("8")
        fileList.Add(layerName)

    End Sub
    'draw general cross
    Public Sub DXFDrawCross(ByRef fileList As List(Of String), ByVal layerName As String, ByVal X As Double, ByVal Y As Double, ByVal Z As Single, ByVal scale As Double)
        fileList.Add("0")        'line
        fileList.Add("LINE")
        fileList.Add("8")      'layer
        fileList.Add(layerName)
        fileList.Add("10")      'x1
        fileList.Add(X.ToString)
        fileList.Add("20")     'y1
        fileList.Add((Y - scale / 2).ToString)
        fileList.Add("30")     'z1
        fileList.Add(Z.ToString)
        fileList.Add("11")     'x2
        fileList.Add(X.ToString)
        fileList.Add("21")     'y2
        fileList.Add((Y + scale / 2).ToString)
        fileList.Add("31")     'z2
        fileList.Add(Z.ToString)

        fileList.Add("0")        'line
        fileList.Add("LINE")
        fileList.Add("8")      'layer
        fileList.Add(layerName)
        fileList.Add("10")      'x1
        fileList.Add((X - scale / 2).ToString)
        fileList.Add("20")     'y1
        fileList.Add(Y.ToString)
        fileList.Add("30")     'z1
        fileList.Add(Z.ToString)
        fileList.Add("11")     'x2
        fileList.Add((X + scale / 2).ToString)
        fileList.Add("21")     'y2
        fileList.Add(Y.ToString)
        fileList.Add("31")     'z2
        fileList.Add(Z.ToString)

    End Sub
    ''' <summary>
    ''' The radius is half of scale, so scale is the circle's diameter. For example, scale = 3 gives
    ''' a radius of 1.5.
    ''' </summary>
    Public Sub DXFDrawCircle(ByRef fileList As List(Of String), ByVal layerName As String, ByVal X As Double, ByVal Y As Double, ByVal Z As Single, ByVal scale As Double)
        fileList.Add("0")        'Circle
        fileList.Add("CIRCLE")
        fileList.Add("8")      'layer
        fileList.Add(layerName)
        fileList.Add("10")      'x
        fileList.Add(X.ToString)
        fileList.Add("20")     'y
        fileList.Add(Y.ToString)
        fileList.Add("30")     'z
        fileList.Add(Z.ToString)
        fileList.Add("40")       'raggio
        fileList.Add((scale / 2).ToString)
    End Sub
    ''' <summary>
    ''' A num of 0 falls back to file number 3, which must already be open. The color group 62 is
    ''' written only for a non-zero color, so 0 leaves the layer's color in effect. Errors are
    ''' swallowed after any lines already printed.
    ''' </summary>
    Public Sub DXFDrawCircle(ByVal layerName As String, ByVal X As Double, ByVal Y As Double, ByVal h As Single, ByVal r As Single, Optional ByVal num As Short = 0, Optional ByVal color As Short = 0)
        Try
            If num = 0 Then

                num = 3
            End If
            PrintLine(num, "0")
            PrintLine(num, "CIRCLE")
            PrintLine(num, "8")
            PrintLine(num, layerName)
            If color <> 0 Then
                PrintLine(num, "62")
                PrintLine(num, color)
            End If
            PrintLine(num, "10")
            PrintLine(num, X)
            PrintLine(num, "20")
            PrintLine(num, Y)
            PrintLine(num, "30")
            PrintLine(num, h)
            PrintLine(num, "40")
            PrintLine(num, r)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes a flat LINE to file number 3, with both ends at Z = 0. A non-zero color adds group
    ''' 62.
    ''' </summary>
    Public Sub kav(ByVal layerName As String, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, Optional ByRef color As Short = 0)
        PrintLine(3, "0")
        PrintLine(3, "LINE")
        PrintLine(3, "8")
        PrintLine(3, layerName)
        If color <> 0 Then
            PrintLine(3, "62")
            PrintLine(3, color)
        End If
        PrintLine(3, "10")
        PrintLine(3, x1)
        PrintLine(3, "20")
        PrintLine(3, y1)
        PrintLine(3, "30")
        PrintLine(3, 0)
        PrintLine(3, "11")
        PrintLine(3, x2)
        PrintLine(3, "21")
        PrintLine(3, y2)
        PrintLine(3, "31")
        PrintLine(3, 0)
    End Sub
    ''' <summary>
    ''' Group 40 sets the text height to scale, and group 1 carries pointName as the displayed
    ''' string.
    ''' </summary>
    Public Sub DXFDrawText(ByRef fileList As List(Of String), ByVal layerName As String, ByVal pointName As String, ByVal X As Double, ByVal Y As Double, ByVal Z As Single, ByVal scale As Double, styles As String())
        Try
            fileList.Add("0")
            fileList.Add("TEXT")
            fileList.Add("8")
            fileList.Add(layerName)
            fileList.Add("10")
            fileList.Add(X.ToString)
            fileList.Add("20")
            fileList.Add(Y.ToString)
            fileList.Add("30")
            fileList.Add(Z.ToString)
            fileList.Add("40")
            fileList.Add(scale.ToString)
            fileList.Add("1")
            fileList.Add(pointName)
            ' The style index is read from the sixth character of the layer name onwards, so
            ' "LAYER12" selects styles(12). If that text is not numeric or the index is out of
            ' range, the exception is caught here. The TEXT entity is then left without a group 7
            ' style.
            Dim style As String = styles(CInt(Mid(layerName, 6)))
            fileList.Add("7")
            fileList.Add(style)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Z defaults to 0, so a 2D caller still gets a complete 10/20/30 point.
    ''' </summary>
    Public Sub DXFDrawPoint(ByRef fileList As List(Of String), ByVal layerName As String, ByVal X As Double, ByVal Y As Double, Optional ByVal Z As Single = 0)
        fileList.Add("0")        'point
        fileList.Add("POINT")
        fileList.Add("8")      'layer
        fileList.Add(layerName)
        fileList.Add("10")      'x
        fileList.Add(X.ToString)
        fileList.Add("20")     'y
        fileList.Add(Y.ToString)
        fileList.Add("30")     'z
        fileList.Add(Z.ToString)
    End Sub

    ''' <summary>
    ''' Writes a SOLID with four corner points to file number 3, using only X and Y groups (11–13
    ''' and 21–23) and no Z values.
    ''' </summary>
    Public Sub DXFDrawSolidLine(ByVal layerName As String, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double)

        PrintLine(3, "0")
        PrintLine(3, "SOLID")
        PrintLine(3, "8")
        PrintLine(3, layerName)
        PrintLine(3, "10")
        PrintLine(3, x1)
        PrintLine(3, "20")
        PrintLine(3, y1)
        PrintLine(3, "11")
        PrintLine(3, x2)
        PrintLine(3, "21")
        PrintLine(3, y2)
        PrintLine(3, "12")
        PrintLine(3, x3)
        PrintLine(3, "22")
        PrintLine(3, y3)
        PrintLine(3, "13")
        PrintLine(3, x4)
        PrintLine(3, "23")
        PrintLine(3, y4)
    End Sub

End Module
