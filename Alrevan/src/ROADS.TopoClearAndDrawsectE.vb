' Clears a road project's section data, draws the longitudinal section for the current station,
' and copies a drawing's entities into a block. These methods share the RoadSection form, the
' Globalvalue table prefix and AppPath. TopoClear11 asks for confirmation, deletes the rows of
' every prefixed section table and clears the layer arrays. It then resets the grids of whichever
' tab is active on each side, fires the form's list-click and OK handlers, and deletes two project
' files. DrawsectE reads two profile tables chosen by a three-character code, has EWsect write
' long.dxf, and loads it into the Pic viewer, falling back to an empty section in long1.dxf.
' InsertBlocksIntoFile writes a BLOCK header to an already open file number, then copies the
' ENTITIES section of a sibling .dxf file up to ENDSEC and closes it with ENDBLK.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports stdole
Partial Module ROADS
	
    ''' <summary>
    ''' ans becomes True once the confirmed branch completes and False on Cancel; because the
    ''' handler resumes after any failing statement, ans is still True when a delete or file removal
    ''' inside that branch fails.
    ''' </summary>
    Public Sub TopoClear11(Optional ByRef ans As Boolean = False)
		Dim generalParameter As GeneralParameters.Parameters
		generalParam.readparameters(generalParameter)
        On Error GoTo ErRor_Renamed
        ' MsgBox returns 1 (OK) or 2 (Cancel) for OkCancel, so only OK runs the deletion.
        Dim x As Short = MsgBox(convertstring("About to erase all sections and its data!", generalParameter.lang), MsgBoxStyle.OkCancel, convertstring("Warning", generalParameter.lang))
		If x = 1 Then
			Dim table As String
			' Each table name is the trimmed Globalvalue followed by a fixed suffix; each
			' statement empties one table but keeps the table itself.
			table = Trim(Globalvalue) & "names"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "exist1"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "basin1"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "structure1"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "DITCHL1"
			db.Execute("Delete * from " & table & " ")
            table = Trim(Globalvalue) & "DITCHR1"
            db.Execute("Delete * from " & table & " ")
            table = Trim(Globalvalue) & "Super"
            db.Execute("Delete * from " & table & " ")
            table = Trim(Globalvalue) & "attach"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "Berma"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "Utilities"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "land"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "layers"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "sectLayers"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "slopeLayer"
			db.Execute("Delete * from " & table & " ")
			table = Trim(Globalvalue) & "WallTab"
			db.Execute("Delete * from " & table & " ")
			'UPGRADE_WARNING: Array has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FFE6E036-74C9-475B-A4A9-78952BEEC043"'
			Array.Clear(AllLayers, 0, AllLayers.Length)
			'UPGRADE_WARNING: Array has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FFE6E036-74C9-475B-A4A9-78952BEEC043"'
			Array.Clear(AllDesignLayers, 0, AllDesignLayers.Length)
            'UPGRADE_WARNING: Array has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="FFE6E036-74C9-475B-A4A9-78952BEEC043"'
            Array.Clear(AllStructureLayers, 0, AllStructureLayers.Length)

            ' Only the grids of the tab currently selected on each side are reset; controls on
            ' other tabs keep their contents.
            With RoadSection
                .cmbInsertLayersR.Items.Clear()
                ' Shrinking a grid to one row and then regrowing it drops the old rows, so the
                ' regrown rows start out empty.
                .SectionsList.Rows = 1
                .SectionsList.Rows = 2
                ' Index 3 resets only the Pavement grid, with no text boxes or combo entry; any
                ' index outside 0 to 3 resets nothing on this side.
                Select Case .RightT.SelectedIndex
                    Case 0
                        .Exist.Rows = 1
                        ' Each profile grid is rebuilt with 82 rows and scrolled so row 38 is the
                        ' first visible row, the same TopRow that DrawsectE restores.
                        .Exist.Rows = 82
                        .Exist.TopRow = 38
                        .ExistInsertR.Rows = 1
                        .ExistInsertR.Rows = 82
                        .ExistInsertR.TopRow = 38
                        .txtCLR.Text = ""
                        .txtFLR.Text = ""
                        .txtRCR.Text = ""
                        .txtRFR.Text = ""
                        .cmbInsertLayersR.Items.Add("Existing G.L.")
                        .cmbInsertLayersR.SelectedIndex = 0
                    Case 1
                        .Basin.Rows = 1
                        .Basin.Rows = 82
                        .Basin.TopRow = 38
                        .CutLeft1.Text = ""
                        .FillLeft1.Text = ""
                        .CutRight1.Text = ""
                        .FillRight1.Text = ""
                        .DesInsertR.Rows = 1
                        .DesInsertR.Rows = 82
                        .DesInsertR.TopRow = 38
                        .cmbInsertLayersR.Items.Add("Design G.L.")
                        .cmbInsertLayersR.SelectedIndex = 0
                    Case 2
                        .Structure_Renamed.Rows = 1
                        .Structure_Renamed.Rows = 82
                        .Structure_Renamed.TopRow = 38
                        .CutLeft2.Text = ""
                        .CutRight2.Text = ""
                        .FillLeft2.Text = ""
                        .FillRight2.Text = ""
                        .StructInsertR.Rows = 1
                        .StructInsertR.Rows = 82
                        .StructInsertR.TopRow = 38
                        .cmbInsertLayersR.Items.Add("Structure")
                        .cmbInsertLayersR.SelectedIndex = 0
                    Case 3
                        .Pavement.Rows = 1
                        .Pavement.Rows = 82
                        .Pavement.TopRow = 38
                End Select
                ' Fillnums runs once after the right side and again after the left side.
                Fillnums()
                .cmbInsertLayersL.Items.Clear()
                ' The left side repeats the right-side reset but uses its own insert grids, text
                ' boxes and combo; the Exist, Basin and Structure grids are shared, so identical
                ' tab indexes reset them twice.
                Select Case .LeftT.SelectedIndex
                    Case 0
                        .Exist.Rows = 1
                        .Exist.Rows = 82
                        .Exist.TopRow = 38
                        .ExistInsert.Rows = 1
                        .ExistInsert.Rows = 82
                        .ExistInsert.TopRow = 38
                        .txtCL.Text = ""
                        .txtFL.Text = ""
                        .txtRC.Text = ""
                        .txtRF.Text = ""
                        .cmbInsertLayersL.Items.Add("Existing G.L.")
                        .cmbInsertLayersL.SelectedIndex = 0
                    Case 1
                        .Basin.Rows = 1
                        .Basin.Rows = 82
                        .Basin.TopRow = 38
                        .CutLeft1.Text = ""
                        .FillLeft1.Text = ""
                        .CutRight1.Text = ""
                        .FillRight1.Text = ""
                        .DesInsert.Rows = 1
                        .DesInsert.Rows = 82
                        .DesInsert.TopRow = 38
                        .cmbInsertLayersL.Items.Add("Design G.L.")
                        .cmbInsertLayersL.SelectedIndex = 0
                    Case 2
                        .Structure_Renamed.Rows = 1
                        .Structure_Renamed.Rows = 82
                        .Structure_Renamed.TopRow = 38
                        .CutLeft2.Text = ""
                        .CutRight2.Text = ""
                        .FillLeft2.Text = ""
                        .FillRight2.Text = ""
                        .StructInsert.Rows = 1
                        .StructInsert.Rows = 82
                        .StructInsert.TopRow = 38
                        .cmbInsertLayersL.Items.Add("Structure")
                        .cmbInsertLayersL.SelectedIndex = 0
                    Case 3
                        .Pavement.Rows = 1
                        .Pavement.Rows = 82
                        .Pavement.TopRow = 38
                End Select
                Fillnums()
                ' The form's handlers are called directly with a Nothing sender so the list-click
                ' and OK logic run as if the user had clicked, in that order.
                RoadSection.SectionsList_ClickEvent(Nothing, New System.EventArgs())
                RoadSection.okbutton_Click(Nothing, New System.EventArgs())
            End With
            ' Mid(Globalvalue, 2) drops the first character of the prefix: a prefix of "A12" gives
            ' project & ".rco12". A missing file raises an error that the handler skips.
            VB.Kill(project & ".rco" & VB.Mid(Globalvalue, 2))
            VB.Kill(project & ".rc2" & VB.Mid(Globalvalue, 2))
            ans = True
		Else
			ans = False
		End If
        Exit Sub
' Clearing the error and resuming at the next statement lets the remaining steps run after any
' failure.
ErRor_Renamed: 
        Err.Clear()
        Resume Next
    End Sub
	
	'This function convert longtitudal section from Civil to longtitudal section
	'from DEIMOS depending on Tab1
    Public Function DrawsectE(ByVal Tab1 As String)
		' Any runtime error in this function continues with the statement after the one that
		' failed.
		On Error GoTo ErRor_Renamed
		Dim EX2, EL2, BL2, BX2 As String
		Dim g1 As Object
		Dim STATION2, st2 As Single
        ' Each profile array spans indexes 0 to 80, giving 81 points.
        Dim EX(80), EL(80), BL(80), BX(80), SX(80), SL(80) As Single
        Dim Chnage As Short
		Dim etext As String
        Dim LS As Short
		Dim PPX, PPY As Single
		Dim xmin, xmax, ymin, ymax As Single
		Dim xorigin, yorigin As Double
		Dim b As Boolean

        Chnage = 0
		Dim PT(80) As Short
		Dim TNAME(80) As String
        'delete long.dxf if it exists
        If Dir(AppPath & "\" & "long1.dxf", FileAttribute.Normal) <> "" Then
            Kill(AppPath & "\" & "long1.dxf")
        End If
        If Dir(AppPath & "\" & "long.dxf", FileAttribute.Normal) <> "" Then
            Kill(AppPath & "\" & "long.dxf")
        End If


        ' Grid repainting is suspended while tables are read; the early exit and the normal end
        ' both set Redraw back to True.
        RoadSection.Exist.Redraw = False
		RoadSection.Basin.Redraw = False
		RoadSection.Structure_Renamed.Redraw = False

		' Tab1 selects which two tables fill the first pair (EX, EL) and the second pair (BX, BL):
		' "101" reads EXIST1 then STRUCTURE1. Any other code, including "111", draws an empty
		' section.
		Select Case Trim(Tab1)
			Case "110" 'Existing=Design, Structure
                ' The station typed in station2 is normalised by ConvertPoint and MyCsng before
                ' the tables are looked up at that station.
                g1 = GetExist5(Globalvalue & "EXIST1", EX, EL, MyCsng(GlobalStringFunctions.ConvertPoint(RoadSection.station2.Text)), PT, TNAME, "")
                g1 = GetExist5(Globalvalue & "BASIN1", BX, BL, MyCsng(GlobalStringFunctions.ConvertPoint(RoadSection.station2.Text)), PT, TNAME, "")
			Case "101" 'Existing, Design= Structure
                g1 = GetExist5(Globalvalue & "EXIST1", EX, EL, MyCsng(GlobalStringFunctions.ConvertPoint(RoadSection.station2.Text)), PT, TNAME, "")
                g1 = GetExist5(Globalvalue & "STRUCTURE1", BX, BL, MyCsng(GlobalStringFunctions.ConvertPoint(RoadSection.station2.Text)), PT, TNAME, "")
			Case "011" 'Structure, Existing=Design
                g1 = GetExist5(Globalvalue & "BASIN1", EX, EL, MyCsng(GlobalStringFunctions.ConvertPoint(RoadSection.station2.Text)), PT, TNAME, "")
                g1 = GetExist5(Globalvalue & "STRUCTURE1", BX, BL, MyCsng(GlobalStringFunctions.ConvertPoint(RoadSection.station2.Text)), PT, TNAME, "")
			Case Else
                Cursor.Current = System.Windows.Forms.Cursors.Default 'Change cursor to default
                CreateEmptySection()
                Gmin = 10
                RoadSection.Pic.filename = AppPath & "\" & "long1.dxf"
                RoadSection.Pic.Regen()
                RoadSection.Exist.Redraw = True
                RoadSection.Basin.Redraw = True
                RoadSection.Structure_Renamed.Redraw = True
                Exit Function
		End Select
		' The station is formatted by makestring and converted back to Single, so EWsect and
		' CheckifEmpty receive the value in makestring's form.
		st2 = CSng(makestring(CDbl(MyCsng(GlobalStringFunctions.ConvertPoint(RoadSection.station2.Text))), False))
		EX2 = RoadSection.station2.Text
		' etext starts as CurrentSect; an empty etext after EWsect is taken to mean that no
		' section drawing was produced.
		etext = CurrentSect
		PPY = 100
		PPX = 100
		xorigin = 0
		yorigin = 0
		Dim CivilUtil As New RoadSect.Utilit
		GetUtilSCREEN(CivilUtil)
        Call EWsect(0, st2, etext, EX, EL, BX, BL, PPX, PPY, 0, 0, "", 0, CivilUtil)
		b = RoadSection.Pic.GetCurrentZoom(xmin, xmax, ymin, ymax)
		'If file is not empty
        If etext <> "" Then
            ' When language is 2, commas in long.dxf are rewritten as periods before the viewer
            ' loads the file.
            If language = 2 Then
                convertCivil.ConvertFileCommatoPeriod(AppPath & "\" & "long.dxf")
            End If
            RoadSection.Pic.filename = AppPath & "\" & "long.dxf"
            RoadSection.Pic.Regen()
            Call CheckifEmpty(CStr(MyCsng(ConvertPoint(st2))))
        Else
            CreateEmptySection()
            ' Both empty-section paths set Gmin to 10 and load long1.dxf instead of long.dxf.
            Gmin = 10
            RoadSection.Pic.filename = AppPath & "\" & "long1.dxf"
            RoadSection.Pic.Regen()
        End If
		'update section colors
		SetColor1(RoadSection.Pic)
		' Basin and Structure are scrolled back to row 38 to match the position TopoClear11 sets.
		RoadSection.Basin.TopRow = 38
		RoadSection.Structure_Renamed.TopRow = 38
		RoadSection.Exist.Redraw = True
		RoadSection.Basin.Redraw = True
		RoadSection.Structure_Renamed.Redraw = True
		
		Exit Function
ErRor_Renamed: 
        Resume Next
        Call ERH(Err)
        RoadSection.Exist.Redraw = True
        RoadSection.Basin.Redraw = True
        RoadSection.Structure_Renamed.Redraw = True
		Exit Function
	End Function
	
	'This function checks whether the file exists or not. The procedure of checking exists is, if there is any other extension of file name,
	'the function checks whether or not the file existing. If file exists, it returns true, and copy all lines into sectionheader file
	'and return True. If not, return false. It's used to add personal blocks whether customizing block is enabled or not.
	Public Function InsertBlocksIntoFile(ByRef BlockFileName As String, ByRef slotnumber As Short, ByRef FilePath As String) As Boolean
		' A False result comes from the handler, or from reaching Exit Function when the .dxf file
		' is absent, since the Boolean result defaults to False.
		On Error GoTo err_renamed
		Dim generalParameter As GeneralParameters.Parameters
		generalParam.readparameters(generalParameter)
		Dim AreaLine, AreaText, file As String
		file = FilePath
        ' The path's last three characters are replaced by "dxf": "C:\b\tree.blk" becomes
        ' "C:\b\tree.dxf". A path shorter than three characters raises an error and returns False.
        If VB.Dir(VB.Left(file, VB.Len(file) - 3) & "dxf", FileAttribute.Normal) <> "" Then
            ' The block header is written as DXF group-code/value line pairs: 0 BLOCK, 2 the block
            ' name, 70 block flags, and a base point of 0,0,0 under codes 10, 20 and 30.
            PrintLine(slotnumber, "0")
            PrintLine(slotnumber, "BLOCK")
            PrintLine(slotnumber, "2")
            PrintLine(slotnumber, BlockFileName)
            PrintLine(slotnumber, "70")
            PrintLine(slotnumber, "2")
            PrintLine(slotnumber, "10")
            PrintLine(slotnumber, "0")
            PrintLine(slotnumber, "20")
            PrintLine(slotnumber, "0")
            PrintLine(slotnumber, "30")
            PrintLine(slotnumber, "0")
            ' File number 20 is closed before it is reused, so slotnumber must be a different
            ' number.
            FileClose(20)
            FileOpen(20, VB.Left(file, VB.Len(file) - 3) & "dxf", OpenMode.Input)
            Dim add_exit As Boolean
            ' Each iteration reads a group code line and a value line, skipping pairs until code 2
            ' carries "ENTITIES". A non-numeric code line makes CShort fail, and the handler then
            ' returns False without writing ENDBLK.
            While Not VB.EOF(20) And Not add_exit
                AreaLine = LineInput(20)
                AreaText = LineInput(20)
                If CShort(AreaLine) = 2 Then
                    If AreaText = "ENTITIES" Then
                        add_exit = True
                    End If
                End If
            End While

            add_exit = False
            ' Every entity pair is copied verbatim; the 0/ENDSEC pair that ends the section is
            ' replaced by 0/ENDBLK. If the file ends first, no ENDBLK is written but True is still
            ' returned.
            While Not VB.EOF(20) And Not add_exit
                AreaLine = LineInput(20)
                AreaText = LineInput(20)
                If CShort(AreaLine) = 0 And AreaText = "ENDSEC" Then
                    add_exit = True
                    PrintLine(slotnumber, "0")
                    PrintLine(slotnumber, "ENDBLK")
                Else
                    PrintLine(slotnumber, AreaLine)
                    PrintLine(slotnumber, AreaText)
                End If

            End While
            FileClose(20)
            Return True
        End If

        Exit Function
err_renamed: 
		' Error 53 is the runtime's file-not-found error; it alone gets a message, and every error
		' returns False.
		If Err.Number = 53 Then
			MsgBox(Trim(BlockFileName) & convertstring(".DXF  file not found", generalParameter.lang), MsgBoxStyle.Critical, AppVerName)
		End If
		Return False
	End Function
	
End Module
