' Validates, loads and saves the point lists of the topography and design surfaces, and stores
' coordinate systems and undo records. Check_Coordinates drives validation: for each surface,
' Fill_CoordinatesFromList copies the named points of Tpontslist or Dpontslist into the shared
' arrays arr_CheckCoords and arr_CoorIndex. Check_Coords_Avg or CheckAllCoordsAverage then tests
' those arrays against the centroid and the mean height. Errors pass back through
' Coor_Err_Descreption and Coor_Err_Linenum, so each fill must run before the test that reads its
' arrays. The remaining routines read point files into the surface lists, write the lists to text,
' keep a CoordSystem table in the project database through DAO, and add undo records to
' random-access files.
Imports System.Collections.Generic
Imports System.IO
Module TopographySurface
    ''' <summary>
    ''' Holds the named points of the surface last passed to Fill_CoordinatesFromList, in list
    ''' order; the averaging routines read only this array, so it must be filled for the right
    ''' surface first.
    ''' </summary>
    Dim arr_CheckCoords() As GlobalStructures.Coordinate
    ''' <summary>
    ''' Parallel to arr_CheckCoords: entry k holds the row of point k in its source list. Rows with
    ''' blank or "/" names are skipped, so array indices and list rows differ and this mapping is
    ''' needed to select or rewrite a row.
    ''' </summary>
    Dim arr_CoorIndex() As Integer
    ''' <summary>
    ''' Error text built by the fill and averaging checks and shown by Check_Coordinates; an empty
    ''' value means the failure carried no message to show.
    ''' </summary>
    Dim Coor_Err_Descreption As String
    ''' <summary>
    ''' Zero-based row in the source list of the point behind the last error, passed to
    ''' surfaceFrm.SelectedRowByIndex.
    ''' </summary>
    Dim Coor_Err_Linenum As Integer
    Public SecScaleFormsender As Short
    Public lclipcount As Short
    Public lclipboard() As String
    ''' <summary>
    ''' Holds the lines of the file being loaded only while LoadPointsFromFileToList runs; it is set
    ''' to Nothing after a successful parse.
    ''' </summary>
    Public allFileString() As String
    ''' <summary>
    ''' Set on each load from the extension of eworks.lastFileName, and chooses comma or space as
    ''' the field separator.
    ''' </summary>
    Public isCSV As Boolean = False

    ''' <summary>
    ''' Shows the message form modally with flag 20 and maps the value it leaves in
    ''' gMessageFormReturnedValue: 0 gives 6, and any other value gives 7. If an error is raised,
    ''' the function returns 0, which the callers treat like 7 because they test only for 6.
    ''' </summary>
    Function CoorMsg(ByRef ErrString As String) As Short
        ' --- Ask the user if to correct the bad coordinate or skip it.
        On Error GoTo Err_
        gMessageFormFlag = 20
        MessageForm.messagelbl.Text = ErrString
        MessageForm.Text = AppVerName
        MessageForm.ShowDialog()
        ' --- 6 stand for "yes" (stop for correction) and 7 stand for "No" (Skip).
        Dim r As Short = gMessageFormReturnedValue
        If r = 0 Then
            CoorMsg = 6
        Else
            CoorMsg = 7
        End If
        Exit Function
Err_:
    End Function

    ''' <summary>
    ''' Checks the topography surface, then the design surface; each is done by filling the shared
    ''' arrays and then either auto-freezing outliers or stopping at the first outlier. Whenever a
    ''' message is shown, the answer decides the result and ends the function at once: 6 returns
    ''' True and 7 returns False, so the design surface is never checked after a topography message.
    ''' The result is also True when all checks pass and from the error handler.
    ''' </summary>
    Function Check_Coordinates() As Boolean
        '--- Check input coordinate for input Error before Triangulation.
        On Error GoTo Err1
        Dim generalParameters As GeneralParameters.Parameters
        ' Cleared here so a description left from an earlier run cannot trigger a message in this
        ' one.
        Coor_Err_Descreption = ""
        Coor_Err_Linenum = 0
        generalParam.readparameters(generalParameters)
        Dim LineStr As String
        Dim ch As Integer
        Dim r As Short
        Dim FreezeCoords() As Boolean
        Dim Ucrd As Integer
        Dim FreezeCount_T As Short
        Dim FreezeCount_D As Short
        ' --- Get the coordinates to be checked, and check for problems ---
        ' --- Topography
        If Fill_CoordinatesFromList(SurfacesType.Topography) = False Then
            ' A failed fill with no description falls through to the averaging step. Unlike the
            ' other three message points, this one is not gated by TopoCoorMess.
            If Coor_Err_Descreption <> "" Then
                surfaceFrm.SelectedRowByIndex(Coor_Err_Linenum, False)
                Dim ErrMess As String = Coor_Err_Descreption & " " & convertstring("Do you want to continue?", generalParameters.lang)
                r = CoorMsg(ErrMess)
                If r = 6 Then
                    Check_Coordinates = True
                    Exit Function
                Else
                    Check_Coordinates = False
                    Exit Function
                End If
            End If
        End If

        ' Get the coordinates to be checked, and check for problems
        If generalParameters.AutoFreezeExceptTopoPoints = 1 Then
            ' CheckAllCoords... and Assign function for coords that are to be freezed.
            Ucrd = UBound(arr_CheckCoords)
            ' FreezeCoords is indexed like arr_CheckCoords, not like the list; arr_CoorIndex
            ' translates each flagged index to its list row.
            ReDim FreezeCoords(Ucrd)
            CheckAllCoordsAverage(FreezeCoords)
            ' Go thru the frezeCoords array, and put FR. in the start of the coord's line.
            For ch = 0 To Ucrd
                ' Counts every flagged point, including lines that already carry the prefix and
                ' are written back unchanged.
                If FreezeCoords(ch) Then
                    FreezeCount_T += 1
                    LineStr = surfaceFrm(arr_CoorIndex(ch))
                    ' Leading spaces are removed before prefixing, so "  P1 100 200" becomes
                    ' "<Fr.>P1 100 200". The strip loop also stops on an empty string, since Left
                    ' of it is not a space.
                    If Left(LineStr, 5) <> "<Fr.>" Then
                        Do Until Left(LineStr, 1) <> " "
                            LineStr = Right(LineStr, Len(LineStr) - 1)
                        Loop
                        LineStr = "<Fr.>" & LineStr
                    End If
                    ' Writes through surfaceFrm's default indexed property at the point's list
                    ' row.
                    surfaceFrm(arr_CoorIndex(ch)) = LineStr
                End If
            Next
        Else
            ' Outliers are reported only when TopoCoorMess is not 1; otherwise a failed check is
            ' ignored and checking moves on to the design surface.
            If Check_Coords_Avg(SurfacesType.Topography) = False Then
                If generalParameters.TopoCoorMess <> 1 Then
                    If Coor_Err_Descreption <> "" Then
                        surfaceFrm.SelectedRowByIndex(Coor_Err_Linenum, False)
                        Dim ErrMess As String = Coor_Err_Descreption & " " & convertstring("Do you want to continue?", generalParameters.lang)
                        r = CoorMsg(ErrMess)
                        If r = 6 Then
                            Check_Coordinates = True
                            Exit Function
                        Else
                            Check_Coordinates = False
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If

        ' --- Design
        If Fill_CoordinatesFromList(SurfacesType.Design) = False Then
            ' The shared arrays now hold design points, replacing the topography ones; a failed
            ' design fill is reported only when TopoCoorMess is not 1.
            If generalParameters.TopoCoorMess <> 1 Then
                If Coor_Err_Descreption <> "" Then
                    surfaceFrm.SelectedRowByIndex(Coor_Err_Linenum, False)
                    Dim ErrMess As String = Coor_Err_Descreption & " " & convertstring("Do you want to continue?", generalParameters.lang)
                    r = CoorMsg(ErrMess)
                    If r = 6 Then
                        Check_Coordinates = True
                        Exit Function
                    Else
                        Check_Coordinates = False
                        Exit Function
                    End If
                End If
            End If
        End If

        ' Get the coordinates to be checked, and check for problems
        If generalParameters.AutoFreezeExceptDesignPoints = 1 Then
            ' CheckAllCoords... and Assign function for coords that are to be freezed.
            Ucrd = UBound(arr_CheckCoords)
            ' Same freeze pass as for topography, now over the design points and counted in
            ' FreezeCount_D.
            ReDim FreezeCoords(Ucrd)
            CheckAllCoordsAverage(FreezeCoords)
            ' Go thru the frezeCoords array, and put FR. in the start of the coord's line.
            For ch = 0 To Ucrd
                If FreezeCoords(ch) Then
                    FreezeCount_D += 1
                    LineStr = surfaceFrm(arr_CoorIndex(ch))
                    If Left(LineStr, 5) <> "<Fr.>" Then
                        Do Until Left(LineStr, 1) <> " "
                            LineStr = Right(LineStr, Len(LineStr) - 1)
                        Loop
                        LineStr = "<Fr.>" & LineStr
                    End If
                    surfaceFrm(arr_CoorIndex(ch)) = LineStr
                End If
            Next
        Else
            If Check_Coords_Avg(SurfacesType.Design) = False Then
                If generalParameters.TopoCoorMess <> 1 Then
                    If Coor_Err_Descreption <> "" Then
                        surfaceFrm.SelectedRowByIndex(Coor_Err_Linenum, False)
                        Dim ErrMess As String = Coor_Err_Descreption & " " & convertstring("Do you want to continue?", generalParameters.lang)
                        r = CoorMsg(ErrMess)
                        If r = 6 Then
                            Check_Coordinates = True
                            Exit Function
                        Else
                            Check_Coordinates = False
                            Exit Function
                        End If
                    End If
                End If
            End If
        End If
        ' One summary message is shown after both surfaces, and only if auto-freeze is on for
        ' either surface and at least one point was flagged. Example: 3 topography and 0 design
        ' points flagged gives only the topography count line.
        If generalParameters.AutoFreezeExceptDesignPoints = 1 Or generalParameters.AutoFreezeExceptTopoPoints = 1 Then
            If FreezeCount_D > 0 Or FreezeCount_T > 0 Then
                Dim msg1 As String
                Dim msg2 As String
                Dim msg3 As String
                msg1 = "AlreVan found:" & vbCrLf
                msg3 = "AlreVan assigned freeze attribute to these coordinates." & vbCrLf & "The coordinates will be disregarded for contour generation."
                If FreezeCount_D > 0 And FreezeCount_T > 0 Then
                    msg2 = FreezeCount_T & " topography coordinates out of range." & vbCrLf
                    msg2 = msg2 & FreezeCount_D & " design coordinates out of range." & vbCrLf
                    MsgBox(msg1 & msg2 + msg3, vbOKOnly, AppVerName)
                Else
                    If FreezeCount_T > 0 Then
                        msg2 = FreezeCount_T & " topography coordinates out of range." & vbCrLf
                        MsgBox(msg1 & msg2 + msg3, vbOKOnly, AppVerName)
                    Else
                        msg2 = FreezeCount_D & " design coordinates out of range." & vbCrLf
                        MsgBox(msg1 & msg2 + msg3, vbOKOnly, AppVerName)
                    End If
                End If
            End If
        End If
        Check_Coordinates = True
        Exit Function
Err1:
        ' Error 9 is subscript out of range, for instance UBound on an array never allocated. Both
        ' this branch and the fall-through return True, so any runtime error lets the caller
        ' proceed.
        If Err.Number = 9 Then
            Check_Coordinates = True
            Exit Function
        End If
        Check_Coordinates = True
    End Function

    ''' <summary>
    ''' Copies each point of the chosen surface list whose name is non-empty and does not start with
    ''' "/" into arr_CheckCoords, taking name and values from the globals set by CoorFindFromList,
    ''' and records its list row in arr_CoorIndex. Returns True after trimming both arrays to the
    ''' number of points taken. Returns False at the first point matching the missing-attribute
    ''' condition, or from the error handler, which clears the error and leaves the result at its
    ''' default.
    ''' </summary>
    Function Fill_CoordinatesFromList(ByVal surfaceType As GlobalEnums.SurfacesType) As Boolean
        ' ---According to GUI select: coordinates Design, or topography, and fill Coordinates array.
        On Error GoTo Err1
        Dim tmpString
        Dim i As Double
        Dim arrIdx As Integer = 0
        Dim generalParameters As GeneralParameters.Parameters
        generalParam.readparameters(generalParameters)
        Dim Coordslist As List(Of MyTopo.TDpoints)
        If surfaceType = SurfacesType.Topography Then
            Coordslist = Tpontslist
        Else
            Coordslist = Dpontslist
        End If
        ' Arrays are first sized for every row; an empty list gives -1 here and zero-length
        ' arrays.
        Dim dimCounter As Integer = Coordslist.Count - 1
        ReDim arr_CheckCoords(dimCounter)
        ReDim arr_CoorIndex(dimCounter)
        For i = 0 To dimCounter
            ' Rows skipped here leave no entry, so arrIdx falls behind i and arr_CoorIndex keeps
            ' the mapping.
            If Coordslist.Item(i).name <> "" And Left(Coordslist.Item(i).name, 1) <> "/" Then
                CoorFindFromList(Coordslist.Item(i))
                arr_CheckCoords(arrIdx).Name = findn
                arr_CheckCoords(arrIdx).X = findx
                arr_CheckCoords(arrIdx).Y = findY
                arr_CheckCoords(arrIdx).h = findh
                arr_CoorIndex(arrIdx) = i
                arrIdx = arrIdx + 1
                ' Both findh and findY must equal these exact values for the point to be reported.
                ' The early exit leaves both arrays at full length, untrimmed, with entries past
                ' arrIdx unset.
                If findh = -5000.0! And findY = -5000.555 Then
                    If surfaceType = SurfacesType.Topography Then
                        tmpString = convertstring("Problem in Topography coordinates", generalParameters.lang) + " "
                    Else
                        tmpString = convertstring("Problem in Design coordinates", generalParameters.lang) + " "
                    End If
                    ' The message shows the one-based row (i = 4 prints "Line: 5"), while
                    ' Coor_Err_Linenum keeps the zero-based row for selecting it.
                    Coor_Err_Descreption = tmpString & convertstring("Line", generalParameters.lang) & ": " & i + 1 & vbCrLf & convertstring("Point has a missing attribute", generalParameters.lang)
                    Coor_Err_Linenum = i
                    Fill_CoordinatesFromList = False
                    Exit Function
                End If
            End If
        Next i
        ' With no named points, arrIdx is 0 and both arrays become zero-length.
        ReDim Preserve arr_CheckCoords(arrIdx - 1)
        ReDim Preserve arr_CoorIndex(arrIdx - 1)
        Fill_CoordinatesFromList = True
        Exit Function
Err1:
        Err.Clear()
    End Function

    ''' <summary>
    ''' Computes the centroid of all points and the mean of heights other than -5000.0, then the
    ''' mean distance to the centroid and the mean absolute height deviation. It walks the points in
    ''' order and returns False at the first one lying more than 8 times the mean distance from the
    ''' centroid, or deviating more than 8 times the mean deviation in height. Before returning, it
    ''' sets the error description and list row; otherwise the result is True.
    ''' </summary>
    Function Check_Coords_Avg(ByVal surfaceType As GlobalEnums.SurfacesType) As Boolean
        On Error GoTo Err1
        Dim FindX, FindY As Double
        Dim i As Object
        Dim h, Do5, Do6 As Double
        Dim Meandist, Meanh, Meanhdiff As Double
        Dim distSum, Do7, hDistSum, Do8 As Double
        Dim Ucrd As Double
        Dim ErrMess As String
        Dim x, y As Object
        Dim hcount As Double
        Dim generalParameters As GeneralParameters.Parameters
        generalParam.readparameters(generalParameters)
        ' --- Find the middle coord of the whole coords list
        FindX = 0
        FindY = 0
        h = 0
        hcount = 0
        Ucrd = UBound(arr_CheckCoords)
        For i = 0 To UBound(arr_CheckCoords)
            FindX = FindX + arr_CheckCoords(i).X
            FindY = FindY + arr_CheckCoords(i).Y
            ' Heights of exactly -5000.0 are left out of the height mean, its deviation and the
            ' height test, but the point still counts for the centroid and the distance test.
            If arr_CheckCoords(i).h <> -5000.0 Then
                h = h + arr_CheckCoords(i).h
                hcount = hcount + 1
            End If
        Next
        FindX = FindX / (UBound(arr_CheckCoords) + 1)
        FindY = FindY / (UBound(arr_CheckCoords) + 1)
        ' Double division by zero does not raise in .NET: with no usable heights Meanh is NaN, but
        ' the height tests are then skipped. With an empty array no loop runs and True is
        ' returned.
        Meanh = h / hcount
        Do5 = 0
        distSum = 0
        Do6 = UBound(arr_CheckCoords)
        For i = 0 To Do6
            x = arr_CheckCoords(i).X
            y = arr_CheckCoords(i).Y
            Do7 = geom.dist(x, y, FindX, FindY)
            distSum = distSum + Do7
            If arr_CheckCoords(i).h <> -5000.0 Then
                hDistSum = Math.Abs(arr_CheckCoords(i).h - Meanh)
                Do8 = Do8 + hDistSum
            End If
        Next
        ' Mean distance divides by the count n. Example: four points at (0,0),
        ' (2,0), (0,2) and (2,2) have their centre at (1,1) and are each 1.414 from it. The sum is
        ' 5.657, so Meandist is 5.657/4 = 1.414 and a point is flagged only beyond 8 × 1.414 =
        ' 11.31. With a single point this is 0, and the > test below is never true.
        Meandist = distSum / (UBound(arr_CheckCoords) + 1)
        ' Height example: with 19 points at 0 and one at 20, Meanh is 1 and the deviations sum to
        ' 19 + 19 = 38. Meanhdiff is then 1.9 and the limit 15.2, so the point at 20 (deviation
        ' 19) fails. In general, a single outlier among n equal heights fails only when n exceeds
        ' 16; with all heights equal, Meanhdiff is 0 and no height fails.
        Meanhdiff = Do8 / hcount
        For i = 0 To Do6
            x = arr_CheckCoords(i).X
            y = arr_CheckCoords(i).Y
            Do7 = geom.dist(x, y, FindX, FindY)
            ' The distance test comes first, so a point failing both is reported as too far.
            If Do7 > 8 * Meandist Then
                If surfaceType = SurfacesType.Topography Then
                    ErrMess = convertstring("Problem in Topography coordinate:", generalParameters.lang) & " "
                Else
                    ErrMess = convertstring("Problem in Design coordinate:", generalParameters.lang) & " "
                End If
                Coor_Err_Descreption = ErrMess & arr_CheckCoords(i).Name & vbCrLf & convertstring("Point is too far.", generalParameters.lang)
                ' Stores the list row, not the array index, so the caller selects the right row.
                Coor_Err_Linenum = arr_CoorIndex(i)
                Check_Coords_Avg = False
                Exit Function
            End If
            If arr_CheckCoords(i).h <> -5000.0 Then
                hDistSum = Math.Abs(arr_CheckCoords(i).h - Meanh)
                If hDistSum > 8 * Meanhdiff Then
                    If surfaceType = SurfacesType.Topography Then
                        ErrMess = convertstring("Problem in Topography coordinate:", generalParameters.lang) & " "
                    Else
                        ErrMess = convertstring("Problem in Design coordinate:", generalParameters.lang) & " "
                    End If
                    Coor_Err_Descreption = ErrMess & arr_CheckCoords(i).Name & vbCrLf & convertstring("Height diffrenece is too big", generalParameters.lang)
                    Coor_Err_Linenum = arr_CoorIndex(i)
                    Check_Coords_Avg = False
                    Exit Function
                End If
            End If
        Next
        Check_Coords_Avg = True
        Exit Function
Err1:
        ' The handler returns True only when h is still 0, meaning the error came before any
        ' height was summed or the summed heights total 0. Otherwise the result stays at its
        ' default False, with whatever description is set.
        If h = 0 Then
            Check_Coords_Avg = True
        Else
            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Applies the same centroid and height statistics and the same two 8-times limits as
    ''' Check_Coords_Avg. Instead of stopping at the first failure, it sets FreezeCoords(i) to True
    ''' for every point that fails either test. The caller must size FreezeCoords to at least
    ''' UBound(arr_CheckCoords); entries are only set to True, never cleared. The error handler does
    ''' nothing, so flags set before an error are kept and the caller gets no signal.
    ''' </summary>
    Sub CheckAllCoordsAverage(ByRef FreezeCoords() As Boolean)
        ' --- Find the middle coord of the whole coords list, and return in an array of bol who to freeze.
        On Error GoTo Err1
        Dim FindX, FindY As Double
        Dim i As Object
        Dim h, Do5, Do6 As Double
        Dim Meandist, Meanh, Meanhdiff As Double
        Dim distSum, Do7, hDistSum, Do8 As Double
        Dim Ucrd As Double
        Dim ErrMess As String
        Dim x, y As Object
        Dim hcount As Double
        Dim generalParameters As GeneralParameters.Parameters
        generalParam.readparameters(generalParameters)
        ' --- Find the middle coord of the whole coords list
        FindX = 0
        FindY = 0
        h = 0
        hcount = 0
        Ucrd = UBound(arr_CheckCoords)
        For i = 0 To UBound(arr_CheckCoords)
            FindX = FindX + arr_CheckCoords(i).X
            FindY = FindY + arr_CheckCoords(i).Y
            If arr_CheckCoords(i).h <> -5000.0 Then
                h = h + arr_CheckCoords(i).h
                hcount = hcount + 1
            End If
        Next
        FindX = FindX / (UBound(arr_CheckCoords) + 1)
        FindY = FindY / (UBound(arr_CheckCoords) + 1)
        Meanh = h / hcount
        Do5 = 0
        distSum = 0
        Do6 = UBound(arr_CheckCoords)
        For i = 0 To Do6
            x = arr_CheckCoords(i).X
            y = arr_CheckCoords(i).Y
            Do7 = geom.dist(x, y, FindX, FindY)
            distSum = distSum + Do7
            If arr_CheckCoords(i).h <> -5000.0 Then
                hDistSum = Math.Abs(arr_CheckCoords(i).h - Meanh)
                Do8 = Do8 + hDistSum
            End If
        Next
        Meandist = distSum / (UBound(arr_CheckCoords) + 1)
        Meanhdiff = Do8 / hcount
        For i = 0 To Do6
            x = arr_CheckCoords(i).X
            y = arr_CheckCoords(i).Y
            Do7 = geom.dist(x, y, FindX, FindY)
            If Do7 > 8 * Meandist Then
                ' Either test can flag a point; the height test below may set an already set flag
                ' again.
                FreezeCoords(i) = True
            End If
            If arr_CheckCoords(i).h <> -5000.0 Then
                hDistSum = Math.Abs(arr_CheckCoords(i).h - Meanh)
                If hDistSum > 8 * Meanhdiff Then
                    FreezeCoords(i) = True
                End If
            End If
        Next
        Exit Sub
Err1:
        If h = 0 Then
        Else
        End If
    End Sub

    ''' <summary>
    ''' Reads the CoordSystem table of project &amp; ".prj" through DAO, ordered by indexput, into
    ''' Names, X and Y at indices 1 to num; index 0 is left unused. When the table is empty, num and
    ''' the arrays are left unchanged. On error it clears the error and closes the database and
    ''' workspace.
    ''' </summary>
    Public Sub GetCoordSystems(ByRef Names() As String, ByRef X() As Double, ByRef Y() As Double, ByRef num As Short)
        On Error GoTo Err_
        Dim Recset As DAO.Recordset
        Dim i As Short
        Dim PRJdbase As DAO.Database
        Dim prjws As DAO.Workspace
        prjws = DAODBEngine_definst.Workspaces(0)
        PRJdbase = prjws.OpenDatabase(project & ".prj")
        Recset = PRJdbase.OpenRecordset("select * from CoordSystem order by indexput")
        With Recset
            If .RecordCount > 0 Then
                ' A DAO recordset's RecordCount counts only the rows visited so far, so moving to
                ' the last row is needed before it gives the full count.
                .MoveLast()
                num = .RecordCount
                ' Each array gets num + 1 slots because VB upper bounds are inclusive and filling
                ' starts at 1.
                ReDim Names(num)
                ReDim X(num)
                ReDim Y(num)
                .MoveFirst()
                For i = 1 To .RecordCount
                    Names(i) = .Fields("sysname").Value
                    X(i) = .Fields("dx").Value
                    Y(i) = .Fields("dy").Value
                    .MoveNext()
                Next
                .Close()
                Recset = Nothing
            End If
        End With
        PRJdbase.Close()
        prjws.Close()
        PRJdbase = Nothing
        prjws = Nothing
        Exit Sub
Err_:
        Err.Clear()
        Resume CloseDb
CloseDb:
        On Error Resume Next
        If Not PRJdbase Is Nothing Then PRJdbase.Close()
        If Not prjws Is Nothing Then prjws.Close()
    End Sub

    ''' <summary>
    ''' Replaces the contents of the CoordSystem table with entries 1 to num of the arrays, skipping
    ''' blank names. Each entry's array index is stored in INDEXPUT, so GetCoordSystems returns the
    ''' entries in the same order. With num = 0 it returns before opening the database, so the
    ''' existing rows stay; errors are shown in a message box before the database is closed.
    ''' </summary>
    Public Sub SetCoordSystems(ByRef Names() As String, ByRef X() As Double, ByRef Y() As Double, ByRef num As Short)
        On Error GoTo Err_
        Dim Recset As DAO.Recordset
        Dim i As Short
        Dim PRJdbase As DAO.Database
        Dim prjws As DAO.Workspace
        If num = 0 Then Exit Sub
        prjws = DAODBEngine_definst.Workspaces(0)
        PRJdbase = prjws.OpenDatabase(project & ".prj")
        Recset = PRJdbase.OpenRecordset("select * from CoordSystem order by indexput")
        With Recset
            If .RecordCount > 0 Then
                ' The first recordset is used only to check for rows before all of them are
                ' deleted.
                PRJdbase.Execute("delete * from CoordSystem")
            End If
        End With
        Recset = PRJdbase.OpenRecordset("CoordSystem", DAO.RecordsetTypeEnum.dbOpenTable)
        With Recset
            For i = 1 To num
                If Names(i) <> "" Then
                    .AddNew()
                    .Fields("sysname").Value = Names(i)
                    If IsNumeric(X(i)) Then .Fields("dx").Value = X(i)
                    If IsNumeric(Y(i)) Then .Fields("dy").Value = Y(i)
                    ' Skipped names leave gaps: names at 1 and 3 are stored with INDEXPUT 1 and 3,
                    ' and read back at 1 and 2.
                    .Fields("INDEXPUT").Value = i
                    .Update(1, False)
                End If
            Next i
            .Close()
        End With
        Recset = Nothing
        PRJdbase.Close()
        prjws.Close()
        PRJdbase = Nothing
        prjws = Nothing
        Exit Sub
Err_:
        MsgBox(Err.Description, vbOKOnly, AppVerName)
        Err.Clear()
        Resume CloseDb
CloseDb:
        On Error Resume Next
        If Not PRJdbase Is Nothing Then PRJdbase.Close()
        If Not prjws Is Nothing Then prjws.Close()
    End Sub

    ''' <summary>
    ''' Shifts every named topography point by dx and dy; design points are not moved. An exception
    ''' ends the loop with a message, leaving the earlier points already shifted.
    ''' </summary>
    Sub ConvertToNewCoordSystem(ByVal dx As Double, ByVal dy As Double)
        Dim i As Integer
        Try
            For i = 0 To Tpontslist.Count - 1
                If Tpontslist(i).name <> "" Then
                    CoorFindFromList(Tpontslist(i))
                    ' A height of -5000 is passed on as -999.
                    If findh = -5000 Then findh = -999
                    ' New positions come from the stored list point plus the offset; of the
                    ' globals set by CoorFindFromList, only the height is used.
                    findx = Tpontslist.Item(i).x.ToDouble() + dx
                    findY = Tpontslist.Item(i).y.ToDouble() + dy
                    surfaceFrm.UpdatePointsListAndCoorList(i, Tpontslist(i).name, findx, findY, findh, gCOD)
                End If
            Next i
            ' Reached only when every point was processed without an exception.
            cil(LayersName("Topopointsnames")) = True
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, AppVerName)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a point file, saves a copy as the project's .tco or .dco file, and passes each line
    ''' with at least three fields to AddItemtoTDlist. Each call also gets the surface's own list
    ''' (Tpontslist or Dpontslist), and that same list is returned. An exception shows a message and
    ''' returns the list as processed so far.
    ''' </summary>
    Function LoadPointsFromFileToList(ByVal filePath As String, ByVal senderSurface As GlobalEnums.SurfacesType) As List(Of MyTopo.TDpoints)
        ' --- load Coord from TCO file, and fill Coordinates array.
        Dim LineArr(5) As String
        Dim pointsList As List(Of MyTopo.TDpoints)
        Try
            ' A missing file gives the surface's own list as it stands.
            If Not File.Exists(filePath) Then
                Return If(senderSurface = SurfacesType.Design, Dpontslist, Tpontslist)
            End If
            allFileString = System.IO.File.ReadAllLines(filePath)
            If senderSurface = SurfacesType.Topography Then
                pointsList = Tpontslist
                ' The input is copied verbatim over the project's topography file before parsing.
                System.IO.File.WriteAllLines(project & ".tco", allFileString)
                ' ---update names layers true
                If LayersName.Count > 0 Then
                    cil(LayersName("Topopointsnames")) = True
                End If
            ElseIf senderSurface = SurfacesType.Design Then
                pointsList = Dpontslist
                System.IO.File.WriteAllLines(project & ".dco", allFileString)
                ' ---update names layers true
                If LayersName.Count > 0 Then
                    cil(LayersName("Designpointsnames")) = True
                End If
            End If
            ' The separator follows the extension of eworks.lastFileName, not that of filePath.
            If Path.GetExtension(Trim(eworks.lastFileName)).ToLower() = ".csv" Then
                isCSV = True
            Else
                isCSV = False
            End If
            Dim numArray As String()
            Dim strName, x, y, h, Cod As String
            For ii As Integer = 0 To allFileString.Length - 1
                If isCSV Then
                    ' Empty fields are dropped, so runs of separators collapse. For example, "P7
                    ' 100.5 200.25" gives name P7, x "100.5" and y "200.25", with empty h and Cod.
                    numArray = Split(allFileString(ii), ",").Where(Function(s) s <> "").ToArray
                Else
                    numArray = Split(allFileString(ii), " ").Where(Function(s) s <> "").ToArray
                End If
                ' Lines with fewer than three fields are skipped.
                If numArray.Length > 2 Then
                    strName = numArray(0)
                    x = numArray(1)
                    y = numArray(2)
                    If numArray.Length > 3 Then
                        h = numArray(3)
                    Else
                        h = ""
                    End If
                    If numArray.Length > 4 Then
                        Cod = numArray(4)
                    Else
                        Cod = ""
                    End If
                    AddItemtoTDlist(strName, x, y, h, Cod, pointsList)
                End If
            Next
            ' Clears the shared line buffer once parsing ends; the catch path leaves it set.
            Array.Clear(allFileString, 0, allFileString.Length)
            allFileString = Nothing
            Return pointsList
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, AppVerName)
            Return pointsList
        End Try
    End Function

    ''' <summary>
    ''' Writes one UndoField record into the random-access file tundo or dundo under AppPath, chosen
    ''' by sender, in the slot after the current count tundoc or dundoc. Example: with tundoc = 3
    ''' the record goes to slot 4. The counter is updated only after FilePut succeeds; on failure
    ''' the file is closed and the count is left as it was.
    ''' </summary>
    Public Sub AddRowToUndo(ByVal Action As Short, Optional ByVal linen As Integer = 0, Optional ByVal strng As String = "", Optional ByVal sender As GlobalEnums.SurfacesType = GlobalEnums.SurfacesType.Topography)
        Dim undorec As GlobalStructures.UndoField
        Dim rec As Integer
        Dim strPath As String
        If sender = SurfacesType.Topography Then
            strPath = AppPath & "\tundo"
            rec = tundoc
        ElseIf sender = SurfacesType.Design Then
            strPath = AppPath & "\dundo"
            rec = dundoc
        End If
        ' The record number is the current count plus 1, and the count advances to it.
        rec = rec + 1
        undorec.Action = Action
        undorec.linen = linen
        undorec.strng = strng
        Try
            ' File number 10 is closed first in case an earlier call left it open, since FileOpen
            ' fails on a number already in use.
            FileClose(10)
            ' The record length equals Len(undorec), so every record occupies the same slot size
            ' and FilePut can address it by number.
            FileOpen(10, strPath, OpenMode.Random, OpenAccess.Default, OpenShare.Default, Len(undorec))
            FilePut(10, undorec, rec)
            If sender = SurfacesType.Topography Then tundoc = rec Else If sender = SurfacesType.Design Then dundoc = rec
            FileClose(10)
        Catch ex As Exception
            FileClose(10)
        End Try
    End Sub

    ''' <summary>
    ''' Maps search-mode codes to a surface: 1 and 3 log action 4 to the topography undo file, and 0
    ''' and 2 log it to the design file; any other code logs nothing.
    ''' </summary>
    Public Sub AddRowToUndoBySearchMode(ByVal sender As Short)
        Select Case sender
            Case 1, 3
                AddRowToUndo(4, 0, "", SurfacesType.Topography)
            Case 0, 2
                AddRowToUndo(4, 0, "", SurfacesType.Design)
        End Select
    End Sub

    ''' <summary>
    ''' Writes one line per point to fname, or with blockMode 1 only the points whose row in
    ''' coorList is selected. Rows are matched by index, so coorList must list the points in the
    ''' same order and hold at least as many rows. A list of exactly one point writes nothing, while
    ''' an empty list writes an empty file; errors are shown in a message box.
    ''' </summary>
    Public Sub SaveCoorToTxt(ByVal fname As String, ByVal coorList As ListView, pointsList As List(Of MyTopo.TDpoints), ByVal blockMode As Short)
        Dim L_string = New List(Of String)
        Dim l_item As String
        Dim i As Integer
        Try
            If pointsList.Count = 1 Then Exit Sub
            If blockMode = 1 Then ' --- If that is selectedOnly block
                For i = 0 To pointsList.Count - 1
                    If coorList.Items(i).Selected Then
                        ' Each line starts as 85 spaces and is passed to MyTopo.StrFromTDPoint
                        ' before being added.
                        l_item = Space(85)
                        MyTopo.StrFromTDPoint(pointsList(i), l_item)
                        L_string.Add(l_item)
                    End If
                Next i
            Else
                For i = 0 To pointsList.Count - 1
                    l_item = Space(85)
                    MyTopo.StrFromTDPoint(pointsList(i), l_item)
                    L_string.Add(l_item)
                Next i
            End If
            System.IO.File.WriteAllLines(fname, L_string)
        Catch ex As Exception
            MsgBox(ex.Message, vbOKOnly, AppVerName)
        End Try
    End Sub

End Module
