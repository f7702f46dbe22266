Option Strict Off
Option Explicit On
Friend Class PipesSectionsManholesSizes
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the shape whose sizes are loaded in listsize. It is empty until the first selection.
    ''' Combo1_SelectedIndexChanged uses it to save the previous shape's grid, and
    ''' UpdateManholesSizes uses it to choose between sizes_round and any other shape, which goes to
    ''' sizes_square.
    ''' </summary>
    Dim shape As String
    ''' <summary>
    ''' A value of 3 switches the form to the type grid (type, length, width); every other value
    ''' uses the depth/size grid. It is set once in pipes_sizes_Load.
    ''' </summary>
    Dim PipeType As Short

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        ' The skin is applied again each time the form becomes visible, not only on load.
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)

    End Sub

    ''' <summary>
    ''' Nothing is written to the database here; the emptied grid only replaces stored rows when
    ''' UpdateManholesSizes runs.
    ''' </summary>
    Private Sub Clearallbutton_Click()


        On Error GoTo bye
        Dim GenParam As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(GenParam)
        If PipeType = 3 Then
            Dim i As Object
            ' Removing index 2 repeatedly works because each removal shifts the next row down to
            ' index 2. For example, Rows = 5 gives three removals, leaving rows 0 and 1, and row 1
            ' is then blanked.
            For i = 2 To typelist.Rows - 1
                typelist.RemoveItem(2)
            Next i
            typelist.set_TextMatrix(1, 0, "")
            typelist.set_TextMatrix(1, 1, "")
            typelist.set_TextMatrix(1, 2, "")

        Else
            Dim i As Object
            For i = 2 To listsize.Rows - 1
                listsize.RemoveItem(2)
            Next i
            listsize.set_TextMatrix(1, 0, "")
            listsize.set_TextMatrix(1, 1, "")

        End If
bye:
    End Sub

    ''' <summary>
    ''' The grid is rebuilt from the database on each selection change. In size mode, the grid for
    ''' the old shape is saved first, and only then is shape updated, because UpdateManholesSizes
    ''' picks its table from shape.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        On Error GoTo bye
        Dim GenParam As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(GenParam)
        If PipeType = 3 Then
            Dim i As Object
            For i = 2 To typelist.Rows - 1
                typelist.RemoveItem(2)
            Next i
            typelist.set_TextMatrix(1, 0, "")
            typelist.set_TextMatrix(1, 1, "")
            typelist.set_TextMatrix(1, 2, "")

            Dim db As Object
            Dim lekro As Object
            db = pipesdb.CreateQueryDef("", "select * from type_list order by type asc")
            lekro = db.OpenRecordset()
            Dim szlen As Short
            ' MoveLast is needed so RecordCount reports the full row count. If the table is empty,
            ' szlen stays 0 and the grid stays blank.
            If lekro.RecordCount > 0 Then
                lekro.MoveLast()
                szlen = lekro.RecordCount
                lekro.MoveFirst()
            End If
            If szlen > 0 Then
                For i = 1 To szlen
                    ' The grid grows only when it has fewer data rows than the record index, so
                    ' existing rows are reused before new ones are added.
                    If typelist.Rows - 1 < i Then typelist.AddItem("", 0)
                    ' A record with any empty field still uses up its grid row, which is left as
                    ' it was, so rows stay aligned with record positions.
                    If ((lekro("type") & "" <> "") And (lekro("length") & "" <> "") And lekro("width") & "" <> "") Then
                        typelist.set_TextMatrix(i, 0, lekro("type"))
                        typelist.set_TextMatrix(i, 1, lekro("length"))
                        typelist.set_TextMatrix(i, 2, lekro("width"))
                    End If
                    lekro.MoveNext()
                Next i
                ' An extra blank row is added after the data so the user has a place to type a new
                ' entry.
                typelist.AddItem("", 0)
            End If
            lekro.Close()
            db.Close()

        Else
            ' This saves the grid of the previously shown shape before it is replaced; on the
            ' first selection shape is empty, so nothing is saved.
            If shape <> "" Then UpdateManholesSizes()
            Dim i As Object
            For i = 2 To listsize.Rows - 1
                listsize.RemoveItem(2)
            Next i
            listsize.set_TextMatrix(1, 0, "")
            listsize.set_TextMatrix(1, 1, "")
            shape = Combo1.Text
            Dim dep() As Single
            Dim size() As String
            Dim szlen As Short
            ' Getdatsize fills dep and size, which are read here from index 1 to szlen to match
            ' grid rows 1 to szlen.
            Call Getdatsize(pipesdb, shape, dep, size, szlen)
            If szlen > 0 Then
                For i = 1 To szlen
                    If listsize.Rows - 1 < i Then listsize.AddItem("", 0)
                    listsize.set_TextMatrix(i, 0, dep(i))
                    listsize.set_TextMatrix(i, 1, size(i))
                Next i
                listsize.AddItem("", 0)
            End If
        End If
        Exit Sub
bye:
    End Sub

    Private Sub commanddelete_Click()
        On Error GoTo bye
        Dim GenParam As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(GenParam)
        ' When only one data row remains (Rows = 2), it is blanked instead of removed, so the grid
        ' always keeps one editable row after row 0.
        If PipeType = 3 Then
            If typelist.Rows > 2 Then
                typelist.RemoveItem(typelist.row)
            Else
                typelist.set_TextMatrix(1, 0, "")
                typelist.set_TextMatrix(1, 1, "")
                typelist.set_TextMatrix(1, 2, "")
            End If

        Else
            If listsize.Rows > 2 Then
                listsize.RemoveItem(listsize.row)
            Else
                listsize.set_TextMatrix(1, 0, "")
                listsize.set_TextMatrix(1, 1, "")
            End If

        End If
        Exit Sub
bye:
    End Sub



    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub


    Private Sub pipes_sizes_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo bye
        Dim GenParam As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(GenParam)
        ToolSize.AutoSize = False
        ToolSize.ImageScalingSize = GlobalParams.imageScalingSize
        ToolSize.AutoSize = True
        ToolSize.Renderer = New ToolStripOverride
        Fill_Sizes(pipesdb)
        ' The pipeline chosen on PipesSectionsAcad_frm is looked up by name, and single quotes are
        ' doubled so the name fits inside the SQL literal.
        Dim pipes_vsaUC As DAO.Recordset = pipesdb.OpenRecordset("select * from pipes_list where pipes_name ='" & Replace(CStr(PipesSectionsAcad_frm.cmbPipelineName.SelectedItem), "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)

        ' When the pipeline is not found or its pipes_type is null, the default from the general
        ' parameters is used.
        If pipes_vsaUC.RecordCount > 0 Then
            If Not IsDBNull(pipes_vsaUC.Fields("pipes_type").Value) Then
                PipeType = pipes_vsaUC.Fields("pipes_type").Value
            Else
                PipeType = GenParam.Piptype
            End If
        Else
            PipeType = GenParam.Piptype
        End If
        pipes_vsaUC.Close()
        pipes_vsaUC = Nothing
        ' Setting SelectedIndex raises Combo1_SelectedIndexChanged, and that handler loads the
        ' grid. For type 3 the combo is hidden but index 0 is still set for this reason.
        If PipeType = 0 Then
            Combo1.SelectedIndex = 0
            typelist.Visible = False
        ElseIf PipeType = 1 Then
            Combo1.SelectedIndex = 1
            typelist.Visible = False
        ElseIf PipeType = 3 Then
            Combo1.SelectedIndex = 0
            listsize.Visible = False
            Combo1.Visible = False
            Label2.Visible = False
            ' With the size grid and combo hidden, the type grid moves up to take their place, and
            ' the toolbar tooltips are relabelled for types.
            typelist.Top = 15
            ToolSize.Items(0).ToolTipText = "Delete one Type"
            ToolSize.Items(1).ToolTipText = "Clear all Types"
        End If
        Exit Sub

bye:
    End Sub


    Private Sub pipes_sizes_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error GoTo bye
        ' Clearing shape means a later selection change starts with no previous shape to save.
        shape = ""

bye:
    End Sub

    Private Sub listsize_KeyPressEvent(ByVal sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listsize.KeyPressEvent
        On Error GoTo bye
        ' Enter (13) in column 1 moves to column 0 of the next row, except on the last row. In
        ' column 0, Enter on the second-to-last row adds a row and moves down; otherwise a row is
        ' inserted at the current position.
        Select Case e.KeyAscii
            Case 13
                If listsize.col = 1 Then
                    If listsize.row < listsize.Rows - 1 Then
                        listsize.row = listsize.row + 1
                        listsize.col = 0
                    End If
                Else
                    If listsize.row = listsize.Rows - 2 Then
                        listsize.AddItem("", 0)
                        listsize.row = listsize.row + 1
                    Else
                        listsize.AddItem("", listsize.row)
                    End If

                End If
        End Select
        Exit Sub

bye:
    End Sub

    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        ' The grid is saved before closing; closing through Exitbutton skips this, so edits are
        ' lost.
        UpdateManholesSizes()
        Me.Close()
    End Sub

    ''' <summary>
    ''' The target table is replaced in full: every stored row is deleted, then the valid grid rows
    ''' are inserted. A type row needs a non-empty type plus numeric length and width. A size row
    ''' needs a numeric depth and a non-empty size; rows failing these checks are dropped.
    ''' </summary>
    Public Sub UpdateManholesSizes()
        Dim GenParam As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(GenParam)
        If PipeType = 3 Then
            pipesdb.Execute("Delete * from type_list")
        ElseIf shape = "Round" Then
            pipesdb.Execute("Delete * from sizes_round")
        Else
            pipesdb.Execute("Delete * from sizes_square")
        End If
        Dim db As Object
        Dim lekro As Object
        If PipeType = 3 Then
            db = pipesdb.CreateQueryDef("", "select * from type_list order by type asc")
            lekro = db.OpenRecordset()
            Dim i As Object
            For i = 1 To typelist.Rows - 1
                If (typelist.get_TextMatrix(i, 0) <> "") And IsNumeric(typelist.get_TextMatrix(i, 1)) And IsNumeric(typelist.get_TextMatrix(i, 2)) Then
                    lekro.AddNew()
                    ' Type and size text are trimmed before storing. Length and width are stored
                    ' as Double, while depth is stored as Single.
                    lekro("type") = Trim(typelist.get_TextMatrix(i, 0))
                    lekro("length") = CDbl(typelist.get_TextMatrix(i, 1))
                    lekro("width") = CDbl(typelist.get_TextMatrix(i, 2))
                    lekro.update()
                End If
            Next i
        Else
            If shape = "Round" Then
                db = pipesdb.CreateQueryDef("", "select * from sizes_round order by depth asc")
            Else
                db = pipesdb.CreateQueryDef("", "select * from sizes_square order by depth asc")
            End If
            lekro = db.OpenRecordset()
            Dim i As Object
            For i = 1 To listsize.Rows - 1
                If (listsize.get_TextMatrix(i, 0) <> "") And IsNumeric(listsize.get_TextMatrix(i, 0)) And listsize.get_TextMatrix(i, 1) <> "" Then
                    lekro.AddNew()
                    lekro("depth") = CSng(listsize.get_TextMatrix(i, 0))
                    lekro("size") = Trim(listsize.get_TextMatrix(i, 1))
                    lekro.update()
                End If
            Next i
        End If
        lekro.Close()
        db.Close()
    End Sub

    ''' <summary>
    ''' Toolbar buttons are dispatched by item name, and each of the two handlers works on whichever
    ''' grid PipeType selects.
    ''' </summary>
    Private Sub ToolSize_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolSize.ItemClicked
        Select Case e.ClickedItem.Name
            Case "Deleteb"
                commanddelete_Click()
            Case "Eraseb"
                Clearallbutton_Click()
        End Select
    End Sub
End Class
