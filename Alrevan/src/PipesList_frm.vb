' Lets the user edit the list of pipelines in the pipes database through the listpipes grid. The
' grid's columns hold the name, type, profile and the pipes_id. Load reads pipes_list, ordered by
' pipes_id, into the grid, and grid events attach type and profile combo lists to each row. While
' the form is open, deletions are only queued in delpipes, numofdelpipes and deleteall.
' btnOk_Click writes those deletions to the database first, then saves the grid rows back by
' editing existing records and adding new ones. Leaving through Exitbutton drops the queue, and
' the database is closed when the form closes.
Option Strict Off
Option Explicit On
Friend Class PipesList_frm
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Order matters: an entry's index is the numeric pipes_type code stored in the database, so
    ''' "Drainage" at index 1 is saved as 1 by btnOk_Click and read back as type_pipes(1) on load.
    ''' </summary>
    Dim type_pipes(3) As String
    ''' <summary>
    ''' Queue of pipelines removed from the grid but not yet from the database; deletePipeline fills
    ''' it from index 1 up to numofdelpipes, so element 0 stays unused.
    ''' </summary>
    Dim delpipes() As LandXml.PipeLine
    Dim numofdelpipes As Short
    ''' <summary>
    ''' Set by Clearallbutton_Click; the tables are wiped only when btnOk_Click sees it.
    ''' </summary>
    Dim deleteall As Boolean
    ''' <summary>
    ''' Filled on load with the name, and in the next list the type, of each stored pipeline in grid
    ''' order.
    ''' </summary>
    Dim pipeNamesList As New List(Of String)
    Dim pipeTypesList As New List(Of String)
        	
    ''' <summary>
    ''' Empties every pipeline-related table without a filter, then resets the manhole counter in
    ''' both the shared MNcount and the stored parameters, together with Pipescounter, so numbering
    ''' restarts from zero. On an error the message is shown and the remaining steps are skipped.
    ''' </summary>
    Private Sub deleteallpipelines()
        On Error GoTo ErrorHandler

        pipesdb.Execute("Delete * from pipes_list ")
        pipesdb.Execute("Delete * from  manholes")
        pipesdb.Execute("Delete * from crossings ")
        pipesdb.Execute("Delete * from existing_ground")
        pipesdb.Execute("Delete * from designed_ground")
        pipesdb.Execute("delete * from design")
        pipesdb.Execute("Delete * from  cables ")
        pipesdb.Execute("Delete * from  cables_center ")
        Dim genParams As Parameters
        ' The parameters are read, changed and written back as a whole, so the other stored
        ' settings keep their values.
        generalParam.readparameters(genParams)
        MNcount = 0
        genParams.MNcount = 0
        genParams.Pipescounter = 0
        generalParam.writeparameters(genParams)

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
	
    ''' <summary>
    ''' Removes each queued pipeline, delpipes(1) to delpipes(num), along with its rows in the
    ''' dependent tables, finding it by name. Only when the pipeline's type is "Cables" are the
    ''' later pipes_id values then shifted down by one, in cables, cables_center, pipes_list and the
    ''' dependent tables, to close the gap left by the deleted id.
    ''' </summary>
    Private Sub deletepipesfromdb(ByRef delpipes As LandXml.PipeLine(), ByRef num As Short)
        On Error GoTo ErrorHandler

        If num >= 1 Then
            Dim q As Short
            Dim rs As DAO.Recordset
            Dim i As Short
            Dim j As Object
            Dim ptype As String
            Dim nameqdef As DAO.QueryDef
            For q = 1 To num
                ' The name is passed as a query parameter rather than joined into the SQL text, so
                ' quotes in a pipeline name do not break the statement.
                nameqdef = pipesdb.CreateQueryDef("", "PARAMETERS pname Text; select * from pipes_list where pipes_name = pname")
                nameqdef.Parameters("pname").Value = delpipes(q).Name
                rs = nameqdef.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
                ' A name that was never saved has no row in pipes_list and is skipped.
                If rs.EOF Then Continue For
                ' The dependent tables link to the pipeline by this numeric id, not by name.
                i = rs.Fields("pipes_id").Value
                ptype = delpipes(q).type
                pipesdb.Execute("Delete * from  manholes where pipes_id = " & i)
                pipesdb.Execute("Delete * from crossings where pipes_id = " & i)
                pipesdb.Execute("Delete * from existing_ground where pipes_id = " & i)
                pipesdb.Execute("Delete * from designed_ground where pipes_id = " & i)
                pipesdb.Execute("delete * from design where pipes_id = " & i)

                ' Removes the pipes_list row itself once its dependent rows are gone.
                rs.Delete()

                If ptype = "Cables" Then

                    j = i

                    pipesdb.Execute("Delete * from  cables where pipes_id = " & i)
                    pipesdb.Execute("Delete * from  cables_center where pipes_id = " & i)

                    ' rs2 and qdef are late-bound Objects under Option Strict Off, so calls such
                    ' as edit and update are resolved at run time.
                    Dim rs2 As Object, qdef As Object, k As Object

                    ' Walks ids j+1, j+2 and so on, and stops at the first id with no pipes_list row.
                    ' For example, deleting id 3 moves rows 4 to 3 and 5 to 4, then stops at the
                    ' first empty id.
                    Do
                        'Query to associate the DB
                        qdef = pipesdb.CreateQueryDef("", "select * FROM cables WHERE pipes_id=" & j + 1)
                        rs2 = qdef.OpenRecordset
                        ' When id j+1 has no cables rows, the walk still goes on as long as
                        ' pipes_list has a row at j+1, so a pipeline without cables in between
                        ' does not stop the renumbering.
                        If rs2.RecordCount <> 0 Then
                            ' MoveLast then MoveFirst makes DAO count every record, so RecordCount
                            ' gives the full number of rows for the loop below.
                            rs2.MoveLast()
                            rs2.MoveFirst()


                            For k = 1 To rs2.RecordCount
                                rs2.edit()
                                rs2("pipes_id") = rs2("pipes_id") - 1

                                ' A manholes label that does not end in "+" keeps the text after
                                ' its leading id: with j = 3, "4.2" becomes "3" & Mid("4.2", 2) =
                                ' "3.2". A label ending in "+" is rebuilt from the record counter
                                ' k, so the second such record becomes "3.2".
                                If Strings.Right(rs2("manholes"), 1) <> "+" Then
                                    rs2("manholes") = Trim(Str(j)) & Mid(rs2("manholes"), Len(Trim(Str(j + 1))) + 1, Len(rs2("manholes")))
                                Else
                                    rs2("manholes") = Trim(Str(j)) & "." & Trim(Str(k))

                                End If

                                rs2.update()
                                rs2.MoveNext()

                            Next
                        Else
                            ' pipes_list still holds the old ids here, because it is renumbered
                            ' only in the third pass; this stop check depends on that order.
                            If pipesdb.OpenRecordset("select * FROM pipes_list WHERE pipes_id=" & j + 1).RecordCount = 0 Then Exit Do
                        End If

                        j = j + 1


                    Loop

                    ' j is reset to the deleted id before each pass, so every pass starts at the
                    ' same gap.
                    j = i

                    Do
                        'Query to associate the DB
                        qdef = pipesdb.CreateQueryDef("", "select * FROM cables_center WHERE pipes_id=" & j + 1)
                        rs2 = qdef.OpenRecordset
                        If rs2.RecordCount <> 0 Then
                            rs2.MoveLast()
                            rs2.MoveFirst()


                            ' Unlike the cables pass, only pipes_id changes here; no label is
                            ' rewritten.
                            For k = 0 To rs2.RecordCount - 1

                                rs2.edit()
                                rs2("pipes_id") = rs2("pipes_id") - 1
                                rs2.update()
                                rs2.MoveNext()

                            Next
                        Else
                            If pipesdb.OpenRecordset("select * FROM pipes_list WHERE pipes_id=" & j + 1).RecordCount = 0 Then Exit Do
                        End If

                        j = j + 1
                    Loop

                    j = i

                    ' This pass stops at the first id with no pipes_list row, and for each shifted
                    ' pipeline it also moves the manholes, crossings, ground and design rows from
                    ' j+1 to j.
                    Do
                        'Query to associate the DB
                        qdef = pipesdb.CreateQueryDef("", "select * FROM pipes_list WHERE pipes_id=" & j + 1)
                        rs2 = qdef.OpenRecordset
                        If rs2.RecordCount <> 0 Then
                            rs2.MoveLast()
                            rs2.MoveFirst()


                            For k = 0 To rs2.RecordCount - 1

                                rs2.edit()
                                rs2("pipes_id") = rs2("pipes_id") - 1
                                rs2.update()
                                rs2.MoveNext()

                            Next
                            ' Runs for the same j as the pipes_list shift just above, so a
                            ' pipeline and its dependent rows keep matching ids.
                            pipesdb.Execute("Update manholes set pipes_id = " & j & " where pipes_id = " & j + 1)
                            pipesdb.Execute("Update crossings set pipes_id = " & j & " where pipes_id = " & j + 1)
                            pipesdb.Execute("Update existing_ground set pipes_id = " & j & " where pipes_id = " & j + 1)
                            pipesdb.Execute("Update designed_ground set pipes_id = " & j & " where pipes_id = " & j + 1)
                            pipesdb.Execute("Update design set pipes_id = " & j & " where pipes_id = " & j + 1)
                        Else
                            Exit Do
                        End If

                        j = j + 1
                    Loop

                End If
            Next

        End If

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
	
    ''' <summary>
    ''' Only clears the grid and sets deleteall; nothing leaves the database until btnOk_Click.
    ''' </summary>
    Private Sub Clearallbutton_Click()
        On Error GoTo ErrorHandler

        Dim response As Object

        Dim genParams As Parameters
        generalParam.readparameters(genParams)


        ' A value of 1 means only the header row is present, so there is nothing to clear.
        If listpipes.Rows <> 1 Then

            response = MsgBox(convertstring("About to delete all pipelines and their manholes!", genParams.lang), MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel)

            ' MsgBox returns 2, Cancel, when the user declines the OkCancel prompt.
            If response = 2 Then Exit Sub
            Dim x As Short
            ' Removing index 2 a total of Rows-2 times drops every data row after the first, and
            ' row 1 is kept and blanked below. With 5 rows, for example, rows 2, 3 and 4 go and 2
            ' rows remain.
            For x = 2 To listpipes.Rows - 1
                listpipes.RemoveItem(2)
            Next x
            listpipes.TextMatrix(1, 0) = ""
            listpipes.TextMatrix(1, 1) = ""
            listpipes.TextMatrix(1, 2) = ""
            listpipes.TextMatrix(1, 3) = ""

            deleteall = True

        End If

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
	
    ''' <summary>
    ''' Deletes the selected grid row. If the current cell is empty, the row is just removed, or
    ''' blanked when it is the only data row. A named row needs confirmation and is then queued in
    ''' delpipes for btnOk_Click.
    ''' </summary>
    Private Sub deletePipeline()
        If listpipes.Rows = 1 Then Exit Sub

        On Error GoTo ErrorHandler
        Dim response As Short

        Dim genParams As Parameters
        generalParam.readparameters(genParams)

        ' Row 0 is the header row.
        If listpipes.row = 0 Then Exit Sub

        If listpipes.Text = "" And listpipes.row <= listpipes.Rows - 1 And listpipes.row > 0 Then
            If listpipes.Rows > 2 Then
                listpipes.RemoveItem(CInt(listpipes.row))
            Else
                listpipes.TextMatrix(CInt(listpipes.row), 0) = ""
                listpipes.TextMatrix(CInt(listpipes.row), 1) = ""
                listpipes.TextMatrix(CInt(listpipes.row), 2) = ""
            End If
        Else


            ' The name and type are read before RemoveItem, since the row is gone afterwards.
            Dim delname As String = listpipes.TextMatrix(listpipes.row, 0)
            Dim deltype As String = listpipes.TextMatrix(listpipes.row, 1)


            response = MsgBox(convertstring("About to delete the pipeline:", genParams.lang) & " " & delname & " " & convertstring("and it's manholes!", genParams.lang), MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel)

            If response = 2 Then
                Exit Sub
            End If
            listpipes.RemoveItem(CInt(listpipes.row))
            numofdelpipes = numofdelpipes + 1
            ' ReDim Preserve grows the array by one and keeps earlier entries, so numofdelpipes is
            ' both the count and the last used index.
            ReDim Preserve delpipes(numofdelpipes)
            delpipes(numofdelpipes).Name = delname
            delpipes(numofdelpipes).type = deltype
            ' When the only remaining data row is blank, the grid is cleared and rebuilt with its
            ' header, leaving one empty row.
            If listpipes.Rows = 2 AndAlso listpipes.TextMatrix(1, 0) = "" Then
                listpipes.Clear()
                listpipes.Rows = 2
                listpipes.FormatString = "<Name         |<Type           |<Profile     |"

            End If
        End If
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
	
    ''' <summary>
    ''' Adds a blank row and gives its type cell, column 1, a combo list of the four pipeline types.
    ''' </summary>
    Private Sub commandnew2_Click()

        Dim comboItems As New List(Of String)

        listpipes.AddItem("", 0)

        listpipes.SetComboList(1, listpipes.Rows - 1, True)

        comboItems.Clear()

        For i As Integer = 0 To 3
            comboItems.Add(type_pipes(i))
        Next

        'על פי הסידור ב type_pipes 
        listpipes.ComboAddItem(1, comboItems)

    End Sub
	
    ''' <summary>
    ''' Closes without writing anything, so queued deletions and grid edits are dropped.
    ''' </summary>
    Private Sub Exitbutton_Click(eventSender As Object, eventArgs As EventArgs) Handles Exitbutton.Click
        Close_Pane()
        Me.Close()
    End Sub
	
    ''' <summary>
    ''' Opens the pipes database, sizes the grid columns and fills one grid row per pipes_list
    ''' record; an empty type or profile takes a default.
    ''' </summary>
    Private Sub Pipes_listA_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        On Error GoTo ErrorHandler

        type_pipes(0) = "Sewage"
        type_pipes(1) = "Drainage"
        type_pipes(2) = "Water Supply"
        type_pipes(3) = "Cables"

        OpenpipesDB(pipesdb)
        Check_pipesDB(pipesdb)

        Dim genParams As Parameters
        generalParam.readparameters(genParams)

        ToolPipes_list.AutoSize = False
        ToolPipes_list.ImageScalingSize = imageScalingSize
        ToolPipes_list.AutoSize = True
        ToolPipes_list.Renderer = New ToolStripOverride()

        ' The grid width in pixels divided by DeviceDpi gives inches, and times 1440 gives twips.
        ' For example, 480 pixels at 96 DPI is 5 inches, or 7200 twips, which is split 40/35/25
        ' percent below as 2880, 2520 and 1800.
        Dim Width As Short = ((Me.listpipes.Width / Me.listpipes.DeviceDpi) * 1440)

        listpipes.ColWidth(0) = Math.Round(Width * (0.4))
        listpipes.ColWidth(1) = Math.Round(Width * (0.35))
        listpipes.ColWidth(2) = Math.Round(Width * (0.25))

        Dim qdef As DAO.QueryDef
        Dim rs As DAO.Recordset
        qdef = pipesdb.CreateQueryDef("", "select *  from pipes_list order by pipes_id")
        rs = qdef.OpenRecordset

        Dim rs_pipes_types As DAO.Recordset = pipesdb.OpenRecordset("pipes_types", DAO.RecordsetTypeEnum.dbOpenTable)

        Dim i As Short, k As Short
        Dim comboItems As New List(Of String)

        If rs.RecordCount > 0 Then
            ' MoveLast/MoveFirst makes RecordCount count all rows before it is used to size the
            ' combo lists.
            rs.MoveLast()
            rs.MoveFirst()

            listpipes.InitComboList(listpipes.Cols, rs.RecordCount)
            comboItems.Clear()

            For k = 0 To 3
                comboItems.Add(type_pipes(k))
            Next
            listpipes.ComboAddItem(1, comboItems)
        Else

            listpipes.InitComboList(listpipes.Cols, 1)

        End If
        Do While Not rs.EOF

            i = i + 1
            listpipes.AddItem("", 0)

            listpipes.TextMatrix(i, 0) = rs.Fields("pipes_name").Value


            If Not IsDBNull(rs.Fields("pipes_type").Value) Then
                ' pipes_type is used directly as an index into type_pipes; a null falls back to
                ' the default type index in genParams.Piptype.
                listpipes.TextMatrix(i, 1) = type_pipes(rs.Fields("pipes_type").Value)
            Else
                listpipes.TextMatrix(i, 1) = type_pipes(genParams.Piptype)
            End If

            pipeNamesList.Add(listpipes.TextMatrix(i, 0))
            pipeTypesList.Add(listpipes.TextMatrix(i, 1))

            If Not IsDBNull(rs.Fields("pipes_profile").Value) Then
                listpipes.TextMatrix(i, 2) = rs.Fields("pipes_profile").Value
            Else
                listpipes.TextMatrix(i, 2) = "Round"
            End If

            ' Column 3 keeps the database id; btnOk_Click treats a non-empty value as an existing
            ' record to edit and an empty one as a new record.
            listpipes.TextMatrix(i, 3) = rs.Fields("pipes_id").Value

            listpipes.SetComboList(1, i, True)

            ' Only Drainage rows get a profile choice of Round or Rect.
            If listpipes.TextMatrix(i, 1) = "Drainage" Then

                comboItems.Clear()

                comboItems.Add("Round")
                comboItems.Add("Rect.")

                listpipes.ComboAddItem(2, comboItems)

            End If

            rs.MoveNext()

        Loop

        rs_pipes_types.MoveFirst()

        ' With exactly two rows, the header and one data row, blank cells of row 1 get the
        ' defaults "1", "Sewage" and "Round", and one more blank row is appended.
        If listpipes.Rows = 2 Then
            If listpipes.TextMatrix(1, 0) = "" Then
                listpipes.TextMatrix(1, 0) = "1"
            End If

            If listpipes.TextMatrix(1, 1) = "" Then
                listpipes.TextMatrix(1, 1) = "Sewage"
            End If

            If listpipes.TextMatrix(1, 2) = "" Then
                listpipes.TextMatrix(1, 2) = "Round"
            End If

            comboItems.Clear()

            For k = 0 To 3
                comboItems.Add(type_pipes(k))
            Next
            listpipes.ComboAddItem(1, comboItems)
            listpipes.SetComboList(1, 1, True)

            listpipes.AddItem("", 0)

        End If

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
	
    ''' <summary>
    ''' The database opened in Load is closed here, whichever way the form closes.
    ''' </summary>
    Private Sub Pipes_listA_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        Closepipesdb(pipesdb)
    End Sub
	
    ''' <summary>
    ''' Sets up the combo lists for the clicked cell. On a type cell, it adds the type list while
    ''' the profile is still empty. On a profile cell, Drainage rows get Round/Rect., and for any
    ''' other named row the combo is switched off and the profile is forced to Round.
    ''' </summary>
    Public Sub listpipes_ClickEvent(eventSender As Object, eventArgs As EventArgs) Handles listpipes.ClickEvent
        On Error GoTo ErrorHandler
        Dim i As Short
        Dim comboItems As New List(Of String)

        If listpipes.col = 1 Then

            If listpipes.TextMatrix(listpipes.row, 2) = "" Then

                listpipes.SetComboList(1, listpipes.row, True)

                comboItems.Clear()

                For i = 0 To 3
                    comboItems.Add(type_pipes(i))
                Next

                listpipes.ComboAddItem(1, comboItems)

            End If

        Else

            If listpipes.col = 2 Then

                If listpipes.TextMatrix(listpipes.row, 1) = "Drainage" Then

                    listpipes.SetComboList(2, listpipes.row, True)

                    comboItems.Clear()

                    comboItems.Add("Round")
                    comboItems.Add("Rect.")

                    listpipes.ComboAddItem(2, comboItems)

                    comboItems = New List(Of String)
                    For i = 0 To 3
                        comboItems.Add(type_pipes(i))
                    Next

                    listpipes.ComboAddItem(1, comboItems)
                Else
                    If listpipes.TextMatrix(listpipes.row, 0) <> "" Then

                        listpipes.SetComboList(2, listpipes.row, False)
                        listpipes.TextMatrix(listpipes.row, 2) = "Round"

                    End If

                End If

            End If

        End If

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
	
    ''' <summary>
    ''' Any key in a row with no profile yet gives that row's type cell the type combo list,
    ''' whatever column is current.
    ''' </summary>
    Private Sub listpipes_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles listpipes.KeyDownEvent


        Dim i As Short
        Dim ua As String, ub As String
        Dim comboItems As New List(Of String)

        If listpipes.TextMatrix(listpipes.row, 2) = "" Then
            listpipes.SetComboList(1, listpipes.row, True)

            comboItems.Clear()

            For i = 0 To 3
                comboItems.Add(type_pipes(i))
            Next

            listpipes.ComboAddItem(1, comboItems)

        End If

    End Sub
	
    ''' <summary>
    ''' Counts the grid rows whose name equals FindText. The row being edited is one of them, so a
    ''' count of 2 or more means another row already uses the name, and the function returns True.
    ''' It returns False otherwise, including for blank text, and Nothing, which is False, on an
    ''' error.
    ''' </summary>
    Private Function FindPipeline(ByRef FindText As String) As Boolean
        On Error GoTo ErrorHandler


        Dim howmany As Short

        Dim love As Short, i As Short
        howmany = 0

        love = listpipes.Rows - 1

        If love > 0 Then

            For i = 1 To love
                ' Both names must be non-empty, so blank rows never count as duplicates.
                If listpipes.TextMatrix(i, 0) = FindText And listpipes.TextMatrix(i, 0) <> "" And FindText <> "" Then howmany = howmany + 1
            Next

        End If

        If howmany >= 2 Then

            MsgBox("Pipeline's name already exists." & Chr(13) & Chr(10) & "Please, enter a different name.", MsgBoxStyle.OkOnly, AppVerName)

            Return True

        End If

        Exit Function
ErrorHandler:
        MsgBox(Err.Description)
        Return Nothing
    End Function
	
    ''' <summary>
    ''' Enter moves to the next row, or appends a row when on the last one. Any other key typed on
    ''' the last row also appends a row, which keeps a blank row at the end of the grid.
    ''' </summary>
    Private Sub listpipes_KeyPressEvent(ByVal sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listpipes.KeyPressEvent
        Dim KeyAscii As Short = e.KeyAscii
        Select Case KeyAscii
            Case 13
                If listpipes.row < listpipes.Rows - 1 Then
                    listpipes.row = listpipes.row + 1
                    Exit Sub
                ElseIf listpipes.row = listpipes.Rows - 1 Then
                    listpipes.AddItem("", 0)
                    Exit Sub
                End If
            Case Else
        End Select
        If listpipes.row = listpipes.Rows - 1 Then listpipes.AddItem("", 0)
    End Sub
	
    Private Sub listpipes_LeaveCell(eventSender As Object, eventArgs As EventArgs) Handles listpipes.LeaveCell
        On Error GoTo ErrorHandler

        If listpipes.col = 0 Then
            ' A duplicate name is erased as the user leaves the name cell.
            If FindPipeline(listpipes.TextMatrix(listpipes.row, 0)) Then
                listpipes.TextMatrix(listpipes.row, 0) = ""
            End If
        End If

        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
    End Sub
	
    ''' <summary>
    ''' Applies the queued deletions, checks the rows, writes each named grid row back to pipes_list
    ''' and closes the form; on any error it closes both the database and the form.
    ''' </summary>
    Private Sub btnOk_Click(eventSender As Object, eventArgs As EventArgs) Handles btnOk.Click
        On Error GoTo ErrorHandler

        Dim genParams As Parameters
        generalParam.readparameters(genParams)


        ' Queued deletions run before the rows are checked, so they are written even when a check
        ' below stops the save.
        If deleteall Then
            deleteallpipelines()
        End If

        If numofdelpipes > 0 Then
            deletepipesfromdb(delpipes, numofdelpipes)
        End If

        Dim q As Short

        ' Stopping at Rows-2 skips the last row, which is normally the trailing blank row.
        For q = 1 To listpipes.Rows - 2

            If listpipes.TextMatrix(q, 0) = "" Then
                MsgBox(convertstring("You have to enter a pipeline's name", genParams.lang), MsgBoxStyle.Information)
                Exit Sub
            ElseIf listpipes.TextMatrix(q, 1) = "" Then
                MsgBox(convertstring("You have to choose a pipeline's type", genParams.lang), MsgBoxStyle.Information)
                Exit Sub
            End If

        Next

        Dim qdef As DAO.QueryDef
        Dim rs As DAO.Recordset
        qdef = pipesdb.CreateQueryDef("", "select *  from pipes_list order by pipes_id")
        rs = qdef.OpenRecordset


        Dim type_eng(3) As String
        type_eng = {"Sewage", "Drainage", "Water Supply", "Cables"}

        Dim last_num As Short
        Dim countpipes As Integer

        ' countpipes leaves out the last row only when its name is blank.
        If listpipes.TextMatrix(listpipes.Rows - 1, 0) = "" Then
            countpipes = listpipes.Rows - 2
        Else
            countpipes = listpipes.Rows - 1
        End If


        ' last_num takes the highest pipes_id, since the query is ordered by pipes_id, and new
        ' rows are numbered after it.
        If rs.RecordCount = 0 Then
            rs.AddNew()
        Else
            rs.MoveLast()
            last_num = rs.Fields("pipes_id").Value
            rs.MoveFirst()
        End If
        Dim pos As Integer = 2

        Dim newentry As Boolean = False

        For q = 1 To countpipes

            listpipes.row = q
            listpipes.col = 0

            If listpipes.TextMatrix(q, 0) <> "" Then

                ' A row that already has an id edits the record at the current position, so grid
                ' order must match the recordset's pipes_id order. For example, with grid rows
                ' holding ids 1 and 2 followed by a new row, records 1 and 2 are edited in turn
                ' and the third row is added as id 3.
                If listpipes.TextMatrix(q, 3) <> "" Then
                    rs.Edit()
                    newentry = False
                Else
                    rs.AddNew()
                    newentry = True
                    rs.Fields("pipes_id").Value = last_num + 1
                    last_num = last_num + 1
                    listpipes.TextMatrix(q, 3) = rs.Fields("pipes_id").Value
                End If


                ' listpipes.Text is the current cell, which is row q, column 0 as set above, so it
                ' holds the row's name.
                If listpipes.Text <> "" Then
                    rs.Fields("pipes_name").Value = listpipes.Text
                End If

                If listpipes.TextMatrix(q, 1) <> "" Then
                    ' The type text is converted to English and mapped to codes 0 to 3, in the
                    ' same order as type_pipes.
                    Select Case convertstrtoeng(listpipes.TextMatrix(q, 1), genParams.lang)
                        Case "Sewage"
                            rs.Fields("pipes_type").Value = 0
                        Case "Drainage"
                            rs.Fields("pipes_type").Value = 1
                        Case "Water Supply"
                            rs.Fields("pipes_type").Value = 2
                        Case "Cables"
                            rs.Fields("pipes_type").Value = 3
                    End Select
                End If
                If listpipes.TextMatrix(q, 2) <> "" Then
                    ' Any profile other than Round or Rect. is stored as Round.
                    If listpipes.TextMatrix(q, 2) = "Round" Or listpipes.TextMatrix(q, 2) = "Rect." Then
                        rs.Fields("pipes_profile").Value = listpipes.TextMatrix(q, 2)
                    Else
                        rs.Fields("pipes_profile").Value = "Round"
                    End If
                Else
                    rs.Fields("pipes_profile").Value = "Round"
                End If


                rs.Update()

                ' Only an edit moves to the next record; after AddNew the position stays put for
                ' the next existing row.
                If Not newentry Then
                    rs.MoveNext()
                End If

            End If
        Next
        rs.Close()


        Close_Pane()
        Me.Close()

        Exit Sub
ErrorHandler:
        Closepipesdb(pipesdb)
        MsgBox(Err.Description)
        Close_Pane()

        Me.Close()
    End Sub
	
    ''' <summary>
    ''' Dispatches toolbar clicks by item name, with Find and UnitsControl opening modal dialogs;
    ''' any exception is caught and ignored.
    ''' </summary>
    Private Sub ToolPipes_list_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolPipes_list.ItemClicked
        Try

            Select Case (e.ClickedItem.Name)
                Case "Newe"
                    Call commandnew2_Click()
                Case "Delete"
                    Call deletePipeline()
                Case "Erasee"
                    Call Clearallbutton_Click()
                Case "Find"
                    Dim pipeListFind As New PipesListFind
                    pipeListFind.ShowDialog()
                Case "UnitsControl"
                    Dim unitsControlForm As New PipesListUnitsControl
                    unitsControlForm.ShowDialog()

            End Select

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After a type is picked, a Drainage row gets its profile combo switched on, and any other
    ''' type switches it off and resets the profile to Round.
    ''' </summary>
    Private Sub listpipes_ListComboClick(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles listpipes.ListComboClick
        Try
            If listpipes.col = 1 Then
                If listpipes.TextMatrix(listpipes.row, 1) = "Drainage" Then
                    listpipes.SetComboList(2, listpipes.row, True)
                Else
                    listpipes.SetComboList(2, listpipes.row, False)
                    listpipes.TextMatrix(listpipes.row, 2) = "Round"
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A row delete from the context menu follows the same path as the toolbar Delete button.
    ''' </summary>
    Private Sub listpipes_mnuDeleteRowEvent(ByVal Sender As Object, ByVal e As System.EventArgs) Handles listpipes.mnuDeleteRowEvent
        deletePipeline()
    End Sub
End Class
