' Exports a road's cross sections to one or more DXF files. CrossDxfMany reads the road's row from
' roadslist, sets the shared chainage range and drawing size from the scales, and takes a file
' name either from its argument or from a save dialog. It then steps through the chosen stations,
' calling CrossDxfPRINT or CrossDxfPRINTWS for each one, and starts a new numbered file name
' whenever VD and VE are both zero. The shared state (pipes range, dwgA, dwgB, ArrangeCross) is
' reset afterwards, and NextDxfName applies the same numbering rule for the overwrite check.
Option Strict Off
Option Explicit On

Imports AxXtremeSuiteControls
Imports VB = Microsoft.VisualBasic
Imports AxDXFINPro51
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System
Imports System.Windows.Forms
Partial Module ROADS
    ''' <summary>
    ''' Stees and nam are read from index 1 upward. A and B are overwritten when zero, and count
    ''' returns the last file number built, or 1 when no number was incremented.
    ''' </summary>
    Public Sub CrossDxfMany(ByRef Stees() As Single, ByRef nam() As String, ByRef A As Single, ByRef B As Single, ByVal sca As Single, ByVal sch As Integer, Optional ByRef dxfname As String = "", Optional ByRef count As Short = 0, Optional ByRef start1 As String = "", Optional ByRef finish1 As String = "")
        Dim X6 As Object
        Dim Snn As String
        Dim I, N8, countNew As Short
        Dim GenVar9 As Single
        Dim nn As Short
        Dim VD, VE As Double

        Dim R As GeneralParameters.Parameters
        Dim DxfFilename2 As String
        Dim Tab As Short
        Dim ts, te As Short
        Dim SaveDxfS As New SaveFileDialog
        GlobalParams.generalParam.readparameters(R)
        On Error GoTo Errorhandler
        Dim start As Single, finish As Single, incr As Single
        Dim rs As DAO.Recordset
        ' Quotes in the road name are doubled so the SQL literal stays valid; fields 3 and 4 are
        ' then read by position.
        rs = db.OpenRecordset("SELECT * FROM roadslist WHERE " & "road='" & Replace(ROADS.Globalvalue, "'", "''") & "'")
        Dim startchain, finishchain As String
        ' The range is stored crosswise: RangeFrom takes the finish chain and RangeTo the start
        ' chain, so with both null the range runs from -20 to 20.
        If Not IsDBNull(rs.Fields(3).Value) Then
            startchain = rs.Fields(3).Value
        Else
            startchain = 20
        End If
        If Not IsDBNull(rs.Fields(4).Value) Then
            finishchain = rs.Fields(4).Value
        Else
            finishchain = -20
        End If
        pipes.RangeFrom = MODULE11.MyCsng(finishchain)
        pipes.RangeTo = MODULE11.MyCsng(startchain)
        ' A zero horizontal scale resets both scales to 100 and saves them. Since sch is passed
        ' ByVal, only the local copy changes for the caller.
        If sca = 0 Then sca = 100 : sch = 100 : R.ScaC = 100 : R.SchC = 100 : GlobalParams.generalParam.writeparameters(R)
        ' A supplied name is joined to AppPath and skips both the dialog and the overwrite check.
        If dxfname <> "" Then DxfFilename2 = AppPath & dxfname : GoTo CrossFound
        Again1:
        GlobalParams.generalParam.readparameters(R)
        SaveDxfS.FileName = ""
        SaveDxfS.Title = "Export DXF"
        SaveDxfS.Filter = "DXF (*.dxf)|*.dxf"
        SaveDxfS.FilterIndex = 1
        SaveDxfS.FileName = lastFileName
        ' On cancel the range is cleared and the recordset closed, the same state a finished
        ' export leaves.
        If SaveDxfS.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            pipes.RangeFrom = 0
            pipes.RangeTo = 0
            rs.Close()
            rs = Nothing
            Return
        End If
        lastFileName = SaveDxfS.FileName
        lastDirect = Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
        DxfFilename2 = cut_point(SaveDxfS.FileName)
        ' The plain, "_1" and next numbered names are checked because a numbered export starts
        ' writing at "_1" or after an existing number suffix. Answering No
        ' reopens the dialog.
        If Dir(DxfFilename2 & ".dxf") <> "" Or Dir(DxfFilename2 & "_1.dxf") <> "" Or Dir(NextDxfName(DxfFilename2) & ".dxf") <> "" Then
            X6 = MsgBox(convertstring("Overwrite existing file?", R.lang), MsgBoxStyle.YesNo, convertstring("Warning!", R.lang))
            If X6 = MsgBoxResult.No Then GoTo Again1
        End If
        CrossFound:

        ' N8 stays 5 for every station except the last, which is passed 1.
        N8 = 5
        ' With both zero, ArrangeCross becomes 2 and the size is fixed at 12 by 90. If only A is
        ' zero, it is derived from the range. For example, range -20 to 20 with sca 100 gives incr
        ' = 40/100*100+8 = 48, which is under 60, so A = 96+12 = 108.
        If A = 0 And B = 0 Then
            ArrangeCross = 2
            A = 12
            B = 90
        Else
            If A = 0 Then
                start = pipes.RangeFrom : finish = pipes.RangeTo
                incr = (finish - start) / sca * 100 + 8
                If incr < 20 Then
                    A = 4 * incr
                Else
                    If incr < 30 Then
                        A = 3 * incr
                    Else
                        If incr < 60 Then A = 2 * incr Else A = incr
                    End If
                End If
                A = A + 12
            Else
                If B = 0 Then B = 80
            End If
        End If
        ' The 12 margin is removed before scaling, so A 108 at sca 100 gives dwgA 96.
        dwgA = (A - 12) * 0.01 * sca
        dwgB = B * 0.01 * sch
        ' With no start name every station is exported. Otherwise ts and te are the indices whose
        ' names match, and the last match wins when a name repeats.
        If start1 = "" Then
            ts = 1
            te = UBound(Stees)
        Else
            Dim nStees As Short = CShort(UBound(Stees))
            For nn = 1 To nStees
                If nam(nn) = start1 Then ts = nn
                If nam(nn) = finish1 Then te = nn
            Next
        End If
        ' The table variant is used only when dese is non-null and nonzero and the Tab field is
        ' non-null; its value is then passed on to CrossDxfPRINTWS.
        If IsDBNull(rs.Fields("dese").Value) OrElse rs.Fields("dese").Value = 0 Then
            Tab = 0
        Else
            If Not IsDBNull(rs.Fields("Tab").Value) Then
                Tab = 1
            Else
                Tab = 0
            End If
        End If
        ew.ProgressBar.Value = 0

        percent = 0
        ew.ProgressBar.Visible = True
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Each station adds 99/te to the bar, so te 10 adds 9.9 per station; the bar is set to 100
        ' after the loop.
        Dim Percent2 As Single = 99 / te
        RoadSect.Numplan = 0
        Select Case Tab
            Case 0
                For nn = ts To te
                    percent += Percent2
                    ew.ProgressBar.Value = percent
                    RoadSection.ProgressBarRoadSections.Visible = True
                    RoadSection.ProgressBarRoadSections.Value = percent
                    ' A fresh file name is taken only when VD and VE are both zero before a
                    ' station; with dwgA zero, the unnumbered name is reused.
                    If VD = 0 And VE = 0 Then
                        If dwgA <> 0 Then
                            I = InStrRev(DxfFilename2, "_")
                            ' A suffix after the last underscore counts as a file number only if
                            ' it is numeric and at most three characters long. So "road_2" becomes "road_3",
                            ' but "my_road" becomes "my_road_1".
                            If Len(DxfFilename2) - I > 3 Or Not IsNumeric(Mid(DxfFilename2, I + 1)) Then I = 0
                            If I = 0 Then
                                DxfFilename2 = DxfFilename2 & "_" & "1"
                            Else
                                ' For example, "road_2" gives countNew 3, and Left keeps "road_"
                                ' before ns1 of 3 is appended.
                                countNew = CShort(Mid(DxfFilename2, I + 1)) + 1
                                DxfFilename2 = Left(DxfFilename2, I) & ns1(countNew)
                            End If
                        End If
                        Snn = DxfFilename2 & ".dxf"
                        ' NumDxfFiles is not reset here, so names from earlier exports stay in
                        ' DxfFilename and the array grows by one per file.
                        NumDxfFiles += 1
                        ReDim Preserve DxfFilename(NumDxfFiles)
                        DxfFilename(NumDxfFiles) = Snn
                    End If
                    If nn = te Then N8 = 1
                    ' The station is formatted by makestring, and the trimmed text is converted
                    ' back to Single implicitly.
                    GenVar9 = Trim(makestring(Stees(nn), False))
                    CrossDxfPRINT(GenVar9, nam(nn), VD, VE, N8, Snn, sca, sch)
                Next nn
            ' The same loop as Case 0, except that the road-section progress bar is not updated.
            Case 1
                For nn = ts To te
                    percent += Percent2
                    ew.ProgressBar.Value = percent

                    If VD = 0 And VE = 0 Then
                        If dwgA <> 0 Then
                            I = InStrRev(DxfFilename2, "_")
                            If Len(DxfFilename2) - I > 3 Or Not IsNumeric(Mid(DxfFilename2, I + 1)) Then I = 0
                            If I = 0 Then
                                DxfFilename2 = DxfFilename2 & "_" & "1"
                            Else
                                countNew = CShort(Mid(DxfFilename2, I + 1)) + 1
                                DxfFilename2 = Left(DxfFilename2, I) & ns1(countNew)
                            End If
                        End If
                        Snn = DxfFilename2 & ".dxf"
                        NumDxfFiles += 1
                        ReDim Preserve DxfFilename(NumDxfFiles)
                        DxfFilename(NumDxfFiles) = Snn
                    End If
                    If nn = te Then N8 = 1
                    GenVar9 = Trim(makestring(Stees(nn), False))
                    CrossDxfPRINTWS(GenVar9, nam(nn), VD, VE, N8, Snn, rs.Fields("Tab").Value, sca, sch)
                Next nn
        End Select
        ' Clearing the shared drawing values and restoring ArrangeCross to 1 keeps them from
        ' carrying into the next export.
        pipes.RangeFrom = 0
        pipes.RangeTo = 0
        dwgA = 0
        dwgB = 0
        topS = 0
        dwgH = 0
        ArrangeCross = 1
        rs.Close()
        rs = Nothing
        If countNew = 0 Then
            count = 1
        Else
            count = countNew
        End If
        ew.ProgressBar.Value = 100
        RoadSection.ProgressBarRoadSections.Value = 100
        percent = 0
        MODULE11.ProgressBarFinish()
        RoadSection.ProgressBarRoadSections.Visible = False
        Exit Sub
        ' Error 53 is file not found, and 32755 closes open files; both resume at the next
        ' statement. Any other error (a failed query, a drawing file that cannot be written) ends
        ' the export with its message, the drawing file closed.
        Errorhandler:
        Select Case Err.Number
            Case 53
                Resume Next
            Case 32755
                FileClose()
            Case Else
                MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppVerName)
                FileClose(3) : CrossFile = ""
                If Not rs Is Nothing Then rs.Close()
                MODULE11.ProgressBarFinish()
                Exit Sub
        End Select
        Resume Next
    End Sub
    ''' <summary>
    ''' Gives the name the first numbered file would take from Name, so "road" becomes "road_1" and
    ''' "road_2" becomes "road_3".
    ''' </summary>
    Private Function NextDxfName(ByVal Name As String) As String
        Dim I As Integer = InStrRev(Name, "_")
        If I = 0 Or Len(Name) - I > 3 Or Not IsNumeric(Mid(Name, I + 1)) Then Return Name & "_1"
        Return Left(Name, I) & ns1(CShort(Mid(Name, I + 1)) + 1)
    End Function
    '-------------------------------------------------------------------------
    Public Function Convert_text2(ByRef Text5 As String) As String
        Dim N As Short
        Dim R As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(R)
        ' Labels are reversed character by character, so "AB1" becomes "1BA", when
        ' DoNotReverselabeL is 0 and either DxfSectC is set or WallSect1 is 1. Otherwise the text
        ' is returned unchanged.
        If R.DoNotReverselabeL = 0 And (DxfSectC Or WallSect1 = 1) Then
            For N = Len(Text5) To 1 Step -1
                Convert_text2 = Convert_text2 & Mid(Text5, N, 1)
            Next
        Else
            Convert_text2 = Text5
        End If
    End Function
End Module
