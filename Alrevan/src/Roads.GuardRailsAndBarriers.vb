' Procedures here move road barrier and guardrail settings between the program's DAO database,
' plain text files and the grids and controls on the RoadSection form. Barrier options are
' slope/height pairs kept in the RoadbarriersOptions table, with built-in defaults used when the
' table is empty. Guardrail settings are read off the form by GetGuardRailScreen, written by
' SaveGuardrailsfile as a text file with "Slopes", "Working width" and "EOF" marker lines, and
' parsed back by LoadGuardRailsFile before going to PutGuardrailscreen. Several procedures end
' their error path with Err.Clear, so callers get no sign that a step failed.
Imports System.Math
Imports System.IO
Imports stdole.StdPicture
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.PowerPacks


Partial Module ROADS
    ''' <summary>
    ''' Replaces the whole options table with the array. Element 0 is never written; entries 1 to
    ''' UBound become rows, so an array of upper bound 0 just empties the table.
    ''' </summary>
    Sub SaveBarriersOptions(ByRef baropt() As BarrierOpt)
        Dim j As Object
        On Error GoTo err_

        Dim rs As DAO.Recordset
        rs = db.OpenRecordset("select * from RoadbarriersOptions", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' A nonzero RecordCount is enough to tell the table is not empty, even before MoveLast.
        If rs.RecordCount > 0 Then
            db.Execute("delete * from roadbarriersoptions")
        End If

        rs.Close()
        ' Reopened as a table-type recordset so AddNew appends rows after the delete.
        rs = db.OpenRecordset("roadbarriersoptions", DAO.RecordsetTypeEnum.dbOpenTable)

        For j = 1 To UBound(baropt)
            rs.AddNew()
            rs.Fields("Slope").Value = baropt(j).Slope
            rs.Fields("height").Value = baropt(j).height
            ' The array position is stored so GetBarriersOptions can order by it and rebuild the
            ' same sequence.
            rs.Fields("INDEXPUT").Value = j
            rs.Update()
        Next

        rs.Close()
        rs = Nothing

        Exit Sub
' The delete has already run, so a failure here leaves the table empty or holding only the rows
' added so far.
err_:
        If Not rs Is Nothing Then rs.Close()
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Fills baropt from index 1 and sets num to its upper bound, which is the entry count. If an
    ''' error occurs, num is left unchanged and the error is cleared.
    ''' </summary>
    Sub GetBarriersOptions(ByRef baropt() As BarrierOpt, ByRef num As Short)
        Dim j As Object

        On Error GoTo ERR_GUARD
        Dim rs As DAO.Recordset
        rs = db.OpenRecordset("select * from RoadBarriersOptions order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rs.RecordCount > 0 Then
            ' MoveLast makes a dynaset's RecordCount cover every row before it is used to size the
            ' array.
            rs.MoveLast()
            ReDim baropt(rs.RecordCount)
            rs.MoveFirst()
            For j = 1 To rs.RecordCount
                baropt(j).Slope = rs.Fields("Slope").Value
                baropt(j).height = rs.Fields("height").Value
                rs.MoveNext()
            Next j
        Else
            ' Defaults are only placed in the array, not saved, so the table stays empty until
            ' SaveBarriersOptions runs; num then becomes 6.
            SetDefaultBarriersOptions(baropt)
        End If

        rs.Close()
        rs = Nothing
        num = UBound(baropt)
        Exit Sub
ERR_GUARD:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Six entries at indices 1 to 6. The slopes are stored as the strings "0" to "5", paired with
    ''' heights 0, 1, 2, 3.5, 9 and 15.
    ''' </summary>
    Sub SetDefaultBarriersOptions(ByRef baropt() As BarrierOpt)
        On Error GoTo err_


        ReDim baropt(6)
        baropt(1).Slope = "0"
        baropt(1).height = 0

        baropt(2).Slope = "1"
        baropt(2).height = 1

        baropt(3).Slope = "2"
        baropt(3).height = 2

        baropt(4).Slope = "3"
        baropt(4).height = 3.5

        baropt(5).Slope = "4"
        baropt(5).height = 9

        baropt(6).Slope = "5"
        baropt(6).height = 15

        Exit Sub
err_:
        Err.Clear()

    End Sub
    ''' <summary>
    ''' Gives the same six slope/height pairs as numbers, plus three working-width rows. The WW
    ''' arrays are not resized here, so their indices 1 to 3 must already exist after Initialize;
    ''' otherwise the error is cleared and the guardrail stays partly filled.
    ''' </summary>
    Sub SetDefaultGuardrail(ByRef guard As GuardRail)

        On Error GoTo err_

        guard.Initialize()

        guard.heightsdef.numH = 6

        ReDim guard.heightsdef.slopes(6)
        ReDim guard.heightsdef.heights(6)

        guard.heightsdef.slopes(1) = 0
        guard.heightsdef.slopes(2) = 1
        guard.heightsdef.slopes(3) = 2
        guard.heightsdef.slopes(4) = 3
        guard.heightsdef.slopes(5) = 4
        guard.heightsdef.slopes(6) = 5

        guard.heightsdef.heights(1) = 0
        guard.heightsdef.heights(2) = 1
        guard.heightsdef.heights(3) = 2
        guard.heightsdef.heights(4) = 3.5
        guard.heightsdef.heights(5) = 9
        guard.heightsdef.heights(6) = 15

        guard.heightsdef.WWoffsets(1) = 0
        guard.heightsdef.WWdH(1) = 0.0
        guard.heightsdef.WWslopes(1) = 0
        guard.heightsdef.WWoffsets(2) = 0
        guard.heightsdef.WWdH(2) = 0.08
        guard.heightsdef.WWslopes(2) = 0
        guard.heightsdef.WWoffsets(3) = 1.3
        guard.heightsdef.WWdH(3) = -0.052
        guard.heightsdef.WWslopes(3) = -4

        Exit Sub
err_:
        Err.Clear()
    End Sub
    Public Sub LoadGuardRailsFile()

        Dim openname As New OpenFileDialog
        On Error GoTo err_
        Dim a As String
        Dim ans As Object
        Dim params As Parameters
        Dim fn As String
        Dim guard As GuardRail
        Dim j As Short
        GlobalParams.generalParam.readparameters(params)
loaddata:
        openname.FileName = ""
        openname.Title = convertstring("Open", params.lang)
        openname.Filter = "Text files (*.Txt)|*.txt"
        openname.FilterIndex = 1
        openname.FileName = eworks.lastFileName
        openname.InitialDirectory = eworks.lastDirect
        If openname.ShowDialog = System.Windows.Forms.DialogResult.Cancel Then Exit Sub
        ' The chosen name is passed through cut_point and then given a ".txt" extension before
        ' use.
        fn = cut_point(openname.FileName) & ".txt"
        eworks.lastFileName = fn
        eworks.lastDirect = Left(eworks.lastFileName, Len(eworks.lastFileName) - GetDir(eworks.lastFileName) - 1)

        ' The open and close in a row make a missing file raise error 53 before the erase warning
        ' appears, so the handler can offer another pick.
        FileClose(1)
        FileOpen(1, fn, OpenMode.Input)
        FileClose(1)
        ans = MsgBox(convertstring("About to erase all old data", params.lang), MsgBoxStyle.OkCancel, convertstring("Warning", params.lang))
        System.Windows.Forms.Cursor.Current = Cursors.Default

        If ans = MsgBoxResult.Cancel Then Exit Sub

        FileClose(1)
        FileOpen(1, fn, OpenMode.Input)

        ' numH starts from whatever Initialize sets, and each slope line adds one entry.
        guard.Initialize()
        Do While Not EOF(1)
            a = LineInput(1)
            If a = "EOF" Then Exit Do

lineinp:
            ' Expected layout: "Slopes", lines such as "3/3.5" (slope/height), then "Working
            ' width", three lines such as "1.3/-0.052/-4" (offset/dH/slope), then "EOF".
            If a = "Slopes" Then
                Dim str() As String
                a = LineInput(1)
                ' The slope list ends only at the "Working width" line. Without that line, reading
                ' goes past the end of the file, and the Case Else handler closes the file without
                ' updating the screen.
                Do While a <> "Working width"
                    guard.heightsdef.numH = guard.heightsdef.numH + 1
                    ReDim Preserve guard.heightsdef.slopes(guard.heightsdef.numH)
                    ReDim Preserve guard.heightsdef.heights(guard.heightsdef.numH)
                    str = Split(a, "/")
                    guard.heightsdef.slopes(guard.heightsdef.numH) = str(0)
                    guard.heightsdef.heights(guard.heightsdef.numH) = str(1)
                    a = LineInput(1)
                Loop
            End If
            If a = "Working width" Then
                Dim str() As String
                a = LineInput(1)
                Do While a <> "EOF"
                    ' j is never reset. Once three rows are stored, a further line that is not
                    ' "EOF" is dropped: the line after it is read and tested again from lineinp as
                    ' a possible section header.
                    If j >= 3 Then
                        a = LineInput(1)

                        GoTo lineinp
                    End If
                    str = Split(a, "/")
                    j = j + 1
                    guard.heightsdef.WWoffsets(j) = str(0)
                    guard.heightsdef.WWdH(j) = str(1)
                    guard.heightsdef.WWslopes(j) = str(2)

                    a = LineInput(1)

                Loop
            End If
        Loop
        FileClose(1)
        ' The screen is refreshed only after the whole file has been parsed, so any error leaves
        ' the form as it was.
        PutGuardrailscreen(guard)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub
err_:
        ' Error 53 offers to pick another file and returns to the dialog on OK. Error 32755 exits
        ' without a message. Anything else closes file 1 and exits.
        Select Case Err.Number
            Case 53
                ans = MsgBox(convertstring("File not found!", params.lang), MsgBoxStyle.OkCancel, convertstring("Error message", params.lang))
                If ans = MsgBoxResult.Cancel Then Exit Sub
            Case 32755
                Exit Sub
            Case Else
                FileClose(1)
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
        End Select
        ' Reached only after OK on error 53. It reopens the dialog with the same settings.
        Resume loaddata

    End Sub
    ''' <summary>
    ''' Writes the form's guardrail settings in the text layout that LoadGuardRailsFile reads.
    ''' </summary>
    Public Sub SaveGuardrailsfile()
        Dim H As Single, fSize As Object
        Dim params1 As Parameters
        Dim guard As GuardRail
        Dim fn As String
        Dim ans As Short, checkans As Short
        Dim j As Object
        Dim i As Object

        Dim Savename As New SaveFileDialog


        On Error GoTo err_
checkname:
        GlobalParams.generalParam.readparameters(params1)
        Savename.Title = convertstring("Save as text file", params1.lang)
        Savename.Filter = "Text Files (*.txt)|*.txt"
        Savename.FilterIndex = 1
        Savename.FileName = eworks.lastFileName
        Savename.InitialDirectory = fSize
        If Savename.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            eworks.lastFileName = Savename.FileName
            eworks.lastDirect = Left(eworks.lastFileName, Len(eworks.lastFileName) - GetDir(eworks.lastFileName) - 1)
            ans = 1
            fn = Savename.FileName
            ' A Cancel answer (2) on the overwrite prompt goes back to the dialog for a new name.
            If Dir(fn) <> "" Then
                checkans = MsgBox(convertstring("File name already exist!, overwrite?", params1.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", params1.lang))
                If checkans = 2 Then GoTo checkname
            End If
        Else
            Exit Sub
        End If

        ' With no arguments, FileClose closes every file opened through FileOpen.
        FileClose()
        ans = 0

        ' H is never assigned, so the guardrail is read with station 0.
        GetGuardRailScreen(guard, H)
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Savename.FileName = cut_point(Savename.FileName) & ".txt"

        FileOpen(1, Savename.FileName, OpenMode.Output)
        PrintLine(1, "Slopes")
        If guard.heightsdef.numH > 0 Then
            For i = 1 To guard.heightsdef.numH
                PrintLine(1, guard.heightsdef.slopes(i) & "/" & guard.heightsdef.heights(i))
            Next i
        End If
        PrintLine(1, "Working width")
        ' Exactly three working-width rows are always written, matching the three grid rows read
        ' in GetGuardRailScreen.
        For j = 1 To 3
            PrintLine(1, guard.heightsdef.WWoffsets(j) & "/" & guard.heightsdef.WWdH(j) & "/" & guard.heightsdef.WWslopes(j))
        Next j

        PrintLine(1, "EOF")
        FileClose(1)
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Exit Sub

' Unlike the other procedures here, errors are reported to the user with their description before
' being cleared.
err_:
        FileClose(1)
        System.Windows.Forms.Cursor.Current = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.OkOnly, convertstring("Error message", params1.lang))
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Reads the distinct name1 values from the table named strr followed by "utilities". They go
    ''' into Layers at indices 0 to count-1; the array is sized one larger, so its last slot stays
    ''' empty.
    ''' </summary>
    Public Sub GetUtilLayers(ByRef Layers() As String, ByRef strr As String, ByRef FOUND As Boolean)
        Dim i As Object

        On Error GoTo err_
        Dim rsU As DAO.Recordset
        Dim strU As String

        strU = strr & "utilities"
        rsU = db.OpenRecordset("select DISTINCT name1 from  " & strU & " ; ")

        If rsU.RecordCount > 0 Then

            rsU.MoveLast()
            ReDim Layers(rsU.RecordCount)
            rsU.MoveFirst()
            For i = 0 To rsU.RecordCount - 1
                Layers(i) = rsU.Fields("Name1").Value
                rsU.MoveNext()
            Next
            FOUND = True
        Else
            ' An empty table and a failed query both give FOUND = False, so callers cannot tell
            ' them apart.
            FOUND = False
        End If

        rsU.Close()
        Exit Sub
err_:
        Err.Clear()
        FOUND = False
    End Sub
    ''' <summary>
    ''' Keeps one row per station: existing rows whose section matches the station as text are
    ''' deleted, then a new row is added. The station comes from Station when notcurrent is set, and
    ''' from bar.st otherwise.
    ''' </summary>
    Public Sub SetBarrier(ByRef Road As String, ByRef bar As Barrier, Optional ByRef notcurrent As Boolean = False, Optional ByRef Station As Single = 0)
        On Error GoTo err_
        Dim rsbar As DAO.Recordset
        If notcurrent Then
            rsbar = db.OpenRecordset("select * from " & Road & "barriers where section ='" & Station & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        Else
            rsbar = db.OpenRecordset("select * from " & Road & "barriers where section ='" & bar.st & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        End If
        If rsbar.RecordCount > 0 Then
            If notcurrent Then
                db.Execute("delete * from " & Road & "barriers where section = '" & Station & "'")
            Else
                db.Execute("delete * from " & Road & "barriers where section = '" & bar.st & "'")
            End If
        End If
        rsbar.Close()
        rsbar = db.OpenRecordset(Road & "barriers", DAO.RecordsetTypeEnum.dbOpenTable)
        rsbar.AddNew()
        If notcurrent Then
            rsbar.Fields("Section").Value = Station
        Else
            rsbar.Fields("Section").Value = bar.st
        End If

        rsbar.Fields("left").Value = bar.showL
        rsbar.Fields("right").Value = bar.showR
        rsbar.Update()
        rsbar.Close()
        rsbar = Nothing

        Exit Sub
err_:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Only the station is copied into bar. Its showL and showR values are left as they were.
    ''' </summary>
    Public Sub GetBarrierScreen(ByRef bar As Barrier, ByRef Station As String)


        On Error GoTo err_

        bar.st = Station

        Exit Sub
err_:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Starts from an initialized guardrail, so blank working-width cells keep their initial
    ''' values.
    ''' </summary>
    Public Sub GetGuardRailScreen(ByRef guard As GuardRail, ByRef Station As Single)
        On Error GoTo err_
        Dim i As Short
        guard.Initialize()
        guard.Station = Station
        If RoadSection.Always.Checked = True Then
            guard.show = True
        Else
            guard.show = False
        End If

        For i = 1 To 3
            If RoadSection.Wwidth.TextMatrix(i, 1) <> "" Then guard.heightsdef.WWoffsets(i) = RoadSection.Wwidth.TextMatrix(i, 1)
            If RoadSection.Wwidth.TextMatrix(i, 2) <> "" Then guard.heightsdef.WWdH(i) = RoadSection.Wwidth.TextMatrix(i, 2)
            If RoadSection.Wwidth.TextMatrix(i, 3) <> "" Then guard.heightsdef.WWslopes(i) = RoadSection.Wwidth.TextMatrix(i, 3)

        Next i

        ' Grid rows 1 to Rows-2 are scanned, leaving out row 0 and the last row. For example, Rows
        ' = 5 scans rows 1 to 3. A row with only one of its two cells filled still adds an entry,
        ' and the missing value stays at its default.
        If RoadSection.SdFlexGrid1.Rows > 2 Then
            For i = 1 To RoadSection.SdFlexGrid1.Rows - 2
                If RoadSection.SdFlexGrid1.TextMatrix(i, 1) <> "" Or RoadSection.SdFlexGrid1.TextMatrix(i, 2) <> "" Then
                    guard.heightsdef.numH = guard.heightsdef.numH + 1
                    ReDim Preserve guard.heightsdef.slopes(guard.heightsdef.numH)
                    ReDim Preserve guard.heightsdef.heights(guard.heightsdef.numH)
                    If RoadSection.SdFlexGrid1.TextMatrix(i, 1) <> "" Then guard.heightsdef.slopes(guard.heightsdef.numH) = RoadSection.SdFlexGrid1.TextMatrix(i, 1)
                    If RoadSection.SdFlexGrid1.TextMatrix(i, 2) <> "" Then guard.heightsdef.heights(guard.heightsdef.numH) = RoadSection.SdFlexGrid1.TextMatrix(i, 2)
                End If
            Next i
        End If

        Exit Sub
err_:
        Err.Clear()

        Exit Sub

    End Sub
    ''' <summary>
    ''' Rebuilds u1 from the Util grid. Any earlier entries are cleared first, so u1 ends up holding
    ''' only the rows that have a name in column 1.
    ''' </summary>
    Public Sub GetUtilSCREEN(ByRef u1 As Utilit)

        On Error GoTo err_
        Dim i As Short
        Dim c As Object

        If u1.Unum > 0 Then
            u1.Udepth.Clear()
            u1.Udia.Clear()
            u1.Uinvert.Clear()
            u1.Uname.Clear()
            u1.Uoffset.Clear()
            u1.UBlock.Clear()
            u1.Usize.Clear()
            u1.Unum = 0
        End If
        u1.Initialize()

        With RoadSection.Util
            For i = 1 To RoadSection.Util.Rows - 1
                ' The check reads the row set on the previous pass, so rows up to 21 are read. On
                ' the first pass it sees the grid's current row instead.
                If .row > 20 Then Exit For
                .col = 1
                .row = i
                If .Text <> "" Then

                    ' Every stored row sets the same station value, taken from the station2 text
                    ' box.
                    u1.UST = MyCsng(ConvertPoint(RoadSection.station2.Text))
                    u1.Unum = u1.Unum + 1
                    u1.Uname(u1.Unum) = .TextMatrix(i, 1)
                    u1.Uoffset(u1.Unum) = .TextMatrix(i, 2)
                    u1.Uinvert(u1.Unum) = .TextMatrix(i, 3)
                    u1.Udepth(u1.Unum) = .TextMatrix(i, 4)
                    ' Column 5 goes to Usize when it contains "/", for example "40/60", and to
                    ' Udia otherwise, for example "300". Column 6 is not read.
                    If InStr(1, .TextMatrix(i, 5), "/") = 0 Then
                        u1.Udia(u1.Unum) = .TextMatrix(i, 5)
                    Else
                        u1.Usize(u1.Unum) = .TextMatrix(i, 5)
                    End If
                    u1.UBlock(u1.Unum) = .TextMatrix(i, 7)

                End If
            Next i
        End With
        Exit Sub
err_:
        ' A failing statement is skipped and the loop goes on, so a bad cell leaves that field
        ' unset without stopping the read.
        Resume Next
        c = 0

    End Sub
End Module
