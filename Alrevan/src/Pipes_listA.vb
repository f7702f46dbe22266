' This form edits the list of pipelines (name, type, profile) and the diameter unit used for each
' pipe type. On Load it opens the pipes database and fills both grids from it. Deleting rows in
' the grid does not touch the database straight away: the rows are queued in
' delpipes/numofdelpipes, or the deleteall flag is set. The report button applies those queued
' deletions, then writes every named grid row back into pipes_list in pipes_id order and closes
' the form. Hidden columns 2 and 4 of listpipes mark rows whose type combo or Drainage profile
' combo is already set up, so the click, key and combo handlers set each row up only once.
Option Strict Off
Option Explicit On

Friend Class Pipes_listA
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Type names at indexes 0 to 3, in the same order as the integer pipes_type values that
    ''' reportbutton_Click writes: Sewage 0, Drainage 1, Water Supply 2, Cables 3.
    ''' </summary>
    Private type_pipes(3) As String
    ''' <summary>
    ''' Pipelines removed from the grid but not yet from the database. The array is used from index
    ''' 1, because commanddelete_Click increments numofdelpipes before it ReDims, so element 0 is
    ''' never filled. Only Name and type are set, and type holds the grid's type text.
    ''' </summary>
    Private delpipes() As LandXml.PipeLine
    ''' <summary>
    ''' Number of queued entries in delpipes, which is also the highest index in use.
    ''' </summary>
    Private numofdelpipes As Short
    ''' <summary>
    ''' Set by Clearallbutton_Click; when True, reportbutton_Click empties every pipeline table
    ''' before it saves the grid.
    ''' </summary>
    Dim deleteall As Boolean

    ''' <summary>
    ''' Empties each pipeline-related table, then zeroes the manhole and pipe counters, both in
    ''' MNcount and in the stored parameters. An error clears itself and skips every step after it,
    ''' so the tables listed after the failing one keep their rows.
    ''' </summary>
    Private Sub deleteallpipelines()
        Dim parameters As GeneralParameters.Parameters
        On Error GoTo err_

        Call pipesdb.Execute("Delete * from pipes_list " & "")
        Call pipesdb.Execute("Delete * from  manholes")
        Call pipesdb.Execute("Delete * from crossings " & "")
        Call pipesdb.Execute("Delete * from existing_ground")
        Call pipesdb.Execute("Delete * from designed_ground")
        Call pipesdb.Execute("delete * from design")
        Call pipesdb.Execute("Delete * from  cables ")
        Call pipesdb.Execute("Delete * from  cables_center ")
        ' The parameters are read before the counters are changed and then written back, so the
        ' other stored settings keep their values.
        generalParam.readparameters(parameters)
        MNcount = 0
        parameters.MNcount = 0
        parameters.Pipescounter = 0
        generalParam.writeparameters(parameters)

        Exit Sub
err_:
        Err.Clear()
        Exit Sub
    End Sub
    ''' <summary>
    ''' Handles queued pipelines 1 to num one at a time. It finds each pipes_list row by name,
    ''' deletes the rows that share its pipes_id from the manhole, crossing, ground and design
    ''' tables, and then deletes the pipes_list row itself. Any error ends the whole pass silently.
    ''' </summary>
    Private Sub deletepipesfromdb(ByRef delpipes() As LandXml.PipeLine, ByRef num As Short)
        Dim RS As Object
        Dim Rs1 As DAO.Recordset
        Dim i, ind As Short
        Dim j As Object
        Dim k As Object
        Dim [type] As String
        Dim qdf As Object


        On Error GoTo err_

        If num < 1 Then Exit Sub

        For i = 1 To num

            ' Single quotes are doubled so the name fits inside the SQL literal. A name with no
            ' row in the table jumps straight to the next pipeline.
            Rs1 = pipesdb.OpenRecordset("select * from pipes_list where pipes_name ='" & Replace(delpipes(i).Name, "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
            If Rs1.EOF Then GoTo nextpipe
            ind = Rs1.Fields("pipes_id").Value
            [type] = delpipes(i).type
            Call pipesdb.Execute("Delete * from  manholes where pipes_id = " & CStr(ind) & "")
            Call pipesdb.Execute("Delete * from crossings where pipes_id = " & CStr(ind) & "")
            Call pipesdb.Execute("Delete * from existing_ground where pipes_id = " & CStr(ind) & "")
            Call pipesdb.Execute("Delete * from designed_ground where pipes_id = " & CStr(ind) & "")
            Call pipesdb.Execute("delete * from design where pipes_id = " & CStr(ind) & "")

            Rs1.Delete()
            ' The renumbering below runs only when the queued grid text is exactly "Cables".
            If [type] = "Cables" Then
                k = ind
                Call pipesdb.Execute("Delete * from  cables where pipes_id = " & CStr(ind) & "")
                Call pipesdb.Execute("Delete * from  cables_center where pipes_id = " & CStr(ind) & "")
                ' Closes the gap left by the deleted id. Starting at k = ind, each pass moves the
                ' cables rows with pipes_id k+1 down to k, and the loop stops at the first id that
                ' has no rows. For example, deleting id 3 moves id 4 to 3 and id 5 to 4, then
                ' stops if id 6 is empty.
                Do
                    qdf = pipesdb.CreateQueryDef("", "select * FROM cables WHERE pipes_id=" & k + 1)
                    RS = qdf.OpenRecordset
                    If RS.RecordCount <> 0 Then
                        ' DAO's RecordCount is complete only after moving to the last record, so
                        ' the cursor goes there and back before the count is used.
                        RS.MoveLast()
                        RS.MoveFirst()
                        For j = 1 To RS.RecordCount
                            RS.edit()
                            RS.Fields("pipes_id").Value = RS.Fields("pipes_id").Value - 1
                            ' A label that does not end in "+" keeps everything after its first
                            ' character and gets the new id in front: with k=3, "4.2" becomes
                            ' "3.2". A label ending in "+" is rebuilt from k and the row's 1-based
                            ' position, so the second row becomes "3.2".
                            If Strings.Right(RS.Fields("manholes").Value, 1) <> "+" Then
                                RS.Fields("manholes").Value = Trim(Str(k)) & Mid(RS.Fields("manholes").Value, 2, Len(RS.Fields("manholes").Value))
                            Else
                                RS.Fields("manholes").Value = Trim(Str(k)) & "." & Trim(Str(j))
                            End If
                            RS.update()
                            RS.MoveNext()
                        Next j
                    Else
                        Exit Do
                    End If
                    k = k + 1
                Loop

                k = ind

                ' Same id shift for cables_center; these rows carry no labels to rewrite.
                Do
                    qdf = pipesdb.CreateQueryDef("", "select * FROM cables_center WHERE pipes_id=" & k + 1)
                    RS = qdf.OpenRecordset
                    If RS.RecordCount <> 0 Then
                        RS.MoveLast()
                        RS.MoveFirst()
                        For j = 0 To RS.RecordCount - 1
                            RS.edit()
                            RS.Fields("pipes_id").Value = RS.Fields("pipes_id").Value - 1
                            RS.update()
                            RS.MoveNext()
                        Next j
                    Else
                        Exit Do
                    End If
                    k = k + 1
                Loop

                k = ind
                ' Finally shifts the pipes_list rows with higher ids down by one, so the ids of
                ' the remaining pipelines close up around the deleted one.
                Do
                    qdf = pipesdb.CreateQueryDef("", "select * FROM pipes_list WHERE pipes_id=" & k + 1)
                    RS = qdf.OpenRecordset
                    If RS.RecordCount <> 0 Then
                        RS.MoveLast()
                        RS.MoveFirst()
                        For j = 0 To RS.RecordCount - 1
                            RS.edit()
                            RS.Fields("pipes_id").Value = RS.Fields("pipes_id").Value - 1
                            RS.update()
                            RS.MoveNext()
                        Next j
                    Else
                        Exit Do
                    End If
                    k = k + 1
                Loop
            End If
nextpipe:
        Next i
        Exit Sub
err_:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' After confirmation, removes every grid row except header row 0 and row 1, then blanks row 1.
    ''' The database changes only later, through the deleteall flag read by reportbutton_Click.
    ''' </summary>
    Private Sub Clearallbutton_Click()
        Dim i As Short
        Dim mynote As Object
        Dim parameters As GeneralParameters.Parameters
        On Error GoTo err_
        generalParam.readparameters(parameters)
        If listpipes.Rows = 1 Then Exit Sub
        mynote = MsgBox(convertstring("About to delete all pipelines and their manholes!", parameters.lang), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question)
        ' MsgBox returns 2 for Cancel.
        If mynote = 2 Then Exit Sub
        ' Row 2 is removed each time because the rows below shift up. The loop bound is fixed on
        ' entry, so exactly Rows-2 rows go.
        For i = 2 To listpipes.Rows - 1
            Call listpipes.RemoveItem(2)
        Next i
        listpipes.TextMatrix(1, 0) = ""
        listpipes.TextMatrix(1, 1) = ""
        listpipes.TextMatrix(1, 2) = ""
        listpipes.TextMatrix(1, 3) = ""
        listpipes.TextMatrix(1, 4) = ""
        listpipes.TextMatrix(1, 5) = ""
        deleteall = True
        Exit Sub
err_:
        Err.Clear()
    End Sub

    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles Combo1.SelectedIndexChanged
        ' Index 3 is the position Load uses for Cables; it forces Combo2 to index 2, which Load
        ' uses for Inches.
        If Combo1.SelectedIndex = 3 Then
            Combo2.SelectedIndex = 2
        End If
    End Sub

    ''' <summary>
    ''' If the current cell is empty, the row is only dropped from the grid, or just blanked when it
    ''' is the only data row. Otherwise the user confirms, the row is removed, and its name and type
    ''' text are queued for deletion from the database when the report button is used.
    ''' </summary>
    Private Sub commanddelete_Click()
        Dim i As Object
        Dim no_ As String
        Dim mynote As Short
        Dim parameters As GeneralParameters.Parameters
        If listpipes.Rows = 1 Then Exit Sub
        On Error GoTo err_
        generalParam.readparameters(parameters)
        If listpipes.row = 0 Then Exit Sub
        ' listpipes.Text is the current cell. Row 0 is the header and is never deleted.
        If listpipes.Text = "" And listpipes.row <= listpipes.Rows - 1 And listpipes.row > 0 Then ' Don't delet the first raw
            If listpipes.Rows > 2 Then
                listpipes.RemoveItem(listpipes.row) 'delete the row
            Else 'if rows=2 delete data only
                listpipes.TextMatrix(listpipes.row, 0) = ""
                listpipes.TextMatrix(listpipes.row, 1) = ""
                listpipes.TextMatrix(listpipes.row, 2) = ""
                listpipes.TextMatrix(listpipes.row, 3) = ""
                listpipes.TextMatrix(listpipes.row, 4) = ""
            End If
        Else
            i = listpipes.TextMatrix(listpipes.row, 0)
            no_ = listpipes.TextMatrix(listpipes.row, 1)
            mynote = MsgBox(convertstring("About to delete the pipeline:", parameters.lang) & " " + i + " " + convertstring("and it's manholes!", parameters.lang), MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question)
            If mynote = 2 Then Exit Sub
            Call listpipes.RemoveItem(listpipes.row)
            numofdelpipes = numofdelpipes + 1
            ' Preserve keeps the entries already queued; the new slot is at index numofdelpipes.
            ReDim Preserve delpipes(numofdelpipes)
            delpipes(numofdelpipes).Name = i
            delpipes(numofdelpipes).type = no_
            ' When only one blank row is left, the grid is reset to a header plus one row, and
            ' FormatString restores the column captions.
            If listpipes.Rows = 2 AndAlso listpipes.TextMatrix(1, 0) = "" Then
                listpipes.Clear()
                listpipes.Rows = 2
                listpipes.FormatString = "<Name         |<Type           ||<Profile     ||"
            Else
                ' Marks the last row's type combo as set up.
                listpipes.TextMatrix(listpipes.Rows - 1, 2) = 1
            End If
        End If
        Exit Sub
err_:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Appends a row, turns on its type combo in column 1, marks column 2 so the click and key
    ''' handlers skip that setup, and reloads the four type names into the column 1 list.
    ''' </summary>
    Private Sub commandnew2_Click()
        Dim cont As Integer
        Dim my_list2 As List(Of String) = New List(Of String)

        listpipes.AddItem("", 0)
        listpipes.SetComboList(1, listpipes.Rows - 1, True)
        listpipes.TextMatrix(listpipes.Rows - 1, 2) = 1

        my_list2.Clear()
        For cont = 0 To 3
            my_list2.Add(type_pipes(cont))
        Next cont
        listpipes.ComboAddItem(1, my_list2)
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles Exitbutton.Click
        ' The database opened in Load is closed by the FormClosed handler that runs during
        ' Me.Close.
        Close_Pane()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens and checks the database, builds DiamGrid with one row per pipe type and its unit,
    ''' loads listpipes from pipes_list in pipes_id order, and sets Combo1 and Combo2 from the first
    ''' pipes_types record. Any error silently skips all remaining load steps.
    ''' </summary>
    Private Sub Pipes_listA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles MyBase.Load
        Dim parameters As GeneralParameters.Parameters


        Dim i As Short
        Dim RS As DAO.Recordset
        Dim qdf As DAO.QueryDef
        Dim cont As Short
        Dim [type] As String
        Dim rs1 As DAO.Recordset
        Dim width As Short
        Dim diam_units(3) As String
        Dim my_list2 As List(Of String) = New List(Of String)

        On Error GoTo err_

        type_pipes(0) = "Sewage"
        type_pipes(1) = "Drainage"
        type_pipes(2) = "Water Supply"
        type_pipes(3) = "Cables"

        OpenpipesDB(pipesdb)
        Check_pipesDB(pipesdb)
        generalParam.readparameters(parameters)
        GetDiamUnits(diam_units)

        ToolPipes_list.AutoSize = False

        ToolPipes_list.ImageScalingSize = imageScalingSize

        ToolPipes_list.AutoSize = True

        ToolPipes_list.Renderer = New ToolStripOverride

        DiamGrid.InitComboList(1, 4)

        my_list2.Clear()
        my_list2.Add("Mm")
        my_list2.Add("Cm")
        my_list2.Add("Inches")
        DiamGrid.ComboAddItem(1, my_list2)


        ' DiamGrid rows 1 to 4 hold type_pipes(0) to type_pipes(3); reportbutton_Click reads the
        ' units back from the same rows. Rows is then fixed at 5, a header plus four.
        For cont = 1 To 4
            DiamGrid.AddItem("", 0)
            DiamGrid.TextMatrix(cont, 0) = type_pipes(cont - 1)
            DiamGrid.TextMatrix(cont, 1) = diam_units(cont - 1)
            DiamGrid.SetComboList(1, cont, True)
        Next cont

        DiamGrid.Rows = 5


        qdf = pipesdb.CreateQueryDef("", "select *  from pipes_list order by pipes_id")
        RS = qdf.OpenRecordset
        rs1 = pipesdb.OpenRecordset("pipes_types", DAO.RecordsetTypeEnum.dbOpenTable)

        ' Columns 2, 4 and 5 are zero-width, so they can hold row markers without being visible.
        listpipes.ColWidth(2) = 0
        listpipes.ColWidth(4) = 0
        listpipes.ColWidth(5) = 0
        ' Converts the grid's pixel width to twips at 1440 per inch. At 96 dpi, 300 pixels gives
        ' 4500 twips, which splits into DiamGrid columns of 2700 and 1800.
        width = DiamGrid.Width / DiamGrid.DeviceDpi * 1440
        DiamGrid.ColWidth(0) = width * 0.6
        DiamGrid.ColWidth(1) = width * 0.4
        listpipes.ColWidth(0) = width * 0.4
        listpipes.ColWidth(1) = width * 0.35
        listpipes.ColWidth(3) = width * 0.25

        RS.MoveLast()
        RS.MoveFirst()
        listpipes.InitComboList(listpipes.Cols, RS.RecordCount)


        my_list2.Clear()
        For cont = 0 To 3
            my_list2.Add(type_pipes(cont))
        Next cont
        listpipes.ComboAddItem(1, my_list2)


        ' For each record, row i gets its name, its type and its profile. A null type falls back
        ' to parameters.Piptype as the index, and a null profile becomes "Round". Column 2 marks
        ' the type combo as set up, and Drainage rows also get the profile list with column 4
        ' marked.
        Do While Not RS.EOF
            i = i + 1
            listpipes.AddItem("", 0)

            listpipes.TextMatrix(i, 0) = RS.Fields("pipes_name").Value

            If Not IsDBNull(RS.Fields("pipes_type").Value) Then
                ' The stored integer is used directly as an index into type_pipes.
                listpipes.TextMatrix(i, 1) = type_pipes(RS.Fields("pipes_type").Value)
            Else
                listpipes.TextMatrix(i, 1) = type_pipes(parameters.Piptype)
            End If

            If Not IsDBNull(RS.Fields("pipes_profile").Value) Then
                listpipes.TextMatrix(i, 3) = RS.Fields("pipes_profile").Value
            Else
                listpipes.TextMatrix(i, 3) = "Round"
            End If
            listpipes.SetComboList(1, i, True)

            listpipes.TextMatrix(i, 2) = 1

            If listpipes.TextMatrix(i, 1) = "Drainage" Then

                my_list2.Clear()
                my_list2.Add("Round")
                my_list2.Add("Rect.")
                listpipes.ComboAddItem(3, my_list2)

                listpipes.TextMatrix(i, 4) = 1
            End If
            RS.MoveNext()
        Loop
        ' Maps the stored default type to Combo1: Drainage 0, Sewage 1, Cables 3, anything else 2.
        ' This order differs from the type_pipes indexes.
        rs1.MoveFirst()
        [type] = Trim(rs1.Fields("pipes_type").Value)

        If [type] = "Drainage" Then
            Combo1.SelectedIndex = 0
        ElseIf [type] = "Sewage" Then
            Combo1.SelectedIndex = 1
        ElseIf [type] = "Cables" Then
            Combo1.SelectedIndex = 3
        Else
            Combo1.SelectedIndex = 2
        End If


        Dim mid_ As Object
        mid_ = Trim(rs1.Fields("midot").Value)
        ' Units map to Mm 0, Cm 1, Inches 2; any other value selects Cm.
        If mid_ = "Mm" Then
            Combo2.SelectedIndex = 0
        ElseIf mid_ = "Cm" Then
            Combo2.SelectedIndex = 1
        ElseIf mid_ = "Inches" Then
            Combo2.SelectedIndex = 2
        Else
            Combo2.SelectedIndex = 1
        End If
        ' With exactly one data row, blank cells get the defaults "1", "Sewage" and "Round". Row
        ' i, the last row loaded, has its type combo set up, and a blank row is appended below it.
        If listpipes.Rows = 2 Then
            If listpipes.TextMatrix(1, 0) = "" Then
                listpipes.TextMatrix(1, 0) = "1"
            End If
            If listpipes.TextMatrix(1, 1) = "" Then
                listpipes.TextMatrix(1, 1) = "Sewage"
            End If
            If listpipes.TextMatrix(1, 3) = "" Then
                listpipes.TextMatrix(1, 3) = "Round"
            End If

            listpipes.SetComboList(1, i, True)
            listpipes.TextMatrix(i, 2) = 1

            my_list2.Clear()
            For cont = 0 To 3
                my_list2.Add(type_pipes(cont))
            Next cont
            listpipes.ComboAddItem(1, my_list2)

            listpipes.AddItem("", 0)

        End If

        Exit Sub
err_:
        Err.Clear()

    End Sub
    ''' <summary>
    ''' Closes the database that Load opened.
    ''' </summary>
    Private Sub Pipes_listA_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Closepipesdb(pipesdb)

    End Sub

    ''' <summary>
    ''' A click in column 1 sets up the row's type combo once, guarded by the column 2 marker. A
    ''' click in column 3 enables the Round/Rect. list only for Drainage rows; every other row has
    ''' the list disabled and its profile forced to Round.
    ''' </summary>
    Public Sub listpipes_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listpipes.ClickEvent
        Dim my_list2 As List(Of String) = New List(Of String)
        Dim cont As Short
        On Error GoTo err_


        If listpipes.col = 1 Then
            If listpipes.TextMatrix(listpipes.row, 2) = "" Then
                listpipes.SetComboList(1, listpipes.row, True)
                listpipes.TextMatrix(listpipes.row, 2) = 1
                my_list2.Clear()
                For cont = 0 To 3
                    my_list2.Add(type_pipes(cont))
                Next cont
                listpipes.ComboAddItem(1, my_list2)
            End If
        ElseIf listpipes.col = 3 Then

            If listpipes.TextMatrix(listpipes.row, 1) = "Drainage" Then
                listpipes.SetComboList(3, listpipes.row, True)

                my_list2.Clear()
                my_list2.Add("Round")
                my_list2.Add("Rect.")
                listpipes.ComboAddItem(3, my_list2)

                my_list2.Clear()
                For cont = 0 To 3
                    my_list2.Add(type_pipes(cont))
                Next
                listpipes.ComboAddItem(1, my_list2)

                listpipes.TextMatrix(listpipes.row, 4) = 1

            ElseIf listpipes.TextMatrix(listpipes.row, 1) <> "Drainage" Then
                listpipes.SetComboList(3, listpipes.row, False)
                listpipes.TextMatrix(listpipes.row, 3) = "Round"

            End If
        End If

        Exit Sub
err_:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Gives keyboard entry the same one-time type combo setup that a click gets.
    ''' </summary>
    Private Sub listpipes_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles listpipes.KeyDownEvent
        Dim cont As Short
        Dim my_list2 As List(Of String) = New List(Of String)
        If listpipes.TextMatrix(listpipes.row, 2) = "" Then
            listpipes.SetComboList(1, listpipes.row, True)
            listpipes.TextMatrix(listpipes.row, 2) = 1
            my_list2.Clear()
            For cont = 0 To 3
                my_list2.Add(type_pipes(cont))
            Next cont

            listpipes.ComboAddItem(1, my_list2)

        End If

    End Sub

    ''' <summary>
    ''' Counts the rows whose non-blank name equals FindText. The row being edited counts itself, so
    ''' n of 2 or more means another row already has that name. After an error the function returns
    ''' False, because FindPipeline is never assigned.
    ''' </summary>
    Private Function FindPipeline(ByRef FindText As String) As Boolean
        On Error GoTo err_
        Dim i, r, n As Short
        n = 0
        r = listpipes.Rows - 1

        If r > 0 Then
            For i = 1 To r
                If listpipes.TextMatrix(i, 0) = FindText And listpipes.TextMatrix(i, 0) <> "" And FindText <> "" Then
                    n = n + 1
                End If
            Next i
        End If

        If n >= 2 Then
            MsgBox("Pipeline's name already exists." & vbCrLf & "Please, enter a different name.", MsgBoxStyle.OkOnly, AppVerName)
            Return True
        Else
            Return False
        End If
err_:
        Err.Clear()
        Return FindPipeline
    End Function

    ''' <summary>
    ''' Enter moves to the next row, or appends a row when on the last one. Any other key typed on
    ''' the last row also appends a row, so editing the last row keeps a blank row below it.
    ''' </summary>
    Private Sub listpipes_KeyPressEvent(ByVal sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listpipes.KeyPressEvent
        Dim my_key As Short
        my_key = e.KeyAscii

        If my_key = System.Windows.Forms.Keys.Enter Then
            If listpipes.row < listpipes.Rows - 1 Then
                listpipes.row = listpipes.row + 1
                Exit Sub
            ElseIf listpipes.row = listpipes.Rows - 1 Then
                listpipes.AddItem("", 0)
                Exit Sub
            End If
        End If
        If listpipes.row = listpipes.Rows - 1 Then
            listpipes.AddItem("", 0)
        End If
    End Sub
    ''' <summary>
    ''' When the user leaves a name cell that duplicates another row's name, that cell is blanked.
    ''' </summary>
    Private Sub listpipes_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles listpipes.LeaveCell
        On Error GoTo err_

        If listpipes.col <> 0 Then Exit Sub

        If FindPipeline(listpipes.TextMatrix(listpipes.row, 0)) = True Then
            listpipes.TextMatrix(listpipes.row, 0) = ""
        End If

        Exit Sub
err_:
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Applies the queued deletions, checks that every named row has a type, saves the diameter
    ''' units, then overwrites pipes_list records in pipes_id order with the grid rows, adding
    ''' records when the grid has more rows than the table. Finally it closes the form.
    ''' </summary>
    Private Sub reportbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles reportbutton.Click


        Dim m As Integer
        Dim i As Short
        Dim j As Integer
        Dim k As Integer
        Dim z As Short
        Dim RS As DAO.Recordset
        Dim pipes_type(3) As String
        Dim qdf As Object
        Dim diam_units(3) As String
        Dim parameters As GeneralParameters.Parameters

        On Error GoTo err_
        generalParam.readparameters(parameters)
        If deleteall = True Then
            deleteallpipelines()
        End If
        If numofdelpipes > 0 Then
            deletepipesfromdb(delpipes, numofdelpipes)
        End If

        ' This check runs after the deletions above have already been written to the database, so
        ' a missing type stops the save with those deletions kept.
        For i = 1 To listpipes.Rows - 1
            If listpipes.TextMatrix(i, 0) <> "" And listpipes.TextMatrix(i, 1) = "" Then
                MsgBox(convertstring("You have to choose a pipeline's type", parameters.lang), MsgBoxStyle.Information)
                Exit Sub
            End If
        Next i

        qdf = pipesdb.CreateQueryDef("", "select *  from pipes_list order by pipes_id")
        RS = qdf.OpenRecordset
        pipes_type(0) = "Sewage"
        pipes_type(1) = "Drainage"
        pipes_type(2) = "Water Supply"
        pipes_type(3) = "Cables"
        For i = 1 To 4
            ' The units are read from DiamGrid rows 1 to 4, in the same order as pipes_type.
            diam_units(i - 1) = DiamGrid.TextMatrix(i, 1)
        Next i
        SetDiamUnits(diam_units, pipes_type)
        ' k leaves out a trailing row with no name.
        If listpipes.TextMatrix(listpipes.Rows - 1, 0) = "" Then
            k = listpipes.Rows - 2
        Else
            k = listpipes.Rows - 1
        End If

        ' On an empty table z stays 0 and m starts at 0, so the first saved row gets pipes_id 1.
        ' Otherwise z = 1 means existing records are edited in turn and keep their own pipes_id.
        If RS.RecordCount = 0 Then
            RS.AddNew()
        Else
            RS.MoveLast()
            RS.MoveFirst()

            z = 1
        End If

        j = 2
        For i = 1 To k
            listpipes.row = i
            listpipes.col = 0
            ' Rows with no name are skipped without moving the recordset.
            If listpipes.TextMatrix(i, 0) <> "" Then
                If z = 1 Then
                    RS.Edit()
                    m = RS.Fields("pipes_id").Value
                Else
                    RS.Fields("pipes_id").Value = m + 1
                    m = m + 1
                End If

                If listpipes.Text <> "" Then
                    RS.Fields("pipes_name").Value = listpipes.Text
                End If

                If listpipes.TextMatrix(i, 1) <> "" Then

                    Dim mycase As String
                    ' The grid's type text goes through convertstrtoeng with the current language,
                    ' then maps to 0 to 3 in the same order as type_pipes.
                    mycase = convertstrtoeng(listpipes.TextMatrix(i, 1), parameters.lang)
                    If mycase = "Sewage" Then
                        RS.Fields("pipes_type").Value = 0
                    ElseIf mycase = "Drainage" Then
                        RS.Fields("pipes_type").Value = 1
                    ElseIf mycase = "Water Supply" Then
                        RS.Fields("pipes_type").Value = 2
                    ElseIf mycase = "Cables" Then
                        RS.Fields("pipes_type").Value = 3
                    End If
                End If

                ' Only "Round" and "Rect." are stored; any other text, or an empty cell, is saved
                ' as Round.
                If listpipes.TextMatrix(i, 3) <> "" Then
                    If listpipes.TextMatrix(i, 3) = "Round" Or listpipes.TextMatrix(i, 3) = "Rect." Then
                        RS.Fields("pipes_profile").Value = listpipes.TextMatrix(i, 3)
                    Else
                        RS.Fields("pipes_profile").Value = "Round"
                    End If
                Else
                    RS.Fields("pipes_profile").Value = "Round"
                End If

                RS.Update()

                ' Once row i has filled the last record, a new record is started and z = 0
                ' switches to numbering m+1. For example, with 3 records and 5 rows, rows 4 and 5
                ' get ids m+1 and m+2. The record started after the final row has no Update, so
                ' RS.Close discards it.
                If RS.RecordCount = i Then
                    RS.AddNew()
                    z = 0
                Else

                    RS.MoveNext()
                End If
            End If
        Next i

        RS.Close()
        Call Close_Pane()
        Me.Close()
        Exit Sub

' Closes the database, then raises the same error number to the caller.
err_:
        Closepipesdb(pipesdb)
        Err.Raise(Err.Number)
        Call Close_Pane()
        Me.Close()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sends the toolbar item names to the matching button handlers; any error is ignored.
    ''' </summary>
    Private Sub ToolPipes_list_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolPipes_list.ItemClicked
        On Error Resume Next

        Select Case e.ClickedItem.Name

            Case "Newe"
                commandnew2_Click()

            Case "Delete"
                commanddelete_Click()

            Case "Erasee"
                Clearallbutton_Click()
            Case "Find"
                PipesListFind.Show()

        End Select

    End Sub

    ''' <summary>
    ''' After a type is picked in column 1, a Drainage row without the column 4 marker gets the
    ''' profile list and the marker. Any other type disables the profile list, clears the marker and
    ''' resets the profile to Round.
    ''' </summary>
    Private Sub listpipes_ListComboClick(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles listpipes.ListComboClick
        On Error GoTo err_
        If listpipes.col = 1 Then

            If listpipes.TextMatrix(listpipes.row, 1) = "Drainage" And listpipes.TextMatrix(listpipes.row, 4) = "" Then

                listpipes.SetComboList(3, listpipes.row, True)
                listpipes.TextMatrix(listpipes.row, 4) = "1"

            ElseIf listpipes.TextMatrix(listpipes.row, 1) <> "Drainage" Then
                listpipes.SetComboList(3, listpipes.row, False)
                listpipes.TextMatrix(listpipes.row, 4) = ""
                listpipes.TextMatrix(listpipes.row, 3) = "Round"

            End If
        End If
        Exit Sub
err_:
        Err.Clear()
    End Sub

End Class
