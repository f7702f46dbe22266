' Fills two edge grids for the current road and handles the form's toolbar commands. FillEdges
' reads Sel3: index 1 loads the right-side edge arrays from ROADS and index 2 the left-side ones.
' Both cases also load LONGEXIST rows for ROADS.Globalvalue into ROADS.ObT, then pass both grids
' to Fillnum10. Toolbar1_ItemClicked dispatches on the clicked item's name to load/save, erase the
' LongDESR and LongDESL rows for the road, insert a report block into the CAD drawing, offset
' ground lines, or open other forms.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    Sub FillEdges()
        'Fill Edges grid
        On Error Resume Next
        Dim cc As Object
        Dim rs1 As DAO.Recordset
        Dim Q1 As DAO.QueryDef
        Dim StoreEdges As String = "LONGEXIST"
        ' A negative index (nothing selected) is forced to 0, which falls into Case 0 and leaves
        ' both grids untouched.
        If Sel3.SelectedIndex < 0 Then Sel3.SelectedIndex = 0
        Select Case Sel3.SelectedIndex
            Case 0
                Exit Sub
            Case 1
                Dim Station1() As Single
                Dim Elevation1() As Single
                Dim N1 As Short

                ' The arrays are copied from ROADS and read from index 1 to N1, so slot 0 is never
                ' shown.
                Station1 = CType(VB6.Support.CopyArray(ROADS.Estationr), Single())
                Elevation1 = CType(VB6.Support.CopyArray(ROADS.Eelevr), Single())
                N1 = ROADS.Enumr

                ' Single quotes in the road name are doubled so the value stays inside the SQL
                ' string literal; rows come back in INDEXPUT order.
                Q1 = ROADS.db.CreateQueryDef("", "select distinct *  from " & StoreEdges & " WHERE road='" & Replace(ROADS.Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
                rs1 = Q1.OpenRecordset()
                ' Only the QueryDef is closed here; the recordset opened from it stays open until
                ' the end of the method.
                Q1.Close()
                Q1 = Nothing
                With ROADS.ObT
                    ' Row 0 is the header, so setting rows to 1 clears all data rows before
                    ' refilling.
                    .rows = 1
                    ' DAO reports a full RecordCount only after moving to the last record, so the
                    ' cursor is moved there and back before the count drives the loop.
                    If Not rs1.EOF Then rs1.MoveLast() : rs1.MoveFirst()
                    If rs1.RecordCount > 0 Then
                        For cc = 0 To rs1.RecordCount - 1
                            If Not IsDBNull(rs1.Fields(1).Value) Then
                                ' A row is added for each record whose field 1 is not null, then
                                ' removed again if field 2 is null or equals "0.00". Example:
                                ' three records where the second has "0.00": rows go 2, 3 then
                                ' back to 2, then 3, so the third record overwrites the removed
                                ' one and two data rows remain.
                                .rows = .rows + 1
                                .Col = 1
                                .row = .rows - 1
                                .Text = rs1.Fields(1).Value
                                .Col = 2
                                If Not IsDBNull(rs1.Fields(2).Value) Then
                                    If rs1.Fields(2).Value <> "0.00" Then
                                        .Text = rs1.Fields(2).Value
                                    Else
                                        .rows = .rows - 1
                                        .row = .rows - 1
                                    End If
                                Else
                                    .rows = .rows - 1
                                    .row = .rows - 1
                                End If

                            End If
                            rs1.MoveNext()
                        Next
                    End If
                    ' Ensures at least one data row exists, then appends a blank row when the last
                    ' row's first column has text, so the grid always ends with an empty row.
                    If .rows = 1 Then .rows = 2
                    .row = .rows - 1
                    .Col = 1
                    If .Text <> "" Then .AddItem("")
                    .Col = 1
                End With
                With ROADS.obd
                    .rows = 1
                    If N1 > 0 Then
                        For cc = 1 To N1
                            ' Station cells equal to -5000 are left empty, and the elevation is
                            ' written only when the station is not -5000.
                            If Station1(cc) <> "" Then
                                .rows = .rows + 1
                                .Col = 1
                                .row = .rows - 1
                                If Trim(CStr(Station1(cc))) <> "-5000" Then .Text = Station1(cc)
                                .Col = 2
                                If Station1(cc) <> -5000 And Elevation1(cc) <> "" Then .Text = Elevation1(cc)
                            End If
                        Next cc
                    End If
                    If .rows = 1 Then .rows = 2
                    .row = .rows - 1
                    .Col = 1
                    If .Text <> "" Then .AddItem("")
                    .Col = 1
                End With

            ' Same as Case 1 but reads the left-side arrays Estationl, Eelevl and Enuml; the
            ' LONGEXIST query and ObT filling are identical.
            Case 2
                Dim Station2() As Single
                Dim Elevation2() As Single
                Dim N2 As Short
                Station2 = CType(VB6.Support.CopyArray(ROADS.Estationl), Single())
                Elevation2 = CType(VB6.Support.CopyArray(ROADS.Eelevl), Single())
                N2 = ROADS.Enuml

                Q1 = ROADS.db.CreateQueryDef("", "select distinct *  from " & StoreEdges & " WHERE road='" & Replace(ROADS.Globalvalue, "'", "''") & "' ORDER BY INDEXPUT")
                rs1 = Q1.OpenRecordset()
                Q1.Close()
                Q1 = Nothing
                With ROADS.ObT
                    .rows = 1
                    If Not rs1.EOF Then rs1.MoveLast() : rs1.MoveFirst()
                    If rs1.RecordCount > 0 Then
                        For cc = 0 To rs1.RecordCount - 1
                            If Not IsDBNull(rs1.Fields(1).Value) Then
                                .rows = .rows + 1
                                .Col = 1
                                .row = .rows - 1
                                .Text = rs1.Fields(1).Value
                                .Col = 2
                                If Not IsDBNull(rs1.Fields(2).Value) Then
                                    If rs1.Fields(2).Value <> "0.00" Then
                                        .Text = rs1.Fields(2).Value
                                    Else
                                        .rows = .rows - 1
                                        .row = .rows - 1
                                    End If
                                Else
                                    .rows = .rows - 1
                                    .row = .rows - 1
                                End If
                            End If
                            rs1.MoveNext()
                        Next
                    End If
                    If .rows = 1 Then .rows = 2
                    .row = .rows - 1
                    .Col = 1
                    If .Text <> "" Then .AddItem("")
                    .Col = 1
                End With

                With ROADS.obd
                    .rows = 1
                    If N2 > 0 Then
                        For cc = 1 To N2
                            If Station2(cc) <> "" Then
                                .rows = .rows + 1
                                .Col = 1
                                .row = .rows - 1
                                If Trim(CStr(Station2(cc))) <> "-5000" Then .Text = Station2(cc)
                                .Col = 2
                                If Station2(cc) <> -5000 And Elevation2(cc) <> "" Then .Text = Elevation2(cc)
                            End If
                        Next cc
                    End If
                    If .rows = 1 Then .rows = 2
                    .row = .rows - 1
                    .Col = 1
                    If .Text <> "" Then .AddItem("")
                    .Col = 1
                End With
        End Select
        ' Both grids are passed to Fillnum10 after filling.
        Call Fillnum10(ROADS.obd)
        Call Fillnum10(ROADS.ObT)
        ' Reached for Case 1 and 2 only, since Case 0 exits before any recordset is opened.
        rs1.Close()
        rs1 = Nothing
    End Sub
    Private Sub Toolbar1_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Toolbar1.ItemClicked
        ' Errors jump to label 1, where a type mismatch (error 13) resumes at the next statement
        ' and any other error ends the handler quietly.
        On Error GoTo 1
        Dim ans
        Dim parameters1 As GeneralParameters.Parameters
        ' Parameters are read first because their lang value is used to translate the erase
        ' warning.
        Call generalParam.readparameters(parameters1)
        Dim aa As Single 'offset
        Dim bb As Single
        Dim filelong As String
        Dim filechain As String
        Dim newfilelong As String
        Dim EST(0 To 2) As Object
        Dim fpath As Object
        Dim ipath As Object
        Dim L3 As Object
        Dim LAY As Object

        Dim G2() As Double
        Dim gEE1() As Single
        Dim gestation() As Single
        Dim gelevat() As Single
        Dim GX() As Double
        Dim num2 As Short
        Dim ESTACION() As String



        Select Case e.ClickedItem.Name
            Case "Loadfrom_button"
                Call LoadFrom()                'Load From
            Case "Saveas_button"
                Call Saveas()          'Save As
            Case "Erase_button"
                ans = MsgBox(convertstring("About to erase all edges data  !!", parameters1.lang) & " ", MsgBoxStyle.OkCancel, "warning")
                ' Only on OK are the right (LongDESR) and left (LongDESL) rows for the trimmed
                ' road name deleted; ROADS.Tab1 is left set to LongDESL afterward.
                If ans = MsgBoxResult.Ok Then
                    ROADS.Tab1 = "LongDESR"
                    db.Execute("Delete * from " & ROADS.Tab1 & " WHERE road='" & Replace(Trim(ROADS.Globalvalue), "'", "''") & "'")
                    ROADS.Tab1 = "LongDESL"
                    db.Execute("Delete * from " & ROADS.Tab1 & " WHERE road='" & Replace(Trim(ROADS.Globalvalue), "'", "''") & "'")
                    ' Setting Rows to 1 and then 2 empties the design grid while keeping one blank
                    ' data row.
                    Longtdu.Design1.Rows = 1
                    Longtdu.Design1.Rows = 2
                End If

            Case "LocateReport"
                Dim filename_Renamed As String = AppPath & "\gasreport.dxf"

                ' When the GeneralEW layer's scale index is below 1, the scale comes from the
                ' drawing extents' width and height; otherwise the stored index is passed to
                ' scale_c.
                If CDbl(layersScaleIndex(CInt(LayersName.Item("GeneralEW")))) < 1 Then
                    ans = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
                Else
                    ans = scale_c(layersScaleIndex(CInt(LayersName.Item("GeneralEW"))))
                End If

                If a14 Then
                    ' The block is placed only when a14 is set and a14tablepick returns a point,
                    ' which is kept in tabX and tabY.
                    If a14tablepick(tabX, tabY) Then
                        EST(0) = tabX
                        EST(1) = tabY
                        EST(2) = 0

                        fpath = AppPath & "\GasReport.dxf"
                        ' Error handling switches to resume-next here, so a missing GasBlock layer
                        ' raises an error that the next line answers by adding the layer.
                        On Error Resume Next
                        Dim LYR = acadapp.ActiveDocument.Layers("GasBlock")
                        If Err.Number <> 0 Then LYR = acadapp.ActiveDocument.Layers.Add("GasBlock")
                        ' The current layer is saved in LAY so it can be restored after the block
                        ' is inserted on GasBlock.
                        LAY = acadapp.ActiveDocument.activelayer
                        acadapp.ActiveDocument.activelayer = LYR
                        If AcadVersion Then
                            ' Backslashes become forward slashes because AutoLISP treats a
                            ' backslash in a string as an escape character.
                            L3 = Replace(AppPath, "\", "/")
                            ipath = L3 & "/sddel.lsp"
                            acadapp.ActiveDocument.SendCommand("(load " & Chr(34) & ipath & Chr(34) & ")" & vbCr)
                        Else
                            If BricscadVersion Then

                                L3 = Replace(AppPath, "\", "/")
                                ipath = L3 & "/sddel.lsp"
                                ICAD.RunCommand("(load " & Chr(34) & ipath & Chr(34) & ")" & vbCr)

                            End If
                        End If
                        If AcadVersion Then
                            acadapp.ActiveDocument.SendCommand("wdel GasBlock" & vbCr)
                        Else
                            If BricscadVersion Then
                                ICAD.RunCommand("wdel GasBlock" & vbCr)
                            Else
                                ' When neither AcadVersion nor BricscadVersion is set, the command
                                ' is typed into the active window with SendKeys.
                                SendKeys.SendWait("wdel GasBlock")
                                SendKeys.SendWait("{Enter}")
                            End If
                        End If
                        ' The existing GasReport block definition is deleted so the following
                        ' -insert reads the block from the DXF file.
                        acadapp.ActiveDocument.blocks("GasReport").Delete()

                        If AcadVersion Then
                            ' The command inserts the file at tabX,tabY with scale 0.1, answering
                            ' the remaining prompts with returns; the non-AutoCAD form adds an
                            ' Escape at the end.
                            acadapp.ActiveDocument.SendCommand("-insert " & fpath & vbCr & CHR13 & makenum3(tabX) & "," & makenum3(tabY) & vbCr & makenum3(0.1) & vbCr & CHR13 & vbCr & CHR13)
                        Else
                            acadapp.ActiveDocument.SendCommand("-insert " & fpath & vbCr & CHR13 & makenum3(tabX) & "," & makenum3(tabY) & vbCr & makenum3(0.1) & vbCr & CHR13 & vbCr & CHR13 & Chr(27))
                        End If
                        acadapp.ActiveDocument.activelayer = LAY

                    End If
                End If
            Case "GOffset"
                ' Lef1 holds the left offset and Ret1 the right offset; text that is not a number
                ' raises a type mismatch, which the handler resumes past.
                aa = CSng(Lef1.Text)
                bb = CSng(Ret1.Text)
                Call ROADS.GEtRoadData(ESTACION, G2, GX, gEE1, gestation, gelevat, num2, ROADS.Globalvalue)
                newfilelong = project & ".g"
                filelong = project & ".cor"
                filechain = project & ".tri"
                ' OffsetGround runs only for non-zero offsets, with -1 for the left side and 1 for
                ' the right, writing into the matching ROADS lg, g and num fields.
                If aa <> 0 Then Call OffsetGround(-1, aa, G2, GX, gEE1, gestation, gelevat, num2, ROADS.lgLL, ROADS.gLL, ROADS.numLL, filelong, filechain, newfilelong)
                If bb <> 0 Then Call OffsetGround(1, bb, G2, GX, gEE1, gestation, gelevat, num2, ROADS.lgRR, ROADS.gRR, ROADS.numRR, filelong, filechain, newfilelong)
                ' PutLong is called for both sides even when an offset is zero, storing each side
                ' under LongOffsetR or LongOffsetL with its offset value.
                Call PutLong(ROADS.lgRR, ROADS.gRR, ROADS.numRR, "LongOffsetR", bb)
                Call PutLong(ROADS.lgLL, ROADS.gLL, ROADS.numLL, "LongOffsetL", aa)
            Case "RoadEdges"
                Call RoadEdges5()         'RoadEdges5 


            Case "Statusbutton"
                ' Menu_Options_Selected is set before the Options dialog opens modally.
                Menu_Options_Selected = 703
                frmOptions = New Options
                frmOptions.ShowDialog()
            Case "Util"
                ' Sender1 is set before RoadUtil is shown, which opens without blocking this form.
                Sender1 = "roadverutil"
                Dim RoadUtil As New RoadUtil
                RoadUtil.Show()
        End Select

        Exit Sub
1:
        ' After an error other than type mismatch, ans is cleared and the handler ends without a
        ' message.
        If Err.Number = 13 Then Resume Next
        ans = 0
    End Sub
End Class
