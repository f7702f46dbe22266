' Builds a grid of earthwork values from the project's .g random-access file, reports on it, and
' interpolates a level from the same record layout. ewgrid_report fills the shared e_w array with
' the difference between the two numbers of each record and clears cells outside ewborders. When
' the coordinate list holds "Extents", it also derives a border outline from the grid, then writes
' the table from general_report to the .erp file. DesLevel2 reads the four records around a point
' from a file that is already open, and relies on e_w having been filled first to spot cells with
' no earthwork. Both address records as row * (Nx + 1) + column + 1.
Option Strict Off
Option Explicit On
Imports AxDXFINPro51
Imports log4net
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.PowerPacks
Imports System.IO

Partial Module eworks

    ''' <summary>
    ''' A nonzero Skip stops once e_w is built and clipped, so callers can refresh the grid without
    ''' producing the report.
    ''' </summary>
    Sub ewgrid_report(Optional ByRef Skip As Short = 0)

        On Error GoTo errorl
        Dim phead As GeneralParameters.Parameters
        Call generalParam.readparameters(phead)


        Dim ch_head As String
        Dim dumytitle As Object
        Dim i As Short
        Dim fnum As Short
        Dim j As Short
        Dim MOUNTER As Integer
        Dim include_w As two_longs
        Dim lm, ym, kz, jz As Double
        ' The grid is reallocated on every call, discarding any earlier one; indices run 0..Nx by
        ' 0..ny.
        e_w = New Integer(Nx, ny) {}

        ' Channels 6 and 10 are closed first so that 10 can be reopened below.
        FileSystem.FileClose(6)
        FileSystem.FileClose(10)
        Dim finspec As New FileInfo(project & ".g")
        ' An empty .g file leaves e_w all zero and produces no report.
        If finspec.Length = 0 Then Exit Sub
        Dim mynumbersarray(100000) As String   'CHANGED FROM 50,000
        Dim maxnumbers As Integer = 0
        ' Each 8-byte record holds one grid node.
        FileSystem.FileOpen(10, project & ".g", OpenMode.Random, , , 8)
        Dim NULL_value As Object = -25100
        Dim y As Integer
        Dim x As Integer
        Dim outsidewarning As Boolean

        For y = 0 To ny
            For x = 0 To Nx
                ' Records are read row by row, so the record number is y * (Nx + 1) + x + 1; for
                ' Nx = 9, node (3, 2) is record 24, the same slot DesLevel2 computes.
                MOUNTER = MOUNTER + 1
                FileSystem.FileGet(10, include_w, MOUNTER)
                ' A first number of -25100 or below marks a node with no topo, and its cell stays
                ' 0; only a valid second number there raises the out-of-range warning.
                If include_w.first_number > -25100 Then
                    e_w(x, y) = include_w.second_number - include_w.first_number
                    mynumbersarray(maxnumbers) = x.ToString & "," & y.ToString & "," & e_w(x, y).ToString
                    maxnumbers = maxnumbers + 1

                Else
                    If include_w.second_number > -25100 Then outsidewarning = True
                End If
            Next
        Next
        If outsidewarning Then MsgBox("Parts of project earhtworks are out of TOPO range", , AppVerName)

        If ewborders.num > 0 Then
            ' Border vertices are indexed from 1 and converted to fractional grid units before
            ' rangeP marks the inside cells in yesA.
            Dim dum(ewborders.num) As Double, dvm(ewborders.num) As Double
            For MOUNTER = 1 To ewborders.num
                dum(MOUNTER) = (ewborders.points(MOUNTER).X - lx) / di
                dvm(MOUNTER) = (ewborders.points(MOUNTER).Y - ly) / dj
            Next
            rangeP(dum, dvm, ewborders.num, lm, ym, kz, jz, yesA, 1)
            For y = 0 To ny
                For x = 0 To Nx
                    ' Cells left unmarked in yesA are zeroed, so the outline passes and DesLevel2
                    ' treat them as having no earthwork.
                    If Not (yesA(x, y) = True) Then e_w(x, y) = 0
                Next  'x
            Next  'y
        End If

        FileSystem.FileClose(10)
        If Skip <> 0 Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        MOUNTER = 0
        Dim temp1 As String

        If CObj(Ewgen.Controls("Coorlist")).Items.Count > 0 Then
            temp1 = VB6.Support.GetItemString(Ewgen.Controls("Coorlist"), 0)
        End If

        Dim polymountstart As Integer, bottomwidth As Integer

        ' When the first coordinate list entry is the localized "Extents", a closed outline of the
        ' nonzero cells is built into ewborders for the report and cleared again afterwards.
        If temp1 = convertstring("Extents", phead.lang) Then
            With ewborders
                ' Each of the four passes adds at most one point per row or column, so this bound
                ' holds every point plus the closing copy of the first.
                ReDim .points(2 * Nx + 2 * ny + 1)
                Dim maxx, maxy, ii, jj As Integer

                ' Pass one walks rows upward and takes the leftmost nonzero cell; maxx ends at the
                ' leftmost cell of the last such row.
                For y = 0 To ny
                    For x = 0 To Nx
                        If e_w(x, y) Then
                            MOUNTER = MOUNTER + 1 'ok gen
                            maxx = x
                            If polymountstart = 0 Then polymountstart = x
                            With .points(MOUNTER)
                                .X = lx + x * di
                                .Y = ly + y * dj
                            End With
                            Exit For
                        End If
                    Next
                Next
                ' Pass two walks the remaining columns rightward and takes the topmost nonzero
                ' cell in each.
                For x = maxx + 1 To Nx
                    For y = ny To 0 Step -1
                        If e_w(x, y) Then
                            MOUNTER = MOUNTER + 1
                            maxy = y
                            With .points(MOUNTER)
                                .X = lx + x * di
                                .Y = ly + y * dj
                            End With
                            Exit For
                        End If
                    Next
                Next
                ' Pass three walks rows downward from below maxy and takes the rightmost nonzero
                ' cell.
                For y = maxy - 1 To 0 Step -1
                    For x = Nx To 0 Step -1
                        If e_w(x, y) Then
                            MOUNTER = MOUNTER + 1
                            maxx = x 'ok gen
                            With .points(MOUNTER)
                                .X = lx + x * di
                                .Y = ly + y * dj
                            End With
                            Exit For
                        End If
                    Next
                Next

                ' Pass four walks columns back to the left and takes the bottommost cell, stopping
                ' short of the column where pass one started.
                For x = maxx - 1 To polymountstart + 1 Step -1
                    For y = 0 To ny
                        If e_w(x, y) Then
                            MOUNTER = MOUNTER + 1
                            With .points(MOUNTER)
                                .X = lx + x * di
                                .Y = ly + y * dj
                            End With
                            Exit For
                        End If
                    Next
                Next
                ' The final point repeats the first, so num counts the closing vertex.
                .num = MOUNTER + 1
                .points(.num).X = .points(1).X
                .points(.num).Y = .points(1).Y
            End With
        End If


        greport.Close()

        tabl = Nothing
        tablc = 0
        ' tabl and tablc are reset before general_report; entries 1 to tablc are written out
        ' below.
        general_report()


        If temp1 = convertstring("Extents", phead.lang) Then
            ' Clearing the derived outline keeps the next call from clipping e_w with it.
            ewborders.points = Nothing
            ewborders.num = 0
        End If


        fnum = FileSystem.FreeFile()
        FileSystem.FileClose(fnum)
        FileSystem.FileOpen(fnum, project & ".erp", OpenMode.Output)
        For i = 1 To tablc
            ch_head = RTrim(tabl(i))
            FileSystem.PrintLine(fnum, ch_head)
        Next i

        ' The "***" line ends the table in the .erp file.
        FileSystem.PrintLine(fnum, "***")
        FileSystem.FileClose(fnum)

        tabl = Nothing
        tablc = 0
        Cursor.Current = Cursors.Default
        Exit Sub

errorl:

        Cursor.Current = Cursors.Default
        ' A failing statement is skipped and execution resumes at the next one, so one bad step
        ' does not stop the rest of the report.
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the level at world point X, Y from records in the open random file Slotenumber by
    ''' blending the four surrounding grid nodes; -5000 comes back unscaled when too few usable
    ''' nodes exist or on error.
    ''' </summary>
    Function DesLevel2(ByRef X As Object, ByRef Y As Object, ByRef Slotenumber As Short) As Single

        On Error GoTo errlabel
        Dim sum As Single, N As Integer
        Dim lbc As Single
        Dim V1 As Single, V2 As Single, V3 As Single, V4 As Single, V5 As Single
        Dim nr As Double, w As Double, k As Integer, slot As Integer
        Dim null_val As Object
        Dim dist As Object
        Dim wt1 As Object, wt2 As Object, wt3 As Object, wt4 As Object
        Dim include_w As two_longs

        ' These are fractional grid coordinates; for X = lx + 2.5 * di, nr is 2.5 and N is 2. Int
        ' floors, so a point left of lx or below ly gets a negative index and counts as missing.
        nr = (X - lx) / di
        w = (Y - ly) / dj
        N = Int(nr)
        k = Int(w)
        null_val = -31000
        Dim x_squared As Short


        If N < 0 Or N > Nx Or k < 0 Or k > ny Then
            V3 = null_val
        Else
            ' Without e_w the function returns 0.
            If e_w Is Nothing Then Return DesLevel2
            ' x_squared counts in-grid corners with no earthwork; the third such corner ends the
            ' lookup with -5000.
            If e_w(N, k) = 0 Then
                x_squared = x_squared + 1
                If x_squared = 3 Then
                    Return -5000
                End If
            End If
            slot = k * (Nx + 1) + N + 1    'ME
            FileSystem.FileGet(Slotenumber, include_w, slot)

            lbc = include_w.first_number
            V3 = include_w.second_number
            ' A record whose two numbers are equal is treated as missing.
            If V3 = lbc Then V3 = null_val
        End If
        ' Corners are read in this order: (N,k) into V4, (N+1,k) into V1, (N+1,k+1) into V5 and
        ' (N,k+1) into V2. k is then restored to the base row.
        V4 = V3

        N = N + 1   'me
        If N < 0 Or N > Nx Or k < 0 Or k > ny Then
            V3 = null_val
        Else
            If e_w(N, k) = 0 Then
                x_squared = x_squared + 1
                If x_squared = 3 Then
                    Return -5000
                End If
            End If
            slot = k * (Nx + 1) + N + 1 'ME
            FileSystem.FileGet(Slotenumber, include_w, slot)

            lbc = include_w.first_number
            V3 = include_w.second_number
            If V3 = lbc Then V3 = null_val
        End If
        V1 = V3

        k = k + 1   'me
        If N < 0 Or N > Nx Or k < 0 Or k > ny Then
            V3 = null_val
        Else
            If e_w(N, k) = 0 Then
                x_squared = x_squared + 1
                If x_squared = 3 Then
                    Return -5000
                End If
            End If
            slot = k * (Nx + 1) + N + 1 'ME
            FileSystem.FileGet(Slotenumber, include_w, slot)

            lbc = include_w.first_number
            V3 = include_w.second_number
            If V3 = lbc Then V3 = null_val
        End If
        V5 = V3

        N = N - 1   'me
        If N < 0 Or N > Nx Or k < 0 Or k > ny Then
            V3 = null_val
        Else
            If e_w(N, k) = 0 Then
                x_squared = x_squared + 1
                If x_squared = 3 Then
                    Return -5000
                End If
            End If
            slot = k * (Nx + 1) + N + 1 'ME
            FileSystem.FileGet(Slotenumber, include_w, slot)

            lbc = include_w.first_number
            V3 = include_w.second_number
            If V3 = lbc Then V3 = null_val
        End If
        V2 = V3

        k = k - 1   'me
        If V4 = null_val And V1 = null_val And V2 = null_val And V5 = null_val Then
            Return -5000
        ElseIf V4 <> null_val And V1 <> null_val And V2 <> null_val And V5 <> null_val Then
            ' With all four corners present, inter is applied at nr along row k and along row k+1,
            ' then across the two rows at w.
            lbc = inter(N, V4, N + 1, V1, nr)
            sum = inter(N, V2, N + 1, V5, nr)
            DesLevel2 = inter(k, lbc, k + 1, sum, w)
        Else
            ' Otherwise the present corners are blended by inverse distance. A corner within 0.2
            ' grid units is returned directly, and a missing corner keeps an empty weight that
            ' adds nothing.
            If V4 > null_val Then
                dist = distanceA(nr, w, N, k)
                If dist < 0.2 Then
                    DesLevel2 = V4
                    GoTo labelend
                Else
                    wt1 = 1 / dist
                End If
            End If
            If V1 > null_val Then
                dist = distanceA(nr, w, N + 1, k)
                If dist < 0.2 Then
                    DesLevel2 = V1
                    GoTo labelend
                Else
                    wt2 = 1 / dist
                End If
            End If
            If V2 > null_val Then
                dist = distanceA(nr, w, N, k + 1)
                If dist < 0.2 Then
                    DesLevel2 = V2
                    GoTo labelend
                Else
                    wt3 = 1 / dist
                End If
            End If
            If V5 > null_val Then
                dist = distanceA(nr, w, N + 1, k + 1)
                If dist < 0.2 Then
                    DesLevel2 = V5
                    GoTo labelend
                Else
                    wt4 = 1 / dist
                End If
            End If
            ' Example: V4 = 200 at distance 0.5 and V1 = 100 at distance 1 give weights 2 and 1,
            ' so the result is (400 + 100) / 3, about 166.67.
            DesLevel2 = (V4 * wt1 + V1 * wt2 + V2 * wt3 + V5 * wt4) / (wt1 + wt2 + wt3 + wt4)
        End If
labelend:
        ' Stored values are divided by 100 and offset by lh, so 166.67 becomes lh + 1.6667; the
        ' early -5000 returns skip this scaling.
        Return (DesLevel2 / 100) + lh

errlabel:
        ' Any runtime error, including a failed record read, yields -5000.
        Return -5000

    End Function

End Module
