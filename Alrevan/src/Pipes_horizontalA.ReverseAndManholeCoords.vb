' Reverses a pipeline's point order and refreshes manhole coordinates for a pipe-layout form. It
' keeps three stores in step: the on-screen grids (GridRoad or listmanholes), the design point
' list reached through surfaceFrm and Dpontslist, and the manholes table in the DAO database
' pipesdb. ReversePipe mirrors coordinates within a grid and renames the matching design points;
' in manhole mode it also recomputes stations and writes the new coordinates back to the database.
' UpdateManholesCoordinates either pulls coordinates from the design points into the manhole grid
' or pushes a list of manhole blocks into the points, the grid and every pipe's manholes. The
' toolbar and grid mouse handlers dispatch to these routines, and the prefix methods move the pipe
' name prefix between the text box and PipelinesDB.
Imports Microsoft.VisualBasic.Compatibility

Partial Class Pipes_horizontalA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the pipe name prefix; SetWSPrefixTextToForm fills it from PipelinesDB and
    ''' txtPtrefix_Leave writes it back under the current pipesname.
    ''' </summary>
    Public WithEvents txtPtrefix As ExtensionsUI.TextBoxEx

#Region "HorizontalPipes"
    ''' <summary>
    ''' Mirrors the data rows of the active grid end for end. Names stay on their rows while
    ''' coordinates are taken from the opposite row, and each design point named by a row is then
    ''' renamed to the name of its mirrored row. Nothing changes unless the user answers Yes and the
    ''' grid has more than two rows.
    ''' </summary>
    Public Sub ReversePipe()
        Dim i As Short, k As Short, point1 As String
        Dim coorxm1() As String, cooryM1() As String, pt As Integer
        Dim pointstr() As String
        Dim pointstr1() As String, pointstr2() As String, rst1 As DAO.Recordset, rst2 As DAO.Recordset
        Dim qryDef1 As DAO.QueryDef, qryDef2 As DAO.QueryDef, pipeId As Integer
        Dim deformList As System.Windows.Forms.ListViewItem, manhole As GlobalStructures.ManholesBlocks
        Dim html() As String, pos As Integer, ObjItem As Object, Params As GeneralParameters.Parameters

        Try
            Dim answer As Short
            GlobalParams.generalParam.readparameters(Params)
            answer = MsgBox(convertstring("About to Reverse current Pipeline.", Params.lang) & vbCrLf & convertstring("All related coordinates names will be changed.", Params.lang), vbYesNo + vbQuestion, AppVerName)
            ' 6 is the Yes result of a vbYesNo box; any other answer leaves everything untouched.
            If answer = 6 Then
                ' Index 0 works on GridRoad (coordinates in columns 3 and 4) and changes only the
                ' grid and the point names. Any other index works on listmanholes (columns 4 and
                ' 5) and also recomputes stations and updates the database.
                If Combo2.SelectedIndex = 0 Then
                    If GridRoad.Rows > 2 Then
                        With GridRoad
                            ' Row 0 is the header and the last row is left out, so the data rows
                            ' run from 1 to Rows-2. The arrays are sized so these rows index them
                            ' directly, leaving index 0 unused.
                            ReDim pointstr1(.Rows - 2), pointstr2(.Rows - 2), coorxm1(.Rows - 2), cooryM1(.Rows - 2)
                            For i = 1 To .Rows - 2
                                k = i
                                pointstr1(i) = .get_TextMatrix(k, 0)
                                ' Row i pairs with row Rows-1-i. With Rows = 5, data rows 1, 2, 3
                                ' pair with 3, 2, 1, so the middle row keeps its own values.
                                k = .Rows - 1 - i
                                pointstr2(i) = .get_TextMatrix(k, 0)
                                coorxm1(i) = .get_TextMatrix(k, 3)
                                cooryM1(i) = .get_TextMatrix(k, 4)
                            Next
                            ' Coordinates are written only after all of them are read; writing
                            ' inside the first loop would overwrite lower rows before they were
                            ' read.
                            For i = 1 To .Rows - 2
                                .set_TextMatrix(i, 3, coorxm1(i))
                                .set_TextMatrix(i, 4, cooryM1(i))
                            Next
                        End With

                        ' fillPointsName fills pointstr with pt design point names. Index j in
                        ' pointstr lines up with surfaceFrm(j), whose first 10 characters hold the
                        ' point name.
                        fillPointsName(Dpontslist, pointstr, pt)
                        For i = 1 To GridRoad.Rows - 2
                            For j = 0 To pt - 1
                                If (pointstr1(i)) = (pointstr(j)) Then
                                    ' Pads the new name with spaces to exactly 10 characters so
                                    ' the fixed-width name field is overwritten whole; only the
                                    ' first matching point is renamed.
                                    Mid(surfaceFrm(j), 1, 10) = pointstr2(i) & Space(10 - Len(pointstr2(i)))
                                    Exit For
                                End If
                            Next
                        Next i
                    End If
                Else ' modification on 29_8_2004
                    If listmanholes.Rows > 2 Then
                        With listmanholes
                            ' Same mirroring as the GridRoad branch, but the manhole grid keeps X
                            ' and Y in columns 4 and 5.
                            ReDim pointstr1(.Rows - 2), pointstr2(.Rows - 2), coorxm1(.Rows - 2), cooryM1(.Rows - 2)
                            For i = 1 To .Rows - 2
                                k = i
                                pointstr1(i) = .get_TextMatrix(k, 0)
                                k = .Rows - 1 - i
                                pointstr2(i) = .get_TextMatrix(k, 0)
                                coorxm1(i) = .get_TextMatrix(k, 4)
                                cooryM1(i) = .get_TextMatrix(k, 5)
                            Next
                            For i = 1 To .Rows - 2
                                .set_TextMatrix(i, 4, coorxm1(i))
                                .set_TextMatrix(i, 5, cooryM1(i))
                            Next
                        End With
                        ' Rebuilds the cumulative station in column 2 from the new coordinates. sm
                        ' keeps its value across iterations because a block-level local without an
                        ' initializer lives for the whole procedure, so row i gets the sum of
                        ' segment lengths from row 1. E.g. points (0,0), (3,4), (3,10) give
                        ' stations 5 and 11 for rows 2 and 3. A pair failing the numeric checks
                        ' adds nothing, and its row keeps its old station.
                        For i = 2 To listmanholes.Rows - 2
                            If (listmanholes.get_TextMatrix(i - 1, 2)) <> "" And IsNumeric(listmanholes.get_TextMatrix(i - 1, 2)) And IsNumeric(listmanholes.get_TextMatrix(i - 1, 4)) And IsNumeric(listmanholes.get_TextMatrix(i - 1, 5)) And IsNumeric(listmanholes.get_TextMatrix(i, 4)) And IsNumeric(listmanholes.get_TextMatrix(i, 5)) Then
                                Dim x1, x2, y1, y2, sm As Double
                                x1 = listmanholes.get_TextMatrix(i - 1, 4)
                                y1 = listmanholes.get_TextMatrix(i - 1, 5)
                                x2 = listmanholes.get_TextMatrix(i, 4)
                                y2 = listmanholes.get_TextMatrix(i, 5)
                                sm = sm + dist(x1, y1, x2, y2)
                                listmanholes.set_TextMatrix(i, 2, makestring(sm))
                            End If
                        Next
                        ' Renames design points using the names captured before the mirroring,
                        ' exactly as in the GridRoad branch.
                        fillPointsName(Dpontslist, pointstr, pt)
                        For i = 1 To listmanholes.Rows - 2
                            For j = 0 To pt - 1
                                If (pointstr1(i)) = (pointstr(j)) Then
                                    Mid(surfaceFrm(j), 1, 10) = pointstr2(i) & Space(10 - Len(pointstr2(i)))
                                    Exit For
                                End If
                            Next
                        Next i
                        ' Looks up the id of the pipe selected in Combo1. If no row matches,
                        ' MoveLast raises an error, and the Catch block closes what is open and
                        ' clears isPipeReverse.
                        qryDef1 = pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text(255); select  pipes_id from pipes_list  where pipes_name=[pname]")
                        qryDef1.Parameters("pname").Value = CStr(Combo1.SelectedItem.ToString)
                        rst1 = qryDef1.OpenRecordset()
                        ' MoveLast then MoveFirst makes DAO's RecordCount reflect all rows before
                        ' it is used.
                        rst1.MoveLast()
                        rst1.MoveFirst()
                        pipeId = rst1.Fields("pipes_id").Value
                        qryDef2 = pipesdb.CreateQueryDef("", "select * FROM manholes WHERE pipes_id=" & pipeId & " ORDER BY manholes_st ASC")
                        rst2 = qryDef2.OpenRecordset()
                        ' A pipe without manholes has a RecordCount of zero and skips the update
                        ' loop.
                        If rst2.RecordCount Then
                            rst2.MoveLast() : rst2.MoveFirst()
                            For j = 1 To rst2.RecordCount
                                ' manholes_coor is compared with the pre-reversal names in
                                ' pointstr1, so each record gets the coordinates now on that
                                ' name's grid row.
                                point1 = Trim(rst2.Fields("manholes_coor").Value)
                                For i = 1 To listmanholes.Rows - 2
                                    If (pointstr1(i)) = (point1) Then
                                        rst2.Edit()
                                        rst2.Fields("manholes_x").Value = listmanholes.get_TextMatrix(i, 4)
                                        rst2.Fields("manholes_y").Value = listmanholes.get_TextMatrix(i, 5)
                                        rst2.Update(1, False)
                                        Exit For
                                    End If
                                Next
                                rst2.MoveNext()
                            Next
                        End If
                        ' Closes recordsets before their query definitions; the Catch block
                        ' repeats this for whatever was opened before a failure.
                        rst2.Close() : rst2 = Nothing
                        qryDef2.Close() : qryDef2 = Nothing
                        rst1.Close() : rst1 = Nothing
                        qryDef1.Close() : qryDef1 = Nothing
                        'm-0991
                        isPipeReverse = True
                    End If
                End If
            End If
        Catch ex As Exception
            If Not rst2 Is Nothing Then rst2.Close() : rst2 = Nothing
            If Not qryDef2 Is Nothing Then qryDef2.Close() : qryDef2 = Nothing
            If Not rst1 Is Nothing Then rst1.Close() : rst1 = Nothing
            If Not qryDef1 Is Nothing Then qryDef1.Close() : qryDef1 = Nothing
            isPipeReverse = False
            MsgBox(ex.Message, vbCritical, AppVerName)
        End Try
    End Sub

    Private Sub ToolPipes_Horizontal_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolPipes_Horizontal.ItemClicked
        ' Errors from any command are ignored, so a failing action returns silently to the form.
        On Error Resume Next
        Select Case e.ClickedItem.Name
            Case "Compute"
                ComputeCoords_Click()
            Case "Delete"
                commanddelete_Click()
            Case "Erasee"
                Clearallbutton_Click()
            ' After the options dialog closes, the header of column 18 is relabelled according to
            ' the current value of tchek.
            Case "Status"
                Menu_Options_Selected = 901
                frmOptions = New Options
                frmOptions.ShowDialog()
                If tchek = False Then
                    listmanholes.set_TextMatrix(0, 18, "M.diam")
                Else
                    listmanholes.set_TextMatrix(0, 18, "M.size")
                End If
            Case "Showe"
                SSCommand2_Click()
            Case "reverse"
                ReversePipe()
            Case "pick"
                PickStation()
            Case "update"
                Dim UpdateFrm As New ExportToIfc_frm
                UpdateFrm.ShowDialog()
        End Select
    End Sub
    ''' <summary>
    ''' Shows the shape list over column 3 on button code 2 and hides it on any other button, unless
    ''' the selected pipe's type is 2. The type comes from pipes_list, falling back to the default
    ''' in the general parameters when the pipe is not found or its type is null.
    ''' </summary>
    Private Sub listmanholes_MouseDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.MouseDownEventArgs) Handles listmanholes.MouseDownEvent
        Dim rst As DAO.Recordset, Params As GeneralParameters.Parameters
        Dim PipeType As Short
        Dim qryDef As DAO.QueryDef
        On Error GoTo cntx
        GlobalParams.generalParam.readparameters(Params)
        qryDef = pipesdb.CreateQueryDef("", "PARAMETERS [pname] Text(255); select * from pipes_list where pipes_name =[pname]")
        qryDef.Parameters("pname").Value = VB6.GetItemString(Combo1, Combo1.SelectedIndex)
        rst = qryDef.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
        If rst.RecordCount > 0 Then
            If Not (IsDBNull(rst.Fields("pipes_type").Value)) Then
                PipeType = rst.Fields("pipes_type").Value
            Else
                PipeType = Params.Piptype
            End If
        Else
            PipeType = Params.Piptype
        End If
        rst.Close() : rst = Nothing
        qryDef.Close() : qryDef = Nothing

        If Not PipeType = 2 Then
            If e.Button = 2 Then
                ' Preselects the shape whose index is stored in column 13 of the clicked row.
                If Not listmanholes.get_TextMatrix(listmanholes.row, 13) = "" Then List_shape.SelectedIndex = CShort(listmanholes.get_TextMatrix(listmanholes.row, 13))
                If (listmanholes.col = 3) And (e.X >= listmanholes.CellLeft) Then
                    List_shape.Visible = True
                    ' CellLeft and CellTop are in twips; they are shifted by fixed offsets and
                    ' converted to pixels to place the list next to the cell.
                    List_shape.Left = CInt(VB6.TwipsToPixelsX(listmanholes.CellLeft + 60))
                    List_shape.Top = CInt(VB6.TwipsToPixelsY(listmanholes.CellTop + 810))
                End If
            Else
                List_shape.Visible = False
            End If
        End If
        Exit Sub
' Any error in the lookup or positioning lands here.
cntx:
        Err()
    End Sub

    ''' <summary>
    ''' With no block list, copies coordinates from the design points into grid columns 4 and 5 for
    ''' rows whose column 0 name matches a point, ignoring case and surrounding spaces. With a block
    ''' list, pushes each matching block's X and Y into the design points, the grid and the manholes
    ''' of every pipe in the database. Afterwards the design point names layer flag is set. An
    ''' exception skips that step and is swallowed once the recordsets are closed.
    ''' </summary>
    Public Sub UpdateManholesCoordinates(manholesBlocksList As List(Of GlobalStructures.ManholesBlocks))
        Dim manholeName As String
        Dim pointstr() As String
        Dim pt As Integer
        Dim ObjItem As Object
        Dim deformList As System.Windows.Forms.ListViewItem
        Dim res As DAO.QueryDef
        Dim grid As DAO.QueryDef
        Dim resrst As DAO.Recordset
        Dim gridrst As DAO.Recordset
        Dim pipeId As Integer

        Try
            If IsNothing(manholesBlocksList) Then

                fillPointsName(Dpontslist, pointstr, pt)
                For i = 1 To listmanholes.Rows - 1
                    If Not (listmanholes.get_TextMatrix(i, 0)) = "" Then
                        For j = 0 To pt - 1
                            If (UCase(Trim(listmanholes.get_TextMatrix(i, 0)))) = (UCase(Trim(pointstr(j)))) Then
                                ' CoorFindFromList reports the point's values through the shared
                                ' findx, findY, findh and findn variables. -5000.555 marks a
                                ' missing coordinate, so such a point leaves the row unchanged and
                                ' the search goes on.
                                CoorFindFromList(Dpontslist.Item(j))
                                If (findx <> -5000.555) And (findY <> -5000.555) Then
                                    listmanholes.set_TextMatrix(i, 4, findx)
                                    listmanholes.set_TextMatrix(i, 5, findY)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Next
            Else

                For j = 0 To Dpontslist.Count - 1
                    For i = 1 To listmanholes.Rows - 1
                        If Not (listmanholes.get_TextMatrix(i, 0)) = "" Then
                            If ((UCase(Trim(listmanholes.get_TextMatrix(i, 0)))) = (UCase(Trim(Dpontslist.Item(j).name)))) Then
                                CoorFindFromList(Dpontslist.Item(j))
                                manholeName = Trim(listmanholes.get_TextMatrix(i, 1))
                                ' A block matches the manhole name in column 1 either exactly or
                                ' with a trailing plus sign; a miss is detected below by a Name of
                                ' Nothing.
                                Dim manholeToUpdateInList As GlobalStructures.ManholesBlocks = manholesBlocksList.Find(Function(x) x.Name = Trim(manholeName) Or x.Name & "+" = Trim(manholeName))
                                If Not IsNothing(manholeToUpdateInList.Name) Then
                                    ' A height of -5000 from CoorFindFromList is passed on as
                                    ' -999; otherwise the point keeps its found height while
                                    ' taking the block's X and Y.
                                    If (findh = -5000) Then
                                        surfaceFrm.UpdatePointsListAndCoorList(j, findn, manholeToUpdateInList.X, manholeToUpdateInList.Y, -999, gCOD)
                                    Else
                                        surfaceFrm.UpdatePointsListAndCoorList(j, findn, manholeToUpdateInList.X, manholeToUpdateInList.Y, findh, gCOD)
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
                For i = 1 To listmanholes.Rows - 1 'Coordinates to listmanholes (cols 4 & 5)
                    If Not (listmanholes.get_TextMatrix(i, 0)) = "" Then
                        manholeName = Trim(listmanholes.get_TextMatrix(i, 1))
                        Dim manholeToUpdateInList As GlobalStructures.ManholesBlocks = manholesBlocksList.Find(Function(x) x.Name = Trim(manholeName) Or x.Name & "+" = Trim(manholeName))
                        If Not IsNothing(manholeToUpdateInList.Name) Then
                            listmanholes.set_TextMatrix(i, 4, manholeToUpdateInList.X.ToString())
                            listmanholes.set_TextMatrix(i, 5, manholeToUpdateInList.Y.ToString())
                        End If
                    End If
                Next

                ' Walks every pipe, not only the one on screen. Here only the name-plus-sign form
                ' matches, so a manhole whose stored name lacks the trailing plus sign is not
                ' changed in the database.
                grid = pipesdb.CreateQueryDef("", "select  pipes_id,  pipes_type from pipes_list ")
                gridrst = grid.OpenRecordset()
                gridrst.MoveLast() : gridrst.MoveFirst()
                For i = 1 To gridrst.RecordCount
                    pipeId = gridrst.Fields("pipes_id").Value
                    ' pipeId is read from the database as an integer, so the concatenated SQL
                    ' holds a plain numeric filter.
                    res = pipesdb.CreateQueryDef("", "select * FROM manholes WHERE pipes_id=" & pipeId & " ORDER BY manholes_st ASC")
                    resrst = res.OpenRecordset()
                    If resrst.RecordCount Then
                        resrst.MoveLast() : resrst.MoveFirst()

                        For j = 1 To resrst.RecordCount
                            manholeName = Trim(resrst.Fields("manholes_name").Value)
                            Dim manholeToUpdateInList As GlobalStructures.ManholesBlocks = manholesBlocksList.Find(Function(x) x.Name & "+" = Trim(manholeName))
                            If Not IsNothing(manholeToUpdateInList.Name) Then
                                resrst.Edit()
                                resrst.Fields("manholes_x").Value = manholeToUpdateInList.X.ToString()
                                resrst.Fields("manholes_y").Value = manholeToUpdateInList.Y.ToString()
                                resrst.Update(1, False)
                            End If
                            resrst.MoveNext()
                        Next

                    End If
                    resrst.Close() : resrst = Nothing
                    res.Close() : res = Nothing
                    gridrst.MoveNext()
                Next
                gridrst.Close() : gridrst = Nothing
                grid.Close() : grid = Nothing
            End If
            ' Sets the flag for the Designpointsnames layer in cil; this runs in both branches.
            cil(LayersName("Designpointsnames")) = True
            Exit Sub
        Catch ex As Exception
            If Not resrst Is Nothing Then resrst.Close() : resrst = Nothing
            If Not res Is Nothing Then res.Close() : res = Nothing
            If Not gridrst Is Nothing Then gridrst.Close() : gridrst = Nothing
            If Not grid Is Nothing Then grid.Close() : grid = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Acts only for pipe type 2. With the water supply prefix option on and prefix state 1, the
    ''' Pipes_horizontal form's prefix box is disabled; with the option off, it is enabled. In every
    ''' type 2 case, this form's box then shows the prefix stored for pipesname.
    ''' </summary>
    Public Sub SetWSPrefixTextToForm()
        Dim Params As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(Params)
        If CurrentPipeType = 2 Then
            If Params.PipesLayoutUsePrefixWaterSupply = True Then
                If Params.PipesLayoutPrefixState = 1 Then
                    Pipes_horizontal.txtPtrefix.Enabled = False
                End If
            Else
                Pipes_horizontal.txtPtrefix.Enabled = True
            End If
            txtPtrefix.Text = PipelinesDB.PipeNamePrefix(pipesname)
        End If
    End Sub
    ''' <summary>
    ''' Stores the edited text as the prefix of the current pipe, the reverse of the last step of
    ''' SetWSPrefixTextToForm.
    ''' </summary>
    Private Sub txtPtrefix_Leave(sender As Object, e As EventArgs)
        PipelinesDB.PipeNamePrefix(pipesname) = txtPtrefix.Text
    End Sub

#End Region
End Class
