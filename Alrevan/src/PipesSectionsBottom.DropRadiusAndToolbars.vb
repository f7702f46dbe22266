' Fills the grid rows of one pipe from its stored manholes records, and sends toolbar clicks on
' the form to their handlers. GetDropAndRadiusFromDBforExistStations matches each grid row to a
' database record by station, rounded to three decimals, and copies only the non-null fields into
' the grid. Key presses in listcables set FlagVerChanged. AddRow3 adds one row to a grid only when
' the current row is the second to last.
Partial Class PipesSectionsBottom
    Inherits System.Windows.Forms.Form

    Private Sub GetDropAndRadiusFromDBforExistStations(ByRef obd As Object, ByRef PipeId As Integer)
        ' טוען קודקוד והזזות ממקטעים שכבר ישו ב-DB
        On Error GoTo L0
        Dim rs As DAO.Recordset
        Dim sorts, cols As Short
        Dim MyArr As Object

        ' The station is the first field because GetRows gives an array indexed (field, record),
        ' so MyArr(0, cols) is each record's station and cols runs over records.
        rs = pipes.pipesdb.OpenRecordset("select manholes_st, il_rt,diameter,wall_thick,receptor,manhole_il,manholes_material,size,pop" & _
                                         " from manholes where pipes_id = " & PipeId & " order by manholes_st")
        With rs
            ' MoveLast before MoveFirst makes RecordCount the full count for GetRows; on an empty
            ' result DAO raises an error and L0 leaves the grid unchanged.
            .MoveLast()
            .MoveFirst()
            MyArr = .GetRows(.RecordCount)
        End With
        rs.Close()
        rs = Nothing

        If Not IsNothing(MyArr) Then
            ' Row 0 is never compared.
            For sorts = 1 To CShort(obd.rows - 1)
                For cols = 0 To CShort(MyArr.GetLength(1) - 1)
                    'this one because of el and il
                    If Format(obd.TextMatrix(sorts, 2), "0.000") = Format(MyArr(0, cols), "0.000") Then
                        If Not IsDBNull(MyArr(1, cols)) Then obd.TextMatrix(sorts, 5) = MyArr(1, cols) 'R - receptor
                        If Not IsDBNull(MyArr(2, cols)) Then obd.TextMatrix(sorts, 8) = MyArr(2, cols) 'O - d
                        If Not IsDBNull(MyArr(3, cols)) Then obd.TextMatrix(sorts, 9) = MyArr(3, cols) 'P - wall thickness
                        If Not IsDBNull(MyArr(4, cols)) Then obd.TextMatrix(sorts, 10) = MyArr(4, cols) 'Q - receptor
                        If Not IsDBNull(MyArr(5, cols)) Then obd.TextMatrix(sorts, 11) = MyArr(5, cols) 'R - il
                        If Not IsDBNull(MyArr(6, cols)) Then obd.TextMatrix(sorts, 12) = MyArr(6, cols) 'S - material
                        If Not IsDBNull(MyArr(7, cols)) Then obd.TextMatrix(sorts, 13) = MyArr(7, cols) 'P - size
                        If Not IsDBNull(MyArr(8, cols)) Then obd.TextMatrix(sorts, 14) = MyArr(8, cols) 'P - population
                        Exit For
                    End If
                Next
            Next
        End If
        Exit Sub
L0:
        Err.Clear()
        ' On the success path rs was already closed and set to Nothing before this point.
        If Not rs Is Nothing Then rs.Close()
    End Sub

    ''' <summary>
    ''' Example: with Ob.rows = 10 and CurrRow = 8, Ob.rows becomes 11; with CurrRow = 7 nothing
    ''' changes.
    ''' </summary>
    Sub AddRow3(ByRef CurrRow As Short, ByRef Ob As Object)
        ' הוספת שורה ללא עדכון נקודות הכניסה ביציאה. עבור הוספה כפולה שלהם
        If CurrRow = Ob.rows - 2 Then Ob.rows += 1
    End Sub

    Private Sub listcables_KeyDownEvent(ByVal Sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles listcables.KeyDownEvent

        FlagVerChanged = True
    End Sub

    Private Sub Toolbar_Vertical_Right_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Toolbar_Vertical_Right.ItemClicked

        ' Any error raised by the called handler is ignored, and an item name not listed does
        ' nothing.
        On Error Resume Next
        Select Case e.ClickedItem.Name
            Case "D"
                Command_d_Click()
            Case "S"
                command_size_Click()
            Case "KeepSlopeMH"  'שמורה על שיפוע בין תאים עפ"י החתך
                command_KeelSlopeMH()
            Case "DhBottom"
                DhCMD_Click()
            Case "Delete"
                commanddelete_Click()
            Case "EraseRight"
                ' תמיד על הרקע הפעיל 
                DesClear_Click()

        End Select
    End Sub

    Private Sub ToolStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

        ' Unlike the right toolbar, no error handler is set here, so errors from these handlers
        ' are not suppressed.
        Select Case e.ClickedItem.Name
            Case "ToD"
                copy_st_Click()

            Case "GetT"
                gett_Click()

            Case "GetD"
                getd_Click()

            Case "EraseLeft"
                SSCommand1_Click()

        End Select
    End Sub


End Class
