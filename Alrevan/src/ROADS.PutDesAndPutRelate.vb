Option Strict Off
Option Explicit On

Partial Module ROADS

    ' The alignment of the current road as dikurAttach2 last read it (GEtRoadData with Save1 set
    ' keeps it between calls): IP names, X, Y, clothoid in, radius, clothoid out, number of IPs.
    Dim ca() As String, cb() As Double, cc() As Double
    Dim ce() As Single, cf() As Single, cg() As Single, ch As Short

    ''' <summary>Right-aligns the text in exactly num characters (Rspace's counterpart).</summary>
    Public Function Lspace(ByVal mystring As String, ByVal num As Short) As String
        If Len(mystring) >= num Then Return Left(mystring, num)
        Return Space(num - Len(mystring)) & mystring
    End Function

    ''' <summary>True when the list holds the name (CAD layer names: case does not count).</summary>
    Public Function FindStringInArray(ByRef arr() As String, ByVal s As String) As Boolean
        If arr Is Nothing Then Return False
        For Each a As String In arr
            If String.Compare(a, s, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' A new-format section (Dest / struct) into the section grid ob1, the reverse of GetDes: Fl 0
    ''' the design points, Fl 1 the structure points (with their layer), each in the grid row it
    ''' was read from (INDEXPUT). With Absolute the design level goes into the centre row (41),
    ''' for DHToAbsolute to add to the others; otherwise into Elevation1.
    ''' </summary>
    Public Sub PutDes(ByVal Fl As Short, ByRef SecData As SectAll2, ByRef newsecdata As NewSectAll2, ByRef ob1 As Object, ByRef frm As RoadSection, Optional ByVal Absolute As Boolean = False)
        On Error GoTo Hata
        Dim s As SectionDes2 = If(Fl = 0, SecData.Dest, SecData.struct)
        Dim w() As String = If(Fl = 0, newsecdata.Dest.WALL, newsecdata.struct.WALL)
        Dim sl() As String = If(Fl = 0, SecData.SlopeIND, SecData.SlopeINS)
        PutSlopes(frm, s.Slope, Fl)
        ClearRows(ob1)
        For i As Short = 0 To 80
            If s.INDEXPUT(i) > 0 And s.INDEXPUT(i) < ob1.Rows Then
                Dim r As Short = s.INDEXPUT(i)
                ob1.set_TextMatrix(r, 1, s.offset(i) & "")
                ob1.set_TextMatrix(r, 2, s.Elev(i) & "")
                If Trim(sl(i) & "") <> "" And Val(sl(i) & "") <> -5000 Then ob1.set_TextMatrix(r, 3, Trim(sl(i)))
                If s.Cover(i) <> 0 Then ob1.set_TextMatrix(r, 4, CStr(s.Cover(i)))
                If Trim(w(i) & "") <> "" Then ob1.set_TextMatrix(r, 5, Trim(w(i)))
                If Fl = 1 And Trim(SecData.Layer(i) & "") <> "" Then ob1.set_TextMatrix(r, 8, Trim(SecData.Layer(i)))
            End If
        Next
        If Senders <> 1 And Fl = 0 And SecData.deselev <> 0 Then
            If Absolute Then ob1.set_TextMatrix(41, 2, makeC(SecData.deselev)) Else frm.Elevation1.Text = makeC(SecData.deselev)
        End If
        Exit Sub
Hata:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' An old-format section (Des / Struc, levels relative to the design level) into the section
    ''' grid ob1: Fl 0 the design points, Fl 1 the structure points, in their rows (INDEXPUT).
    ''' </summary>
    Public Sub PutRelate(ByVal Fl As Short, ByRef ob1 As Object, ByRef SecData As SectAll2, ByRef newsecdata As NewSectAll2)
        On Error GoTo Hata
        Dim s As SectionDes = If(Fl = 0, SecData.Des, SecData.Struc)
        Dim w() As String = If(Fl = 0, newsecdata.Des.WALL, newsecdata.Struc.WALL)
        Dim sl() As String = If(Fl = 0, SecData.SlopeIND, SecData.SlopeINS)
        PutSlopes(RoadSection, s.Slope, Fl)
        ClearRows(ob1)
        For i As Short = 0 To 80
            If s.INDEXPUT(i) > 0 And s.INDEXPUT(i) < ob1.Rows Then
                Dim r As Short = s.INDEXPUT(i)
                ob1.set_TextMatrix(r, 1, makeC(s.offset(i)))
                ob1.set_TextMatrix(r, 2, makeC(s.Elev(i)))
                If Trim(sl(i) & "") <> "" And Val(sl(i) & "") <> -5000 Then ob1.set_TextMatrix(r, 3, Trim(sl(i)))
                If s.Cover(i) <> 0 Then ob1.set_TextMatrix(r, 4, CStr(s.Cover(i)))
                Dim wl As String = Trim(If(Trim(w(i) & "") <> "", w(i), s.WALL(i).fixedstr) & "")
                If wl <> "" Then ob1.set_TextMatrix(r, 5, wl)
                If Fl = 1 And Trim(SecData.Layer(i) & "") <> "" Then ob1.set_TextMatrix(r, 8, Trim(SecData.Layer(i)))
            End If
        Next
        If Senders <> 1 And Fl = 0 And SecData.deselev <> 0 Then RoadSection.Elevation1.Text = makeC(SecData.deselev)
        Exit Sub
Hata:
        Err.Clear()
    End Sub

    ' The typical section's side slopes (Senders = 1) into its text boxes, as GetDes reads them
    ' (indices 1 to 4: cut left, fill left, cut right, fill right).
    Private Sub PutSlopes(ByVal frm As RoadSection, ByVal sl() As Single, ByVal Fl As Short)
        If Senders <> 1 Or sl Is Nothing OrElse UBound(sl) < 4 Then Exit Sub
        If Fl = 0 Then
            frm.TYLCUT.Text = sl(1) : frm.TYLFIL.Text = sl(2) : frm.TYRCUT.Text = sl(3) : frm.TYRFILL.Text = sl(4)
        Else
            frm.TYLCUT1.Text = sl(1) : frm.TYLFIL1.Text = sl(2) : frm.TYRCUT1.Text = sl(3) : frm.TYRFILL1.Text = sl(4)
        End If
    End Sub

    ' Empties the columns GetDes reads (offset, level, slope, cover, wall, layer).
    Private Sub ClearRows(ByRef ob1 As Object)
        For r As Integer = 1 To ob1.Rows - 1
            For Each c As Integer In {1, 2, 3, 4, 5, 8}
                If c < ob1.Cols Then ob1.set_TextMatrix(r, c, "")
            Next
        Next
    End Sub

    ''' <summary>
    ''' One material strip of a section's sub-layer as a polyline of the given width on the
    ''' material's layer: offsets PntLayer(1..2), levels PntSect(1..2) drawn as level * factor - bas,
    ''' from the section's base point (xbase, ybase).
    ''' </summary>
    Public Sub Draw1Short(ByVal LayerName As String, ByVal width As Double, ByRef PntLayer() As Single, ByRef PntSect() As Single, ByVal factor As Single, ByVal bas As Single, ByVal xbase As Double, ByVal ybase As Double)
        Dim l As String = Trim(LayerName & "")
        If l = "" Then l = "0"
        RoadLayout.Qstart2(l, width)
        For k As Short = 1 To 2
            RoadLayout.vertex(l, xbase + PntLayer(k), ybase + PntSect(k) * factor - bas)
        Next
        RoadLayout.qend(l)
    End Sub

End Module
