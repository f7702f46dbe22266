' Sets up column headers and widths for grids on the Longtdu form, and writes station
' cross-section rows from the database to a fixed-width text file. Arranget chooses a header set
' and a percentage column split for Ob2 according to Fl, sizes it from Longtdu's controls, then
' gives ob1 a 20/40/40 split. Savesect walks the names table in indexput order. For each station
' it either hands three tables to Work (ww = 5) or writes one table's rows as lines to file number
' 3. Both routines use error handlers that resume at the next statement, so a failing step is
' skipped rather than ending the routine.
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports ACADSIDE_ESTINT
Imports GeneralParameters
Imports BridgeParameters
Imports C3d.RoadGeometry

Partial Module ROADS
    ''' <summary>
    ''' Column widths are in twips, found as pixel width / DeviceDpi * 1440. For example, 800 pixels
    ''' at 96 dpi gives 12000 twips, so a 22% column is 2640.
    ''' </summary>
    Sub Arranget(ByRef Fl As Short, ByRef head As Short, ByRef ob1 As Object, ByRef Ob2 As Object)
        ' Any failing statement jumps to liab, which resumes at the following line, so a property
        ' the passed object lacks is skipped and the layout continues.
        On Error GoTo liab
        Dim Nfld As Short, cc As Single, nf As Short
        ' Nfld is a Short, so a width over 32767 twips (about 2184 pixels at 96 dpi) overflows.
        ' The handler then skips the assignment and Nfld keeps its prior value.
        Nfld = Ob2.Width / Ob2.DeviceDpi * 1440
        Dim x As Object
        x = Ob2
        Dim parameters As New GeneralParameters.Parameters
        Select Case Fl
            Case 0
                ' readparameters fills parameters, whose lang is passed to convertstring for each
                ' header string.
                Call GlobalParams.generalParam.readparameters(parameters)
                ' GlobalGas = 0 gives five visible columns split 12/22/22/22/22 percent and hides
                ' columns 5 to 7. Otherwise eight columns share 9 percent plus seven times 13
                ' percent.
                If RGas.GlobalGas = 0 Then
                    ' RT2 chooses the last header: 0 shows 2T, anything else shows R.
                    If parameters.RT2 = 0 Then
                        Ob2.FormatString = convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<2T                ", parameters.lang)
                    Else
                        Ob2.FormatString = convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<R                 ", parameters.lang)
                    End If
                    ' Ob2 is resized from Longtdu's controls before Nfld is recomputed, so the
                    ' percentages apply to the new width rather than the one read on entry.
                    Ob2.width = Longtdu.Width - Longtdu.Design.Left - Longtdu.Modebox.Width + 15 * swidth
                    Nfld = Ob2.Width / Ob2.DeviceDpi * 1440
                    cc = x.width
                    x.ColWidth(0) = Nfld * 0.12
                    x.ColWidth(1) = Nfld * 0.22
                    x.ColWidth(2) = Nfld * 0.22
                    x.ColWidth(3) = Nfld * 0.22
                    x.ColWidth(4) = Nfld * 0.22
                    x.ColWidth(5) = 0
                    x.ColWidth(6) = 0
                    x.ColWidth(7) = 0
                Else
                    Ob2.FormatString = convertstring("<      |< ST           |<  T.O.P.  |<Slope(%)   |<R    |< Diameter[''] |<Bedding width|<Wall thick[mm] ", parameters.lang)
                    Ob2.width = Longtdu.Width - Longtdu.Design.Left - Longtdu.Modebox.Width + 15 * swidth
                    Nfld = Ob2.Width / Ob2.DeviceDpi * 1440
                    cc = x.width
                    x.ColWidth(0) = Nfld * 0.09
                    x.ColWidth(1) = Nfld * 0.13
                    x.ColWidth(2) = Nfld * 0.13
                    x.ColWidth(3) = Nfld * 0.13
                    x.ColWidth(4) = Nfld * 0.13
                    x.ColWidth(5) = Nfld * 0.13
                    x.ColWidth(6) = Nfld * 0.13
                    x.ColWidth(7) = Nfld * 0.13
                End If

            ' Cases 1 and 2 size the grid from Modebox.Left rather than Design.Left, and add 2 *
            ' swidth instead of 15.
            Case 1
                Call GlobalParams.generalParam.readparameters(parameters)
                Ob2.FormatString = convertstring("<           |< ST                  |<  Invert level          |<Slope(%)                        ", parameters.lang)
                x.width = Longtdu.Width - Longtdu.Modebox.Left - Longtdu.Modebox.Width + 2 * swidth
                Nfld = Ob2.Width / Ob2.DeviceDpi * 1440
                cc = x.width
                x.ColWidth(0) = Nfld * 0.16
                x.ColWidth(1) = Nfld * 0.28
                x.ColWidth(2) = Nfld * 0.28
                x.ColWidth(3) = Nfld * 0.28
                x.ColWidth(4) = 0
                x.ColWidth(5) = 0
            Case 2
                Call GlobalParams.generalParam.readparameters(parameters)
                Ob2.FormatString = convertstring("<      |<ST         |<Name      |<Elev.  |<Depth     |<Diam.[cm]   |", parameters.lang)
                x.width = Longtdu.Width - Longtdu.Modebox.Left - Longtdu.Modebox.Width + 2 * swidth
                Nfld = Ob2.Width / Ob2.DeviceDpi * 1440
                cc = x.width
                x.ColWidth(0) = Nfld * 0.1
                x.ColWidth(1) = Nfld * 0.18
                x.ColWidth(2) = Nfld * 0.18
                x.ColWidth(3) = Nfld * 0.18
                x.ColWidth(4) = Nfld * 0.18
                x.ColWidth(5) = Nfld * 0.18
                x.ColWidth(6) = 0
            ' Case 3 has no statements, so Fl = 3 leaves Ob2's headers and widths unchanged and
            ' only the ob1 layout below runs.
            Case 3
            Case 5
                Call GlobalParams.generalParam.readparameters(parameters)

                If parameters.RT2 = 0 Then
                    Ob2.FormatString = convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<2T                ", parameters.lang)
                Else
                    Ob2.FormatString = convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<R                 ", parameters.lang)
                End If
                ' Case 5 repeats the five-column layout of Case 0 but adds 16 * swidth instead of
                ' 15.
                Ob2.width = Longtdu.Width - Longtdu.Design.Left - Longtdu.Modebox.Width + 16 * swidth
                Nfld = Ob2.Width / Ob2.DeviceDpi * 1440
                cc = x.width
                x.ColWidth(0) = Nfld * 0.12
                x.ColWidth(1) = Nfld * 0.22
                x.ColWidth(2) = Nfld * 0.22
                x.ColWidth(3) = Nfld * 0.22
                x.ColWidth(4) = Nfld * 0.22
                x.ColWidth(5) = 0
                x.ColWidth(6) = 0
                ' Cutting Rows to 1 and then back to 2 removes the rows past the first and re-adds
                ' a single row.
                x.Rows = 1
                x.Rows = 2
        End Select

        ' x is repointed to ob1, which gets the same 20/40/40 percent split whatever Fl was.
        x = ob1
        cc = x.width * 15
        Nfld = ob1.Width / ob1.DeviceDpi * 1440
        x.ColWidth(0) = Nfld * 0.2
        x.ColWidth(1) = Nfld * 0.4
        x.ColWidth(2) = Nfld * 0.4
        x = Nothing
        Ob2.Refresh()
        Ob2.Redraw = True
        x = Nothing
        Exit Sub
liab:
        Dim er As Object
        er = 0
        Resume Next
    End Sub

    ''' <summary>
    ''' table and str2 are ByRef, so after the ww = 5 path the caller holds the structure1 values.
    ''' </summary>
    Function Savesect(ByRef fname As String, ByRef table As String, ByRef str2 As String, ByRef ww As Short)
        On Error GoTo liab
        ' File number 3 is closed first so that a handle left open by an earlier call does not
        ' block reopening. Output mode truncates fname.
        FileClose(3)
        FileOpen(3, fname, OpenMode.Output)
        Dim rst, rst1 As DAO.Recordset, I, J, rcd As Short, chainage As Object, st1 As String, c As Object, BL As Short, bl1 As Single, mystr As String

        If ww = 5 Then
            mystr = Globalvalue & "names"
            rst = db.OpenRecordset("select * from " + mystr + "   order by indexput ")
            table = Globalvalue & "exist1"
            str2 = "exist1"
            ' Rows with a null Offset are deleted before processing, so the rows read later have
            ' an offset.
            db.Execute("delete  * from " + table + " where Offset Is Null ;")
            table = Globalvalue & "basin1"
            str2 = "basin1"
            db.Execute("delete  * from " + table + " where Offset Is Null ;")
            table = Globalvalue & "structure1"
            str2 = "structure1"
            db.Execute("delete  * from " + table + " where Offset Is Null ;")

            ' DAO counts only visited rows, so MoveLast then MoveFirst makes RecordCount cover the
            ' whole set. On an empty set the count is 0 and the loop does not run.
            If Not rst.EOF Then rst.MoveLast() : rst.MoveFirst()
            rcd = rst.RecordCount
            For J = 1 To rcd
                table = Globalvalue & "exist1"
                str2 = "exist1"
                Work(rst, table, str2)
                table = Globalvalue & "basin1"
                str2 = "basin1"
                Work(rst, table, str2)
                table = Globalvalue & "structure1"
                str2 = "structure1"
                Work(rst, table, str2)
55:
                rst.MoveNext()

            Next J
        Else
            db.Execute("delete  * from " + table + " where Offset Is Null ;")
            mystr = Globalvalue & "names"
            rst = db.OpenRecordset("select * from " + mystr + "   order by indexput ")
            If Not rst.EOF Then rst.MoveLast() : rst.MoveFirst()
            rcd = rst.RecordCount
            For J = 1 To rcd
                st1 = Space(100)
                ' Rows are matched to the current station on trimmed st. Single quotes are doubled
                ' so that a quote in a station value stays inside the SQL literal.
                rst1 = db.OpenRecordset("select distinct * from " & table & " where trim(st)='" & Replace(Trim(rst("st").Value), "'", "''") & "' order by indexput")

                If Not rst1.EOF Then rst1.MoveLast() : rst1.MoveFirst()
                BL = rst1.RecordCount

                For I = 1 To BL
                    ' Character 1 holds the table code: 1 for exist1, 2 for basin1, 3 for
                    ' structure1. Any other str2 leaves it blank.
                    Select Case str2
                        Case "exist1"
                            Mid(st1, 1, 1) = "1"

                        Case "basin1"
                            Mid(st1, 1, 1) = "2"
                        Case "structure1"
                            Mid(st1, 1, 1) = "3"

                    End Select
                    c = Space(8)
                    ' rst(1) is left-justified in 8 characters. Mid copies only as many characters
                    ' as c holds, so it fills positions 4 to 11.
                    c = LSet(CStr(CSng(rst(1).Value)), Len(c))
                    Mid(st1, 4, 12) = CStr(c)
                    c = Space(8)

                    ' rst(0) times 100 is right-justified in positions 13 to 20; for example, 1.25
                    ' becomes 125.
                    c = RSet(CStr(MyCsng(rst(0).Value) * 100), Len(c))
                    Mid(st1, 13, 8) = CStr(c)

                    Dim n As Short

                    ' Up to five offset/elevation pairs of 13 characters each are placed at
                    ' positions 21, 34, 47, 60 and 73, ending at 85 within the 100-character line.
                    For n = 0 To 4
                        Dim ch, n2 As Object, n1s As Single
                        ch = Space(6)
                        n1s = rst1.Fields("offset").Value
                        n1s = n1s * 10
                        n1s = n1s * 10

                        n2 = Space(13)
                        ' Offset times 100 fills characters 1 to 6 of the pair; 2.35 gives "
                        ' 235". An offset beyond ±327.67 overflows CShort, so ch keeps its six
                        ' spaces and that field is written blank.
                        ch = RSet(CStr(CShort(n1s)), Len(ch))
                        Mid(n2, 1, 6) = CStr(ch)

                        ch = Space(6)
                        ' Elevation times 1000 fills characters 8 to 13, leaving character 7 as a
                        ' gap; 12.345 gives " 12345".
                        ch = RSet(CStr(MyCsng(makestring(rst1.Fields("Elevation").Value, True)) * 1000), Len(ch))
                        Mid(n2, 8, 6) = CStr(ch)

                        Mid(st1, 21 + n * 13, 13) = CStr(n2)
                        rst1.MoveNext()
                        ' Leaving at EOF keeps the remaining pair slots as spaces.
                        If rst1.EOF Then Exit For
                    Next n

                    I = I + 4
                    ' Only non-blank lines are written, and st1 is reset so that no pairs carry
                    ' into the next line.
                    If Trim(st1) <> "" Then
                        PrintLine(3, st1)
                        st1 = Space(100)
                    End If
                    st1 = Space(100)
                Next I
                rst1.Close()
                rst.MoveNext()
            Next J
        End If
        rst.Close()
        FileClose(3)
        Exit Function
' The handler resumes after the failing statement, so a failed query or conversion skips that step
' and writing continues.
liab:
        Resume Next
    End Function
End Module
