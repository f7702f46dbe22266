' Imports a cross-section text file, already open as file number 3, into the EXIST1, BASIN1 and
' structure1 tables, then rebuilds the section grid and stores two values on the selected road's
' row. After the user confirms, the tables are cleared and each line is read (the caller's first
' line arrives in aaa). The layer code comes from the first three characters and the station from
' columns 13 to 20. Each line is passed to FILLinARRCSout for its layer. A station change adds a
' names row and calls FillData to write the three Section buffers.
Imports System.Math
Imports ACAD = Alrevan.ACADClass
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports acadInput = Alrevan.Ios.ACADIOS
Imports Win32 = Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.Data
Imports System.IO.Ports
Imports System.IO
Partial Module ROADS


    ''' <summary>
    ''' fname is used only for its size, since lines are read from file number 3, which must already
    ''' be open. A numeric newstation replaces the file's stations with a running station starting
    ''' at that value.
    ''' </summary>
    Function GetIdanSecNFast(ByRef fname As String, ByRef aaa As String, _
ByVal Flg4 As Boolean, Optional ByVal newstation As String = "")
        Dim i As Object
        Dim Section1 As Section
        Dim Section2 As Section
        Dim Section3 As Section
        Section2.Initialize()
        Section3.Initialize()
        Section1.Initialize()

        Dim f, cc, be, ff, by As Object
        Dim au, ii, aw, bc, ba, bb As DAO.Recordset
        Dim gg As Short
        Dim bd, bf As String
        Dim l, cs As Single
        Dim ff1, fh, fq, cd As Short
        Dim fv, fx0, fx As Single
        Dim ab, AddInflag, Inflag As Boolean, Adjust As Single
        Dim lm As GeneralParameters.Parameters
        ' lm supplies the language that convertstring uses for every message shown here.
        GlobalParams.generalParam.readparameters(lm)
        Dim usenewstation As Boolean = False
        Dim refstation As Single
        ' Example: newstation "1000" with file stations 500 then 520 gives st values 10 and 10.2,
        ' because each station change adds cs - fx0 to refstation.
        If newstation <> "" Then
            If IsNumeric(newstation) Then
                usenewstation = True
                refstation = MyCsng(newstation)
            End If
        End If
        On Error GoTo readerror
        ' -5000.55 marks that no station has been read yet, and refstation is not adjusted while
        ' fx0 still holds it.
        fx0 = -5000.55
        Dim tempLen As Integer
        ' The progress step per line follows the file size in KB: under 100 KB each line adds 0.8,
        ' under 1000 KB 0.05, otherwise 0.001.
        tempLen = FileLen(fname)
        Dim sizeofwork As Double
        If tempLen / 1024 < 100 Then
            sizeofwork = 0.8
        ElseIf tempLen / 1024 < 1000 Then
            sizeofwork = 0.05
        Else
            sizeofwork = 0.001
        End If

        fv = 0.0#
        fx = 0.0#
        cc = MsgBox(MODULE11.convertstring("About to erase all old", lm.lang) & " " & MODULE11.convertstring("data", lm.lang), MsgBoxStyle.OkCancel, MODULE11.convertstring("Warning", lm.lang))

        ' Cancel returns before any table is touched.
        If cc = MsgBoxResult.Cancel Then
            Exit Function
        End If


        Cursor.Current = Cursors.WaitCursor
        RoadSection.SectionsList.row = CShort(RoadSection.SectionsList.Rows - 1)
        Dim strString As String
        strString = Globalvalue & "names"

        ' The four tables are emptied before their recordsets are opened, so every row written
        ' below comes from this file.
        ROADS.db.Execute("delete * from  " & strString)
        strString = Globalvalue & "EXIST1"
        ROADS.db.Execute("delete * from  " & strString)
        strString = Globalvalue & "BASIN1"
        ROADS.db.Execute("delete * from  " & strString)
        strString = Globalvalue & "structure1"
        ROADS.db.Execute("delete * from  " & strString)
        ii = ROADS.db.OpenRecordset(Globalvalue & "EXIST1")
        bc = ROADS.db.OpenRecordset(Globalvalue & "BASIN1")
        aw = ROADS.db.OpenRecordset(Globalvalue & "structure1")
        Cursor.Current = Cursors.Default
        Dim sourcelay As String
        ' With layer 4 present, the user picks which of layers 3 and 4 feeds the structure table,
        ' and the other layer's lines are ignored by the Select Case below.
        If Flg4 Then
            ff = MsgBox(MODULE11.convertstring("Layer 4 was found in the file.", lm.lang) & vbCr & _
            MODULE11.convertstring("Press 'Yes' to use layer 3 as the structure,", lm.lang) & vbCr & _
            MODULE11.convertstring("or 'No' to use layer 4.", lm.lang), MsgBoxStyle.YesNo, MODULE11.convertstring("Attention!", lm.lang))
            If ff = MsgBoxResult.Yes Then
                sourcelay = "3"
            Else
                sourcelay = "4"
            End If
        Else
            sourcelay = "3"
        End If
        Cursor.Current = Cursors.WaitCursor

        ew.ProgressBar.Visible = True
        RoadSectLayers.DeltaProg = 0.0!
        ew.ProgressBar.Value = RoadSectLayers.DeltaProg
        au = ROADS.db.OpenRecordset(Globalvalue & "names")

        Dim tempString As String
        ' A blank first line goes straight to the end-of-file test, so parsing starts with the
        ' next line of file 3.
        If Trim(aaa) = "" Then
            ff1 = 1
            fh = 1
            fq = 1
            GoTo loop111
        End If
        ' Each line is cut to 82 characters before parsing, here and for every line read below.
        tempString = Left(aaa, 82)
        GoTo 55
readnext:
        tempString = ""
        tempString = LineInput(3)
        tempString = Left(tempString, 82)
        ' An empty line is not parsed, but reading still continues while file 3 has more lines.
        If tempString = "" Then GoTo loop111
55:
        ' bf keeps the raw three-character layer code, which is trimmed only when it is matched
        ' below.
        bf = Left(tempString, 3)
        bd = bf

        cs = MyCsng(Trim(Mid(tempString, 13, 8)))
        RoadSectLayers.DeltaProg = RoadSectLayers.DeltaProg + sizeofwork
        If RoadSectLayers.DeltaProg > 90 Then RoadSectLayers.DeltaProg = RoadSectLayers.DeltaProg - 20
        ew.ProgressBar.Value = RoadSectLayers.DeltaProg
        l = l + 1
        ' UI messages are pumped once every 20 lines.
        If l = 20 Then
            MODULE11.DoEventsSafetly()
            l = 0
        End If
        ' A station 100 times smaller than the previous one is scaled up. With a previous station
        ' of 1250 and a read value of 12.5, cs becomes 1250 and the line stays in the same
        ' section.
        If MyCsng(cs) * 100 = MyCsng(fx0) Then
            cs = cs * 100
        End If

        ' A change of station closes the section gathered so far: points are sorted, a names row
        ' is added, and FillData writes the layers. The last station is written after the loop.
        If cs <> fx0 Then
            Dim m1, e1 As Short
            ' On the file's last line, a names row with the same st is not duplicated: only
            ' FillData runs and fx0 keeps its value.
            If EOF(3) Then
                ' Each pass moves smaller offsets toward index 0 by adjacent swaps, carrying Elev
                ' and INDEXPUT with their offset. Only indexes 0 to 80 are touched.
                For e1 = 80 To 0 Step -1
                    For m1 = e1 To 1 Step -1
                        If Section3.offset(m1) < Section3.offset(m1 - 1) Then
                            GlobalFunctions.SWAP(Section3.offset(m1), Section3.offset(m1 - 1))
                            GlobalFunctions.SWAP(Section3.Elev(m1), Section3.Elev(m1 - 1))
                            GlobalFunctions.SWAP(Section3.INDEXPUT(m1), Section3.INDEXPUT(m1 - 1))
                        End If
                    Next m1
                Next e1
                If usenewstation = True Then
                    If Not fx0 = -5000.55! Then
                        Adjust = cs - fx0
                        refstation = refstation + Adjust
                    End If
                End If

                If usenewstation = True Then
                    by = refstation / 100
                Else
                    by = cs / 100
                End If
                i = Globalvalue & "names"
                ' st is compared with by converted to text inside the query.
                bb = ROADS.db.OpenRecordset("select * from " & i & " where st='" & by & "'; ")
                If bb.RecordCount = 0 Then
                    bb.Close()
                    ff1 = 1
                    fh = 1
                    fq = 1
                    AddInflag = False
                    ab = False
                    Inflag = False
                    ' cd numbers the names rows 1, 2, 3 in the order new stations appear.
                    cd = cd + 1
                    au.AddNew()
                    au.Fields("INDEXPUT").Value = cd
                    If usenewstation = True Then
                        au.Fields("st").Value = refstation / 100
                    Else
                        au.Fields("st").Value = cs / 100
                    End If
                    ' Field 1 takes characters 3 to 8 of the line, and the grid later shows it in
                    ' column 1.
                    au.Fields(1).Value = Trim(Mid(tempString, 3, 6))
                    au.Fields("hide1").Value = ""
                    au.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                    ' The three flags are cleared for each new station. While one is True, lines
                    ' of its layer are skipped below.
                    FlagT = False
                    FlagD = False
                    flags = False
                    ' FillData runs after the names row for the new station is added, while the
                    ' Section buffers still hold points from lines read before this one.
                    FillData(ii, Section3, bc, Section2, aw, Section1)
                    fx0 = cs
                Else
                    FillData(ii, Section3, bc, Section2, aw, Section1)
                End If
                bb.Close()
            Else
                For e1 = 80 To 0 Step -1
                    For m1 = e1 To 1 Step -1
                        If Section3.offset(m1) < Section3.offset(m1 - 1) Then
                            GlobalFunctions.SWAP(Section3.offset(m1), Section3.offset(m1 - 1))
                            GlobalFunctions.SWAP(Section3.Elev(m1), Section3.Elev(m1 - 1))
                            GlobalFunctions.SWAP(Section3.INDEXPUT(m1), Section3.INDEXPUT(m1 - 1))
                        End If
                    Next m1
                Next e1
                ff1 = 1
                fh = 1
                fq = 1
                AddInflag = False
                ab = False
                Inflag = False
                cd = cd + 1
                au.AddNew()
                au.Fields("INDEXPUT").Value = cd
                ' refstation moves only when fx0 holds a real station different from cs.
                If usenewstation = True Then
                    If Not fx0 = -5000.55! Then
                        If fx0 <> cs Then
                            Adjust = cs - fx0
                            refstation = refstation + Adjust
                        End If
                    End If
                End If
                If usenewstation = True Then
                    au.Fields("st").Value = refstation / 100
                Else
                    au.Fields("st").Value = cs / 100
                End If
                au.Fields(1).Value = Trim(Mid(tempString, 3, 6))
                au.Fields("hide1").Value = ""
                au.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
                FlagT = False
                FlagD = False
                flags = False
                FillData(ii, Section3, bc, Section2, aw, Section1)
                fx0 = cs
            End If
        End If
        ' Layer 1 lines go to EXIST1 through Section3, layer 2 lines to BASIN1 through Section2,
        ' and structure lines to structure1 through Section1. Each layer has its own in-flag and
        ' counter, and any other code is ignored.
        Select Case Trim(bf)
            Case "1"
                If FlagT = False Then
                    If usenewstation = True Then
                        FILLinARRCSout(ii, Section3, tempString, Inflag, refstation, fx, fv, ff1)
                    Else
                        FILLinARRCSout(ii, Section3, tempString, Inflag, cs, fx, fv, ff1)
                    End If
                End If

            Case "2"
                If FlagD = False Then
                    If usenewstation = True Then
                        FILLinARRCSout(bc, Section2, tempString, AddInflag, refstation, fx, fv, fh)
                    Else
                        FILLinARRCSout(bc, Section2, tempString, AddInflag, cs, fx, fv, fh)
                    End If
                End If

            ' sourcelay is always "3" or "4", so it never overlaps the first two cases.
            Case sourcelay
                If flags = False Then
                    If usenewstation = True Then
                        FILLinARRCSout(aw, Section1, tempString, ab, refstation, fx, fv, fq)
                    Else
                        FILLinARRCSout(aw, Section1, tempString, ab, cs, fx, fv, fq)
                    End If
                End If
        End Select
loop111:
        If Not EOF(3) Then GoTo readnext
        ' Writes the points of the last station, since no station change follows it.
        FillData(ii, Section3, bc, Section2, aw, Section1)

        au.Close()
        ' The recordset is reopened so the grid sees the rows added during the import.
        au = ROADS.db.OpenRecordset(Globalvalue & "names")
        If au.RecordCount <> 0 Then au.MoveFirst()
        With RoadSection
            .SectionsList.Redraw = False

            ' Rows = 1 keeps only the header row before the list is rebuilt.
            .SectionsList.Rows = 1
            Dim didi As Object
            If au.RecordCount > 0 Then
                ' The remaining progress is spread over the names rows. With the bar at 60 and 35
                ' rows, each row adds (100 - 60 - 5) / 35 = 1. If the bar already reached 100, it
                ' drops by 30 and 20 is spread instead.
                If ew.ProgressBar.Value >= 100 Then
                    ew.ProgressBar.Value = ew.ProgressBar.Value - 30
                    sizeofwork = 20 / au.RecordCount
                Else
                    sizeofwork = (100 - ew.ProgressBar.Value - 5) / au.RecordCount
                End If
                For didi = 0 To au.RecordCount - 1 Step 1
                    RoadSectLayers.DeltaProg = RoadSectLayers.DeltaProg + sizeofwork
                    ew.ProgressBar.Value = RoadSectLayers.DeltaProg
                    l = l + 1
                    If l = 20 Then
                        MODULE11.DoEventsSafetly()
                        l = 0
                    End If

                    ' Rows whose field 1 is null are not listed, and column 2 gets field 0 only
                    ' when it is not null.
                    If Not IsDBNull(au.Fields(1).Value) = True Then
                        .SectionsList.Rows = .SectionsList.Rows + 1

                        .SectionsList.col = 1

                        .SectionsList.row = CShort(.SectionsList.Rows - 1)

                        .SectionsList.Text = au.Fields(1).Value

                        .SectionsList.col = 2

                        If IsDBNull(au.Fields(0).Value) = False Then
                            .SectionsList.Text = au.Fields(0).Value
                        End If

                    End If

                    au.MoveNext()
                Next didi
            End If
            .SectionsList.Redraw = True
        End With
        au.Close()
        au = Nothing
        ii.Close()
        ii = Nothing

        bc.Close()
        bc = Nothing

        aw.Close()
        aw = Nothing
        ' MoveLast then MoveFirst makes the dynaset's RecordCount cover every row before the
        ' search.
        ba = ROADS.db.OpenRecordset("roadslist", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ba.MoveLast()
        ba.MoveFirst()
        ' Stops at the row whose RoadName matches the road selected on the form, then writes fx
        ' and fv into its fields 3 and 4.
        For gg = 0 To ba.RecordCount
            If ba.Fields("RoadName").Value = Trim(RoadNames(RoadSection.Roadselect.Text)) Then Exit For
            ba.MoveNext()
        Next gg
        ba.Edit()
        ba.Fields(3).Value = fx
        ba.Fields(4).Value = fv
        ba.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
        ba.Close()
        ba = Nothing
        ' The same two values are shown in the Right5 and Left5 boxes.
        RoadSection.Right5.Text = fx
        RoadSection.Left5.Text = fv

        MODULE11.DoEventsSafetly()
        Cursor.Current = Cursors.Default
        Exit Function
' Any runtime error resumes at the statement after the one that failed, so the import keeps going.
readerror:
        f = be
        Resume Next
        f = Err.Number
        f = 0
        Exit Function

    End Function
End Module
