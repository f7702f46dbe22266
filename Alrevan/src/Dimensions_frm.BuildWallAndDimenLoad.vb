' Drives the wall dimension view of Dimensions_frm, which is made up of the Dimen grid, the
' TypicalList grid of rows and the Pic viewer showing wall.dxf from the application folder.
' Arrow-key navigation in TypicalList rebuilds one row through GetWall22 and Wdimension. BuildWall
' does the same for every valid row through GetWall3 and Wdimension, then saves with SaveWa.
' DimenLoad opens the project .rod database, fills Roadselect1, lays out the controls and formats
' Dimen through Arrange1. These paths end with the same wall.dxf reload and SetColor1, and they
' share state held outside them, such as Globalvalue, db, wallDAT and CurrentWall.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Color
Imports DAO
Imports Microsoft.VisualBasic.Compatibility.VB6


Partial Friend Class Dimensions_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' UpdateWall2 runs each time the grid gains focus, before any row change in it is handled.
    ''' </summary>
    Private Sub TypicalList_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TypicalList.Enter
        UpdateWall2()
    End Sub
    ''' <summary>
    ''' Redraws the wall for the newly selected row, but only during keyboard navigation; row
    ''' changes made by mouse leave Dimen and the drawing as they were.
    ''' </summary>
    Private Sub TypicalList_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TypicalList.RowColChange

        Dim I As Short, K As Object, M As Object, L() As String, n() As Single
        Dim EP() As String
        Dim ES() As String
        Dim DC() As String
        Dim H1() As Single
        Dim V1() As Single
        Dim HR() As Single
        Dim CH() As String
        Dim CV() As String
        Dim CHR() As String
        Dim CVR() As String
        Dim NC() As String
        Dim u As Object, v As Object

        Dim xx5, yy5 As Single

        ' Each array gets indices 0 to 4, five slots, before GetWall22 and Wdimension receive
        ' them.
        ReDim EP(4), ES(4), DC(4), H1(4), V1(4), HR(4)
        ReDim CH(4), CV(4), CHR(4), CVR(4), NC(4)
        ' GetAsyncKeyState returns a negative value while the key is held at the moment of the
        ' call, so this test is true only when Up or Down is pressed.
        If GetAsyncKeyState(Keys.Down) < 0 Or GetAsyncKeyState(Keys.Up) < 0 Then
            ' The error trap is set only inside this branch; a type mismatch (error 13), for
            ' example a non-numeric cell read into a Single, resumes at the next statement so the
            ' redraw still completes.
            On Error GoTo Etiquetta
            station3.Text = TypicalList.TextMatrix(TypicalList.row, 5)
            Dim marca As String
            marca = station3.Text
            Dim newstation0 As Object
            newstation0 = TypicalList.Text 'old station
            With Dimen
                ' Empties columns 1 to 4 of Dimen from row 2 down, skipping row 7, so row 1 and
                ' row 7 keep the dashed separator text that Arrange1 writes.
                For v = 2 To .Rows - 1
                    If v <> 7 Then
                        .row = v
                        For u = 1 To 4
                            .TextMatrix(v, u) = ""
                        Next u
                    End If
                Next v
            End With
MARCA1:
            If M IsNot Nothing Then
            With M
                For v = 2 To .rows - 1
                    .row = v
                    For u = 1 To 4
                        .TextMatrix(v, u) = ""
                    Next
                Next
            End With
            End If
            GetWall22(CV, CVR, CH, CHR, DC, H1, V1, HR, EP, ES, NC)
            Call SectArray(Globalvalue, L, n, I, False)
            ' Columns 1 and 2 of the selected row are the two values passed to Wdimension along
            ' with the arrays.
            xx5 = TypicalList.TextMatrix(TypicalList.row, 1)
            yy5 = TypicalList.TextMatrix(TypicalList.row, 2)
            Call Wdimension(xx5, yy5, CV, CVR, CH, CHR, DC, H1, V1, HR)

            ' Reloads the drawing: load the file, regenerate, zoom to extents with both scroll
            ' bars reset to 0, regenerate again and repaint, so the view shows the file as it is
            ' now rather than the previous zoom.
            Pic.filename = AppPath & "\wall.dxf"
            Pic.Regen(0)
            Pic.ZoomFunction = 1 '0 - Center, 1 - Extents, 2 - Points, 3 - Window, 4 - Vport,5 PrevView
            VScroll1.Value = 0 'L1 - levoffsetv
            HScroll1.Value = 0 'L1 - levoffsetv
            Pic.ZoomExtents()
            Pic.Regen(0)
            Pic.Refresh(1)
            SetColor1()
        End If
        Exit Sub
' Error 13 resumes at the next statement; any other error turns Redraw back on for TypicalList and
' leaves the sub.
Etiquetta:
        K = 0
        If Err.Number = 13 Then Resume Next
        TypicalList.Redraw = True
    End Sub
    Private Sub TypicalList_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TypicalList.Load

    End Sub
    ''' <summary>
    ''' Every selection change repaints the current row of TypicalList through PaintROW.
    ''' </summary>
    Private Sub TypicalList_SelChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TypicalList.SelChange
        PaintROW(TypicalList, 2, 0)
    End Sub

    Private Sub Buttons1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Buttons1.Paint

    End Sub
    ''' <summary>
    ''' Called from VScroll1_Scroll only when a scroll ends; it passes the new value to the viewer
    ''' and clears new1.
    ''' </summary>
    Private Sub VScroll1_Change(ByVal newScrollValue As Integer)

        Pic.VerticalScroll(newScrollValue)
        new1 = False

    End Sub

    ''' <summary>
    ''' The result comes back through ByRef ROW5, and the function assigns no return value. Negative
    ''' xx5 gives 40, zero gives 41, and positive xx5 scans column 1 from row 42 up to 80 for the
    ''' first empty cell. For example, if row 42 is filled and row 43 is empty, ROW5 ends as 43. If
    ''' rows 42 to 80 are all filled, each filled row sets ROW5 to its row plus one, so ROW5 ends as
    ''' 81.
    ''' </summary>
    Public Function FindRow(ByRef ob1 As Object, ByRef xx5 As Single, ByRef ROW5 As Short)

        Dim J As Object
        ob1.Col = 1
        If xx5 > 0 Then

            For J = 42 To 80
                ob1.row = J
                If ob1.Text = "" Then
                    ROW5 = ob1.row
                    GoTo etiquet
                Else
                    ob1.row = ob1.row + 1
                    ROW5 = ob1.row
                End If
            Next

        ElseIf xx5 = 0 Then
            ROW5 = 41
        Else
            ob1.row = 40
            ob1.Col = 0
            If UCase(ob1.Name) = UCase("basin") Then
            End If
            ROW5 = 40
        End If
etiquet:
    End Function

    ''' <summary>
    ''' When FormatWall is 1, sets the column headers, hides column 1 (width 0) and sizes the grid
    ''' from 2200 twips. In every case it then marks rows 1 and 7 as separators: a shaded column 0
    ''' and dashes in columns 1 and 2. Any error stores its number in a4 and ends the sub.
    ''' </summary>
    Sub Arrange1()
        Dim a3 As GeneralParameters.Parameters
        generalParam.readparameters(a3)

        On Error GoTo Es_Error
        Dimen.Visible = True
        If a3.FormatWall = 1 Then
            Dimen.FormatString = "<                           ||<                         |< Fill zone       |<Cut zone       |Dimensions:|          a |            b  |         c  |          d |       e|Slopes:|S1  __:1| S2  __:1|S3  1:__"
            Dimen.ColWidth(0) = 1000
            Dimen.ColWidth(1) = 0
            Dimen.Width = TwipsToPixelsX(2200)
        End If

        Dimen.col = 0
        Dimen.row = 1: Dimen.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HD0C1C1)
        Dimen.col = 1: Dimen.Text = "       ----  "
        Dimen.col = 2
        Dimen.Text = "       ----  "
        Dimen.col = 0: Dimen.row = 7: Dimen.CellBackColor = System.Drawing.ColorTranslator.FromOle(&HD0C1C1)
        Dimen.col = 1: Dimen.Text = "       ----  "
        Dimen.col = 2
        Dimen.Text = "       ----  "
        Exit Sub
Es_Error:
        Dim a4 As Object
        a4 = Err.Number
    End Sub


    Public Sub BuildWall()

        Dim J As Object
        Dim L() As String, n() As Single, u As Short
        Dim X8, W2 As Single
        Dim EP() As String
        Dim ES() As String
        Dim DC() As String
        Dim H1() As Single
        Dim V1() As Single
        Dim HR() As Single
        Dim CH() As String
        Dim CV() As String
        Dim CHR() As String
        Dim CVR() As String
        Dim NC() As String
        Dim a5 As GeneralParameters.Parameters
        Dim nwall As Object
        On Error GoTo Es_Error
        generalParam.readparameters(a5)

        Dim a7 As Short
        ' The selected row is kept so it can be restored before the click handler runs after the
        ' rebuild.
        a7 = TypicalList.row
        Call SectArray(Globalvalue, L, n, u, True)
        Call Arrange1()


        ' From1 and To1 only seed X8 and W2; each valid row overwrites them with its own columns 1
        ' and 2.
        X8 = PortVal(From1.Text)
        W2 = PortVal(To1.Text)
        ReDim EP(4), ES(4), DC(4), H1(4), V1(4), HR(4)
        ReDim CH(4), CV(4), CHR(4), CVR(4), NC(4)
        GetWall22(CV, CVR, CH, CHR, DC, H1, V1, HR, EP, ES, NC)

        For nwall = 1 To TypicalList.Rows - 1
            ' Only rows that have column 5 filled and numbers in columns 1 and 2 are rebuilt.
            If TypicalList.TextMatrix(nwall, 5) <> "" And TypicalList.TextMatrix(nwall, 1) <> "" And IsNumeric(TypicalList.TextMatrix(nwall, 1)) And IsNumeric(TypicalList.TextMatrix(nwall, 2)) Then

                '************************* GOBACK TO ZERO********************************************************
                Array.Clear(CV, 0, CV.Length)
                ' Array.Clear sets strings to Nothing and Singles to 0, so values from the
                ' previous row cannot carry over into the next row's GetWall3 results.
                Array.Clear(CVR, 0, CVR.Length)
                Array.Clear(CH, 0, CH.Length)
                Array.Clear(CHR, 0, CHR.Length)
                Array.Clear(DC, 0, DC.Length)
                Array.Clear(H1, 0, H1.Length)
                Array.Clear(V1, 0, V1.Length)
                Array.Clear(HR, 0, HR.Length)
                Array.Clear(EP, 0, EP.Length)
                Array.Clear(ES, 0, ES.Length)
                Array.Clear(NC, 0, NC.Length)
                '*************************************************************************************************
                Call GetWall3(CV, CVR, CH, CHR, DC, H1, V1, HR, EP, ES, NC, TypicalList.TextMatrix(nwall, 5))


                ' The IsNumeric test above guarantees these conversions; for example, "12.5" and
                ' "3" give X8 = 12.5 and W2 = 3.
                X8 = TypicalList.TextMatrix(nwall, 1)
                W2 = TypicalList.TextMatrix(nwall, 2)
                Call Wdimension(X8, W2, CV, CVR, CH, CHR, DC, H1, V1, HR)
            End If
        Next nwall

        TypicalList.row = a7
CONTINUAR:
        ' SaveWa runs once, after every row has been processed, with wallDAT and the two counters.
        Call SaveWa(wallDAT, nwallA, nwallB)

        ' The click handler is called directly so the restored row gets the same handling as a
        ' user click.
        TypicalList_ClickEvent(TypicalList, New System.EventArgs())

        Pic.filename = AppPath & "\wall.dxf"
        Pic.Regen(0)
        Pic.ZoomFunction = 1
        VScroll1.Value = 0 'Levoffsetv
        HScroll1.Value = 0 'Levoffsetv
        Pic.ZoomExtents()
        Pic.Regen(0)
        Pic.Refresh(1)
        SetColor1()
        Exit Sub
' Both branches resume at the next statement, so a failing row does not stop the remaining rows,
' the save or the redraw.
Es_Error:
        If Err.Number = 13 Then Resume Next
        J = 0
        Resume Next
    End Sub

    ''' <summary>
    ''' Counts the distinct rows of the table named by trimmed Globalvalue plus "names". Then, for
    ''' every wallDAT entry, empties wa(-1) when Mode1 index is 1 or wa(1) when it is 2. Index 0
    ''' changes nothing.
    ''' </summary>
    Public Sub ClearWA()
        On Error GoTo Es_Error

        Dim nresul As Short
        Dim str As Object, W As String

        Dim rs2 As Recordset
        W = Trim(Globalvalue) & "names"
        ' Any "]" is removed from the name so it cannot close the bracketed table name early; for
        ' example, Globalvalue " A " gives [Anames]. The doubled quote makes the SQL test st<>
        ' '"', which excludes rows whose st is a single double-quote character.
        rs2 = db.OpenRecordset("select distinct *  from [" & Replace(W, "]", "") & "] where st<> '""'  ORDER BY INDEXPUT")
        nresul = rs2.RecordCount
        rs2.Close()


        Select Case Mode1.SelectedIndex
            Case 0

            Case 1
                For str = LBound(wallDAT) To UBound(wallDAT)
                    wallDAT(str).wa(-1) = ""
                Next str
            Case 2
                For str = LBound(wallDAT) To UBound(wallDAT)
                    wallDAT(str).wa(1) = ""
                Next str
        End Select

        Exit Sub
' Every error resumes at the next statement.
Es_Error:
        Resume Next
    End Sub
    ''' <summary>
    ''' Database setup runs only when FLAG1 is False; the list refill, layout, Arrange1 and drawing
    ''' reload run on every call.
    ''' </summary>
    Sub DimenLoad()

        Dim ob, a4 As Object
        Dim i, TotalItems As Short
        Dim ContItems As Short
        Dim List() As String
        Dim a6 As GeneralParameters.Parameters

        On Error GoTo Es_Error
        Dimen.Change = False
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        FLAG10 = False

        If Not FLAG1 Then
            Call CreateROADB()
            Call CreateWallDB()

            ' This handler replaces Es_Error for the rest of the procedure, so once this branch
            ' runs, later errors are skipped silently.
            On Error Resume Next
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".rod")
            DbOpen = True
            List = VB6.CopyArray(GetWallsDisplayNames())  'Array of images of roads in the database
            ' The list is refilled only when the first name is non-empty. At this point
            ' CurrentWall still holds its value from before the parameters are read further down.
            If Len(List(0)) > 0 Then
                Roadselect1.Items.Clear()
                TotalItems = UBound(List)
                For ContItems = 0 To TotalItems
                    Roadselect1.Items.Add(List(ContItems))
                Next
                Roadselect1.SelectedIndex = CurrentWall
            End If

            ob = db.OpenRecordset("Roadslist", RecordsetTypeEnum.dbOpenDynaset)
            If ob.RecordCount = 0 Then
            End If
            ob.Close()
            If Roadselect1.Items.Count > 0 Then

            Else
                ob = db.OpenRecordset("select distinct * from Roadslist ", RecordsetTypeEnum.dbOpenDynaset)
                If ob.RecordCount <> 0 Then

                    ' These moves leave the dynaset on its first record, whose first field becomes
                    ' Globalvalue before DefaultWall runs.
                    ob.MoveNext()
                    ob.MoveFirst()


                    Globalvalue = ob.Fields(0).Value

                    Call DefaultWall(db, Me)
                Else

                    Call DefaultWall2()

                End If
                ob.Close()
            End If
        End If

        ' Refilled after the setup branch so the list includes any wall that DefaultWall or
        ' DefaultWall2 added.
        List = VB6.CopyArray(GetWallsDisplayNames())  'Array of images of roads in the database
        If Len(List(0)) > 0 Then
            Roadselect1.Items.Clear()
            TotalItems = UBound(List)
            For ContItems = 0 To TotalItems
                Roadselect1.Items.Add(List(ContItems))
            Next
            Roadselect1.SelectedIndex = CurrentWall
        End If

        ' Fallback for an empty list: create the wall database, choose a default from Roadslist in
        ' the same way as above, then refill.
        If Roadselect1.Items.Count > 0 Then
        Else
            ob = db.OpenRecordset("select distinct * from Roadslist ", RecordsetTypeEnum.dbOpenDynaset)
            Call CreateWallDB()
            If ob.RecordCount <> 0 Then

                ob.MoveNext()
                ob.MoveFirst()

                Globalvalue = ob.Fields(0).Value

                Call DefaultWall(db, Me)
            Else
                Call DefaultWall2()

            End If
            ob.Close()
            List = VB6.CopyArray(GetWallsDisplayNames())  'Array of images of roads in the database
            If Len(List(0)) > 0 Then
                Roadselect1.Items.Clear()
                TotalItems = UBound(List)
                For ContItems = 0 To TotalItems
                    Roadselect1.Items.Add(List(ContItems))

                Next
                Roadselect1.SelectedIndex = CurrentWall
            End If
        End If

        ' CurrentWall and CurrentRoad are taken from the stored parameters only after the lists
        ' are filled.
        generalParam.readparameters(a6)
        CurrentWall = a6.CurrentWall
        WallINFOS.Value = Space(50)

        Call AddToDBClot()
        Call AddTosmooth()
        Call CreateWalls()

        Call AddToWalls()
        generalParam.readparameters(a6)
        generalParam.readparameters(a6)
        CurrentRoad = a6.CurrentRoad1

        ' Positions are computed in twips and converted back to pixels, placing each control below
        ' the horizontal scroll bar with a gap scaled by sheight; for example, sheight = 3 gives
        ' 60 twips below it for Modebox1 and Modebox, and 50 twips below the coordinate frame for
        ' Dimen.
        Modebox1.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(HScroll1.Top) + VB6.PixelsToTwipsY(HScroll1.Height) + sheight * 20)
        Modebox.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(HScroll1.Top) + VB6.PixelsToTwipsY(HScroll1.Height) + sheight * 20)
        Dimen.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(HScroll1.Top) + VB6.PixelsToTwipsY(HScroll1.Height) + VB6.PixelsToTwipsY(CoordCrossFrame.Height) + sheight / 3 * 50)
        Name1.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Label1.Left) + VB6.PixelsToTwipsX(Label1.Width) + swidth * 10)
        Name1.Top = Label1.Top
        Dimen.BringToFront()
        Buttons1.Top = Dimen.Top
        Me.Refresh()

        ' Arrange1 runs before the horizontal placement because it can change Dimen.Width, which
        ' the next lines use.
        Call Arrange1()

        ' ModePick takes Dimen's left edge as it is before the centering line below moves Dimen.
        ModePick.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Dimen.Left) + VB6.PixelsToTwipsX(Dimen.Width) + 60 * swidth)
        ModePick.Top = Dimen.Top
        ' Centers Dimen over Pic: left = Pic.Width / 2 - Dimen.Width / 2, worked in twips.
        Dimen.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Pic.Width) / 2 - VB6.PixelsToTwipsX(Dimen.Width) / 2)

        ' Buttons1 sits 10 pixels to the left of the centered grid.
        Buttons1.Left = Dimen.Left - Buttons1.Width - 10

        ModeBox2.SelectedIndex = 0

        Pic.filename = AppPath & "\wall.dxf"
        Pic.Regen(0)
        Pic.ZoomFunction = 1
        VScroll1.Value = 0
        HScroll1.Value = 0
        Pic.ZoomExtents()
        Pic.Regen(0)
        Pic.Refresh(1)
        SetColor1()
        a4.Top = 0
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        Cursor.Current = System.Windows.Forms.Cursors.Default 'Cursor Defect


        Exit Sub
' Any error here stores its number in a4 and resumes at the next statement.
Es_Error:
        a4 = Err.Number
        Resume Next
        Cursor.Current = System.Windows.Forms.Cursors.Default 'Cursor Defect
        ew.ProgressBar.Value = 100
        ProgressBarFinish()

    End Sub
    ''' <summary>
    ''' Passes the value on only at EndScroll, so the viewer scrolls once when the user releases the
    ''' thumb rather than on every step.
    ''' </summary>
    Private Sub HScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles HScroll1.Scroll
        Dim scrollEventType As System.Windows.Forms.ScrollEventType = eventArgs.Type
        Select Case scrollEventType
            Case System.Windows.Forms.ScrollEventType.EndScroll
                HScroll1_Change(eventArgs.NewValue)
        End Select
    End Sub

    ''' <summary>
    ''' Same rule for the vertical bar; the value reaches Pic.VerticalScroll through
    ''' VScroll1_Change.
    ''' </summary>
    Private Sub VScroll1_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScroll1.Scroll
        Dim scrollEventType As System.Windows.Forms.ScrollEventType = eventArgs.Type
        Select Case scrollEventType
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScroll1_Change(eventArgs.NewValue)
        End Select
    End Sub

End Class
