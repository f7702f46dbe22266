''' <summary>
''' Lets the user edit a one-column grid of segment depths and save them to a depths table. On load
''' it reads the program parameters and sets up the toolbar. If a .pip file exists for the project,
''' it opens the shared pipes database and fills the grid from the records returned by
''' Fill_segments; the database stays open until the form closes. OK replaces every row of the
''' drainage or sewage depths table, chosen by Pipe_Report_Name, with the grid's numeric entries.
''' The toolbar deletes one row or clears all rows, and Enter in the grid moves down or adds rows.
''' </summary>
Friend Class pipes_segments
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then
            ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
        End If
    End Sub

    ''' <summary>
    ''' The loop bounds are fixed when the loop starts, and each pass removes index 2, so every row
    ''' after row 1 goes. For example, Rows=5 gives three removals and leaves Rows=2. Row 1 is only
    ''' blanked, so one data row always remains under the header.
    ''' </summary>
    Private Sub Clearallbutton_Click()
        On Error GoTo L0
        Dim i As Short
        If listseg.Rows > 2 Then
            For i = 2 To listseg.Rows - 1
                listseg.RemoveItem(2)
            Next
        End If
        listseg.TextMatrix(1, 0) = ""
        listseg.TextMatrix(1, 1) = ""
L0:
    End Sub
    Private Sub commanddelete_Click()
        On Error GoTo L0
        ' Row 1 is blanked rather than removed, so the first data row is kept.
        If listseg.row > 1 Then
            listseg.RemoveItem(listseg.row)
        Else
            listseg.TextMatrix(1, 0) = ""
            listseg.TextMatrix(1, 1) = ""
        End If
L0:
    End Sub
    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

    Private Sub pipes_segments_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Prgparm As GeneralParameters.Parameters
        On Error GoTo L0
        generalParam.readparameters(Prgparm)
        ToolSegment.AutoSize = False
        ToolSegment.ImageScalingSize = GlobalParams.imageScalingSize
        ToolSegment.AutoSize = True
        ToolSegment.Renderer = New ToolStripOverride
        ' Without a .pip file the database is not opened and the grid keeps its initial rows.
        If Dir(project & ".pip") = "" Then Exit Sub
        PipelinesDB.OpenpipesDB(pipesdb)
        Dim rssegments As DAO.Recordset = Nothing
        Fill_segments(pipesdb, rssegments)
        If rssegments.RecordCount <> 0 Then
            Dim i As Short
            ' Moving to the last record makes the DAO RecordCount complete before it bounds the
            ' loop.
            rssegments.MoveLast()
            rssegments.MoveFirst()
            For i = 1 To rssegments.RecordCount
                ' The grid grows only when it is shorter than the record count, so grid row i
                ' holds the depth of record i.
                If listseg.Rows - 1 < i Then
                    listseg.AddItem("", 0)
                End If
                If Not IsDBNull(rssegments.Fields("depth").Value) Then
                    listseg.TextMatrix(i, 0) = rssegments.Fields("depth").Value
                End If
                rssegments.MoveNext()
            Next
            ' One extra blank row is added after the data rows for new entries.
            listseg.AddItem("", 0)
        End If
L0:
    End Sub

    Private Sub pipes_segments_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo L0
        PipelinesDB.Closepipesdb(pipesdb)
L0:
    End Sub

    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim rsdepths As DAO.Recordset
        Dim i As Short
        On Error GoTo L0
        ' If the name matches neither branch, rsdepths stays Nothing, and the next line raises an
        ' error that goes to L0.
        If Pipe_Report_Name = "Drainage" Then
            rsdepths = pipesdb.OpenRecordset("drainage_depths", DAO.RecordsetTypeEnum.dbOpenTable)
        ElseIf Pipe_Report_Name = "Sewage" Or Pipe_Report_Name = "Water Supply" Then
            rsdepths = pipesdb.OpenRecordset("sewage_depths", DAO.RecordsetTypeEnum.dbOpenTable)
        End If

        If rsdepths.RecordCount = 0 Then
        Else
            ' Each record is deleted and then skipped with MoveNext, which empties the table
            ' before the grid is written.
            rsdepths.MoveLast()
            rsdepths.MoveFirst()
            For i = 1 To rsdepths.RecordCount
                rsdepths.Delete()
                rsdepths.MoveNext()
            Next
        End If

        ' Row 0 is the header. Blank or non-numeric cells are skipped without a message, and the
        ' rest are stored as Single.
        For i = 1 To listseg.Rows - 1
            If listseg.TextMatrix(i, 0) <> "" And IsNumeric(listseg.TextMatrix(i, 0)) Then
                rsdepths.AddNew()
                rsdepths.Fields("depth").Value = CSng(listseg.TextMatrix(i, 0))
                rsdepths.Update()
            End If
        Next i
        Me.Close()
        Exit Sub
' Reached on any error; the form stays open so the grid is kept and saving can be tried again.
L0:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

	''' <summary>
	''' The toolbar items are matched by name, and errors from the called handlers are ignored.
	''' </summary>
	Private Sub ToolSegment_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _ToolSegment_Button1.Click, _ToolSegment_Button2.Click
        Dim Item As ToolStripItem = CType(eventSender, ToolStripItem)
        On Error Resume Next
        Select Case Item.Name
            Case "Delete", "_ToolSegment_Button1"   ' ΔιαγÏafή segment
                commanddelete_Click()
            Case "Erase", "_ToolSegment_Button2"    ' ΔιαγÏafή segments
                Clearallbutton_Click()
        End Select
    End Sub
    Private Sub pipes_segments_Invalidated(sender As Object, e As System.Windows.Forms.InvalidateEventArgs) Handles MyBase.Invalidated

    End Sub

    ''' <summary>
    ''' Enter (13) in column 1 moves to column 0 of the next row unless the current row is the last
    ''' one. In column 0, on the second-to-last row, it adds a row and moves down; on any other row
    ''' it calls AddItem at the current row index.
    ''' </summary>
    Private Sub listseg_KeyPressEvent(ByVal Sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles listseg.KeyPressEvent
        Select Case e.KeyAscii
            Case 13
                If listseg.col = 1 Then
                    If listseg.row < listseg.Rows - 1 Then
                        listseg.row += 1
                        listseg.col = 0
                    End If
                Else
                    If listseg.row = listseg.Rows - 2 Then
                        listseg.AddItem("", 0)
                        listseg.row += 1
                    Else
                        listseg.AddItem("", listseg.row)
                    End If
                End If
        End Select
    End Sub
End Class
