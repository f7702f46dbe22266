' Fills four wall grids on this form (existing or front design, basin design, wall data,
' elevations) from DAO tables, using the rows whose road column matches Walls2.SpecialValue or
' SpecialValue. It also rescales grid column widths, shows or hides a set of road controls,
' deletes one road's rows from a table while resetting the grid that shows them, and rewrites a
' table from station and elevation arrays. The module-level db, ws and DbOpen are shared.
' DeleteTable and FillTable open the database when needed, but InitSdflexGrids uses db as it
' stands. params.FormatWall decides which table feeds sdflexExist and sdflexElevations, and the
' loader and DeleteTable use the same mapping.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class VerticalAlignmentBottomA
	Inherits System.Windows.Forms.Form
	'Main Profile Module...

	Sub InitSdflexGrids(Optional ByVal blWallExist As Boolean = True, Optional ByVal blWallDes As Boolean = True, Optional ByVal blWallData As Boolean = True, Optional ByVal blWallElev As Boolean = True)
		' Any runtime error goes to ErrHandler, which resumes at the following statement. A
		' failing step, such as MoveLast on an empty recordset, is therefore skipped instead of
		' ending the sub.
		On Error GoTo ErrHandler
        Dim i As Object
        Dim j As Object
		Dim rsElev As Object
		Dim rsWallBasin As DAO.Recordset
		Dim rsWallElev As DAO.Recordset
		Dim rsWallData As DAO.Recordset
		Dim sqlstmnt As String
		Dim strTableNameElev As String
		Dim strTableNameExist As String
		Dim strTableNameDes As String
		Dim strTableNameData As String
		' A single grid variable is reused for each of the four sections and released after each
		' one.
		Dim g As SDFGrid.SDFlexGrid
		Dim m As Integer
        Dim params As GeneralParameters.Parameters
        ' FormatWall 0 loads sdflexExist from wallExist and sdflexElevations from WaLLELEV. Any
        ' other value loads sdflexExist from wallfrontdes and sdflexElevations from WaLLExist.
        Call generalParam.readparameters(params)

        If blWallExist Then
            If params.FormatWall = 0 Then
                strTableNameExist = "wallExist"
            Else
                strTableNameExist = "wallfrontdes"
            End If

            sqlstmnt = ""
            sqlstmnt = "select * from " & strTableNameExist
            ' Single quotes are doubled so the road value stays one SQL literal. For example, A'1
            ' becomes 'A''1'.
            sqlstmnt = sqlstmnt & " where road='" & Replace(Walls2.SpecialValue, "'", "''") & "'"
            sqlstmnt = sqlstmnt & " order by indexput asc"

            rsWallElev = db.OpenRecordset(sqlstmnt, DAO.RecordsetTypeEnum.dbOpenDynaset) '2 = Dynaset ;Write Table
            ' Moving to the last record and back fills in RecordCount for the whole dynaset, and
            ' the For loop below depends on that count.
            rsWallElev.MoveLast(0)
            rsWallElev.MoveFirst()

            If rsWallElev.RecordCount > 0 Then
                g = Me.sdflexExist
                Me.sdflexExist.Redraw = False
                ' Setting Rows to 1 drops every data row and keeps the header. Setting it to 2
                ' leaves one empty row for the first record.
                g.rows = 1 'Clear the grid, ready to re-fill
                g.rows = 2 'Clear the grid, ready to re-fill
                ' Record i goes into grid row i. A new row is added only while more records
                ' remain, so 3 records leave Rows = 4 with no trailing blank row.
                For i = 1 To rsWallElev.RecordCount
                    g.row = i

                    g.col = 1
                    ' When field 1 is null the whole row is left blank, but it still takes up a
                    ' grid row.
                    If Not IsDbNull(rsWallElev.Fields(1).Value) Then
                        ' Fields are read by position. Field 0 is skipped, and fields 1 and 2 go
                        ' to columns 1 and 2, so the table's column order matters.
                        For j = 0 To 2
                            Select Case j
                                Case 0
                                Case 1
                                    g.col = 1
                                    If Not IsDbNull(rsWallElev.Fields(1).Value) Then
                                        g.Text = rsWallElev.Fields(1).Value
                                    End If
                                Case 2
                                    g.col = 2
                                    If Not IsDbNull(rsWallElev.Fields(2).Value) Then
                                        g.Text = rsWallElev.Fields(2).Value
                                    End If
                            End Select
                        Next j
                    End If
                    rsWallElev.MoveNext()
                    If Not rsWallElev.EOF Then
                        g.rows = g.rows + 1
                    End If
                Next i
                Me.sdflexExist.Redraw = True
                g = Nothing
                'clean numbers from the grid
            End If
            ' This call sits outside the record-count check, so it runs even when nothing was
            ' loaded.
            Fillnum10(Me.sdflexExist)
            rsWallElev.Close()

        End If

        If blWallDes Then

            strTableNameDes = "wallDES"
            sqlstmnt = ""
            ' DISTINCT removes duplicate rows from the basin design before display.
            sqlstmnt = "select distinct * from " & strTableNameDes
            sqlstmnt = sqlstmnt & " where road='" & Replace(Walls2.SpecialValue, "'", "''")
            sqlstmnt = sqlstmnt & "' order by indexput asc"

            rsWallBasin = db.OpenRecordset(sqlstmnt, DAO.RecordsetTypeEnum.dbOpenDynaset) '2 = Dynaset ;Write Table

            rsWallBasin.MoveLast(0)


            rsWallBasin.MoveFirst()
            g = Me.sdflexBasin
            Me.sdflexBasin.Redraw = False
            g.rows = 1 'Clear the grid, ready to re-fill
            g.rows = 2 'Clear the grid, ready to re-fill
            ' There is no count guard here. With no rows, RecordCount is 0, the loop does not run,
            ' and the grid keeps its single blank row.
            For i = 1 To rsWallBasin.RecordCount
                g.row = i
                g.col = 1
                For j = 0 To 2
                    Select Case j
                        Case 0
                        Case 1
                            g.col = 1
                            If Not IsDbNull(rsWallBasin.Fields(1).Value) Then
                                g.Text = rsWallBasin.Fields(1).Value
                            End If
                        Case 2
                            g.col = 2
                            If Not IsDbNull(rsWallBasin.Fields(2).Value) Then
                                g.Text = rsWallBasin.Fields(2).Value
                            End If
                    End Select
                Next j
                rsWallBasin.MoveNext()
                If Not rsWallBasin.EOF Then
                    g.rows = g.rows + 1
                End If
            Next i
            Me.sdflexBasin.Redraw = True
            g = Nothing
            'clean numbers from the grid
            Fillnum10(Me.sdflexBasin)
            rsWallBasin.Close()
        End If

        If blWallData Then
            strTableNameData = "WALLDATA"
            sqlstmnt = ""
            sqlstmnt = "select * from " & strTableNameData
            sqlstmnt = sqlstmnt & " where road='" & Replace(Walls2.SpecialValue, "'", "''") & "'"
            sqlstmnt = sqlstmnt & " order by indexput asc"

            rsWallData = db.OpenRecordset(sqlstmnt, DAO.RecordsetTypeEnum.dbOpenDynaset) '2 = Dynaset ;Write Table
            rsWallData.MoveLast(0)
            rsWallData.MoveFirst()


            g = Me.sdflexWallData
            Me.sdflexWallData.Redraw = False
            ' This grid adds its row before each record instead of after. n records give n + 1
            ' rows, and the check further down restores one blank row when there are none.
            g.rows = 1 'Clear the grid, ready to re-fill
            For i = 1 To rsWallData.RecordCount
                g.rows = g.rows + 1
                g.row = i

                g.col = 1
                ' Fields 1 to 4 map to columns 1 to 4. Field 0 is not shown.
                For j = 0 To 4
                    Select Case j
                        Case 0
                        Case 1
                            g.col = 1
                            If Not IsDbNull(rsWallData.Fields(1).Value) Then
                                g.Text = rsWallData.Fields(1).Value
                            End If
                        Case 2
                            g.col = 2
                            If Not IsDbNull(rsWallData.Fields(2).Value) Then
                                g.Text = rsWallData.Fields(2).Value
                            End If
                        Case 3
                            g.col = 3
                            If Not IsDbNull(rsWallData.Fields(3).Value) Then
                                g.Text = rsWallData.Fields(3).Value
                            End If
                        Case 4
                            g.col = 4
                            If Not IsDbNull(rsWallData.Fields(4).Value) Then
                                g.Text = rsWallData.Fields(4).Value
                            End If
                    End Select
                Next j
                rsWallData.MoveNext()
            Next i
            If g.rows = 1 Then g.rows = 2
            Me.sdflexWallData.Redraw = True
            g = Nothing
            'clean numbers from the grid
            Fillnum10(Me.sdflexWallData)
            rsWallData.Close()


        End If


        If blWallElev Then
            ' The table choice mirrors the sdflexExist section. In the non-zero format the
            ' existing-wall table feeds the elevations grid.
            If (params.FormatWall = 0) Then
                strTableNameElev = "WaLLELEV"
            Else
                strTableNameElev = "WaLLExist"
            End If

            sqlstmnt = ""
            sqlstmnt = "select * from " & strTableNameElev
            sqlstmnt = sqlstmnt & " where road='" & Replace(Walls2.SpecialValue, "'", "''")
            sqlstmnt = sqlstmnt & "' order by indexput asc"
            rsElev = db.OpenRecordset(sqlstmnt, DAO.RecordsetTypeEnum.dbOpenDynaset) '2 = Dynaset ;Write Table
            rsElev.MoveLast(0)

            rsElev.MoveFirst()
            g = Me.sdflexElevations
            Me.sdflexElevations.Redraw = False

            g.rows = 1 'Clear the grid, ready to re-fill
            g.rows = 2 'Clear the grid, ready to re-fill
            ' This section uses the same fill pattern as the existing-wall section, with fields 1
            ' and 2 going to columns 1 and 2.
            For i = 1 To rsElev.RecordCount
                g.row = i
                g.col = 1
                For j = 0 To 2
                    Select Case j
                        Case 0
                        Case 1
                            g.col = 1
                            If Not IsDbNull(rsElev.Fields(1).Value) Then
                                g.Text = rsElev.Fields(1).value
                            End If
                        Case 2
                            g.col = 2
                            If Not IsDbNull(rsElev.Fields(2).Value) Then
                                g.Text = rsElev.Fields(2).value
                            End If
                    End Select
                Next j
                rsElev.MoveNext()
                If Not rsElev.EOF Then
                    g.rows = g.rows + 1
                End If
            Next i
            If g.rows = 1 Then g.rows = 2
            Me.sdflexElevations.Redraw = True
            g = Nothing
            'clean numbers from the grid
            Fillnum10(Me.sdflexElevations)
            rsElev.Close()

        End If

		Exit Sub
ErrHandler: 
		Resume Next
		Dim ErrorNumber As Object = 0
	End Sub
	''' <summary>
	''' Scales every column by the new width (converted to twips) divided by oldWidth. oldWidth must
	''' be in twips and nonzero because it is the divisor. Example: with oldWidth 3000 and a grid
	''' now 4500 twips wide, a 1000 column becomes 1500.
	''' </summary>
	Private Sub ResizeWallsGrids(ByRef oldWidth As Single, ByRef Grid As SDFGrid.SDFlexGrid)
		Dim i As Integer
		Dim W As Integer
		Dim TotalWidth As Integer = 0
		For i = 0 To Grid.Cols - 1
			Grid.ColWidth(i) = VB6.PixelsToTwipsX(Grid.Width) * Grid.ColWidth(i) / oldWidth
			TotalWidth = TotalWidth + Grid.ColWidth(i)
		Next i
		' Rounding can leave the summed widths off the grid width. The gap is split evenly across
		' columns. For example, a total of 4497 over 3 columns gives W = 1, so each column grows
		' by 1.
		If (TotalWidth <> VB6.PixelsToTwipsX(Grid.Width)) Then
			W = VB6.PixelsToTwipsX(Grid.Width) - TotalWidth
			' W is an Integer, so the share is rounded when assigned.
			W = W / Grid.Cols
			For i = 0 To Grid.Cols - 1
				' A column is set to 0 when its width plus W would fall below the negative of its
				' current width. Otherwise it gets W added.
				If Grid.ColWidth(i) + W < 0 - Grid.ColWidth(i) Then
					Grid.ColWidth(i) = 0
				Else
					Grid.ColWidth(i) = Grid.ColWidth(i) + W
				End If
			Next i
		End If
	End Sub
	''' <summary>
	''' Sets the same visibility on every listed road control.
	''' </summary>
	Private Sub SetRoadsVisible(ByRef Visible_Renamed As Boolean)
		Topo.Visible = Visible_Renamed
		Design.Visible = Visible_Renamed
		Design1.Visible = Visible_Renamed
		Topo1.Visible = Visible_Renamed
		Modebox.Visible = Visible_Renamed
		Buttons1.Visible = Visible_Renamed
		Buttons2.Visible = Visible_Renamed
		Label1.Visible = Visible_Renamed
		Label2.Visible = Visible_Renamed
	End Sub
	
	Private Sub DeleteTable(ByVal strTableName As String)
		On Error GoTo errhandler
        Dim strSQLStmnt As String
        Dim params As GeneralParameters.Parameters
		' Opens workspace 0 and the project's .rod file only when DbOpen is false. When Dir finds
		' no such file, the road and wall databases are created first.
		If Not DbOpen Then
			If Len(Dir(project & ".rod")) = 0 Then
				Call CreateROADB()
				Call CreateWallDB()
			End If
			' Any previous workspace and database references are released before reopening, then
			' DbOpen is set so later calls skip this block.
			ws = Nothing
			db = Nothing
			ws = DAODBEngine_definst.Workspaces(0)
			db = ws.OpenDatabase(project & ".rod")
			DbOpen = True
		End If
		Call generalParam.readparameters(params)
		' The grid is cleared and rows are deleted only when the table exists. Any error leaves
		' the sub after showing a message.
		If FindDbTable(strTableName, "") Then
			
			' LCase makes the table-name match case-insensitive. Each table resets the grid that
			' displays it to a header plus one blank row.
			Select Case LCase(strTableName)
				Case "walldata"
					Me.sdflexWallData.Rows = 1
					Me.sdflexWallData.Rows = 2
				Case "wallelev"
					Me.sdflexElevations.Rows = 1
					Me.sdflexElevations.Rows = 2
				Case "wallexist"
                    ' wallexist feeds sdflexExist only when FormatWall is 0. Otherwise it feeds
                    ' sdflexElevations, matching InitSdflexGrids.
                    If params.FormatWall = 0 Then
                        Me.sdflexExist.Rows = 1
                        Me.sdflexExist.Rows = 2
                    Else
                        Me.sdflexElevations.Rows = 1
                        Me.sdflexElevations.Rows = 2
                    End If
                Case "walldes"
                    Me.sdflexBasin.Rows = 1
                    Me.sdflexBasin.Rows = 2
                    ' Clearing the basin design also calls RoadLayout_frm.EraseStoredCount.
                    RoadLayout_frm.EraseStoredCount()
                Case "wallfrontdes"
                    Me.sdflexExist.Rows = 1
                    Me.sdflexExist.Rows = 2
            End Select
            ' Only rows for the current road in SpecialValue are deleted, and other roads keep
            ' theirs. Names not listed above still have their rows deleted but no grid is reset.
            strSQLStmnt = "delete * from " & strTableName
			strSQLStmnt = strSQLStmnt & " where road ='" & Replace(SpecialValue, "'", "''") & "'"
			db.Execute(strSQLStmnt)
		End If
		Exit Sub
errhandler: 
		' Any error stops the sub after its description is shown.
		MsgBox(Err.Description, MsgBoxStyle.Exclamation)
	End Sub

    ''' <summary>
    ''' iTableIndex is a String compared with numeric cases. Under Option Strict Off, "0", "1" and
    ''' "2" select wallexist, walldes and wallelev along with their grids.
    ''' </summary>
    Public Sub FillTable(ByVal iTableIndex As String, ByRef sngStations() As Single, ByRef sngElevations() As Single)
        On Error GoTo ErrHandler
        Dim i As Short
        Dim strSQLStmnt As String
        Dim rs As DAO.Recordset
        Dim tablename As String
        Dim sdflex As SDFGrid.SDFlexGrid
        ' Clearing db and DbOpen makes the block below reopen the database on every call.
        db = Nothing
        DbOpen = False
        If Not DbOpen Then
            If Len(Dir(project & ".rod")) = 0 Then
                Call CreateROADB()
                Call CreateWallDB()
            End If
            ws = Nothing
            db = Nothing
            ws = DAODBEngine_definst.Workspaces(0)
            db = ws.OpenDatabase(project & ".rod")
            DbOpen = True
        End If
        Select Case iTableIndex
            Case 0
                tablename = "wallexist"
                sdflex = Me.sdflexExist
            Case 1
                tablename = "walldes"
                sdflex = Me.sdflexBasin
            Case 2
                tablename = "wallelev"
                sdflex = Me.sdflexElevations
        End Select

        ' Existing rows for the road are deleted first, so the table ends up holding exactly the
        ' entries written below.
        strSQLStmnt = "delete * from " & tablename
        strSQLStmnt = strSQLStmnt & " where road ='" & Replace(SpecialValue, "'", "''") & "'"
        db.Execute(strSQLStmnt)

        strSQLStmnt = "select * from " & tablename
        strSQLStmnt = strSQLStmnt & " where road ='" & Replace(SpecialValue, "'", "''") & "'"

        rs = db.OpenRecordset(strSQLStmnt, DAO.RecordsetTypeEnum.dbOpenDynaset) '2 = Dynaset ;Write Table

        ' Only the header row is kept. Each stored entry appends one grid row.
        sdflex.Rows = 1

        For i = 0 To UBound(sngStations)
            ' Entries 0 and 1 are kept when their elevation is nonzero, and later entries when
            ' their station is positive. For stations {0,10,0,25} and elevations {100,0,5,7}, only
            ' i = 0 and i = 3 are written.
            If (i > 1 And sngStations(i) > 0) Or ((i = 0 Or i = 1) And sngElevations(i) <> 0) Then
                rs.AddNew()
                rs.Fields("road").Value = SpecialValue
                ' indexput is the array position plus 1, so the example above stores 1 and 4 and
                ' keeps the gaps.
                rs.Fields("indexput").Value = i + 1
                sdflex.Rows = sdflex.Rows + 1
                sdflex.row = sdflex.Rows - 1
                sdflex.col = 1
                ' The grid cell and the st field hold the same makestring text. The elevation is
                ' formatted the same way for both.
                sdflex.Text = makestring(sngStations(i), False)
                rs.Fields("st").Value = sdflex.Text
                sdflex.col = 2
                sdflex.Text = makestring(sngElevations(i), False)
                rs.Fields("elevation").Value = makestring(sngElevations(i), False)
                rs.Update(1, False)

            End If
        Next i
        ' A trailing blank row is left after the filled rows.
        sdflex.Rows = sdflex.Rows + 1
        rs.Close()
        rs = Nothing
        sdflex = Nothing
        Exit Sub
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)

        ' After the message, the recordset is closed if it was opened and the grid reference is
        ' released.
        If Not rs Is Nothing Then
            rs.Close()
            rs = Nothing
        End If
        If Not sdflex Is Nothing Then
            sdflex = Nothing
        End If
    End Sub
	
	Private Sub AlternativeDes_KeyDownEvent(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles AlternativeDes.KeyDownEvent
		On Error GoTo errhandler
        Dim y As Object
		Dim r As Short
		Dim t As Short
		' The current row is saved so it can be restored after the Delete handling below has moved
		' or removed rows.
		r = AlternativeDes.row
		t = AlternativeDes.col
		Select Case e.KeyCode
			Case 46 ' delete
				AlternativeDes.Redraw = False
				FlagChange3 = 1
				flagChange = True
				Dim oldtext As String
				oldtext = AlternativeDes.Text
				' On the first data row, Delete in column 0 removes the row when others exist.
				' When it is the only row, its cells are cleared instead so the grid keeps one
				' data row.
				If AlternativeDes.row = 1 Then
					If AlternativeDes.Rows > 2 Then
						If AlternativeDes.col = 0 Then
							AlternativeDes.RemoveItem(AlternativeDes.row)
							Fillnum10(AlternativeDes)
						Else
							AlternativeDes.Text = ""
						End If
					Else
						If AlternativeDes.col = 0 Then
							
							' Column 0 clears columns 1 to 4 and 6. Column 5 is left as it is.
							AlternativeDes.col = 1
							AlternativeDes.Text = ""
							AlternativeDes.col = 2
							AlternativeDes.row = 1
							AlternativeDes.Text = ""
							AlternativeDes.col = 3
							AlternativeDes.Text = ""
							AlternativeDes.col = 4
							AlternativeDes.Text = ""
							AlternativeDes.col = 6
							AlternativeDes.Text = ""
						Else
							AlternativeDes.Text = ""
							' Clearing column 4 always clears column 6 as well, then returns to
							' column 4. The same pairing appears in every branch below.
							If AlternativeDes.col = 4 Then
								AlternativeDes.col = 6
								AlternativeDes.Text = ""
								AlternativeDes.col = 4
							End If
							
						End If
						
					End If
					
					
				Else
					' On the last row, a blank row is first inserted at that index if its column 1
					' has text, and then the cells are cleared as on the first row.
					If AlternativeDes.row = AlternativeDes.Rows - 1 Then
						If AlternativeDes.TextMatrix(AlternativeDes.Rows - 1, 1) <> "" Then
							AlternativeDes.AddItem("", AlternativeDes.Rows - 1)
						End If
						If AlternativeDes.col = 0 Then
							
							AlternativeDes.col = 1
							AlternativeDes.Text = ""
							AlternativeDes.col = 2
							AlternativeDes.Text = ""
							AlternativeDes.col = 3
							AlternativeDes.Text = ""
							AlternativeDes.col = 4
							AlternativeDes.Text = ""
							AlternativeDes.col = 6
							AlternativeDes.Text = ""
						Else
							AlternativeDes.Text = ""
							If AlternativeDes.col = 4 Then
								AlternativeDes.col = 6
								AlternativeDes.Text = ""
								AlternativeDes.col = 4
							End If
							
						End If
						
					Else
						' On any middle row, Delete in column 0 removes the row and Fillnum10 runs
						' on the grid again.
						If AlternativeDes.col = 0 Then
							AlternativeDes.RemoveItem(AlternativeDes.row)
							Fillnum10(AlternativeDes)
						Else
							AlternativeDes.Text = ""
							If AlternativeDes.col = 4 Then
								AlternativeDes.col = 6
								AlternativeDes.Text = ""
								AlternativeDes.col = 4
							End If
						End If
					End If
				End If
				AlternativeDes.row = r
				' Every Delete resets Modebox to its first entry.
				Modebox.SelectedIndex = 0
			Case 8 'Backspace
                flagChange = True
                y = AlternativeDes.col
                FlagChange3 = 1
                If AlternativeDes.col = 4 Then
                    AlternativeDes.col = 6
                    AlternativeDes.Text = ""
                    AlternativeDes.col = 4
                End If

                ' Backspace sets the change flags and returns early, skipping the Lastx1/Lasty1
                ' reset below.
                FLAG5 = True
                Exit Sub

            Case Else
                ' Keys in the listed code ranges, or any code of 37 or more while in column 2,
                ' count as an edit. Typing in column 4 also clears column 6.
                If (e.KeyCode >= 45 And e.KeyCode <= 57) Or (e.KeyCode >= 65 And e.KeyCode <= 95) Or (e.KeyCode >= 96 And e.KeyCode <= 122) Or (e.KeyCode >= 37 And AlternativeDes.col = 2) Then 'Numbers
                    flagChange = True
                    If AlternativeDes.col = 4 Then
                        AlternativeDes.col = 6
                        AlternativeDes.Text = ""
                        AlternativeDes.col = 4
                    End If
                    y = AlternativeDes.col
                    FlagChange3 = 1
                    FLAG5 = True
                End If
        End Select

        ' Reached for every key except Backspace, these values are set whether or not the key
        ' changed anything.
        Lastx1 = -5000.55
        Lasty1 = -5000.55
        AlternativeDes.Redraw = True


        Exit Sub
errhandler:
        ' Redraw is turned back on even when an error interrupts the handler, so the grid does not
        ' stay frozen.
        AlternativeDes.Redraw = True
        Dim ErrorNumber As Object = 0
    End Sub
	Private Sub AlternativeDes_Validating(ByVal Sender As Object, ByVal e As SDFGrid.SDFlexGrid.ValidateEventArgs) Handles AlternativeDes.Validating
		' e.Cancel is passed back unchanged. The handler only raises the change flags when the
		' grid reports a change.
		Dim Cancel As Boolean = e.Cancel
        If AlternativeDes.Change Then
            flagChange = True
            FlagChange3 = 1
        End If
        e.Cancel = Cancel
    End Sub
End Class
