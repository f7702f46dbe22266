' Converts cross-section grid points from absolute to stepwise form, exports a set of cross
' sections to one DXF file, stores side-slope grid rows in the database and computes ditch
' earthworks between two stations. The routines share module-level state such as the database
' connection db, the RoadSection form and the export settings Col55, dY55 and dxInDXF. ABtoDH
' rewrites a grid in place. CrossDxfMany2 asks for a file, lays the sections out in columns and
' hands each one to a print routine. AddSide replaces one station's rows, and DitchEarthworks
' calls GetExist5 and DitchEarthBySection once per station and averages the results.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System
Imports System.IO
Imports System.Runtime.InteropServices


Partial Module ROADS

    ''' <summary>
    ''' Rewrites the grid in place: columns 1 and 2 of every filled row become the step from the
    ''' previous filled row, with column 2 first reduced by the section elevation. Row 41 splits the
    ''' grid into two sides, and each side is walked outward from that row, so every step is
    ''' measured away from row 41. Row 41 is read into both sides.
    ''' </summary>
    Public Function ABtoDH(ByRef ob1 As Object)
        'swap from A,B. to D,H.
        'typicaly ob1 is ob62
        On Error GoTo ErrorHandler
        Dim i As Short
        Dim j As Object
        Dim k As Short
        Dim t As Short
        Dim Row1() As Single
        Dim Lname1() As Single
        Dim Rname() As Single
        Dim Ind() As Short
        Dim t1 As Short
        Dim Row2() As Single
        Dim Lname2() As Single
        Dim Rname2() As Single
        Dim Ind2() As Short
        Dim NewDX As Single
        Dim NewDY As Single
        Dim irc As Short
        Dim IC As Object
        irc = ob1.row
        ob1.Redraw = False
        t1 = 1
        ' Collects the upper side into 1-based arrays, and Ind keeps the grid row each value came
        ' from so it can be written back. t ends as the count plus one, or stays 0 when no row in
        ' 1 to 41 has text.
        For i = 41 To 1 Step -1
            ob1.row = i
            ob1.Col = 1
            If ob1.Text <> "" Then
                ReDim Preserve Row1(t1)
                ReDim Preserve Lname1(t1)
                ReDim Preserve Ind(t1)
                Ind(t1) = ob1.row
                Row1(t1) = ob1.Text
                ob1.Col = 2
                Lname1(t1) = ob1.Text
                t1 = t1 + 1
                t = t1
            End If
        Next i

        t1 = 1
        ' Same for rows 41 to the last row, with k playing the role of t.
        For i = 41 To ob1.rows - 1
            ob1.row = i
            ob1.Col = 1
            If ob1.Text <> "" Then
                ReDim Preserve Row2(t1)
                ReDim Preserve Lname2(t1)
                ReDim Preserve Ind2(t1)
                Ind2(t1) = ob1.row
                Row2(t1) = ob1.Text
                ob1.Col = 2
                Lname2(t1) = ob1.Text
                t1 = t1 + 1
                k = t1
            End If
        Next i

        ' Column 2 becomes height above the elevation typed on RoadSection; for example, 103 with
        ' elevation 100 gives 3.
        If t <> 0 Then
            For j = 1 To UBound(Row1)
                Lname1(j) = Lname1(j) - MyCsng(RoadSection.Elevation1.Text)
            Next j
        End If

        If k <> 0 Then
            For j = 1 To UBound(Row2)
                Lname2(j) = Lname2(j) - MyCsng(RoadSection.Elevation1.Text)
            Next j
        End If
        If t <> 0 Then
            ' Differences run from the top index down, so each subtraction still sees the previous
            ' absolute value. Index 0 is never filled and stays 0, so the first entry keeps its
            ' own value. For example, column 1 values 5 and 9 become 5 and 4.
            For j = UBound(Row1) To LBound(Row1) + 1 Step -1
                Row1(j) = Row1(j) - Row1(j - 1)
                Lname1(j) = Lname1(j) - Lname1(j - 1)
            Next j
        End If
        If k <> 0 Then
            For j = UBound(Row2) To LBound(Row2) + 1 Step -1
                Row2(j) = Row2(j) - Row2(j - 1)
                Lname2(j) = Lname2(j) - Lname2(j - 1)
            Next j
        End If
        ' Writes the converted values back through makeC into the rows recorded in Ind and Ind2.
        ' Redraw is off while writing and is turned on at the end.
        With ob1
            .Redraw = False
            If t <> 0 Then
                For IC = 1 To UBound(Row1)
                    If Ind(IC) <> 0 Then
                        .row = Ind(IC)
                        .Col = 1
                        .Text = makeC(Row1(IC))
                        .Col = 2
                        .Text = makeC(Lname1(IC))
                    End If
                Next IC
            End If
            If k <> 0 Then
                For IC = 1 To UBound(Row2)
                    If Ind2(IC) <> 0 Then
                        .row = Ind2(IC)
                        .Col = 1
                        .Text = makeC(Row2(IC))
                        .Col = 2
                        .Text = makeC(Lname2(IC))
                    End If
                Next IC
            End If
            .Redraw = True
        End With
        Exit Function
' The failure is reported through ERH and redrawing is switched back on; cells written before the
' failure keep their new values.
ErrorHandler: ' Error-handling routine.
        ERH(Err)
        ob1.Redraw = True
        Exit Function ' Exit to calling procedure.
    End Function

    ''' <summary>
    ''' Exports every station in Stees, labelled by the matching entry of nam, into one DXF file,
    ''' starting at index 1. Sections are placed in columns of Col55 entries: ID counts down a
    ''' column and IRow counts columns.
    ''' </summary>
    Public Sub CrossDxfMany2(ByRef Stees() As Single, ByRef nam() As String)
        Dim Param As Parameters
        Dim bl As Short
        Dim bl1 As Short
        Dim ColumnN As Short
        Dim iwp As Object
        Dim File1 As String
        Dim School(80) As Single
        Dim sidec(80) As Single
        Dim LeftEarth(80) As Single
        Dim RightEarth(80) As Single
        Dim lband(80) As Single
        Dim rband(80) As Single

        Dim addx As Single
        Dim addy As Single
        Dim ScaleC As Single
        Dim SchoolC As Single
        Dim TX55 As Double
        Dim TY55 As Double
        Dim TX5C As Double
        Dim TY5C As Double
        Dim dr As Single
        Dim dl As Single
        Dim horL(4) As Single
        Dim XI As Double
        Dim yI As Double
        Dim dY5C As Double
        Dim rs As DAO.Recordset
        Dim deepI As Short
        Dim horr(4) As Single
        Dim ic As Short
        Dim ID As Short
        Dim IRow As Short
        Dim Case55 As Short
        Dim sfd As New SaveFileDialog

        generalParam.readparameters(Param)
        On Error GoTo ErrorHandler

        ' Nothing is exported when no layout is set, unless exactly one station is given.
        If Col55 = 0 And dY55 = 0 And UBound(Stees) <> 1 Then Exit Sub
        ScaleC = Param.ScaC
        SchoolC = Param.SchC
        ' A zero scale is replaced by 100 for both scales, and the value is written back so later
        ' runs read it.
        If ScaleC = 0 Then
            ScaleC = 100
            SchoolC = 100
            Param.ScaC = 100
            Param.SchC = 100
            generalParam.writeparameters(Param)
        End If
        ' Repeats the save dialog until the chosen name is new or the user agrees to overwrite.
        ' Answering No shows the dialog again, and Cancel leaves without writing anything.
        Do

            sfd.FileName = ""
            sfd.Title = "Export DXF"
            sfd.Filter = "DXF (*.dxf)|*.dxf"
            sfd.FilterIndex = 1
            sfd.FileName = lastFileName
            sfd.InitialDirectory = lastDirect
            If sfd.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            Else
                lastFileName = sfd.FileName
                lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
            End If

            ' cut_point is applied to the chosen name and .dxf is appended, so the written file
            ' always has that extension.
            File1 = cut_point(sfd.FileName)
            File1 = File1 & ".dxf"
            generalParam.readparameters(Param)

            If VB.Dir(File1) <> "" Then
                iwp = MsgBox(convertstring("File name already exist!, overwrite?", Param.lang), MsgBoxStyle.YesNo, convertstring("Warning!", Param.lang))
                If iwp = vbNo Then
                Else
                    Exit Do
                End If
            Else
                Exit Do
            End If
        Loop
        '*****************************************
        dr = MyCsng(RoadSection.Left5)
        dl = MyCsng(RoadSection.Right5)
        If dxInDXF = 0 Then dxInDXF = 20
        ' Width of one column in drawing units: the difference of the two offsets typed on
        ' RoadSection, rescaled by ScaleC, plus the gap dxInDXF (20 when unset), rounded to a
        ' whole number. For example, a difference of 60 at ScaleC 200 gives 60*100/200+20 = 50.
        TX5C = (dl - dr) * 100 / ScaleC + dxInDXF
        TX5C = CShort(TX5C)
        ColumnN = Col55 - 1
        ' Every section is printed with 15 except the last one, which gets 11.
        Case55 = 15
        ' The road name is quoted with single quotes doubled. deepI is 1 only when the road's dese
        ' value is set and nonzero and its Tab value is not null; in that case the Tab value is
        ' passed to the print routine.
        rs = db.OpenRecordset("select distinct * from roadslist WHERE roadname='" & Replace(Strings.Trim(RoadNames(RoadSection.Roadselect.Text)), "'", "''") & "'")
        If IsDBNull(rs.Fields("dese").Value) = True OrElse rs.Fields("dese").Value = 0 Then
            deepI = 0
        Else
            If Not IsDBNull(rs.Fields("Tab").Value) Then
                deepI = 1
            Else
                deepI = 0
            End If
        End If

        Select Case deepI
            Case 0
                For ic = 1 To UBound(Stees)
                    ' Within a column the offset grows by dY55 per section, each new column moves
                    ' by TX5C, and both are multiplied by ScaleC/100. For example, with Col55 3,
                    ' TX5C 80 and ScaleC 100, the fourth section lands at x 80, y 0.
                    TX55 = ID * dY55
                    TY55 = IRow * TX5C

                    XI = TY55 * ScaleC / 100
                    yI = TX55 * ScaleC / 100

                    If ic = UBound(Stees) Then Case55 = 11


                    '*************
                    CrossDxfPRINT(Strings.Trim(makestring(Stees(ic), False)), nam(ic), XI, yI, Case55, File1, ScaleC, SchoolC)
                    ' ID wraps to 0 after reaching ColumnN, so each column holds Col55 sections.
                    If ID < ColumnN Then
                        ID = ID + 1
                    Else
                        ID = 0
                        IRow = IRow + 1
                    End If
                Next ic
            Case 1
                For ic = 1 To UBound(Stees)
                    TX55 = ID * dY55
                    TY55 = IRow * TX5C

                    XI = TY55 * ScaleC / 100
                    yI = TX55 * ScaleC / 100

                    If ic = UBound(Stees) Then Case55 = 11

                    '*************

                    CrossDxfPRINTWS(Strings.Trim(makestring(Stees(ic), False)), nam(ic), XI, yI, Case55, File1, rs.Fields("Tab").Value, ScaleC, SchoolC)
                    If ID < ColumnN Then
                        ID = ID + 1
                    Else
                        ID = 0
                        IRow = IRow + 1
                    End If
                Next ic
        End Select

        rs.Close()
        rs = Nothing

        Exit Sub

ErrorHandler: ' Error-handling routine.
        Select Case Err.Number ' Evaluate error number.
            ' A missing file resumes at the next line; any other error is reported, the recordset
            ' is closed and the export ends.
            Case 53  ' "File not found" error.
                Resume Next

            ' Cancel closes open file handles and the export ends.
            Case 32755 ' The user selected Cancel in the dialog.
                FileClose()
            Case Else
                ERH(Err)
                If Not rs Is Nothing Then rs.Close()
                rs = Nothing
        End Select
    End Sub

    ''' <summary>
    ''' Replaces the saved side-slope rows for station St1. Existing records whose trimmed st equals
    ''' the trimmed St1 are deleted, then one record is added for each grid row from 1 on. An empty
    ''' St1 does nothing.
    ''' </summary>
    Public Function AddSide(ByRef Ob5 As Object, ByRef St1 As String)
        On Error GoTo errorhand

        If St1 = "" Then Exit Function
        Dim sss As Object

        Dim rs As DAO.Recordset
        Dim ddd As String
        Dim IB As Short

        ddd = Globalvalue + "sideslope"
        If St1 <> "" Then
            db.Execute("Delete * from " & ddd & " where trim(st)=" & "'" & Replace(Trim(St1), "'", "''") & "'")
        End If
        rs = db.OpenRecordset(ddd, DAO.RecordsetTypeEnum.dbOpenDynaset)    ' Open table.

        With Ob5
            For JB As Short = 1 To .rows - 1
                rs.AddNew()
                .Col = 1
                .row = JB
                ' Field 0 gets the station, field 1 gets grid column 0, and fields 2 to 5 get grid
                ' columns 1 to 4. Empty cells leave their field unset.
                For IB = 0 To 5
                    If IB = 0 Then
                        .Col = 0
                        If .Text <> "" Then rs.Fields(1).Value = .Text
                    ElseIf IB = 1 Then
                        rs.Fields(0).Value = St1
                    ElseIf IB = 2 Then
                        .Col = 1
                        If .Text <> "" Then rs.Fields(2).Value = .Text
                    ElseIf IB = 3 Then
                        .Col = 2
                        If .Text <> "" Then rs.Fields(3).Value = .Text
                    ElseIf IB = 4 Then
                        .Col = 3
                        If .Text <> "" Then rs.Fields(4).Value = .Text
                    ElseIf IB = 5 Then
                        .Col = 4

                        If .Text <> "" Then rs.Fields(5).Value = .Text
                    End If
                Next IB
                ' INDEXPUT records the grid row the record came from.
                rs.Fields("INDEXPUT").Value = .row
                rs.Update(DAO.UpdateTypeEnum.dbUpdateRegular, False)
            Next JB
        End With
        rs.Close()
        rs = Nothing
        Exit Function

' An error while the rows are written is reported; rows added before the failure stay in the table.
errorhand:
        sss = 0
        ' An error raised before the recordset is opened, such as during the delete, ends the
        ' function without a report.
        If Not rs Is Nothing Then
            ERH(Err)
            rs.Close()
        End If
        rs = Nothing
    End Function

    ''' <summary>
    ''' Computes ditch areas and widths at stations St1 and st2 from the road's Exist1 and Basin1
    ''' tables and returns them per side through the ByRef arguments. It also returns the ditch
    ''' volume between the stations as the average of the two end areas times the distance. The side
    ''' flags are passed on to DitchEarthBySection.
    ''' </summary>
    Public Sub DitchEarthworks(ByRef Road As Object, ByRef St1 As Single, ByRef st2 As Single, ByRef MaxWidth As Single, ByRef LDitchEarth As Single, ByRef RDitchEarth As Single, ByRef Arealeft As Single, ByRef Arearight As Single, ByRef LdWidth As Single, ByRef RdWidth As Single, ByRef Larlast As Single, ByRef Rarlast As Single, ByRef Lwlast As Single, ByRef Rwlast As Single, ByRef lcut As Boolean, ByRef rcut As Boolean, ByRef lcutlast As Boolean, ByRef rcutlast As Boolean)
        On Error GoTo errHand
        Dim Ll1 As Single
        Dim Lr1 As Single, Larlast1 As Single, Rarlast1 As Single
        Dim lr2 As Single, WidthL As Single, WidthR As Single
        Dim Larlast2 As Single, Rarlast2 As Single
        Dim WidthL2 As Single, WidthR2 As Single
        Dim Row(80) As Single, Lname(80) As Single, Rname(80) As String, Ind(80) As Short
        Dim ksum As Short
        Dim Row1(80) As Single, Lname1(80) As Single
        Dim ksum1 As Short
        ' Ind and Rname are shared by all four reads and keep only the last read's values.
        ksum = GetExist5(Road & "Exist1", Row, Lname, St1, Ind, Rname)
        ksum1 = GetExist5(Road & "Basin1", Row1, Lname1, St1, Ind, Rname)
        DitchEarthBySection(St1, Row, Lname, Row1, Lname1, Larlast1, Rarlast1, WidthL, WidthR, MaxWidth, lcut, rcut)
        Arealeft = Larlast1
        Arearight = Rarlast1
        LdWidth = WidthL
        RdWidth = WidthR
        ksum = GetExist5(Road & "Exist1", Row, Lname, st2, Ind, Rname)
        ksum1 = GetExist5(Road & "Basin1", Row1, Lname1, st2, Ind, Rname)
        DitchEarthBySection(st2, Row, Lname, Row1, Lname1, Larlast2, Rarlast2, WidthL2, WidthR2, MaxWidth, lcutlast, rcutlast)
        Larlast = Larlast2
        Rarlast = Rarlast2
        Lwlast = WidthL2
        Rwlast = WidthR2

        ' For example, left areas 2 and 4 between stations 100 and 120 give 3 * 20 = 60. When both
        ' areas are 0, the volume argument keeps the value the caller passed.
        If Larlast1 <> 0 Or Larlast2 <> 0 Then LDitchEarth = (Larlast1 + Larlast2) / 2 * (st2 - St1)
        If Rarlast1 <> 0 Or Rarlast2 <> 0 Then RDitchEarth = (Rarlast1 + Rarlast2) / 2 * (st2 - St1)
        Exit Sub

' Errors are reported through ERH; outputs assigned before the failure keep their values.
errHand:
        ERH(Err)
    End Sub


End Module
