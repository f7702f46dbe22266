' Builds DXF text from points and brings it into the running CAD host through AcadImport.
' CreateBlocks (topo points from the .tco file) and CreateDesignBlocks (MyTopo.Dpontslist) load
' the block set with OpenMainSet, map point codes to 1-based slots with listlookup, and write
' importit.dxf as HEADER, TABLES, BLOCKS (enterblockintofile also gathers ATTDEF lists) and
' ENTITIES, one INSERT with ATTRIBs per point. CreatePoints instead draws markers, codes, heights
' and names into three DXF line lists. The DXF writers print to file number 2, so they run only
' between their caller's FileOpen and FileClose. Point fields arrive in globals set by
' CoorFindFromList or coor_findSTR.
Option Compare Text
Option Strict Off
Option Explicit On
Module DXFpoints
    Public codeplace As Short
    ''' <summary>
    ''' One attribute definition copied from a symbol file by enterblockintofile. Tag comes from
    ''' group 2, value from group 1 and Layer from group 8. X and Y come from groups 10/11 and
    ''' 20/21, and the later one wins. X and Y are in block units, and the ENTITIES writers multiply
    ''' them by attsizescale to get drawing offsets.
    ''' </summary>
    Public Structure attribtype
        Dim value As String
        Dim Tag As String
        Dim Layer As String
        Dim X As Double
        Dim Y As Double
        Dim TextHeigth As Single
    End Structure
    ''' <summary>
    ''' Attribute definitions gathered for one block. Entries live at attriblist(1) to
    ''' attriblist(AttribCount), because enterblockintofile raises the count before ReDim Preserve.
    ''' Index 0 is never filled, and a block with no ATTDEF keeps count 0 and no array.
    ''' </summary>
    Public Structure codesattribtype
        Dim AttribCount As Short
        'UPGRADE_WARNING: Arrays in structure attriblist may need to be initialized before they can be used. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="814DF224-76BD-4BB4-BFFD-A8AF1CDDC344"'
        Dim attriblist() As attribtype
    End Structure
    Public BlocksRefresh As Boolean

    ''' <summary>
    ''' Writes the design points as block inserts in importit.dxf and imports it. Scales below 1
    ''' derives the attribute scale from EXTENTS_MAX. Returns True when it reaches the end. It
    ''' returns Nothing when the Main set is empty or when an error other than a handled array
    ''' overflow reaches GETERR. IsImport only decides whether the file named by
    ''' Prepare_DxfImport_All is also imported.
    ''' </summary>
    Function CreateDesignBlocks(ByVal Scales As Short, ByRef IsImport As Boolean) As Object
        On Error GoTo GETERR

        Dim pointscount As Integer
        Dim foundcount As Integer

        Dim foundx() As Double
        Dim foundy() As Double
        Dim foundh() As Single
        Dim foundn() As String
        Dim foundcode() As String
        Dim blockindex() As Short
        Dim angleArr() As Short

        Dim temptext As String
        Dim heigthtext As String
        Dim stringname As String
        Dim tempstring As String
        Dim pathstyle As String
        Dim tempcount As Short
        Dim found01 As Object
        Dim attrib() As codesattribtype
        Dim notstart As Boolean
        Dim usedblock() As Boolean
        Dim tempkm(2) As Double
        Dim attsizescale As Single
        Dim tempstrng As String
        Dim ToDelete(6) As String
        Dim iprogress As Single
        Dim justkm As Double
        Dim justy As Double
        Dim xpoint As Double
        Dim ypoint As Double
        Dim angleT As Double
        Dim gParams As GeneralParameters.Parameters

        Dim tryimport As Boolean
        Dim countries As Integer
        Dim ititle As String

        Dim temp As String
        Dim RO As Short

        Call GlobalParams.generalParam.readparameters(gParams)
        ' Passing True makes OpenMainSet load the Main set whatever labelset says, so myblock and
        ' Myblockcount describe that set from here on.
        Call OpenMainSet(True)
        ' With no blocks in the set nothing is written or imported, and the Object result stays
        ' Nothing.
        If Myblockcount = 0 Then Exit Function
        ' Both arrays span indices 0 to Myblockcount. attrib is indexed by slot minus 1 and
        ' usedblock by the slot itself, so either can take any slot listlookup returns.
        ReDim attrib(Myblockcount)
        ReDim usedblock(Myblockcount)
        ToDelete(1) = "DESIGN-CIVIL"
        ToDelete(2) = "DESIGN-CIVIL-Z"
        ToDelete(3) = "DESIGN-CIVIL-DRAW"
        ToDelete(4) = "DESIGN-CIVIL-NAME"
        ToDelete(5) = "DESIGN-CIVIL-NONAME"
        ToDelete(6) = "DESIGN-CIVIL-TEXT"

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Scale factor: an automatic scale from the width and height of EXTENTS_MAX when Scales is
        ' below 1, otherwise the scale that scale_c gives for the index. Multiplying by 0.004
        ' turns it into attribute size. A scale of 500, for example, gives 2 drawing units for the
        ' text height and for the insert's X and Y factors.
        If Scales < 1 Then
            attsizescale = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
        Else
            attsizescale = scale_c((Scales))
        End If

        attsizescale = CSng(attsizescale * 0.004)

        Dim SL As String
        ' SL stays MAIN throughout, so the layer clearing guarded by SL never runs here and only
        ' the Main.dxf branch of the later import runs.
        SL = "MAIN"

        ' RO is 1 only while points are being collected. The error handler grows the point arrays
        ' on error 9 only in that phase.
        RO = 1
        gSEEKCODE = True

        notstart = False
        ' The parallel arrays are sized to the list's count, but filling starts at index 1, so
        ' index 0 stays empty. foundcount is then reused as the fill counter and ends as the
        ' number of accepted points.
        foundcount = MyTopo.Dpontslist.Count
        ReDim foundn(foundcount), foundx(foundcount), foundy(foundcount), foundh(foundcount)
        ReDim foundcode(foundcount), blockindex(foundcount), angleArr(foundcount)
        foundcount = 0

        For pointscount = 0 To MyTopo.Dpontslist.Count - 1
            ' Yields to DoEventsSafetly at points 0, 5000, 10000 and so on.
            If pointscount Mod 5000 = 0 Then
                Call DoEventsSafetly()
            End If
            ' CoorFindFromList sets the globals findx, findy, findh, findn, gCOD and gAngle that
            ' the next lines read.
            Call CoorFindFromList(MyTopo.Dpontslist(pointscount))

            ' A point whose findx or findy equals -5000.555 is skipped, so foundcount can end
            ' below the list's count.
            If (findx <> -5000.555) And (findy <> -5000.555) Then
                notstart = True
                foundcount = foundcount + 1

                foundn(foundcount) = findn
                foundx(foundcount) = findx
                foundy(foundcount) = findy
                foundh(foundcount) = findh
                foundcode(foundcount) = gCOD

                ' listlookup returns a 1-based slot, 0 when no code matches, or -1. The raw code
                ' is kept in foundcode as well.
                blockindex(foundcount) = listlookup(myblock, Myblockcount, gCOD)
                angleArr(foundcount) = gAngle
            End If
        Next pointscount

        RO = 0

        ' The wdel command with the six DESIGN-CIVIL layer names goes only to the host whose flag
        ' is set, and only when at least one point was accepted. The ICAD path then waits 500 ms.
        If notstart Then
            ititle = ("DESIGN-CIVIL,DESIGN-CIVIL-Z,DESIGN-CIVIL-DRAW,DESIGN-CIVIL-NAME," & "DESIGN-CIVIL-NONAME,DESIGN-CIVIL-TEXT")
            If AcadVersion Then
                'UPGRADE_WARNING: Couldn't resolve default property of object acadapp.ActiveDocument.SendCommand. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                acadapp.ActiveDocument.SendCommand("wdel " & ititle & vbCr)
            ElseIf BricscadVersion Then
                'UPGRADE_WARNING: Couldn't resolve default property of object ICAD.RunCommand. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                ICAD.RunCommand("wdel " & ititle & vbCr)
                Call Sleep(500)
            End If
        End If

        'make sure block on layer 0
        For pointscount = 1 To foundcount
            ' Slots 0 and -1 become the default block's slot, Default_BlockIndex + 1, so after
            ' this loop every point refers to a block. Here usedblock only records which slots are
            ' in use.
            If (blockindex(pointscount) <> -1) And (blockindex(pointscount) <> 0) Then
                If Not (usedblock(blockindex(pointscount))) Then
                    If SL <> "MAIN" And SL <> "MAINHEB" Then Call ACAD_ClearLayer(myblock(blockindex(pointscount)).Layer, 1)
                    usedblock(blockindex(pointscount)) = True
                End If
            Else
                blockindex(pointscount) = gParams.Default_BlockIndex + 1
            End If
        Next pointscount

        ' The DESIGN-CIVIL layer is cleared once. usedblock is then reset so the BLOCKS pass below
        ' writes each block definition exactly once.
        Call ACAD_ClearLayer("DESIGN-CIVIL", 1)
        For pointscount = 1 To Myblockcount
            usedblock(pointscount) = False
        Next pointscount

        ' File 2 is closed first in case an earlier run left it open. OpenMode.Output then
        ' replaces any previous importit.dxf.
        FileClose((2))
        FileOpen(2, AppPath & "\importit.dxf", OpenMode.Output)
        ' HEADER section with $ACADVER AC1009 and the default text style. Each DXF value follows
        ' its group-code line, so every pair here is two PrintLine calls in that order.
        PrintLine((2), "0")
        PrintLine((2), "SECTION")
        PrintLine((2), "2")
        PrintLine((2), "HEADER")
        PrintLine((2), "9")
        PrintLine((2), "$ACADVER")
        PrintLine((2), "1")
        PrintLine((2), "AC1009")
        PrintLine((2), "9")

        ' The $HANDSEED variable is added only when BricscadVersion is set.
        If BricscadVersion Then
            PrintLine((2), "$HANDSEED")
            PrintLine((2), "5")
            PrintLine((2), "3B5")
            PrintLine((2), "9")
        End If
        PrintLine((2), "$TEXTSTYLE")
        PrintLine((2), "7")
        PrintLine((2), "MONOTXT")
        PrintLine((2), "0")
        PrintLine((2), "ENDSEC")

        Dim tempRT As String
        ' labelset can carry NUL characters. They become spaces and are trimmed, so MAIN followed
        ' by NULs becomes MAIN before WriteStyleDesign picks the font.
        tempRT = gParams.labelset
        Dim P1 As Char = Chr(0)
        tempRT = tempRT.Replace(P1, " ")
        tempRT = Trim(tempRT)

        ' WriteStyleDesign writes the whole TABLES section, which must sit between HEADER and
        ' BLOCKS.
        Call WriteStyleDesign(tempRT)

        ' Symbol files for the design set are read from AppPath\codes\MAIN\Main Design.
        pathstyle = AppPath & "\codes\" & SL & "\" & "Main Design"

        PrintLine((2), "0")
        PrintLine((2), "SECTION")
        PrintLine((2), "2")
        PrintLine((2), "BLOCKS")

        ' Each used slot gets one BLOCK definition. enterblockintofile also fills attrib(slot - 1)
        ' with that block's ATTDEF list, and the ENTITIES pass reads that list, so this pass must
        ' come first.
        For pointscount = 1 To foundcount
            If blockindex(pointscount) <> -1 Then
                If Not (usedblock(blockindex(pointscount))) Then
                    found01 = enterblockintofile(pathstyle, 2, myblock(blockindex(pointscount) - 1), attrib(blockindex(pointscount) - 1), SL)
                    usedblock(blockindex(pointscount)) = True
                End If
            End If
        Next pointscount

        PrintLine((2), "0")
        PrintLine((2), "ENDSEC")
        PrintLine((2), "0")
        PrintLine((2), "SECTION")
        PrintLine((2), "2")
        PrintLine((2), "ENTITIES")

        ' Progress runs from 0 to 20 across the points: value = CShort(20 / foundcount * i). With
        ' 4 points it reads 5, 10, 15 and 20.
        iprogress = 1
        ew.ProgressBar.Visible = True
        percent = 20.0!

        For pointscount = 1 To foundcount
            iprogress = CSng(20 / foundcount)
            iprogress = CShort(iprogress * pointscount)

            If iprogress > 100 Then iprogress = 100
            ew.ProgressBar.Value = CInt(iprogress)
            If blockindex(pointscount) <> -1 Then

                ' One INSERT per point, on layer DESIGN- plus the block's trimmed layer. Group 66
                ' set to 1 announces that ATTRIB entities follow, which is why a SEQEND closes
                ' each insert.
                PrintLine((2), "0")
                PrintLine((2), "INSERT")
                PrintLine((2), "8")
                PrintLine((2), ("DESIGN-" & Trim(myblock(blockindex(pointscount) - 1).Layer)))
                PrintLine((2), "66")
                PrintLine((2), "1")
                PrintLine((2), "2")
                PrintLine((2), Trim(myblock(blockindex(pointscount) - 1).block))

                If DecimalComma Then

                Else
                    ' Group 30 carries the point's height unless gParams.DXF_2D is non-zero, in
                    ' which case the insert is flat at 0. Groups 41 and 42 scale X and Y by
                    ' attsizescale. Group 50, the rotation in degrees, is written only for a
                    ' non-zero angle.
                    PrintLine((2), "10")
                    PrintLine((2), foundx(pointscount))
                    PrintLine((2), "20")
                    PrintLine((2), foundy(pointscount))
                    If gParams.DXF_2D = 0 Then
                        PrintLine((2), "30")
                        PrintLine((2), foundh(pointscount))
                    Else
                        PrintLine((2), "30")
                        PrintLine((2), 0)
                    End If
                    PrintLine((2), "41")
                    PrintLine((2), attsizescale)
                    PrintLine((2), "42")
                    PrintLine((2), attsizescale)
                    If angleArr(pointscount) <> 0 Then
                        PrintLine((2), "50")
                        PrintLine((2), angleArr(pointscount))
                    End If
                End If

                ' The height is split at the decimal point. 123.456 formats as 123.46, so
                ' heigthtext takes everything but the last three characters (123) and stringname
                ' takes the last two (46). A height of -0.5 gives -0 and 50.
                temptext = Extensions.Format(foundh(pointscount), "0.00")
                heigthtext = Mid(temptext, 1, Len(temptext) - 3)
                stringname = Right(temptext, 2)


                ' Attributes come from the ATTDEF list enterblockintofile collected for this
                ' block. A block without ATTDEFs gets an INSERT followed only by SEQEND.
                With attrib(blockindex(pointscount) - 1)
                    For tempcount = 1 To .AttribCount
                        PrintLine((2), "0")
                        PrintLine((2), "ATTRIB")
                        PrintLine((2), "8")
                        PrintLine((2), Trim(.attriblist(tempcount).Layer))

                        ' Colour 256, which is BYLAYER in DXF, is written unless BricscadVersion
                        ' is set.
                        If Not BricscadVersion Then
                            PrintLine((2), "62")
                            PrintLine((2), "256")
                        End If
                        ' Horizontal offset per tag, in drawing units, with attsizescale 2 in
                        ' these examples. METER with heigthtext 123 gives -(3 + 0.5) * 2 = -7,
                        ' placing the whole metres left of the point. NAME with name P12 gives -3
                        ' / 2 * 2 = -3, centring it, and TEXT centres its own default value the
                        ' same way. Z1 mixes a length-based shift with 0.8 of the symbol's X.
                        ' Every other tag uses the symbol's X scaled. Option Compare Text makes
                        ' these matches case-insensitive.
                        Select Case Trim(.attriblist(tempcount).Tag)
                            Case "METER"
                                justkm = -(Len(heigthtext) + 0.5) * attsizescale

                            Case ("Z1")
                                justkm = -(Len(heigthtext)) * attsizescale + (.attriblist(tempcount).X * attsizescale) * 0.8

                            Case ("NAME")
                                justkm = (-Len(foundn(pointscount))) / 2 * attsizescale

                            Case ("TEXT")
                                justkm = (-Len(.attriblist(tempcount).value)) / 2 * attsizescale

                            Case ("Z2")
                                justkm = .attriblist(tempcount).X * attsizescale
                            Case Else
                                justkm = .attriblist(tempcount).X * attsizescale
                        End Select
                        ' Vertical offset is the symbol's Y scaled. TEXT is raised a further 0.1
                        ' drawing units, which does not scale.
                        Select Case Trim(.attriblist(tempcount).Tag)
                            Case ("TEXT")
                                justy = (.attriblist(tempcount).Y * attsizescale) + 0.1
                            Case Else
                                justy = (.attriblist(tempcount).Y * attsizescale)
                        End Select

                        ' For a rotated point the offset turns with the insert. angleT is the
                        ' negated angle in radians, and the two formulas rotate (x, y)
                        ' counter-clockwise by the angle itself. At 90 degrees an offset of (-3,
                        ' 0) becomes about (0, -3).
                        If angleArr(pointscount) <> 0 Then
                            xpoint = justkm
                            ypoint = justy
                            angleT = -angleArr(pointscount) * 3.141594653898 / 180
                            justkm = (xpoint * Math.Cos(angleT)) + (ypoint * Math.Sin(angleT))
                            justy = (xpoint * -Math.Sin(angleT)) + (ypoint * Math.Cos(angleT))

                        End If


                        If DecimalComma Then

                        Else
                            ' Attribute position is the point plus the offset. NAME and TEXT are
                            ' 1.3 times attsizescale tall and other tags attsizescale. The
                            ' rotation matches the insert's.
                            PrintLine((2), "10")
                            PrintLine((2), foundx(pointscount) + justkm)

                            PrintLine((2), "20")
                            PrintLine((2), foundy(pointscount) + justy)
                            If gParams.DXF_2D = 0 Then
                                PrintLine((2), "30")
                                PrintLine((2), foundh(pointscount))
                            Else
                                PrintLine((2), "30")
                                PrintLine((2), 0)
                            End If

                            Select Case Trim(.attriblist(tempcount).Tag)
                                Case ("NAME"), ("TEXT")
                                    PrintLine((2), "40")
                                    PrintLine((2), attsizescale * 1.3)
                                Case Else
                                    PrintLine((2), "40")
                                    PrintLine((2), attsizescale)
                            End Select
                            If angleArr(pointscount) <> 0 Then
                                PrintLine((2), "50")
                                PrintLine((2), angleArr(pointscount))
                            End If
                        End If

                        ' Value (group 1) depends on the tag. Any tag containing NAME, such as
                        ' PNAME, gets the point name. METER and Z1 get the whole part of the
                        ' height, and CENTIMETER and Z2 get the two decimals. Any other tag gets
                        ' its default value from the symbol, or the point name when that value is
                        ' blank.
                        tempstring = Trim(.attriblist(tempcount).Tag)
                        If InStr(tempstring, "NAME", CompareMethod.Text) <> 0 Then
                            PrintLine((2), "1")
                            PrintLine((2), foundn(pointscount))
                        Else
                            Select Case tempstring
                                Case ("METER"), ("Z1")
                                    PrintLine((2), "1")
                                    PrintLine((2), heigthtext)
                                Case ("CENTIMETER"), ("Z2")
                                    PrintLine((2), "1")
                                    PrintLine((2), stringname)
                                Case Else
                                    If Trim(.attriblist(tempcount).value) <> "" Then
                                        PrintLine((2), "1")
                                        PrintLine((2), .attriblist(tempcount).value)
                                    Else
                                        PrintLine((2), "1")
                                        PrintLine((2), foundn(pointscount))
                                    End If
                            End Select
                        End If

                        '2- Attrition tag
                        PrintLine((2), "2")
                        PrintLine((2), Trim(.attriblist(tempcount).Tag))
                        PrintLine((2), "70")
                        PrintLine((2), "0")
                        PrintLine((2), "7")
                        PrintLine((2), "ALREVANMAIN")

                    Next tempcount
                End With
                ' SEQEND ends the ATTRIB run opened by group 66 on the INSERT.
                PrintLine((2), "0")
                PrintLine((2), "SEQEND")
            End If
        Next pointscount

        PrintLine((2), "0")
        PrintLine((2), "ENDSEC")
        PrintLine((2), "0")
        PrintLine((2), "EOF")
        FileClose(2)

        ' When AcadVersion is not set, Main.dxf from the Codes folder is imported before
        ' importit.dxf. The MAINHEB branch cannot run here because SL is MAIN. Both branches of
        ' the next If import importit.dxf in the same way.
        If Not AcadVersion Then
            If SL = "MAINHEB" Then
                temp = AppPath & "\Codes\MainHeb.dxf"
                Call AcadImport(temp, tempkm, 1)
            End If
            If SL = "MAIN" Then
                temp = AppPath & "\Codes\Main.dxf"
                Call AcadImport(temp, tempkm, 1)
            End If
        End If
        Err.Clear()
        If BricscadVersion Then
            temp = AppPath & "\importit.dxf"
            Call AcadImport(temp, tempkm, 1)
        Else
            temp = AppPath & "\importit.dxf"
            Call AcadImport(temp, tempkm, 1)
        End If


        ' From here on, errors no longer go to GETERR: each call carries on and Err is read by
        ' hand. With AcadVersion set and ZwcadVersion not set, the loop polls GetAcadState every
        ' 100 ms until the host reports it is quiescent.
        On Error Resume Next
        Err.Clear()
        If AcadVersion And Not ZwcadVersion Then
            Do While Not acadapp.GetAcadState.IsQuiescent
                Call Sleep(100)
            Loop
        End If
        Err.Clear()

        ' Regenerates the drawing after the import. A failed regen is retried once after 300 ms,
        ' and WaitWhileACADBusy runs only when no error is left in Err.
        If BricscadVersion Then
            icadDoc.Regen(1S)
        Else
            'UPGRADE_WARNING: Couldn't resolve default property of object acadapp.ActiveDocument.Regen. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            acadapp.ActiveDocument.Regen((0))
        End If

        If Err.Number <> 0 Then
            Call Sleep(300)


            If BricscadVersion Then
                icadDoc.Regen(1S)
            Else
                'UPGRADE_WARNING: Couldn't resolve default property of object acadapp.ActiveDocument.Regen. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                acadapp.ActiveDocument.Regen(0S)
            End If
        End If
        If Err.Number = 0 Then Call WaitWhileACADBusy(1000000)
        ' Prepare_DxfImport_All returns a file to import or an empty string. An empty result jumps
        ' to finishbuild and skips the import.
        tempstrng = Prepare_DxfImport_All(False)

        If tempstrng <> "" Then
            tryimport = True
            countries = 0
        Else
            GoTo finishbuild
        End If

TryImportagain:
        ' The prepared file is imported only when IsImport is True. With BricscadVersion set, the
        ' insertion point is a library point at 0,0,0. Otherwise tempkm, a three-element array of
        ' zeros, is passed.
        If IsImport Then
            If BricscadVersion Then
                found01 = CType(UpgradeSupport.IntelliCADApplication_definst.Library, IntelliCAD.IIcadLibrary).CreatePoint(0, 0, 0)
                Call AcadImport(tempstrng, found01, 1)
            Else
                Call AcadImport(tempstrng, tempkm, 1)
            End If
        End If
        tryimport = False
finishbuild:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Call Sleep(100)
        ' Reaching here returns True, whether or not a prepared file was imported.
        CreateDesignBlocks = True
        Exit Function
GETERR:
        ' While tryimport is set, the handler waits 200 ms and resumes at TryImportagain, counting
        ' attempts in countries. Once countries passes 10, it resumes at the statement after the
        ' failing one.
        If tryimport Then
            If countries > 10 Then Resume Next
            Call Sleep(200)
            countries = countries + 1
            Resume TryImportagain
        End If
        ' Error 9 in the collection phase (RO = 1) grows all seven arrays to foundcount + 100, and
        ' Resume re-runs the failing statement. With foundcount at 500, the arrays become 0 to
        ' 600. Any other error restores the cursor and returns Nothing.
        Select Case Err.Number
            Case 9
                If RO = 1 Then
                    ReDim Preserve foundn(foundcount + 100)
                    ReDim Preserve foundx(foundcount + 100)
                    ReDim Preserve foundy(foundcount + 100)
                    ReDim Preserve foundh(foundcount + 100)
                    ReDim Preserve foundcode(foundcount + 100), blockindex(foundcount + 100), angleArr(foundcount + 100)
                    Resume
                End If
        End Select
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Function

    ''' <summary>
    ''' Topo counterpart of CreateDesignBlocks. It reads the project's .tco file, uses the block set
    ''' named by labelset and puts each insert on its block's own layer. Attribute values also
    ''' follow the BlockAttributesShow flags. Points are read only when Topo is True; otherwise the
    ''' file holds no INSERTs and no BLOCK definitions. Returns True at the end, and Nothing on an
    ''' empty set or an unhandled error.
    ''' </summary>
    Function CreateBlocks(ByVal Scales As Short, ByVal Topo As Boolean, ByVal Design As Boolean) As Object
        Dim pointscount As Integer
        On Error GoTo GETERR

        Dim foundcount As Integer

        Dim foundx() As Double
        Dim foundy() As Double
        Dim foundh() As Single
        Dim foundn() As String
        Dim foundcode() As String
        Dim blockindex() As Short
        Dim angleArr() As Short

        Dim temptext As String
        Dim heigthtext As String
        Dim stringname As String
        Dim tempstring As String
        Dim pathstyle As String
        Dim tempcount As Short
        Dim found01 As Object
        Dim attrib() As codesattribtype
        Dim notstart As Boolean
        Dim usedblock() As Boolean
        Dim tempkm(2) As Double
        Dim attsizescale As Single
        Dim tempstrng As String
        Dim ToDelete(6) As String
        Dim iprogress As Single
        Dim justkm As Double
        Dim justy As Double
        Dim xpoint As Double
        Dim ypoint As Double
        Dim angleT As Double
        Dim toindex As Short
        Dim itext As String
        Dim reader As System.IO.StreamReader
        Dim gParams As GeneralParameters.Parameters

        Dim tryimport As Boolean
        Dim countries As Integer
        Dim ititle As Object

        Dim temp As String
        Dim RO As Short

        Call GlobalParams.generalParam.readparameters(gParams)
        ' OpenMainSet with no argument loads the set named by labelset.
        Call OpenMainSet()
        If Myblockcount = 0 Then Exit Function
        ReDim attrib(Myblockcount)
        ReDim usedblock(Myblockcount)
        ToDelete(1) = "CIVIL"
        ToDelete(2) = "CIVIL-Z"
        ToDelete(3) = "CIVIL-DRAW"
        ToDelete(4) = "CIVIL-NAME"
        ToDelete(5) = "CIVIL-NONAME"
        ToDelete(6) = "CIVIL-TEXT"

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        If Scales < 1 Then
            attsizescale = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
        Else
            attsizescale = scale_c((Scales))
        End If

        attsizescale = (attsizescale * 0.004)

        ' labelOrgset is the set name trimmed, upper-cased and cut at the first NUL, so main
        ' followed by NULs becomes MAIN. When a NUL was present, gParams.labelset is replaced by
        ' this upper-cased name, which WriteStyle and the symbol path use later.
        Dim labelOrgset As String
        labelOrgset = UCase(Trim(gParams.labelset))
        Dim IZ As Integer
        IZ = InStr(labelOrgset, Chr(0), CompareMethod.Text)
        If (IZ > 0) Then
            labelOrgset = Left(labelOrgset, IZ - 1)
            gParams.labelset = labelOrgset
        End If


        RO = 1
        gSEEKCODE = True

        notstart = False
        If Topo = True Then
            If Topo = True Then

                'get all topo block with height
                notstart = True
                ' The arrays are sized only for a non-empty Tpontslist. Otherwise they stay
                ' unallocated, the first store raises error 91, and GETERR allocates them. A file
                ' with more points than the list raises error 9 and grows them the same way.
                If MyTopo.Tpontslist.Count > 0 Then
                    ReDim foundn(MyTopo.Tpontslist.Count), foundx(MyTopo.Tpontslist.Count), foundy(MyTopo.Tpontslist.Count), foundh(MyTopo.Tpontslist.Count)
                    ReDim foundcode(MyTopo.Tpontslist.Count), blockindex(MyTopo.Tpontslist.Count), angleArr(MyTopo.Tpontslist.Count)
                End If


                pathstyle = ".tco"



                ' Coordinates come from the text file project & .tco, one point per line.
                ' coor_findSTR parses each line into the same globals that CoorFindFromList sets.
                reader = My.Computer.FileSystem.OpenTextFileReader(project & pathstyle)
                While Not reader.EndOfStream
                    ' The check uses foundcount, which only rises on accepted lines.
                    ' DoEventsSafetly therefore also runs on every rejected line while foundcount
                    ' sits at a multiple of 5000, including before the first accepted point.
                    If foundcount Mod 5000 = 0 Then
                        Call DoEventsSafetly()
                    End If

                    itext = reader.ReadLine()
                    Call coor_findSTR(itext)
                    If (findx <> -5000.555) And (findy <> -5000.555) Then
                        ' A height of -5000 is stored as 0. A point without a code is looked up as
                        ' HEIGHT, so it takes the first block whose code is HEIGHT or a prefix of
                        ' it.
                        If findh = -5000 Then findh = 0
                        If gCOD = "" Then gCOD = "HEIGHT"
                        foundcount = foundcount + 1
                        foundn(foundcount) = findn
                        foundx(foundcount) = findx
                        foundy(foundcount) = findy
                        foundh(foundcount) = findh
                        foundcode(foundcount) = gCOD

                        blockindex(foundcount) = listlookup(myblock, Myblockcount, gCOD)
                        angleArr(foundcount) = gAngle
                    End If
                End While
                reader.Close()
            End If
            ' From here, array overflows are no longer handled by growing the arrays.
            RO = 0

            If notstart Then

                ititle = ("CIVIL,CIVIL-Z,CIVIL-DRAW,CIVIL-NAME," & "CIVIL-NONAME,CIVIL-TEXT")
                If AcadVersion Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object acadapp.ActiveDocument.SendCommand. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                    acadapp.ActiveDocument.SendCommand("wdel " & ititle & vbCr)
                ElseIf BricscadVersion Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object ICAD.RunCommand. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                    ICAD.RunCommand("wdel " & ititle & vbCr)
                    Call Sleep(500)
                End If
            End If
            'make sure block on layer 0
        End If

        ' For sets other than MAIN and MAINHEB, each used block's layer is cleared once, while
        ' points without a match take the default slot and clear its layer every time. The default
        ' block's layer is then cleared for every set. myblock(Default_BlockIndex) is the block
        ' for slot Default_BlockIndex + 1.
        For pointscount = 1 To foundcount
            If (blockindex(pointscount) <> -1) And (blockindex(pointscount) <> 0) Then
                If Not (usedblock(blockindex(pointscount))) Then
                    If labelOrgset <> "MAIN" And labelOrgset <> "MAINHEB" Then Call ACAD_ClearLayer(Trim(myblock(blockindex(pointscount) - 1).Layer), 1)
                    usedblock(blockindex(pointscount)) = True
                End If
            Else
                blockindex(pointscount) = gParams.Default_BlockIndex + 1
                If labelOrgset <> "MAIN" And labelOrgset <> "MAINHEB" Then Call ACAD_ClearLayer(Trim(myblock(blockindex(pointscount) - 1).Layer), 1)
            End If
        Next pointscount
        Call ACAD_ClearLayer(Trim(myblock(gParams.Default_BlockIndex).Layer), 1)

        For pointscount = 1 To Myblockcount
            usedblock(pointscount) = False
        Next pointscount

        FileClose(2)
        FileOpen(2, AppPath & "\importit.dxf", OpenMode.Output)
        PrintLine((2), "0")
        PrintLine((2), "SECTION")
        PrintLine((2), "2")
        PrintLine((2), "HEADER")
        PrintLine((2), "9")
        PrintLine((2), "$ACADVER")
        PrintLine((2), "1")
        PrintLine((2), "AC1009")
        PrintLine((2), "9")

        If BricscadVersion Then
            PrintLine((2), "$HANDSEED")
            PrintLine((2), "5")
            PrintLine((2), "3B5")
            PrintLine((2), "9")
        End If
        PrintLine((2), "$TEXTSTYLE")
        PrintLine((2), "7")
        PrintLine((2), "MONOTXT")
        PrintLine((2), "0")
        PrintLine((2), "ENDSEC")


        ' WriteStyle trims gParams.labelset in place (ByRef) and writes the TABLES section with
        ' the ALREVANMAIN style and the CIVIL layers.
        Call WriteStyle(gParams.labelset)

        ' Symbol files come from AppPath\codes\ followed by labelset, for example
        ' AppPath\codes\MAIN.
        pathstyle = AppPath & "\codes\" & Trim(gParams.labelset)

        PrintLine((2), "0")
        PrintLine((2), "SECTION")
        PrintLine((2), "2")
        PrintLine((2), "BLOCKS")

        For pointscount = 1 To foundcount
            If blockindex(pointscount) <> -1 Then
                If Not (usedblock(blockindex(pointscount))) Then
                    ' labelOrgset decides how enterblockintofile skips the symbol file's leading
                    ' part. MAIN and MAINHEB start at the first ATTDEF, and other sets start at
                    ' the ENTITIES section.
                    found01 = enterblockintofile(pathstyle, 2, myblock(blockindex(pointscount) - 1), attrib(blockindex(pointscount) - 1), labelOrgset)
                    usedblock(blockindex(pointscount)) = True
                End If
            End If
        Next pointscount

        PrintLine((2), "0")
        PrintLine((2), "ENDSEC")
        PrintLine((2), "0")
        PrintLine((2), "SECTION")
        PrintLine((2), "2")
        PrintLine((2), "ENTITIES")

        iprogress = 1
        ew.ProgressBar.Visible = True
        percent = 20.0!
        ' toindex is one percent of the point count. It is used only when there are 1000 points or
        ' more, so it is at least 10 and the Mod never divides by zero. With 2500 points the bar
        ' updates every 25 points; below 1000 it updates on each point.
        toindex = Int(foundcount / 100)

        For pointscount = 1 To foundcount
            If foundcount >= 1000 Then
                If pointscount Mod toindex = 0 Then
                    iprogress = CSng(20 / foundcount)
                    iprogress = CShort(iprogress * pointscount)

                    If iprogress > 100 Then iprogress = 100
                    ew.ProgressBar.Value = CInt(iprogress)
                End If
            Else
                iprogress = CSng(20 / foundcount)
                iprogress = CShort(iprogress * pointscount)

                If iprogress > 100 Then iprogress = 100
                ew.ProgressBar.Value = CInt(iprogress)
            End If
            If blockindex(pointscount) <> -1 Then

                PrintLine((2), "0")
                PrintLine((2), "INSERT")
                PrintLine((2), "8")
                ' Unlike the design inserts, each insert sits on its block's own layer, without a
                ' prefix.
                PrintLine((2), Trim(myblock(blockindex(pointscount) - 1).Layer))
                PrintLine((2), "66")
                PrintLine((2), "1")
                PrintLine((2), "2")
                PrintLine((2), Trim(myblock(blockindex(pointscount) - 1).block))

                If DecimalComma Then

                Else
                    PrintLine((2), "10")
                    PrintLine((2), foundx(pointscount))
                    PrintLine((2), "20")
                    PrintLine((2), foundy(pointscount))
                    If gParams.DXF_2D = 0 Then
                        PrintLine((2), "30")
                        PrintLine((2), foundh(pointscount))
                    Else
                        PrintLine((2), "30")
                        PrintLine((2), 0)
                    End If
                    PrintLine((2), "41")
                    PrintLine((2), attsizescale)
                    PrintLine((2), "42")
                    PrintLine((2), attsizescale)
                    If angleArr(pointscount) <> 0 Then
                        PrintLine((2), "50")
                        PrintLine((2), angleArr(pointscount))
                    End If
                End If

                temptext = Extensions.Format(foundh(pointscount), "0.00")
                heigthtext = Mid(temptext, 1, Len(temptext) - 3)
                stringname = Right(temptext, 2)


                With attrib(blockindex(pointscount) - 1)
                    For tempcount = 1 To .AttribCount
                        PrintLine((2), "0")
                        PrintLine((2), "ATTRIB")
                        PrintLine((2), "8")
                        PrintLine((2), Trim(.attriblist(tempcount).Layer))

                        If Not BricscadVersion Then
                            PrintLine((2), "62")
                            PrintLine((2), "256")
                        End If
                        Select Case Trim(.attriblist(tempcount).Tag)
                            Case "METER"
                                justkm = -(Len(heigthtext) + 0.5) * attsizescale

                            Case ("Z1")
                                justkm = -(Len(heigthtext)) * attsizescale + (.attriblist(tempcount).X * attsizescale) * 0.8

                            Case ("NAME")
                                justkm = (-Len(foundn(pointscount))) / 2 * attsizescale

                            Case ("TEXT")
                                justkm = (-Len(.attriblist(tempcount).value)) / 2 * attsizescale

                            Case ("Z2")
                                justkm = .attriblist(tempcount).X * attsizescale
                            Case Else
                                justkm = .attriblist(tempcount).X * attsizescale
                        End Select
                        Select Case Trim(.attriblist(tempcount).Tag)
                            Case ("TEXT")
                                justy = (.attriblist(tempcount).Y * attsizescale) + 0.1
                            Case Else
                                justy = (.attriblist(tempcount).Y * attsizescale)
                        End Select

                        If angleArr(pointscount) <> 0 Then
                            xpoint = justkm
                            ypoint = justy
                            angleT = -angleArr(pointscount) * 3.141594653898 / 180
                            justkm = (xpoint * Math.Cos(angleT)) + (ypoint * Math.Sin(angleT))
                            justy = (xpoint * -Math.Sin(angleT)) + (ypoint * Math.Cos(angleT))

                        End If


                        If DecimalComma Then

                        Else
                            PrintLine((2), "10")
                            PrintLine((2), foundx(pointscount) + justkm)

                            PrintLine((2), "20")
                            PrintLine((2), foundy(pointscount) + justy)
                            If gParams.DXF_2D = 0 Then
                                PrintLine((2), "30")
                                PrintLine((2), foundh(pointscount))
                            Else
                                PrintLine((2), "30")
                                PrintLine((2), 0)
                            End If

                            Select Case Trim(.attriblist(tempcount).Tag)
                                Case ("NAME"), ("TEXT")
                                    PrintLine((2), "40")
                                    PrintLine((2), attsizescale * 1.3)
                                Case Else
                                    PrintLine((2), "40")
                                    PrintLine((2), attsizescale)
                            End Select
                            If angleArr(pointscount) <> 0 Then
                                PrintLine((2), "50")
                                PrintLine((2), angleArr(pointscount))
                            End If
                        End If

                        tempstring = Trim(.attriblist(tempcount).Tag)
                        ' The NAME value is the point name when BlockAttributesShowName is False,
                        ' and empty when it is True.
                        If InStr(tempstring, "NAME", CompareMethod.Text) <> 0 Then
                            If Not gParams.BlockAttributesShowName Then
                                PrintLine((2), "1")
                                PrintLine((2), foundn(pointscount))
                            Else
                                PrintLine((2), "1")
                                PrintLine((2), "")
                            End If
                        Else
                            Select Case tempstring
                                Case ("METER"), ("Z1")
                                    PrintLine((2), "1")
                                    PrintLine((2), heigthtext)
                                Case ("CENTIMETER"), ("Z2")
                                    PrintLine((2), "1")
                                    PrintLine((2), stringname)
                                ' HEIGHT gets the full 0.00 text, such as 123.46, when
                                ' BlockAttributesShowElevation is False, and is empty otherwise.
                                Case "HEIGHT"
                                    If Not gParams.BlockAttributesShowElevation Then
                                        PrintLine((2), "1")
                                        PrintLine((2), temptext)
                                    Else
                                        PrintLine((2), "1")
                                        PrintLine((2), "")
                                    End If
                                ' Other tags keep their default value only when it is non-blank
                                ' and BlockAttributesShowAdditionalData is False. Unlike the
                                ' design writer, there is no fall-back to the point name.
                                Case Else
                                    If Trim(.attriblist(tempcount).value) <> "" And Not gParams.BlockAttributesShowAdditionalData Then
                                        PrintLine((2), "1")
                                        PrintLine((2), .attriblist(tempcount).value)
                                    Else
                                        PrintLine((2), "1")
                                        PrintLine((2), "")
                                    End If
                            End Select
                        End If

                        '2- Attrition tag
                        PrintLine((2), "2")
                        PrintLine((2), Trim(.attriblist(tempcount).Tag))
                        PrintLine((2), "70")
                        PrintLine((2), "0")
                        ' ALREVANMAIN is the style WriteStyle puts into the TABLES section, so
                        ' both names must change together.
                        PrintLine((2), "7")
                        PrintLine((2), "ALREVANMAIN")

                    Next tempcount
                End With
                PrintLine((2), "0")
                PrintLine((2), "SEQEND")
            End If
        Next pointscount

        PrintLine((2), "0")
        PrintLine((2), "ENDSEC")
        PrintLine((2), "0")
        PrintLine((2), "EOF")
        FileClose(2)

        ' When AcadVersion is not set, the matching codes drawing (MainHeb.dxf or Main.dxf) is
        ' imported first, and other sets import nothing extra. importit.dxf is imported in every
        ' case.
        If Not AcadVersion Then
            If labelOrgset = "MAINHEB" Then
                temp = AppPath & "\Codes\MainHeb.dxf"
                Call AcadImport(temp, tempkm, 1)
            End If
            If labelOrgset = "MAIN" Then
                temp = AppPath & "\Codes\Main.dxf"
                Call AcadImport(temp, tempkm, 1)
            End If
        End If
        Err.Clear()
        If BricscadVersion Then
            temp = AppPath & "\importit.dxf"
            Call AcadImport(temp, tempkm, 1)
        Else
            temp = AppPath & "\importit.dxf"
            Call AcadImport(temp, tempkm, 1)

        End If


        On Error Resume Next
        Err.Clear()
        If AcadVersion And Not ZwcadVersion Then
            Do While Not acadapp.GetAcadState.IsQuiescent
                Call Sleep(100)
            Loop
        End If
        Err.Clear()

        If BricscadVersion Then
            icadDoc.Regen(1S)
        Else
            'UPGRADE_WARNING: Couldn't resolve default property of object acadapp.ActiveDocument.Regen. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            acadapp.ActiveDocument.Regen((0))
        End If

        If Err.Number <> 0 Then
            Call Sleep(300)


            If BricscadVersion Then
                icadDoc.Regen(1S)
            Else
                'UPGRADE_WARNING: Couldn't resolve default property of object acadapp.ActiveDocument.Regen. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
                acadapp.ActiveDocument.Regen((0))
            End If
        End If
        If Err.Number = 0 Then Call WaitWhileACADBusy(1000000)
        tempstrng = Prepare_DxfImport_All(False)

        If tempstrng <> "" Then
            tryimport = True
            countries = 0
        Else
            GoTo finishbuild
        End If

' No import happens at this label; tryimport is only cleared before finishing.
TryImportagain:

        tryimport = False
finishbuild:
        Cursor.Current = System.Windows.Forms.Cursors.Default
        Call Sleep(100)
        CreateBlocks = True
        Exit Function
GETERR:
        If tryimport Then
            If countries > 10 Then Resume Next
            Call Sleep(200)
            countries = countries + 1
            Resume TryImportagain
        End If
        Select Case Err.Number
            ' Errors 9 and 91 in the reading phase grow or allocate the seven arrays to foundcount
            ' + 100 and retry the failing statement. Error 91 covers the arrays left unallocated
            ' when Tpontslist is empty.
            Case 9, 91
                If RO = 1 Then
                    ReDim Preserve foundn(foundcount + 100)
                    ReDim Preserve foundx(foundcount + 100)
                    ReDim Preserve foundy(foundcount + 100)
                    ReDim Preserve foundh(foundcount + 100)
                    ReDim Preserve foundcode(foundcount + 100), blockindex(foundcount + 100), angleArr(foundcount + 100)
                    Resume
                End If
        End Select
        Cursor.Current = System.Windows.Forms.Cursors.Default
    End Function

    ''' <summary>
    ''' Copies one symbol file into the BLOCKS section as a block named myblock.block with base
    ''' point 0,0,0, and records its ATTDEFs in blockAttrib. The symbol file is FileN with its last
    ''' three characters replaced by dxf, so TREE.DWG is read as TREE.dxf under mypath. Pairs are
    ''' read as a group-code line followed by a value line. Callers pass 2 as slotnumber, the same
    ''' file the header prints write to. Returns True when the copy ends normally.
    ''' </summary>
    Public Function enterblockintofile(ByVal mypath As String, ByVal slotnumber As Short, ByRef myblock As BlockType, ByRef blockAttrib As codesattribtype, ByRef myset As String) As Object
        On Error GoTo errenterblockintofile

        Dim myvalue As String
        Dim mykey As String
        Dim checkA As Boolean
        Dim finishIt As Boolean
        Dim gParams As GeneralParameters.Parameters


        Call GlobalParams.generalParam.readparameters(gParams)

        'enter the block name

        PrintLine((2), "0")
        PrintLine((2), "BLOCK")
        PrintLine((slotnumber), "2")
        PrintLine((slotnumber), Trim(myblock.block))
        ' Group 70 with value 2 flags a block that has attribute definitions. The base point is
        ' the origin.
        PrintLine((2), "70")
        PrintLine((2), "2")
        PrintLine((2), "10")
        PrintLine((2), "0")
        PrintLine((2), "20")
        PrintLine((2), "0")
        PrintLine((2), "30")
        PrintLine((2), "0")
        Dim tempstring As String
        tempstring = Trim(myblock.FileN)
        tempstring = Left(tempstring, Len(tempstring) - 3) & "dxf"

        ' File 20 is the symbol file, while file 2 stays open for output.
        FileClose(20)
        FileOpen(20, mypath & "\" & tempstring, OpenMode.Input)
        ' Skip phase. For MAIN and MAINHEB it stops on the pair 0/ATTDEF and leaves that pair
        ' current, so copying starts with the first attribute definition and anything before it is
        ' dropped. Other sets stop on 2/ENTITIES and read one more pair, so copying starts with
        ' the first entity of that section. Val tolerates spaces around a group code.
        Do While Not EOF(20) And Not finishIt

            myvalue = LineInput(20)
            mykey = LineInput(20)

            If myset = "MAIN" Or myset = "MAINHEB" Then

                If Val(myvalue) = Val("0") Then
                    If mykey = "ATTDEF" Then
                        finishIt = True
                    End If
                End If
            Else

                If Val(myvalue) = Val("2") Then
                    If mykey = "ENTITIES" Then
                        finishIt = True
                        myvalue = LineInput(20)
                        mykey = LineInput(20)
                    End If
                End If
            End If


        Loop
        ' Copy phase. Each pair is written out as read, after its attribute fields are noted. The
        ' next pair is read at the end of the loop, so a pair read just as the file ends is never
        ' written.
        finishIt = False


        ' Copies pairs until a 0/ENDSEC or 0/ENDBLK and writes ENDBLK in its place. The block
        ' definition therefore always closes with ENDBLK, whichever end is met first, and also
        ' when the file ends first (a MAIN symbol without ATTDEF is read to its end by the skip).
        Do While Not EOF(20) And Not finishIt
            ' checkA is on from an ATTDEF pair until the next group 0. The tag, value, layer and
            ' position groups in between therefore land in the newest attriblist entry. A later 11
            ' or 21 overwrites the 10 or 20 value.
            If Val(myvalue) = 0 And (mykey = "ATTDEF") Then 'get all the attribution tag for those block without codes
                With blockAttrib
                    .AttribCount = .AttribCount + 1
                    ReDim Preserve .attriblist(.AttribCount)
                End With
                checkA = True

            Else
                If Val(myvalue) = 0 Then checkA = False
            End If
            If checkA Then
                If Val(myvalue) = 2 Or Val(myvalue) = 10 Or Val(myvalue) = 20 Or _
                    Val(myvalue) = 1 Or Val(myvalue) = 8 Or Val(myvalue) = 11 _
                    Or Val(myvalue) = 21 Then
                    With blockAttrib.attriblist(blockAttrib.AttribCount)
                        Select Case Val(myvalue)
                            Case 2
                                .Tag = mykey
                            Case 10, 11
                                .X = ConvertPoint(mykey)
                            Case 20, 21
                                .Y = ConvertPoint(mykey)
                            Case 1
                                .value = mykey
                            Case 8
                                .Layer = mykey
                        End Select
                    End With
                End If

            End If

            If Val(myvalue) = 0 And (mykey = "ENDSEC" Or mykey = "ENDBLK") Then
                finishIt = True
                PrintLine((slotnumber), "0")
                PrintLine((slotnumber), "ENDBLK")
            Else
                PrintLine((slotnumber), myvalue)
                PrintLine((slotnumber), mykey)
            End If
            myvalue = LineInput(20)
            mykey = LineInput(20)

        Loop
        If Not finishIt Then
            PrintLine((slotnumber), "0")
            PrintLine((slotnumber), "ENDBLK")
        End If
        FileClose(20)
        enterblockintofile = True
        Exit Function
errenterblockintofile:
        ' Only a missing file (53) is reported. In every error case the function returns Nothing
        ' instead of True. The BLOCK header is already written, so unless the copy wrote its
        ' ENDBLK the block is closed here (empty when the symbol file is missing).
        If Err.Number = 53 Then
            MsgBox(Trim(myblock.FileN) & " " & _
                convertstring("file not found", gParams.lang), 16, AppVerName)
        End If
        If Not finishIt Then
            PrintLine((slotnumber), "0")
            PrintLine((slotnumber), "ENDBLK")
        End If

    End Function

    ''' <summary>
    ''' Returns a 1-based slot: index + 1 of the first block whose trimmed Code equals cod, or is a
    ''' case-insensitive prefix of it, so code "TREE" also matches "TREE12". 0 means no match; -1
    ''' means an empty set or an exception. A result above myblockcount, which only the last slot
    ''' can give, is replaced by the default block's slot, Default_BlockIndex + 1, as the callers
    ''' do for 0 and -1. Callers subtract 1 to index myblock.
    ''' </summary>
    Function listlookup(ByRef myblock() As BlockType, ByRef myblockcount As Short, ByVal cod As String) As Short
        Dim index As Short

        Dim gParams As GeneralParameters.Parameters

        Try
            cod = Trim(cod)

            If myblockcount = 0 Then
                listlookup = -1
                Exit Function
            End If

            ' Checks indices 0 to myblockcount in order and keeps the first hit. An entry whose
            ' trimmed Code is blank matches every cod, because InStr with an empty search string
            ' returns 1. After sortmyblock, shorter codes come before longer ones that start with
            ' them, so with codes TR and TREE, cod TREE12 maps to TR.
            For index = 0 To myblockcount
                If Trim(myblock(index).Code) = cod Or InStr(LCase(Trim(cod)), LCase(Trim(myblock(index).Code)), CompareMethod.Text) = 1 Then
                    listlookup = index + 1
                    Exit For
                End If

            Next index
            If listlookup > myblockcount Then

                Call GlobalParams.generalParam.readparameters(gParams)
                listlookup = gParams.Default_BlockIndex + 1


            End If

            listlookup = listlookup
        Catch ex As Exception
            listlookup = -1
        End Try

    End Function

    ''' <summary>
    ''' Loads the set named by labelset into myblock, one 96-byte random-access record per block,
    ''' and sets Myblockcount. If the .set file cannot be opened, labelset is switched to Default
    ''' and saved, a Default folder is made, and an empty Default.set is opened and closed, leaving
    ''' Myblockcount at 0. Returns True on that path and after a normal read. An error during the
    ''' record loop ends with Nothing and Myblockcount unchanged.
    ''' </summary>
    Function loadmyblock() As Object
        Dim text As String
        Dim index As Short
        Dim fd As Object


        On Error GoTo loadmyblockerr

        Dim gParams As GeneralParameters.Parameters


        Call GlobalParams.generalParam.readparameters(gParams)
        ' myblock restarts with 51 empty entries.
        ReDim myblock(50)
        text = Trim(gParams.labelset)
        Dim IZ As Integer
        IZ = InStr(text, Chr(0), CompareMethod.Text)
        ' The set name is cut at its first NUL, so Main followed by NULs opens
        ' Codes\Main\Main.set.
        If (IZ > 0) Then
            text = Left(text, IZ - 1)
        End If

        On Error Resume Next
        FileClose(2)
        FileOpen(2, AppPath & "\Codes\" & text & "\" & text & ".set", OpenMode.Random, , , 96)
        If Err.Number <> 0 Then

            text = "Default"
            gParams.labelset = text
            fd.caption = text
            Call GlobalParams.generalParam.writeparameters(gParams)

            MkDir(AppPath & "\Codes\" & text)
            FileClose(2)
            FileOpen(2, AppPath & "\Codes\" & text & "\" & text & ".set", OpenMode.Random, , , 96)
            FileClose(2)
        Else
            Err.Clear()
            ' Record 1 goes to myblock(0), and the loop then reads record index + 1 into
            ' myblock(index). The array grows by 20 spare entries whenever it runs out. If record
            ' 1 cannot be read, the count ends at 0.
            FileGet(2, myblock(index), 1)
            If Err.Number = 0 Then
                On Error GoTo loadmyblockerr
                index = 0
                Do Until EOF(2)
                    index = index + 1
                    If index > myblock.Length - 1 Then ReDim Preserve myblock(index + 20)
                    FileGet(2, myblock(index), index + 1)
                Loop
                FileClose(2)
            End If
        End If

        FileClose(2)
        ' Myblockcount is the last index the loop filled.
        Myblockcount = index
        loadmyblock = True
        Exit Function
loadmyblockerr:
    End Function
    ''' <summary>
    ''' Exchange sort of myblock(0) to myblock(Myblockcount) into ascending Code order, compared
    ''' case-insensitively under Option Compare Text. Swaps go through sendmyblock, which copies
    ''' block, Code, color, CodeUsed, FileN and Layer one by one. Returns True, or Nothing if an
    ''' error stops it part-way, which leaves the array partly sorted.
    ''' </summary>
    Function sortmyblock() As Object

        On Error GoTo sortmyblockerr


        Dim ITEM1 As Short
        Dim ITEM2 As Short
        Dim temp As BlockType

        For ITEM1 = 0 To Myblockcount - 1
            For ITEM2 = ITEM1 + 1 To Myblockcount
                If myblock(ITEM1).Code > myblock(ITEM2).Code Then
                    sendmyblock(myblock(ITEM1), temp)
                    sendmyblock(myblock(ITEM2), myblock(ITEM1))
                    sendmyblock(temp, myblock(ITEM2))
                End If
            Next ITEM2

        Next ITEM1
        sortmyblock = True
        Exit Function
sortmyblockerr:
    End Function

    ''' <summary>
    ''' Field-by-field copy that sortmyblock uses for its three-step swap through temp.
    ''' </summary>
    Sub sendmyblock(ByRef Source As BlockType, ByRef target As BlockType)
        target.block = Source.block
        target.Code = Source.Code
        target.color = Source.color
        target.CodeUsed = Source.CodeUsed
        target.FileN = Source.FileN
        target.Layer = Source.Layer
    End Sub


    ''' <summary>
    ''' Looks up the layer's name in the Layers table of the project's .prj. Returns the ACAD_Styles
    ''' value, or ALREVANMAIN when that column is null. Returns Nothing when no row matches or any
    ''' step fails.
    ''' </summary>
    Public Function GetStyleByLayer(ByRef Layer As Short) As String
        On Error GoTo errGetStyleByLayer
        Dim myLayer As String
        'UPGRADE_NOTE: wks was upgraded to wks_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Dim wks_Renamed As DAO.Workspace
        Dim curDB As DAO.Database
        Dim rsTable As DAO.Recordset

        ' AlreVanLayersNames maps the layer number to the name searched in the Layers table.
        myLayer = AlreVanLayersNames(Layer)

        ' Opens the project database, project & .prj, through the default DAO workspace.
        wks_Renamed = DAODBEngine_definst.Workspaces(0) 'opens the DaoEngine and gets the default workspace
        curDB = wks_Renamed.OpenDatabase(project & ".prj")
        ' Single quotes in the name are doubled before it goes into the SQL text, so A'B is
        ' searched as 'A''B'.
        rsTable = curDB.OpenRecordset("select * from Layers where Layers_Name = '" & Replace(myLayer, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' With no matching row, the result stays Nothing, and the database and workspace are still
        ' closed.
        If rsTable.RecordCount > 0 Then

            If Not IsDBNull(rsTable.Fields("ACAD_Styles").Value) Then
                GetStyleByLayer = rsTable.Fields("ACAD_Styles").Value
            Else
                GetStyleByLayer = "ALREVANMAIN"
            End If

        End If
        curDB.Close()
        wks_Renamed.Close()
        curDB = Nothing
        wks_Renamed = Nothing
        Exit Function

' Any failure, including a failed open, lands here. The database is closed if it was opened, the
' workspace is closed, and any result already assigned is returned.
errGetStyleByLayer:
        Err.Clear()
        If Not curDB Is Nothing Then curDB.Close()
        wks_Renamed.Close()
        curDB = Nothing
        wks_Renamed = Nothing
        Exit Function
    End Function

    ''' <summary>
    ''' Draws the topo or design points into up to three DXF files. Markers and codes go to Layer +
    ''' 2 (always), heights to Layer + 1 (status2 = 1) and names to Layer (status1 = 1). status3
    ''' adds a circle, status4 a cross, status6 the code, status5 brackets around the height and
    ''' status8 a millimetre height. status7 picks layout 0 (height split around the point) or 1
    ''' (labels stacked above). nopoints and noheights come back True unless a point or a height was
    ''' drawn. Returns False on Escape or an error.
    ''' </summary>
    Public Function CreatePoints(ByVal Layer As Short, ByVal status1 As Short, ByVal status2 As Short, ByVal status3 As Short, ByVal status4 As Short, ByVal status5 As Short, ByVal status6 As Short, ByVal status7 As Short, ByRef nopoints As Boolean, ByRef noheights As Boolean, ByVal status8 As Short) As Boolean
        On Error GoTo erro_roterr
        Dim extentsStruct As DXFINVB.LogRECT
        Dim fileN As String
        Dim temp As String
        Dim text As String
        Dim heigthtext As String
        Dim variouspara(3) As String
        Dim variouspara2(3) As String

        Dim pointscount As Integer
        Dim cpoints As Boolean
        Dim justy As Double
        Dim maxio As Integer
        Dim size As Single
        Dim size2 As Single


        Dim helting As Double
        Dim Justx As Double
        Dim index As Short
        Dim lena As Integer
        Dim ACADPOINTS(3000) As String
        Dim tempr As Integer
        Dim ivpsy As Object
        Dim impsy As Object
        Dim tempx As String
        Dim littleindex As Integer
        Dim littleindex2 As Integer
        Dim templist As List(Of String)
        Dim DXFList As List(Of String)
        Dim DXFlist2 As List(Of String)
        Dim points As List(Of MyTopo.TDpoints)
        Dim gParams As GeneralParameters.Parameters

        Dim currec As MyTopo.TDpoints

        nopoints = True
        noheights = True

        ' status6 = 1 sets gSEEKCODE before the point lookups. It is cleared on the normal and
        ' error exits.
        If status6 = 1 Then gSEEKCODE = True
        Select Case Layer
            Case LayersName("Topopointsnames")
                fileN = ".Tco"
                points = MyTopo.Tpontslist
            Case LayersName("Designpointsnames")
                fileN = ".Dco"
                points = MyTopo.Dpontslist
        End Select

        Call GlobalParams.generalParam.readparameters(gParams)
        temp = convertstring("Creating layer...", gParams.lang)
        Call printstatus(temp, -1)


        ' Builds the file suffixes and layer names for the three layers. With Layer 12,
        ' variouspara(1..3) are .l12, .l13 and .l14, and variouspara2(1..3) are LAYER12, LAYER13
        ' and LAYER14. Trim removes the leading space Str gives a positive number.
        For index = 0 To 2
            text = Trim(Str(CShort(Layer + index)))
            variouspara(index + 1) = ".l" & text
            variouspara2(index + 1) = "LAYER" & text
        Next index

        ' The coordinate file is scanned only when the scale must be derived. That happens for
        ' topo points with automatic scale, or for design points with automatic scale while the
        ' topo symbols layer is off (with it on, the drawing-wide extents are used below).
        If ((Layer = LayersName("Topopointsnames")) And (layersScaleIndex(LayersName("Topopointsnames")) < 1)) Or ((Layer = LayersName("Designpointsnames")) And (layersScaleIndex(LayersName("Designpointsnames")) < 1) And (isLayerOn(LayersName("Topopointssymbols")) = 0)) Then
            ' The extents start inverted at plus and minus 3e7, so the first accepted point sets
            ' all four sides. Lines beginning with / are skipped.
            extentsStruct.left_Renamed = 3.0E+7
            extentsStruct.right_Renamed = -3.0E+7
            extentsStruct.Top = -3.0E+7
            extentsStruct.bottom = 3.0E+7
            FileClose(5)
            FileOpen(5, project & fileN, OpenMode.Input)
            Do While Not EOF(5)
                temp = LineInput(5)
                If Left(temp, 1) <> "/" Then
                    coor_findSTR(temp)
                    If (findx <> -5000.555) And (findy <> -5000.555) Then
                        If extentsStruct.left_Renamed > findx Then extentsStruct.left_Renamed = CSng(findx)
                        If extentsStruct.right_Renamed < findx Then extentsStruct.right_Renamed = CSng(findx)
                        If extentsStruct.bottom > findy Then extentsStruct.bottom = CSng(findy)
                        If extentsStruct.Top < findy Then extentsStruct.Top = CSng(findy)
                    End If
                End If
            Loop
            FileClose()
        End If

        ' maxio is the drawing scale. It is derived from the scanned extents, or from EXTENTS_MAX
        ' when the design layer is automatic and the topo symbols layer is on, or looked up with
        ' scale_c for a fixed scale.
        If Layer = LayersName("Topopointsnames") Then
            If layersScaleIndex(LayersName("Topopointsnames")) < 1 Then
                maxio = scale_check(extentsStruct.right_Renamed - extentsStruct.left_Renamed, extentsStruct.Top - extentsStruct.bottom)
            Else
                maxio = CInt(scale_c(layersScaleIndex(LayersName("Topopointsnames"))))
            End If
        Else
            If layersScaleIndex(LayersName("Designpointsnames")) < 1 Then
                If isLayerOn(LayersName("Topopointssymbols")) = 1 Then
                    maxio = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
                Else
                    maxio = scale_check(extentsStruct.right_Renamed - extentsStruct.left_Renamed, extentsStruct.Top - extentsStruct.bottom)
                End If

            Else
                maxio = CInt(scale_c(layersScaleIndex(LayersName("Designpointsnames"))))
            End If
        End If



        ' Each enabled output is a list of DXF lines started by Dxftable for its layer number, and
        ' the point list for Layer + 2 always exists. Lists for disabled outputs stay Nothing and
        ' are never touched.
        If status1 = 1 Then
            templist = New List(Of String)
            Dxftable(Layer, templist)
        End If
        If status2 = 1 Then
            DXFList = New List(Of String)
            Dxftable(Layer + 1, DXFList)
        End If

        DXFlist2 = New List(Of String)
        Dxftable(Layer + 2, DXFlist2)

        ' Text size is 0.004 of the scale, so a scale of 500 gives size 2, which the offsets below
        ' use.
        size = CSng(0.004 * maxio)
        size2 = size * 3
        For pointscount = 0 To points.Count - 1
            currec = points.Item(pointscount)
            Call CoorFindFromList(currec)
            ' Holding Escape (virtual key 27) cancels, because GetAsyncKeyState is negative while
            ' the key is down. The function then returns False before any file is written.
            If GetAsyncKeyState(27) < 0 Then
                Call printstatus("<Cancel>", -1)
                CreatePoints = False
                FileClose(1)
                FileClose(2)
                FileClose(3)
                FileClose(5)
                Exit Function
            End If

            If (findx <> -5000.555) And (findy <> -5000.555) Then
                nopoints = False
                cpoints = True

                ' helting tracks the baseline for the next label. It starts at the point's Y and
                ' rises as labels are stacked.
                helting = findy

                If cpoints Then
                    Select Case status7


                        Case 0
                            ' Layout 0. The code is centred below the point with Justx = x -
                            ' (length - 1) * size / 2, so code TREE at size 2 starts 3 units left.
                            ' It sits 2 sizes down when a cross or circle is drawn, and 1.5
                            ' otherwise.
                            Call DXFDrawPoint(DXFlist2, variouspara2(3), findx, findy, findh)

                            If status6 = 1 Then
                                temp = gCOD
                                lena = Len(temp)
                                tempr = 3
                                Justx = findx - (lena - 1) * size / 2
                                If (status4 = 1) Or (status3 = 1) Then
                                    justy = helting - (size * 2)
                                Else
                                    justy = helting - (size * 1.5)
                                End If
                                Call DXFDrawText(DXFlist2, variouspara2(tempr), temp, Justx, justy, findh, size, ACADPOINTS)
                            End If
                            If status2 = 1 Then
                                tempr = 2
                                ' A height of -5000 draws no height label and leaves noheights as
                                ' it was.
                                If findh <> -5000 Then
                                    noheights = False
                                    ' The height is split into a whole part and its decimals:
                                    ' three digits with status8 = 1 (makemillim), two otherwise
                                    ' (makestring). If makestring gives 123.45, ivpsy is 123,
                                    ' impsy is 0.45, tempx is 123 and temp is 45. For -12.34 the
                                    ' whole part is -12 and temp is 34, because Right keeps the
                                    ' digits after the sign and the point.
                                    If status8 = 1 Then
                                        heigthtext = makemillim(findh)
                                        ivpsy = Fix(PortVal(heigthtext))
                                        impsy = heigthtext - ivpsy
                                        tempx = Trim(Str(ivpsy))
                                        temp = Right(Extensions.Format(impsy, ".000"), 3)


                                    Else
                                        heigthtext = makestring(findh, False)
                                        ivpsy = Fix(PortVal(heigthtext))
                                        impsy = heigthtext - ivpsy
                                        tempx = Trim(Str(ivpsy))
                                        temp = Right(Extensions.Format(impsy, ".00"), 2)

                                    End If

                                    ' The whole part of a height between -1 and 0 is 0, which Str
                                    ' writes without a sign, so the minus is put back: -0.45 gives
                                    ' -0 and 45.
                                    If ivpsy = 0 And findh < 0 Then
                                        tempx = "-" & tempx
                                    End If
                                    ' Brackets wrap the pair as a whole, so status5 = 2 turns 123
                                    ' and 45 into <123 and 45>.
                                    Select Case status5
                                        Case 1
                                            tempx = "(" & tempx
                                            temp = temp & ")"

                                        Case 2
                                            tempx = "<" & tempx
                                            temp = temp & ">"
                                        Case 3
                                            tempx = "[" & tempx
                                            temp = temp & "]"
                                    End Select
                                    littleindex = Len(tempx)
                                    littleindex2 = Len(temp)



                                    ' Whole part to the left of the point, decimals to the right.
                                    ' With a cross or circle, both drop half a size and the whole
                                    ' part moves further left. For tempx 123 at size 2, it starts
                                    ' at x - (3 + 1.9) * 1.4 = x - 6.86, and the decimals start at
                                    ' x + 2. Without a marker these are x - 5.88 and x + 1, level
                                    ' with the point.
                                    If status3 = 1 Or status4 = 1 Then 'circle and cross are together
                                        heigthtext = tempx
                                        Justx = findx - ((littleindex + 1.9) * size * 0.7)
                                        justy = helting - size / 2
                                        Call DXFDrawText(DXFList, variouspara2(tempr), heigthtext, Justx, justy, findh, size, ACADPOINTS)

                                        heigthtext = temp
                                        Justx = findx + size
                                        justy = helting - size / 2
                                        Call DXFDrawText(DXFList, variouspara2(tempr), heigthtext, Justx, justy, findh, size, ACADPOINTS)


                                    Else
                                        heigthtext = tempx
                                        Justx = findx - ((littleindex + 1.2) * size * 0.7)
                                        justy = helting
                                        Call DXFDrawText(DXFList, variouspara2(tempr), heigthtext, Justx, justy, findh, size, ACADPOINTS)

                                        heigthtext = temp
                                        Justx = findx + size / 2
                                        justy = helting
                                        Call DXFDrawText(DXFList, variouspara2(tempr), heigthtext, Justx, justy, findh, size, ACADPOINTS)

                                    End If
                                End If
                            End If
                            If status4 = 1 Then
                                Call DXFDrawCross(DXFlist2, variouspara2(3), findx, findy, findh, size)
                            End If
                            If status3 = 1 Then
                                Call DXFDrawCircle(DXFlist2, variouspara2(3), findx, findy, findh, size)
                            End If
                            ' Name baseline for layout 0 is one size above the point when there is
                            ' a marker. Without one, it is half a size above when no height is
                            ' shown and one and a half sizes above when it is.
                            helting = helting + size
                            If status4 = 0 And status3 = 0 Then
                                If status2 = 0 Or findh = -5000 Then
                                    helting = helting - size / 2
                                Else
                                    helting = helting + size / 2
                                End If
                            End If

                            ' The point name is centred on the point with the same (length - 1) *
                            ' size / 2 shift.
                            If status1 = 1 Then
                                tempr = 1
                                temp = Trim(findn)
                                lena = Len(temp)
                                Justx = findx - (lena - 1) * size / 2
                                justy = helting
                                Call DXFDrawText(templist, variouspara2(tempr), temp, Justx, justy, findh, size, ACADPOINTS)
                            End If

                        ' Layout 1 stacks the labels above the point, with the code 1.5 sizes
                        ' below it. A cross, a circle or both raise the baseline by half a size,
                        ' and another half size is then added. At Y 100 and size 2 with a cross,
                        ' the height text sits at 102 and the name at 105. Without any marker they
                        ' sit at 101 and 104.
                        Case 1
                            Call DXFDrawPoint(DXFlist2, variouspara2(3), findx, findy, findh)

                            If status6 = 1 Then
                                temp = gCOD
                                lena = Len(temp)
                                tempr = 3
                                Justx = findx - (lena - 1) * size / 2
                                justy = helting - (size * 1.5)
                                Call DXFDrawText(DXFlist2, variouspara2(tempr), temp, Justx, justy, findh, size, ACADPOINTS)
                            End If

                            If status4 = 1 Then
                                Call DXFDrawCross(DXFlist2, variouspara2(3), findx, findy, findh, size)
                                helting = helting + size / 2
                            End If
                            If status3 = 1 Then
                                Call DXFDrawCircle(DXFlist2, variouspara2(3), findx, findy, findh, size)
                                If Not (status4 = 1) Then helting = helting + size / 2
                            End If
                            helting = helting + size / 2
                            If status2 = 1 Then
                                tempr = 2
                                If findh <> -5000 Then
                                    noheights = False
                                    If status8 = 1 Then
                                        heigthtext = makemillim(findh)
                                    Else
                                        heigthtext = makestring(findh, False)
                                    End If
                                    Select Case status5
                                        Case 1
                                            heigthtext = "(" & heigthtext & ")"
                                        Case 2
                                            heigthtext = "<" & heigthtext & ">"
                                        Case 3
                                            heigthtext = "[" & heigthtext & "]"
                                    End Select
                                    lena = Len(heigthtext)
                                    ' The whole height text, brackets included, is centred on the
                                    ' point.
                                    Justx = findx - (lena - 1) * size / 2
                                    justy = helting
                                    Call DXFDrawText(DXFList, variouspara2(tempr), heigthtext, Justx, justy, findh, size, ACADPOINTS)
                                    helting = helting + size * 1.5
                                End If
                            End If
                            If status1 = 1 Then
                                tempr = 1
                                temp = Trim(findn)
                                lena = Len(temp)
                                Justx = findx - (lena - 1) * size / 2
                                justy = helting
                                Call DXFDrawText(templist, variouspara2(tempr), temp, Justx, justy, findh, size, ACADPOINTS)
                            End If
                    End Select
                End If
            End If
        Next pointscount
        ' Each enabled list is closed with ENDSEC and EOF and written to project plus its suffix,
        ' for example .l12 for the names. The point list is always written.
        If status1 = 1 Then
            templist.Add("0")
            templist.Add("ENDSEC")
            templist.Add("0")
            templist.Add("EOF")
            System.IO.File.WriteAllLines(project & variouspara(1), templist)
        End If
        If status2 = 1 Then
            DXFList.Add("0")
            DXFList.Add("ENDSEC")
            DXFList.Add("0")
            DXFList.Add("EOF")
            System.IO.File.WriteAllLines(project & variouspara(2), DXFList)
        End If
        DXFlist2.Add("0")
        DXFlist2.Add("ENDSEC")
        DXFlist2.Add("0")
        DXFlist2.Add("EOF")
        System.IO.File.WriteAllLines(project & variouspara(3), DXFlist2)
        temp = ""
        Call printstatus(temp, -1)
        CreatePoints = True
        gSEEKCODE = False
        Exit Function
' On error, every file number this function might use is closed, the status line is cleared and
' False is returned. List files not yet written stay as they were.
erro_roterr:
        temp = ""
        Call printstatus(temp, -1)
        FileClose(1)

        FileClose(2)
        FileClose(3)

        FileClose(5)

        CreatePoints = False
        gSEEKCODE = False
    End Function
    ''' <summary>
    ''' Returns the surface height at (x, y) from the DLL surfaces. Results are compared to
    ''' -99999.99 as text against a number, which with Option Strict Off compares numerically. For
    ''' Topography, a miss on ObjptrTopo falls back to Level2B(x, y, 0). Any value other than
    ''' -99999.99 is then divided by 100 and has lh added, so 12345 becomes 123.45 + lh. Any other
    ''' surface type, or an exception, returns 0.
    ''' </summary>
    Public Function GetHeightByXY(ByVal x As Double, ByVal y As Double, ByVal surfaceType As GlobalEnums.SurfacesType) As Single
        Dim ReturnHeight As Single

        Try
            Select Case surfaceType
                Case GlobalEnums.SurfacesType.Topography
                    ReturnHeight = GetHeightDll3(ObjptrTopo, x, y, 1, 0, 10.0#)
                    If CStr(ReturnHeight) = -99999.99 Then ReturnHeight = Level2B(x, y, 0)
                    If CStr(ReturnHeight) <> -99999.99 Then ReturnHeight = ReturnHeight / 100 + lh
                    Return ReturnHeight

                ' Design tries ObjptrRoad, then ObjptrPlanes, then ObjptrDesign, treating 0 or
                ' -99999.99 as no answer, and finally Level2B(x, y, 1). The divide by 100 and the
                ' lh offset are applied only once ObjptrDesign has been tried. A value from
                ' ObjptrRoad or ObjptrPlanes is returned as GetHeightDll3 gave it.
                Case GlobalEnums.SurfacesType.Design
                    ReturnHeight = GetHeightDll3(ObjptrRoad, x, y, 0, 0, 10.0#)

                    If ReturnHeight = 0 Or CStr(ReturnHeight) = -99999.99 Then
                        ReturnHeight = GetHeightDll3(ObjptrPlanes, x, y, 0, 0, 10.0#)

                        If ReturnHeight = 0 Or CStr(ReturnHeight) = -99999.99 Then
                            ReturnHeight = GetHeightDll3(ObjptrDesign, x, y, 0, 0, 10.0#)

                            If ReturnHeight = 0 Or CStr(ReturnHeight) = -99999.99 Then ReturnHeight = Level2B(x, y, 1)
                            If CStr(ReturnHeight) <> -99999.99 Then ReturnHeight = ReturnHeight / 100 + lh
                        End If
                    End If
                    Return ReturnHeight
            End Select


        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Loads the block set into myblock, with record n of the 96-byte .set file going into
    ''' myblock(n - 1). Myblockcount is set to the number of FileGet calls made. labelset picks the
    ''' set, cut at its first NUL, and Design = True always loads Main. A missing file ends the
    ''' progress bar and shows a message. By then myblock has been reset to 51 empty entries, while
    ''' Myblockcount keeps its earlier value.
    ''' </summary>
    Sub OpenMainSet(Optional ByRef Design As Boolean = False)
        On Error GoTo mainseterr

        Dim mmm As String
        Dim index As Object
        Dim gParams As GeneralParameters.Parameters


        Call GlobalParams.generalParam.readparameters(gParams)
        ReDim myblock(50)
        mmm = Trim(gParams.labelset)
        Dim IZ As Integer
        IZ = InStr(mmm, Chr(0), CompareMethod.Text)
        If (IZ > 0) Then
            mmm = Left(mmm, IZ - 1)
        End If
        If Design Then
            mmm = "Main"
        End If
        On Error Resume Next
        FileClose(2)
        FileOpen(2, AppPath & "\Codes\" & mmm & "\" & mmm & ".set", OpenMode.Random, , , 96)
        If Err.Number <> 0 Then
            ProgressBarFinish()
            'the setting failed
            MsgBox(convertstring("Main codes-set file does not exist!", gParams.lang), 16, AppVerName)
            Exit Sub
        Else


            On Error GoTo mainseterr
            index = 0
            Do Until EOF(2)
                index = index + 1
                ' Extensions.Resize grows the array to index + 20 when the next record would not
                ' fit. Errors 9 and 91 are also answered by growing it and retrying.
                If myblock.Length < index Then Extensions.Resize(myblock, index + 20)
                FileGet(2, myblock(index - 1), index)
            Loop
            FileClose(2)
            FileClose(2)

            Myblockcount = index
            Exit Sub
        End If


mainseterr:
        Select Case Err.Number
            Case 9, 91
                ReDim Preserve myblock(index + 20)
                Resume
        End Select

    End Sub

    ''' <summary>
    ''' Writes the TABLES section. It holds three STYLE tables with one style each (ALREVANMAIN
    ''' with the set's font, ALREVANTABLESSTYLE, MAVAT_HebTXT), then one LAYER table per CIVIL
    ''' layer. MAINHEB picks D2W.SHX for ALREVANMAIN, and every other set uses TXT.SHX. label is
    ''' ByRef, so the caller's string is trimmed as well.
    ''' </summary>
    Public Sub WriteStyle(ByRef label As String)
        Dim TXT As String

        On Error GoTo WriteStyleerr

        label = Trim(label)
        Select Case UCase(label)
            Case "MAIN"
                TXT = "TXT.SHX"
            Case "MAINHEB"
                TXT = "D2W.SHX"
            Case Else
                TXT = "TXT.SHX"
        End Select
        PrintLine((2), "0")
        PrintLine((2), "SECTION")
        PrintLine((2), "2")
        PrintLine((2), "TABLES")
        PrintLine((2), "0")
        PrintLine((2), "TABLE")
        PrintLine((2), "2")
        PrintLine((2), "STYLE")
        ' Table header: group 5 is the handle, 100 the subclass marker and 70 the maximum entry
        ' count. In the STYLE entry, 40 = 0.0 leaves the text height free, 41 is the width factor,
        ' 50 the oblique angle, 71 the generation flags, 42 the last height used and 3 the font
        ' file.
        PrintLine((2), "5")
        PrintLine((2), "3")
        PrintLine((2), "100")
        PrintLine((2), "AcDbSymbolTable")
        PrintLine((2), "70")
        PrintLine((2), "2")
        PrintLine((2), "0")
        PrintLine((2), "STYLE")
        PrintLine((2), "5")
        PrintLine((2), "F")
        PrintLine((2), "100")
        PrintLine((2), "AcDbSymbolRecord")
        PrintLine((2), "100")
        PrintLine((2), "AcDbTextStyleTableRecord")
        PrintLine((2), "2")
        PrintLine((2), "ALREVANMAIN")
        PrintLine((2), "70")
        PrintLine((2), "0")
        PrintLine((2), "40")
        PrintLine((2), "0.0")
        PrintLine((2), "41")
        PrintLine((2), "1.0")
        PrintLine((2), "50")
        PrintLine((2), "0.0")
        PrintLine((2), "71")
        PrintLine((2), "0")
        PrintLine((2), "42")
        PrintLine((2), "0.2")
        PrintLine((2), "3")
        PrintLine((2), TXT)
        PrintLine((2), "0")
        PrintLine((2), "ENDTAB")

        PrintLine((2), "0")
        PrintLine((2), "TABLE")
        PrintLine((2), "2")
        PrintLine((2), "STYLE")
        PrintLine((2), "5")
        PrintLine((2), "3")
        PrintLine((2), "100")
        PrintLine((2), "AcDbSymbolTable")
        PrintLine((2), "70")
        PrintLine((2), "2")
        PrintLine((2), "0")
        PrintLine((2), "STYLE")
        PrintLine((2), "5")
        PrintLine((2), "F")
        PrintLine((2), "100")
        PrintLine((2), "AcDbSymbolRecord")
        PrintLine((2), "100")
        PrintLine((2), "AcDbTextStyleTableRecord")
        PrintLine((2), "2")
        PrintLine((2), "ALREVANTABLESSTYLE")
        PrintLine((2), "70")
        PrintLine((2), "0")
        PrintLine((2), "40")
        PrintLine((2), "0.0")
        PrintLine((2), "41")
        PrintLine((2), "1.0")
        PrintLine((2), "50")
        PrintLine((2), "0.0")
        PrintLine((2), "71")
        PrintLine((2), "0")
        PrintLine((2), "42")
        PrintLine((2), "0.2")
        PrintLine((2), "3")
        PrintLine((2), "monotxt.shx")
        PrintLine((2), "0")
        PrintLine((2), "ENDTAB")

        PrintLine((2), "0")
        PrintLine((2), "TABLE")
        PrintLine((2), "2")
        PrintLine((2), "STYLE")
        PrintLine((2), "5")
        PrintLine((2), "3")
        PrintLine((2), "100")
        PrintLine((2), "AcDbSymbolTable")
        PrintLine((2), "70")
        PrintLine((2), "2")
        PrintLine((2), "0")
        PrintLine((2), "STYLE")
        PrintLine((2), "5")
        PrintLine((2), "F")
        PrintLine((2), "100")
        PrintLine((2), "AcDbSymbolRecord")
        PrintLine((2), "100")
        PrintLine((2), "AcDbTextStyleTableRecord")
        PrintLine((2), "2")
        PrintLine((2), "MAVAT_HebTXT")
        PrintLine((2), "70")
        PrintLine((2), "0")
        PrintLine((2), "40")
        PrintLine((2), "0.0")
        PrintLine((2), "41")
        PrintLine((2), "1.0")
        PrintLine((2), "50")
        PrintLine((2), "0.0")
        PrintLine((2), "71")
        PrintLine((2), "0")
        PrintLine((2), "42")
        PrintLine((2), "0.2")
        PrintLine((2), "3")
        PrintLine((2), "hebtxt.shx")
        PrintLine((2), "0")
        PrintLine((2), "ENDTAB")

        ' Each WriteLayer call adds a complete LAYER table, using ACI colour numbers. CIVIL and
        ' CIVIL-Z get 50, the two name layers 130, CIVIL-TEXT 240 and CIVIL-DRAW 80.
        WriteLayer("CIVIL", "50")
        WriteLayer("CIVIL-NAME", "130")
        WriteLayer("CIVIL-NONAME", "130")
        WriteLayer("CIVIL-Z", "50")
        WriteLayer("CIVIL-TEXT", "240")
        WriteLayer("CIVIL-DRAW", "80")
        PrintLine((2), "0")
        PrintLine((2), "ENDSEC")
' Any print error jumps here and ends the sub quietly, leaving the section cut short.
WriteStyleerr:
    End Sub
    ''' <summary>
    ''' Design counterpart of WriteStyle. It writes one STYLE table holding STANDARD with the set's
    ''' font (D2W.SHX for MAINHEB, TXT.SHX otherwise), then the six DESIGN-CIVIL layers with the
    ''' same colours as the CIVIL ones. label is ByRef, so the caller's string is trimmed too. An
    ''' error ends the sub quietly, leaving the section cut short.
    ''' </summary>
    Public Sub WriteStyleDesign(ByRef label As String)
        Dim TXT As String

        On Error GoTo WriteStyleerr

        label = Trim(label)
        Select Case UCase(label)
            Case "MAIN"
                TXT = "TXT.SHX"
            Case "MAINHEB"
                TXT = "D2W.SHX"
            Case Else
                TXT = "TXT.SHX"
        End Select
        PrintLine((2), "0")
        PrintLine((2), "SECTION")
        PrintLine((2), "2")
        PrintLine((2), "TABLES")
        PrintLine((2), "0")
        PrintLine((2), "TABLE")
        PrintLine((2), "2")
        PrintLine((2), "STYLE")
        PrintLine((2), "5")
        PrintLine((2), "3")
        PrintLine((2), "100")
        PrintLine((2), "AcDbSymbolTable")
        PrintLine((2), "70")
        PrintLine((2), "2")
        PrintLine((2), "0")
        PrintLine((2), "STYLE")
        PrintLine((2), "5")
        PrintLine((2), "F")
        PrintLine((2), "100")
        PrintLine((2), "AcDbSymbolRecord")
        PrintLine((2), "100")
        PrintLine((2), "AcDbTextStyleTableRecord")
        PrintLine((2), "2")
        PrintLine((2), "STANDARD")
        PrintLine((2), "70")
        PrintLine((2), "0")
        PrintLine((2), "40")
        PrintLine((2), "0.0")
        PrintLine((2), "41")
        PrintLine((2), "1.0")
        PrintLine((2), "50")
        PrintLine((2), "0.0")
        PrintLine((2), "71")
        PrintLine((2), "0")
        PrintLine((2), "42")
        PrintLine((2), "0.2")
        PrintLine((2), "3")
        PrintLine((2), TXT)
        PrintLine((2), "0")
        PrintLine((2), "ENDTAB")

        WriteLayer("DESIGN-CIVIL", "50")
        WriteLayer("DESIGN-CIVIL-NAME", "130")
        WriteLayer("DESIGN-CIVIL-NONAME", "130")
        WriteLayer("DESIGN-CIVIL-Z", "50")
        WriteLayer("DESIGN-CIVIL-TEXT", "240")
        WriteLayer("DESIGN-CIVIL-DRAW", "80")
        PrintLine((2), "0")
        PrintLine((2), "ENDSEC")
WriteStyleerr:
    End Sub
    ''' <summary>
    ''' Writes a whole LAYER table for one layer. Entry 0 gets colour 7 and Name gets colour, both
    ''' with the CONTINUOUS linetype, and 70 = 9 sets the maximum count. Each call writes its own
    ''' table, so layer 0 appears once per call. Both arguments are only read.
    ''' </summary>
    Public Sub WriteLayer(ByRef Name As String, ByRef colour As String)
        PrintLine((2), "0")
        PrintLine((2), "TABLE")
        PrintLine((2), "2")
        PrintLine((2), "LAYER")
        PrintLine((2), "70")
        PrintLine((2), "9")
        PrintLine((2), "0")
        PrintLine((2), "LAYER")
        PrintLine((2), "2")
        PrintLine((2), "0")
        PrintLine((2), "70")
        PrintLine((2), "0")
        PrintLine((2), "62")
        PrintLine((2), "7")
        PrintLine((2), "6")
        PrintLine((2), "CONTINUOUS")
        PrintLine((2), "0")
        PrintLine((2), "LAYER")
        PrintLine((2), "2")
        PrintLine((2), Name)
        PrintLine((2), "70")
        PrintLine((2), "0")
        PrintLine((2), "62")
        PrintLine((2), colour)
        PrintLine((2), "6")
        PrintLine((2), "CONTINUOUS")
        PrintLine((2), "0")
        PrintLine((2), "ENDTAB")
    End Sub
End Module
