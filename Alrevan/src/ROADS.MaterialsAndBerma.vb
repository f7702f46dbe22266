' Reads and writes road data kept in a DAO database: the list of road materials with their colors,
' the berm values stored for each station, and the utility rows stored for each station. The berm
' and utility table names are formed by adding a suffix to a prefix, which is Globalvalue or the
' string passed in. Arrays are used from index 1, and index 0 stays unused. SetMaterials deletes
' every material row and writes them again with Mid numbered 1 to num. GetMaterials reads them
' back ordered by mid, so the two routines round-trip the arrays. GetBerma fills arrays with the
' berm values for a station, while GetBerma2 writes the same values into the Berma1 grid for the
' station typed in station2.
Option Strict Off
Option Explicit On
Partial Module ROADS
'-------------------------------------------------------------------------------
Public Sub GetMaterials(ByRef Materials() As String, ByRef Colors() As Integer, ByRef num As Short)
' On any error the recordset is closed if it is open, and error 440 is raised, so the caller sees
' the same error number whatever DAO call failed.
On Error GoTo err_
	Dim ss As DAO.Recordset
	Dim strr As Object
    ss = db.OpenRecordset("select *  from Roadmaterials order by mid", DAO.RecordsetTypeEnum.dbOpenDynaset)
    If ss.RecordCount > 0 Then
        ' A dynaset's RecordCount counts only the records visited so far, so MoveLast is needed
        ' before num can hold the full count. With an empty table, num and both arrays are left as
        ' the caller passed them.
        ss.MoveLast()
        num = ss.RecordCount
        ' ReDim without Preserve drops the old contents and sizes each array from 0 to num. For
        ' example, three rows give num = 3 and arrays of length 4, filled at indexes 1 to 3.
        ReDim Materials(num)
        ReDim Colors(num)
        ss.MoveFirst()
        For strr = 1 To num
            Materials(strr) = ss.Fields("material").Value
            ' A null color leaves that slot at 0 after the ReDim. SetMaterials does not write a
            ' color of 0, so a null color stays null when the list is saved again.
            If Not IsDBNull(ss.Fields("color").Value) Then Colors(strr) = ss.Fields("color").Value
            ss.MoveNext()
        Next
    End If
    ss.Close()
    ss = Nothing
	Exit Sub
err_:
	If Not IsNothing(ss) Then ss.Close()
	Err.Raise(440)

End Sub
''' <summary>
''' Replaces every material row with Materials(1..num) and Colors(1..num), so both arrays must reach
''' at least index num.
''' </summary>
Public Sub SetMaterials(ByRef Materials() As String, ByRef Colors() As Integer, ByRef num As Short)
On Error GoTo err_
	Dim ss As DAO.Recordset
	Dim strr As Object
	
    ss = db.OpenRecordset("select * from roadmaterials")
    ' The delete runs only when rows exist. The checking recordset is closed before a table-type
    ' recordset is opened for AddNew.
    If ss.RecordCount > 0 Then
        db.Execute("delete * from RoadMaterials")
    End If
    ss.Close()
    ss = Nothing
    ss = db.OpenRecordset("RoadMaterials", DAO.RecordsetTypeEnum.dbOpenTable)
    For strr = 1 To num
        ss.AddNew()
        ' Mid takes the loop index, so ordering by mid in GetMaterials returns the entries in
        ' array order.
        ss.Fields("Mid").Value = strr
        ss.Fields("material").Value = Materials(strr)
        ' A color of 0 leaves the field unset.
        If Colors(strr) <> 0 Then ss.Fields("color").Value = Colors(strr)
        ss.Update()
    Next
	
    ss.Close()
    ss = Nothing
	
	Exit Sub

err_:
	If Not IsNothing(ss) Then ss.Close()
	Err.Raise(440)
End Sub

''' <summary>
''' Fills indexes 1 to 4 from the field prefixes lc, lf, rc and rf, in that order, with width in
''' Xberma, height in Hberma (the field is spelled hieght) and slope in SLberma. Each array must
''' reach index 4. The clearing runs before the error handler is set, so a Nothing array raises its
''' error to the caller.
''' </summary>
Public Sub GetBerma(ByRef st As Single, ByRef Xberma() As Single, ByRef Hberma() As Single, ByRef SLberma() As Single)
	Array.Clear(Xberma, 0, Xberma.Length)
	Array.Clear(Hberma, 0, Hberma.Length)
	Array.Clear(SLberma, 0, SLberma.Length)
	
	On Error GoTo err_
	Dim ss As DAO.Recordset
	' With no table prefix the routine returns with all three arrays zeroed.
	If Globalvalue = "" Then Exit Sub
	
	Dim TableName1 As String = Globalvalue & "Berma"
    
    ' Only the first matching row is read. DISTINCT removes exact duplicate rows, but when rows
    ' for the same ST differ, the first one wins.
    ss = db.OpenRecordset("select DISTINCT * from  " & TableName1 & " WHERE ST='" & ConvertPoint(st) & "'; ")
	
	
	If ss.RecordCount = 0 Then
		ss.Close()
		Exit Sub
	End If
	Dim stringeval As String
	' A null or empty field leaves its slot at 0, either from the explicit assignment or from the
	' earlier Array.Clear. Any missing value therefore reads as 0.
	If Not IsDBNull(ss.Fields("lcwidth").Value) Then
		stringeval = ss.Fields("lcwidth").Value
		If stringeval <> "" Then
			Xberma(1) = stringeval
		End If
		stringeval = ""
	Else
		Xberma(1) = 0
	End If
	
	If Not IsDBNull(ss.Fields("lchieght").Value) Then
		stringeval = ss.Fields("lchieght").Value
		If stringeval <> "" Then
			Hberma(1) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	Else
		Hberma(1) = 0
	End If
	
	If Not IsDBNull(ss.Fields("lcslope").Value) Then
		stringeval = ss.Fields("lcslope").Value
		If stringeval <> "" Then
			SLberma(1) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	End If
	
	If Not IsDBNull(ss.Fields("lfWidth").Value) Then
		stringeval = ss.Fields("lfWidth").Value
		If stringeval <> "" Then
			Xberma(2) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	End If
	If Not IsDBNull(ss.Fields("lfhieght").Value) Then
		stringeval = ss.Fields("lfhieght").Value
		If stringeval <> "" Then
			Hberma(2) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	End If
	If Not IsDBNull(ss.Fields("lfslope").Value) Then
		stringeval = ss.Fields("lfslope").Value
		If stringeval <> "" Then
			SLberma(2) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	End If
	
	If Not IsDBNull(ss.Fields("rcWidth").Value) Then
		stringeval = ss.Fields("rcWidth").Value
		If stringeval <> "" Then
			Xberma(3) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	End If
	If Not IsDBNull(ss.Fields("rchieght").Value) Then
		stringeval = ss.Fields("rchieght").Value
		If stringeval <> "" Then
			Hberma(3) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	End If
	If Not IsDBNull(ss.Fields("rcslope").Value) Then
		stringeval = ss.Fields("rcslope").Value
		If stringeval <> "" Then
			SLberma(3) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	End If
	If Not IsDBNull(ss.Fields("rfWidth").Value) Then
		stringeval = ss.Fields("rfWidth").Value
		If stringeval <> "" Then
			Xberma(4) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	End If
	If Not IsDBNull(ss.Fields("rfhieght").Value) Then
		stringeval = ss.Fields("rfhieght").Value
		If stringeval <> "" Then
			Hberma(4) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	End If
	If Not IsDBNull(ss.Fields("rfslope").Value) Then
		stringeval = ss.Fields("rfslope").Value
		If stringeval <> "" Then
			SLberma(4) = ConvertPoint(stringeval)
		End If
		stringeval = ""
	Else
		SLberma(4) = 0
	End If
	ss.Close()
	Exit Sub
err_: 
' After logging, Resume Next continues at the statement after the failing one. A field that cannot
' be read or converted leaves its slot at 0 while the other fields still load.
Logger.LogInfo("cross get berma err" & Err.Description)
    Resume Next
	
End Sub

''' <summary>
''' Writes the same twelve fields as GetBerma into the Berma1 grid. Left values go to rows 2 and 3,
''' right values to rows 5 and 6, and columns 1 to 3 hold width, height and slope. Row 4 is not
''' touched.
''' </summary>
Public Sub GetBerma2()
On Error GoTo err_
	
	If Globalvalue = "" Then Exit Sub
	Dim r, C As Short
	Dim ss As DAO.Recordset
	' The twelve cells are emptied first, so a station with no berm row shows a blank grid.
	With RoadSection.Berma1
		.row = 2
		.col = 1
        .Text = ""
        .row = 2
		.col = 2
    .Text = ""
		.row = 2
		.col = 3
    .Text = ""
		.row = 3
		.col = 1
    .Text  =  ""
		.row = 3
		.col = 2
    .Text = ""
		.row = 3
		.col = 3
    .Text  =  ""
		.row = 5
		.col = 1
    .Text = ""
		.row = 5
		.col = 2
    .Text = ""
		.row = 5
		.col = 3
        .Text = ""
		.row = 6
		.col = 1
    .Text = ""
		.row = 6
		.col = 2
    .Text = ""
		.row = 6
		.col = 3
    .Text = ""
	End With
	C = RoadSection.Berma1.col
	r = RoadSection.Berma1.row
	' Drawing is switched off while the cells change. Both the no-row exit and the normal end turn
	' it back on.
	RoadSection.Berma1.Redraw = False
	Dim TableName1 As String
	TableName1 = Globalvalue & "Berma"
    
    ' The station text goes through ConvertPoint, and its single quotes are doubled so it can sit
    ' inside the SQL string literal.
    ss = db.OpenRecordset("select DISTINCT * from  " & TableName1 & " WHERE st= trim$('" & Replace(ConvertPoint(RoadSection.station2.Text), "'", "''") & "'); ")
	If ss.RecordCount = 0 Then
		RoadSection.Berma1.Redraw = True
		ss.Close()
		Exit Sub
	End If
	Dim stringeval As String
	With RoadSection.Berma1
		.row = 2
		.col = 1
		If Not IsDBNull(ss.Fields("lcwidth").Value) Then
			stringeval = ss.Fields("lcwidth").Value
			' An empty string leaves the cell as it was cleared above, so null and empty values
			' both show as blank.
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		
		.row = 2
		.col = 2
		If Not IsDBNull(ss.Fields("lchieght").Value) Then
			stringeval = ss.Fields("lchieght").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		
		.row = 2
		.col = 3
		If Not IsDBNull(ss.Fields("lcslope").Value) Then
			stringeval = ss.Fields("lcslope").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		
		.row = 3
		.col = 1
		If Not IsDBNull(ss.Fields("lfWidth").Value) Then
			stringeval = ss.Fields("lfWidth").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		
		.row = 3
		.col = 2
		If Not IsDBNull(ss.Fields("lfhieght").Value) Then
			stringeval = ss.Fields("lfhieght").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		
		.row = 3
		.col = 3
		If Not IsDBNull(ss.Fields("lfslope").Value) Then
			stringeval = ss.Fields("lfslope").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		
		.row = 5
		.col = 1
		If Not IsDBNull(ss.Fields("rcWidth").Value) Then
			stringeval = ss.Fields("rcWidth").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		.row = 5
		.col = 2
		If Not IsDBNull(ss.Fields("rchieght").Value) Then
			stringeval = ss.Fields("rchieght").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		.row = 5
		.col = 3
		If Not IsDBNull(ss.Fields("rcslope").Value) Then
			stringeval = ss.Fields("rcslope").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		.row = 6
		.col = 1
		If Not IsDBNull(ss.Fields("rfWidth").Value) Then
			stringeval = ss.Fields("rfWidth").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		.row = 6
		.col = 2
		If Not IsDBNull(ss.Fields("rfhieght").Value) Then
			stringeval = ss.Fields("rfhieght").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
		.row = 6
		.col = 3
		If Not IsDBNull(ss.Fields("rfslope").Value) Then
			stringeval = ss.Fields("rfslope").Value
			If stringeval <> "" Then
				.Text = makestring((stringeval), False)
			End If
			stringeval = ""
		Else
			.Text = ""
		End If
	End With
	ss.Close()
	RoadSection.Berma1.Redraw = True
	
	Exit Sub
err_: 
    ' Any error continues at the following statement, so a cell that fails keeps its cleared value
    ' while the remaining cells still load.
    Resume Next
	RoadSection.Berma1.Redraw = True
End Sub
''' <summary>
''' Loads the utilities stored for station St5 from the table strr &amp; "utilities" into u1,
''' ordered by indexput. Each entry is written at index Unum, counting from 1, across the name,
''' offset, invert, depth, diameter or size, and block lists.
''' </summary>
Public Sub GetUtil(ByVal strr As String, ByVal St5 As Single, ByRef u1 As RoadSect.Utilit)
	On Error GoTo err_
	Dim j As Object
	' With no prefix or no open database, the routine returns and u1 is not changed.
	if  strr="" then exit sub
    If IsNothing(db) Then Exit Sub
	
	Dim TableName As String
	TableName = strr & "utilities"
	Dim ss As DAO.Recordset
    Dim k As Object
    
    ss = db.OpenRecordset("select DISTINCT * from  " & TableName & " WHERE trim(st)= '" & Trim(ConvertPoint(St5)) & "' order by indexput; ")
	
	' Each list is cleared only if it exists, and Unum restarts at 0 before any rows are read.
	If Not IsNothing(u1.Udepth) Then u1.Udepth.Clear()
	If Not IsNothing(u1.Udia) Then u1.Udia.Clear()
	If Not IsNothing(u1.Uinvert) Then u1.Uinvert.Clear()
	If Not IsNothing(u1.Uname) Then u1.Uname.Clear()
	If Not IsNothing(u1.Uoffset) Then u1.Uoffset.Clear()
	If Not IsNothing(u1.UBlock) Then u1.UBlock.Clear()
	If Not IsNothing(u1.Usize) Then u1.Usize.Clear()
	u1.Unum = 0
	If ss.RecordCount = 0 Then
		' When no rows match, Unum is set to 1 rather than 0 after Initialize.
		u1.Unum = 1
		u1.Initialize()
		k = 0
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
		ss.Close()
        Exit Sub
	Else
		u1.Initialize()
		ss.MoveNext()
		' MoveLast followed by MoveFirst makes RecordCount the full row count, which the loop uses
		' as its bound.
		ss.MoveLast()
		ss.MoveFirst()
		For j = 1 To ss.RecordCount
			' Rows with a null st are skipped without raising Unum, so the entries stay contiguous
			' from index 1.
			If Not IsDBNull(ss.Fields("st").Value) Then
				u1.UST = ss.Fields("st").Value
				u1.Unum = u1.Unum + 1
				
				If Not IsDBNull(ss.Fields("Name1").Value) Then
					u1.Uname(u1.Unum) = ss.Fields("Name1").Value
				End If
				'
				Dim y As String
				Dim z As String
				If Not IsDBNull(ss.Fields("offset").Value) Then
					y = ss.Fields("offset").Value
					z = ConvertPoint(y)
					u1.Uoffset(u1.Unum) = z
					y = ""
					z = ""
				End If
                '
                If Not IsDBNull(ss.Fields("ilevel").Value) Then
                    y = ss.Fields("ilevel").Value
                    z = ConvertPoint(y)
                    u1.Uinvert(u1.Unum) = z
                    y = ""
                    z = ""
                End If
                '
                If Not IsDBNull(ss.Fields("depth").Value) Then
                    y = ss.Fields("depth").Value
                    z = ConvertPoint(y)
                    u1.Udepth(u1.Unum) = z
                    y = ""
                    z = ""
                End If
                '
                
                If Not IsDBNull(ss.Fields("diam").Value) Then
                    ' A diam value containing "/", such as "600/400", is stored unchanged in
                    ' Usize. Any other value goes through ConvertPoint into Udia.
                    If InStr(1, ss.Fields("diam").Value, "/") = 0 Then
                        y = ss.Fields("diam").Value
                        z = ConvertPoint(y)
                        u1.Udia(u1.Unum) = z
                        y = ""
                        z = ""
                    Else
                        u1.Usize(u1.Unum) = ss.Fields("diam").Value
                    End If
                End If
                '
                If Not IsDBNull(ss.Fields("block").Value) Then u1.UBlock(u1.Unum) = ss.Fields("block").Value
                ' j counts every row scanned, including skipped ones, so at most 40 rows are read.
                If j = 40 Then Exit For
            End If
            ss.MoveNext()
        Next
	End If
	ss.Close()
	
    Exit Sub
	
err_: 
    ' Error 3078 means DAO could not find the table. The utilities table is then created from
    ' strr, and execution continues at the next statement.
    If Err.Number = 3078 Then
        Call CreateUtil(strr)
    End If
    If Not IsNothing(ss) Then ss.Close()
	Resume Next
	
End Sub
End Module
