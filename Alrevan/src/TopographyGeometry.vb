' Edits the breaklines and points of a topography or design surface. EraseBreaklines turns a flat
' polygon array into 1-based X and Y arrays and asks for confirmation. It then lets
' DevideBreakLine rebuild the global tbreak set against that polygon, saves the result and flags
' the matching layer for redraw. reversepoints gets a rotation from its argument or from a
' 0/90/180/270 keyword typed at the CAD prompt and passes it to rotatepoints. rotatepoints turns
' each point's station on the alignment into an angle, writes it into the code field of the .tco
' or .dco file and refreshes the list. MakeCoorlistLine formats one list row as a fixed-width text
' line.
Imports GlobalEnums
Imports ExtensionsUI
Module TopographyGeometry
    ''' <summary>
    ''' pnset holds one vertex per three values, and only the first two of each (X, Y) are used.
    ''' sender picks the surface. PolygonRange "O" or "I" becomes mode 2 or 1 for DevideBreakLine,
    ''' and any other value passes 0.
    ''' </summary>
    Public Sub EraseBreaklines(ByRef pnset() As Double, ByVal sender As Short, ByVal PolygonRange As String)
        On Error GoTo err_
        Dim resall As Object
        Dim xc() As Double
        Dim yc() As Double
        Dim breaknum2 As Integer
        Dim tbreak2() As breakline_type
        Dim tbreak3() As breakline_type
        Dim maxcpoints As Short
        Dim i As Short
        Dim mg As Short
        Dim j As Short
        Dim param As GeneralParameters.Parameters

        Call GlobalParams.generalParam.readparameters(param)
        ' The vertex count comes from the triples: 9 values give UBound 8 and (8 + 1) / 3 = 3
        ' points, stored at indexes 1 to 3 of xc and yc, with index 0 left unused.
        maxcpoints = CShort((UBound(pnset) + 1) / 3)
        ReDim xc(maxcpoints), yc(maxcpoints)
        j = 1
        For i = 0 To UBound(pnset) Step 3
            xc(j) = pnset(i)
            yc(j) = pnset(i + 1)
            j = j + 1
        Next i

        Call LoadLines(sender)

        ' The question is asked only when the first breakline has more than one coordinate.
        ' Otherwise resall stays unset, the test below fails and nothing is erased. 48 + 4 shows
        ' an exclamation icon with Yes/No buttons, and 6 is the Yes answer.
        If tbreak(1).numberofcoor > 1 Then
            resall = MsgBox(convertstring("Do you want to erase Breaklines?", param.lang), 48 + 4, AppVerName)
        End If
        If resall <> 6 Then Exit Sub
        ' DevideBreakLine works on a copy, and the global tbreak is replaced only after it
        ' returns, so an error inside it leaves the loaded lines as they were.
        tbreak2 = CType(Microsoft.VisualBasic.Compatibility.VB6.CopyArray(tbreak), breakline_type())
        If UCase(PolygonRange) = "O" Then
            mg = 2
        ElseIf UCase(PolygonRange) = "I" Then
            mg = 1
        End If

        DevideBreakLine(xc, yc, maxcpoints, tbreak2, UBound(tbreak2), tbreak3, breaknum2, mg)
        tbreaknum = breaknum2
        tbreak = CType(Microsoft.VisualBasic.Compatibility.VB6.CopyArray(tbreak3), breakline_type())

        ' The result is saved under the slot sender + 5, then only the breakline layer of the
        ' calling surface is marked for redraw. A sender outside the two cases is saved but flags
        ' nothing.
        Call savetbreak(CShort(sender + 5), "")

        Select Case sender
            Case OPERATIONDOCUMENT.TOPOGRAPHY
                cil(CInt(LayersName("Topobreak"))) = True
            Case OPERATIONDOCUMENT.DESIGN
                cil(CInt(LayersName("Designbreak"))) = True
        End Select


        Exit Sub
' Any error ends the routine, with a message once the erase was confirmed, and anything not yet
' done is not saved or flagged.
err_:
        If resall = 6 Then MsgBox(Err.Description)

    End Sub
    ''' <summary>
    ''' ruota i punti del rilievo o del progetto in base alla rotazione impostata
    ''' </summary>
    Public Sub rotatepoints(ByRef namet() As String, _
                                ByRef NameD() As String, _
                                ByRef xIP() As Double, _
                                ByRef yIP() As Double, _
                                ByRef Clo1() As Single, _
                                ByRef r() As Single, _
                                ByRef clo2() As Single, _
                                ByRef nIP As Short, _
                                ByRef St1() As Single, _
                                ByRef st2() As Single, _
                                ByRef xt() As Double, _
                                ByRef yt() As Double, _
                                ByRef xd() As Double, _
                                ByRef yd() As Double, _
                                ByRef rot As Single, _
                                ByRef numT As Integer, _
                                ByRef numd As Integer)
        On Error GoTo err_
        Dim i As Integer
        Dim j As Integer
        Dim zra As Double
        Dim AngleT() As Single
        Dim AngleD() As Single
        Dim Namet2() As String
        Dim xt2() As Double
        Dim yt2() As Double
        Dim zt2() As Double
        Dim ct2() As Single
        Dim code2() As Short
        Dim NameD2() As String
        Dim xd2() As Double
        Dim yd2() As Double
        Dim zd2() As Double
        Dim cd2() As Single
        Dim codet As Short
        Dim varname As String

        ' In the topography part, AngleT is indexed like namet while slot j is filled from station
        ' St1(j), so St1 must not have more entries than namet.
        If numT > 0 Then
            ReDim AngleT(UBound(namet))

            For j = 1 To UBound(St1)
                zra = RoadAlfa(xIP, yIP, Clo1, r, clo2, nIP, St1(j))
                ' RoadAlfa's result is treated as radians, converted to degrees and turned half a
                ' turn: 30 becomes 210 and 200 becomes 20.
                zra = zra * 180 / 3.14159265359
                If zra >= 180 Then
                    AngleT(j) = CSng(zra - 180)
                Else
                    AngleT(j) = CSng(zra + 180)
                End If
            Next j

            For j = 1 To UBound(AngleT)
                ' The user rotation is added and values above 360 are wrapped: 210 + 180 = 390
                ' becomes 30, while exactly 360 is kept.
                AngleT(j) = AngleT(j) + CSng(rot)
                If AngleT(j) > 360 Then AngleT(j) = AngleT(j) Mod 360
            Next j

            varname = ".tco"
            ' Points are matched by name between the file arrays (0-based) and namet (1-based).
            ' The first match sets the file's code field to the angle rounded to a whole number,
            ' and unmatched points keep their code.
            If LandXml.readfromtopofile1(varname, Namet2, xt2, yt2, zt2, ct2, code2) Then
                For i = 0 To UBound(Namet2)
                    For j = 1 To UBound(namet)
                        If Namet2(i) = namet(j) Then
                            codet = CShort(AngleT(j))
                            code2(i) = codet
                            Exit For
                        End If
                    Next j
                Next i

                varname = ".tco"
                LandXml.filltopo1(Namet2, xt2, yt2, zt2, ct2, code2, UBound(Namet2), varname)
                surfaceFrm.AddCoorLinesToListView("")
                cil(CInt(LayersName("Topopointsnames"))) = True
            End If


        End If

        ' The design part repeats the same steps with st2 and NameD, except that design
        ' coordinates are saved first and the list is cleared rather than refilled.
        If numd > 0 Then
            ReDim AngleD(UBound(NameD))
            For j = 1 To UBound(st2)
                zra = RoadAlfa(xIP, yIP, Clo1, r, clo2, nIP, st2(j))
                zra = zra * 180 / 3.14159265359
                If zra >= 180 Then
                    AngleD(j) = CSng(zra - 180)
                Else
                    AngleD(j) = CSng(zra + 180)
                End If
            Next j

            For j = 1 To UBound(AngleD)
                AngleD(j) = AngleD(j) + CSng(rot)
                If AngleD(j) > 360 Then AngleD(j) = AngleD(j) Mod 360
            Next j

            SAVING.savedcoor()
            varname = ".dco"
            If LandXml.readfromtopofile1(varname, NameD2, xd2, yd2, zd2, cd2, code2) Then
                For i = 0 To UBound(NameD2)
                    For j = 1 To UBound(NameD)
                        If NameD2(i) = NameD(j) Then
                            codet = CShort(AngleD(j))
                            code2(i) = codet
                            Exit For
                        End If

                    Next j
                Next i

                varname = ".dco"
                LandXml.filltopo1(NameD2, xd2, yd2, zd2, cd2, code2, UBound(NameD2), varname)
                surfaceFrm.ClearAllItems()
                cil(CInt(LayersName("Designpointsnames"))) = True
            End If

        End If

        Exit Sub

err_:
        MsgBox(Err.Description)
    End Sub

    Public Sub reversepoints(ByRef Namest() As String, _
                                ByRef xIP() As Double, _
                                ByRef yIP() As Double, _
                                ByRef Clo1() As Single, _
                                ByRef r() As Single, _
                                ByRef clo2() As Single, _
                                ByRef nIP As Short, _
                                ByRef St1() As Single, _
                                ByRef st2() As Single, _
                                ByRef xt() As Double, _
                                ByRef yt() As Double, _
                                ByRef xd() As Double, _
                                ByRef yd() As Double, _
                                ByRef namesd() As String, _
                                ByRef numT As Integer, _
                                ByRef numd As Integer, _
                                Optional ByRef angle As String = "")
        On Error GoTo err_
        Dim rot As Single
        Dim ris As String
        Dim stopit As Object
        Dim r2
        Dim rdx As Object

        ' This later On Error Resume Next replaces the err_ handler, so errors from the prompt are
        ' read through Err instead of jumping away. A non-numeric angle argument therefore skips
        ' its conversion and leaves rot at 0.
        On Error Resume Next
        If angle = "" Then
            ris = "Rotation: 0/90/180/270/(Esc)nd:"
            ' With BricscadVersion set, nothing is asked and rot stays 0.
            If BricscadVersion = True Then
            Else
                On Error Resume Next
                ' Bit 128 lets arbitrary typed text come back as keyword input, so typing 90
                ' raises an error that carries the text instead of returning a point.
                acadapp.ActiveDocument.Utility.InitializeUserInput(128)
                rdx = acadapp.ActiveDocument.Utility.GetPoint(, ris)
                r2 = rdx
                ' Picking a point raises no error, so the routine falls through to the rotation
                ' with rot 0.
                If Err.Number = 0 Then
                Else
                    ' With Escape held, the command is cancelled and no point is rotated. Without
                    ' it, the routine returns without rotating unless the input is a keyword.
                    If Err.Number = -2147352567 Then
                        If GetAsyncKeyState(Keys.Escape) <> 0 Then
                            Call printstatus("<Cancel>", -1)
                            AcadOpDoc.reversepoints.ListIndex = 0
                            Cursor.Current = System.Windows.Forms.Cursors.Default
                            stopit = True
                            Exit Sub
                        ElseIf Err.Description <> "User input is a keyword" Then
                            Return
                        End If
                        stopit = True
                    End If
                    If Err.Description = "User input is a keyword" Or Err.Number = -2147467259 Then
                        If BricscadVersion Then
                            stopit = icadDoc.Utility.GetInput
                        Else
                            stopit = acadapp.ActiveDocument.Utility.GetInput
                        End If
                        ' An empty entry counts as 0, and text other than the four values also
                        ' leaves rot at 0.
                        If stopit = "" Then stopit = "0"
                        Select Case UCase(stopit)
                            Case "0" : rot = 0
                            Case "90" : rot = 90
                            Case "180" : rot = 180
                            Case "270" : rot = 270
                        End Select
                    Else
                        If Err.Number = -2147352567 Then
                            If GetAsyncKeyState(Keys.Escape) <> 0 Then
                                Call printstatus("<Cancel>", -1)
                                AcadOpDoc.reversepoints.ListIndex = 0
                                Cursor.Current = System.Windows.Forms.Cursors.Default
                                stopit = True
                                Exit Sub
                            End If
                        End If
                    End If

                End If
            End If
        Else
            rot = CSng(angle)

        End If
        ' Each path not ended above arrives here, with rot 0 when no valid rotation was given.
        Call rotatepoints(Namest, namesd, xIP, yIP, Clo1, r, clo2, nIP, St1, st2, xt, yt, xd, yd, rot, numT, numd)
        Exit Sub
err_:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Builds a 173-character line with the name from column 3 and the code from column 113, each
    ''' cut to 10 characters by Mid. An empty name gives an empty line. Any failure, such as a value
    ''' longer than 36 characters pushing the start below 1, is swallowed and leaves outputLine
    ''' partly filled.
    ''' </summary>
    Public Sub MakeCoorlistLine(ByVal listitem As ListViewItem, ByRef outputLine As String)
        Try
            outputLine = String.Empty
            If listitem.Text.Length > 0 Then
                outputLine = Space(173)
                Mid(outputLine, 3, 10) = listitem.Text
                ' X, Y and Z are right-aligned to end at columns 36, 60 and 85 (as
                ' MakeCoorlistLineFromCoorDeal), while the code always starts at 113.
                Mid(outputLine, 37 - listitem.SubItems(1).Text.Length, 10) = listitem.SubItems(1).Text
                ' For example, a Y of "5000.25" (7 characters) starts at 61 - 7 = 54 and ends at
                ' column 60.
                Mid(outputLine, 61 - listitem.SubItems(2).Text.Length, 10) = listitem.SubItems(2).Text
                Mid(outputLine, 86 - listitem.SubItems(3).Text.Length, 10) = listitem.SubItems(3).Text
                Mid(outputLine, 113, 10) = listitem.SubItems(4).Text
            End If
        Catch ex As Exception

        End Try
    End Sub

End Module
