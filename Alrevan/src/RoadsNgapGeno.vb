' Gathers block drawing paths from the cover '6' rows of two tables and drops any whose file name
' already appears in the caller's list. For each remaining drawing it makes sure a DXF exists
' beside it, then inserts it as a block. AddDXfFile reads the temporary or the normal table pair
' depending on Extract, converts missing DXFs through the AutoCAD control when one is available,
' and reports failures in one message. MakeDXFFromDwg converts a single drawing, and only when its
' DXF is absent. Both reuse the shared Doc1, closing it before each open and after each save.
Partial Module ROADS
    Function AddDXfFile(ByRef strb() As String, Optional ByRef Extract As Boolean = False)
        ' Any runtime error resumes at the next statement, so a failing row, file check or
        ' conversion is skipped instead of ending the call.
        On Error GoTo ErrorHandler
        Dim ErrStr As String
        Dim n As Integer, m As Integer, strbi As String
        Dim newPath As String
        Dim Structure1 As DAO.Recordset
        Dim Structure2 As DAO.Recordset
        Dim ss() As String, xd As Short
        Dim insertMode As Short
        Dim readparams1 As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(readparams1)
        Dim i As Integer
        insertMode = 3
        ' Paths are stored from index 1 and xd counts them; ss grows by five slots on every
        ' addition, so it always has room past xd.
        ReDim ss(10)
        If Extract Then
            strbi = Globalvalue & "TBASIN1"
        Else
            strbi = Globalvalue & "BASIN1"
        End If
        Structure1 = db.OpenRecordset("SELECT  * from  " & strbi & "  WHERe cover='6' ORDER BY INDEXPUT ")
        If Extract Then
            strbi = Globalvalue & "tstructure1"
        Else
            strbi = Globalvalue & "structure1"
        End If
        Structure2 = db.OpenRecordset("SELECT  * from  " & strbi & "  WHERe cover='6' ORDER BY INDEXPUT ")
        Dim flag As Boolean
        If Structure1.RecordCount <> 0 Then
            ' Moving to the last row and back makes DAO report the full RecordCount, so the loop
            ' visits every row.
            Structure1.MoveLast()
            Structure1.MoveFirst()
            For m = 0 To Structure1.RecordCount - 1
                'This section for dwg to dxf from Base De data
                strbi = RoadSect.NewBlockPath(Structure1.Fields("wallblock").Value)
                ' Dir returns an empty string for a missing file, so only drawings present on disk
                ' are collected; a bare "/" path is excluded.
                If Dir(strbi) <> "" And Trim(strbi) <> "/" Then
                    newPath = strbi
                    flag = False
                    ' Exact-path search over all slots; the empty slots never match an existing
                    ' file path.
                    For i = 1 To UBound(ss)
                        If ss(i) = newPath Then
                            flag = True
                            Exit For
                        End If
                    Next
                    If flag = False Then
                        xd += 1
                        ReDim Preserve ss(UBound(ss) + 5)
                        ss(xd) = newPath
                    End If
                End If
                Structure1.MoveNext()
            Next m
        End If
        If Structure2.RecordCount <> 0 Then
            Structure2.MoveLast()
            Structure2.MoveFirst()
            For m = 0 To Structure2.RecordCount - 1
                'This section is for dwg to dxf from Base De data
                strbi = RoadSect.NewBlockPath(Structure2.Fields("wallblock").Value)
                If Dir(strbi) <> "" And Trim(strbi) <> "/" Then
                    newPath = strbi
                    flag = False
                    For i = 1 To UBound(ss)
                        If ss(i) = newPath Then
                            flag = True
                            Exit For
                        End If
                    Next
                    If flag = False Then
                        xd += 1
                        ReDim Preserve ss(UBound(ss) + 5)
                        ss(xd) = newPath
                    End If
                End If
                Structure2.MoveNext()
            Next m
        End If
        Structure1.Close()
        Structure2.Close()
        Dim t As Integer, ltt As Short, z As Short
        Dim j As Integer
        Dim k As Integer
        Dim sf As String, h1 As String
        Dim ss1() As String
        t = 0
        ltt = 0
        ' Trims ss to xd entries and sizes ss1 to match; with xd at 0 both loops below do nothing.
        If xd > 0 Then
            ReDim Preserve ss(xd)
            ReDim Preserve ss1(xd)
        End If
        ' A Nothing list becomes a one-slot array, so the matching loop runs zero times.
        If IsNothing(strb) Then
            ReDim strb(0)
        End If
        ' Names are compared after cut_point and after dropping everything up to the last
        ' backslash, so "C:\a\wall.dwg" in strb clears "D:\b\wall.dwg" from ss; each strb entry
        ' clears at most one path.
        For j = 1 To UBound(strb)
            sf = TSECT1.cut_point(strb(j))
            sf = Mid(sf, InStrRev(sf, "\") + 1)
            For k = 1 To xd
                h1 = TSECT1.cut_point(ss(k))
                h1 = Mid(h1, InStrRev(h1, "\") + 1)
                If sf = h1 And ss(k) <> "" And strb(j) <> "" Then
                    ss(k) = ""
                    Exit For
                End If
            Next
        Next

        ' Packs the surviving paths into ss1 from index 1 and copies them back, so ss(1..xd) holds
        ' only drawings still to insert.
        For z = 1 To UBound(ss)
            If ss(z) <> "" Then
                t = t + 1
                ss1(t) = ss(z)
            End If
        Next

        xd = t
        If xd > 0 Then
            ReDim Preserve ss(xd)
            ReDim Preserve ss1(xd)
            ss = Microsoft.VisualBasic.Compatibility.VB6.CopyArray(ss1)
        End If

        For n = 1 To xd
            ' The DXF name replaces the last three characters, so "wall.dwg" becomes "wall.dxf";
            ' an existing DXF is inserted without conversion.
            If Dir(ss(n)) <> "" And ss(n) <> "" And Dir(Left(ss(n), Len(ss(n)) - 3) & "dxf") <> "" Then
                Dim layern As String
                layern = TSECT1.cut_point(ss(n))
                layern = Mid(layern, InStrRev(layern, "\") + 1)
                insertMode = 3
                InsertBlocksIntoFile(layern, insertMode, ss(n))

            ElseIf ss(n) <> "" Then
                If MODULE11.AcadVersion Then
                    ' Single-document mode is switched off before the control opens the drawing
                    ' and saves it as DXF.
                    If MODULE11.acadapp.Preferences.System.SingleDocumentMode <> False Then MODULE11.acadapp.Preferences.System.SingleDocumentMode = False
                    If Dir(ss(n)) <> "" Then
                        Doc1.Close()
                        Doc1 = ew.CtlAutoCAD1.OpenDocument(ss(n))
                        Doc1.Saveas(Left(ss(n), Len(ss(n)) - 3) & "dxf", 1)
                        Doc1.Close()
                        If Dir(Left(ss(n), Len(ss(n)) - 3) & "dxf") <> "" Then
                            Dim layern As String
                            layern = TSECT1.cut_point(ss(n))
                            layern = Mid(layern, InStrRev(layern, "\") + 1)
                            insertMode = 3
                            InsertBlocksIntoFile(layern, insertMode, ss(n))
                        Else
                            ' Each failed DXF name is followed by Chr(10) & Chr(13) so the message
                            ' lists one per line.
                            ErrStr = ErrStr & Left(ss(n), Len(ss(n)) - 3) & "dxf" & Chr(10) & Chr(13)
                        End If
                    End If
                Else
                    ' Without AutoCAD, every existing drawing lacking a DXF is reported; the first
                    ' entry gets a leading line break.
                    If Dir(ss(n)) <> "" Then
                        If ErrStr = "" Then
                            ErrStr = Chr(10) & Chr(13) & Left(ss(n), Len(ss(n)) - 3) & "dxf" + Chr(10) + Chr(13)
                        Else
                            ErrStr = ErrStr & Left(ss(n), Len(ss(n)) - 3) & "dxf" + Chr(10) + Chr(13)
                        End If
                    End If
                End If
            End If
        Next n
        ' Failures are shown together once, after all insertions have been attempted.
        If ErrStr <> "" Then
            MsgBox(MODULE11.convertstring("Couldn't make block DXF files:", readparams1.lang) & " " & ErrStr, MsgBoxStyle.OkOnly, MODULE11.AppVerName)
        End If
        Exit Function
ErrorHandler:
        Resume Next
    End Function

    ''' <summary>
    ''' Converts only when the path is non-empty, AutoCAD is available, no DXF exists yet and the
    ''' drawing is on disk; otherwise it does nothing.
    ''' </summary>
    Function MakeDXFFromDwg(ByRef fILES1 As String)
        On Error GoTo ErrorHandler
        Dim m As Object
        If fILES1 <> "" Then
            If MODULE11.AcadVersion Then
                If MODULE11.acadapp.Preferences.System.SingleDocumentMode <> False Then MODULE11.acadapp.Preferences.System.SingleDocumentMode = False
                If Dir(Left(fILES1, Len(fILES1) - 3) & "dxf") = "" And Trim(fILES1) <> "/" Then
                    If Dir(fILES1) <> "" Then
                        Doc1.Close()
                        Doc1 = ew.CtlAutoCAD1.OpenDocument(fILES1)
                        Doc1.Saveas(Left(fILES1, Len(fILES1) - 3) & "dxf", 1)
                        Doc1.Close()
                    End If
                End If
            End If
        End If
        Exit Function

' Errors continue at the next statement, so a failed open or save leaves no DXF but does not stop
' the caller.
ErrorHandler:
        m = 5
        Resume Next
    End Function

End Module
