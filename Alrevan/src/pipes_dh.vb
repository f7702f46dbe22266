' Opens as a small tool window for adding a height difference (dH) to selected stations of the
' pipeline chosen on PipesSectionsAcad_frm. On load it reads the pipeline's type from the
' project's pipes database, and that type decides which list is shown and what fills it. For
' manhole pipelines the list is filled from the manholes table; for gas and sewer cables it is
' copied from the section form's design or cables grid. The shared PipeType field then steers the
' mark-all and OK handlers. OK writes the adjusted values back into the matching rows of that same
' grid.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports DAO
Friend Class pipes_dh
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Set once in the load handler from the database or from the general parameters. The mark-all
	''' and OK handlers read it to pick the same list and grid that loading chose.
	''' </summary>
	Dim PipeType As Short
	
	''' <summary>
	''' Applies the skin each time the form becomes visible, not only on first load, passing the
	''' window handle as a 32-bit value.
	''' </summary>
	Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
		MyBase.OnVisibleChanged(e)
		If Me.Visible Then
			ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32())
		End If
	End Sub
	Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
		Me.Close()
	End Sub
	
	
    ''' <summary>
    ''' Sizes and places the window, resolves the pipeline type, and fills either listman or
    ''' listground. It returns early, leaving the list empty, when the project file is missing or
    ''' the query finds no rows.
    ''' </summary>
    Private Sub pipes_dh_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim project As String
        Dim ri, noofpips As Short
        Dim QrecpipesPlan As DAO.Recordset
        Dim QrecGroundStations As DAO.Recordset
        Dim SQLdefpipesPlan As Object
        Dim PipeNum As Integer
        Dim Item As ListViewItem
        Dim CounterGroundRow, CounterManRow As Short
        Dim counterlistdesign As Short
        Dim genParams As GeneralParameters.Parameters
        Dim r As Short

        ' The handler at the end is empty, so an error stops loading silently and the form stays
        ' open with whatever rows were added so far.
        On Error GoTo ErrHandler
        generalParam.readparameters(genParams)
        If MODULE11.AppVerEnum = AppVersion.acadV Then
            Me.Icon = My.Resources.CC10
        Else
            Me.Icon = My.Resources.zwcadcivil
        End If
        Dim ScreenRes As Short
        Dim Monitors As Single
        ' Monitors is never assigned, so this passes 0, the screen-width metric named in the
        ' trailing comment.
        ScreenRes = GetSystemMetrics(Monitors) 'SM_CXSCREEN
        Dim ScreenRes1 As Short
        ScreenRes1 = GetSystemMetrics(31)
        TooldH.AutoSize = False
        TooldH.ImageScalingSize = imageScalingSize
        TooldH.AutoSize = True
        TooldH.Renderer = New ToolStripOverride()
        ' Picks the window position from the screen width, with separate cases for 800, 1024 and
        ' 640 pixels and a slightly larger window for any other width. Twip values are divided by
        ' twips per pixel; at 15 twips per pixel, the 1024 case puts the left edge at 5800 / 15 ≈
        ' 387 px.
        If ScreenRes = 800 Then
            ' The height grows by 15 twips for each unit that the second metric exceeds 18. For
            ' example, a value of 22 gives 5700 + 4 × 15 = 5760 twips.
            r = SetWindowPos(Me.Handle.ToInt32, 0, 4800 / Compatibility.VB6.TwipsPerPixelX(), 1200 / Compatibility.VB6.TwipsPerPixelY(), 2830 / Compatibility.VB6.TwipsPerPixelX(), (5700 + ((ScreenRes1 - 18) * 15)) / Compatibility.VB6.TwipsPerPixelY(), 512)
        ElseIf ScreenRes = 1024 Then
            r = SetWindowPos(Me.Handle.ToInt32, 0, 5800 / Compatibility.VB6.TwipsPerPixelX(), 2200 / Compatibility.VB6.TwipsPerPixelY(), 2830 / Compatibility.VB6.TwipsPerPixelX(), (5700 + ((ScreenRes1 - 18) * 15)) / Compatibility.VB6.TwipsPerPixelY(), 512)
        Else
            If ScreenRes = 640 Then
                r = SetWindowPos(Me.Handle.ToInt32, 0, 3800 / Compatibility.VB6.TwipsPerPixelX(), 200 / Compatibility.VB6.TwipsPerPixelY(), 2830 / Compatibility.VB6.TwipsPerPixelX(), (5700 + ((ScreenRes1 - 18) * 15)) / Compatibility.VB6.TwipsPerPixelY(), 512)
            Else
                r = SetWindowPos(Me.Handle.ToInt32, 0, 5800 / Compatibility.VB6.TwipsPerPixelX(), 2200 / Compatibility.VB6.TwipsPerPixelY(), 2950 / Compatibility.VB6.TwipsPerPixelX(), (5800 + ((ScreenRes1 - 18) * 15)) / Compatibility.VB6.TwipsPerPixelY(), 512)
            End If
        End If
        ' The pipes database sits beside the project under the same name with a .pip extension.
        ' Dir returns an empty string when that file does not exist.
        project = MODULE11.project & ".pip"
        If Dir(project, FileAttribute.Normal) = "" Then
            Exit Sub
        End If
        OpenpipesDB(pipesdb)
        ' define and open the recordset
        QrecpipesPlan = pipesdb.OpenRecordset("select * from pipes_list where pipes_name ='" & Replace(CStr(PipesSectionsAcad_frm.cmbPipelineName.SelectedItem), "'", "''") & "'", DAO.RecordsetTypeEnum.dbOpenDynaset)
        ' Return the pipeline type according to the pipeline name
        If QrecpipesPlan.RecordCount > 0 Then
            ' A pipes_list row whose pipes_type is null, or no row at all for the selected name,
            ' falls back to the default type from the general parameters.
            If Not IsDBNull(QrecpipesPlan.Fields("pipes_type").Value) Then
                PipeType = QrecpipesPlan.Fields("pipes_type").Value
            Else
                PipeType = genParams.Piptype
            End If
        Else
            PipeType = genParams.Piptype
        End If
        ' Gas cables and sewer cables use listground, and every other type uses listman. The same
        ' test is repeated below, and in Markallbutton_Click and okbutton_Click, so all of these
        ' must agree on the split.
        If PipeType <> enumpipestype.gascable And PipeType <> enumpipestype.sewercable Then
            listground.Visible = False
            listman.Visible = True
            listman.Height = Compatibility.VB6.TwipsToPixelsY(3600)
        Else
            listground.Visible = True
            listman.Visible = False
            Me.Text = "Select stations"
            Label2.Text = "Exsisting ground"
        End If

        If PipeType <> enumpipestype.gascable And PipeType <> enumpipestype.sewercable Then
            ' The manhole and ground data are refreshed for the selected pipeline and topo choice
            ' before the manholes table is read, so the list shows current values.
            ri = PipesSections.UpdatemanholesDetails(pipesdb, PipesSectionsAcad_frm.cmbPipelineName.Text, PipesCadVersion) 'update man
            UpdateGround(pipesdb, PipesSectionsAcad_frm.cmbPipelineName.Text, PipesSectionsAcad_frm.combo_topo.SelectedIndex, PipesCadVersion) 'update ground
            PipeNum = GetpipesID(pipesdb, PipesSectionsAcad_frm.cmbPipelineName.Text, False)
            ' Add condition for sewer cable to validation if the pipe is a sewer cable
            If PipeType <> enumpipestype.gascable And PipeType <> enumpipestype.sewercable Then
                listground.Visible = False
                listman.Visible = True
                SQLdefpipesPlan = pipesdb.CreateQueryDef("", "select manholes_name,manholes_st, ground, manholes_st FROM manholes WHERE pipes_id=" & PipeNum & " ORDER BY manholes_st ASC")
                QrecGroundStations = SQLdefpipesPlan.OpenRecordset
                If QrecGroundStations.RecordCount = 0 Then
                    Exit Sub
                End If
                ' A DAO dynaset reports an accurate RecordCount only after moving to the last
                ' record, so the code moves last and then back to the first record before counting
                ' rows.
                QrecGroundStations.MoveLast()
                QrecGroundStations.MoveFirst()
                noofpips = QrecGroundStations.RecordCount
                For CounterManRow = 1 To noofpips
                    ' Rows with a null name or station are skipped. This makes listman shorter
                    ' than the recordset, and its indexes no longer line up with the database
                    ' rows.
                    If Not IsDBNull(QrecGroundStations.Fields("manholes_name").Value) And Not IsDBNull(QrecGroundStations.Fields("manholes_st").Value) Then
                        Item = New ListViewItem(CStr(QrecGroundStations.Fields("manholes_name").Value))
                        ' The list shows only the name and the formatted station. The OK handler
                        ' later finds elevations by the list index.
                        Item.SubItems.Add(makeC(QrecGroundStations.Fields("manholes_st")))
                        listman.Items.Add(Item)
                    End If
                    QrecGroundStations.MoveNext()
                Next
            Else
                Me.Text = "Select stations"
                listground.Visible = True
                listman.Visible = False
                SQLdefpipesPlan = pipesdb.CreateQueryDef("", "select ground_station,ground_elevation from existing_ground where pipes_id=" & PipeNum & " ORDER BY ground_station ASC")
                QrecGroundStations = SQLdefpipesPlan.OpenRecordset
                If QrecGroundStations.RecordCount = 0 Then
                    Exit Sub
                End If
                QrecGroundStations.MoveLast()
                QrecGroundStations.MoveFirst()
                noofpips = QrecGroundStations.RecordCount
                For CounterGroundRow = 1 To noofpips
                    Item = New ListViewItem(makeC(QrecGroundStations.Fields("ground_station").Value))
                    Item.SubItems.Add(makeC(QrecGroundStations.Fields("ground_elevation").Value))
                    listman.Items.Add(Item)
                    QrecGroundStations.MoveNext()
                Next
            End If
        Else

            If PipeType <> enumpipestype.gascable And PipeType <> enumpipestype.sewercable Then
                listground.Visible = False
                listman.Visible = True
            Else
                listground.Visible = True
                listman.Visible = False
                Me.Text = "Select stations"
                Label2.Text = "  Design"
                Label2.Left = Compatibility.VB6.TwipsToPixelsX(970)
                Label2.Width = Compatibility.VB6.TwipsToPixelsX(660)
                If PipeType = enumpipestype.gascable Then
                    ' Row 0 of the grid is skipped. A row is copied only when columns 1 and 2 are
                    ' both non-empty and numeric; column 3 is copied as the subitem without any
                    ' check.
                    For counterlistdesign = 1 To PipesSectionsAcad_frm.listdesign.Rows - 1
                        If PipesSectionsAcad_frm.listdesign.get_TextMatrix(counterlistdesign, 1) <> "" And PipesSectionsAcad_frm.listdesign.get_TextMatrix(counterlistdesign, 2) <> "" And IsNumeric(PipesSectionsAcad_frm.listdesign.get_TextMatrix(counterlistdesign, 1)) And IsNumeric(PipesSectionsAcad_frm.listdesign.get_TextMatrix(counterlistdesign, 2)) Then
                            Item = New ListViewItem(ConvertPoint(PipesSectionsAcad_frm.listdesign.get_TextMatrix(counterlistdesign, 1).ToString))
                            Item.SubItems.Add(ConvertPoint(PipesSectionsAcad_frm.listdesign.get_TextMatrix(counterlistdesign, 3)))
                            listground.Items.Add(Item)
                        End If
                    Next
                Else
                    For counterlistdesign = 1 To PipesSectionsAcad_frm.listcables.Rows - 1
                        If PipesSectionsAcad_frm.listcables.get_TextMatrix(counterlistdesign, 1) <> "" And PipesSectionsAcad_frm.listcables.get_TextMatrix(counterlistdesign, 2) <> "" And IsNumeric(PipesSectionsAcad_frm.listcables.get_TextMatrix(counterlistdesign, 1)) And IsNumeric(PipesSectionsAcad_frm.listcables.get_TextMatrix(counterlistdesign, 2)) Then
                            ' Each cable entry is a single string, the station and the column-2
                            ' value joined by a comma. okbutton_Click splits it at the first
                            ' comma, so the station text must not contain one.
                            listground.Items.Add(makestring(PipesSectionsAcad_frm.listcables.get_TextMatrix(counterlistdesign, 1), False) & "," & makeC(PipesSectionsAcad_frm.listcables.get_TextMatrix(counterlistdesign, 2)))
                        End If
                    Next
                End If
            End If
        End If

        Exit Sub
ErrHandler:
    End Sub
	
	''' <summary>
	''' Closes the database when the form closes, whichever way it was closed.
	''' </summary>
	Private Sub pipes_dh_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Closepipesdb(pipesdb)
	End Sub
	''' <summary>
	''' Turns on multi-select and selects every item in the list that the load handler filled for
	''' the current PipeType. Sewer and gas cables both use listground, and the other types use
	''' listman.
	''' </summary>
	Private Sub Markallbutton_Click()
		Dim counter As Short
		Dim genParams As GeneralParameters.Parameters
		generalParam.readparameters(genParams)
		If PipeType = enumpipestype.sewercable Then 'cables
			listground.MultiSelect = True
			For counter = 0 To listground.Items.Count - 1
				listground.Items(counter).Selected = True
			Next 
		ElseIf PipeType <> enumpipestype.gascable Then 
			listman.MultiSelect = True
			For counter = 0 To listman.Items.Count - 1
				listman.Items(counter).Selected = True
			Next 
		Else
			listground.MultiSelect = True
			For counter = 0 To listground.Items.Count - 1
				listground.Items(counter).Selected = True
			Next 
		End If
	End Sub
	''' <summary>
	''' Each branch applies dH only to selected items, matching grid rows by station, and then
	''' closes the form. A zero dH closes the cable forms without changes but leaves the manhole
	''' form open.
	''' </summary>
	Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim sdh As String
		Dim t1, t2 As Double
		Dim pipenum As Integer
		Dim counter As Short
		Dim t, ts As String
		Dim genParams As GeneralParameters.Parameters
        Dim MansNames() As String
		Dim newstatoin As Single
        Dim stationsorted() As Double
		Dim stationorgin() As Single
		Dim topelevationorgin As Double
		Dim bottomelevationorgin() As Double
		Dim LuminaireDataorgin() As String
		Dim CounterNum As Short
        Dim Stations() As Single, Types As Short
        Dim LuminaireDataSort() As Short
        Dim TopElev() As Single
        Dim ds() As String, Hasilat() As Single, Sectype() As Single
        Dim SewersName() As String
        Dim TopElev1() As Double
        Dim j, counter3 As Short
        Dim Cables() As String, Types1() As String
        Dim ds1() As Single, DesignType() As String
        Dim ManLuminaire() As Single

		' An error ends the handler with a message. Grid cells changed before the error keep their new
		' values.
		On Error GoTo ErrHandler
		generalParam.readparameters(genParams)
		' For sewer cables, dH comes from the text box. Every listcables row whose column-1
		' station equals the selected item's station gets dH added to column 5. For example, 2.50
		' with a dH of 0.3 becomes 2.80.
		If PipeType = enumpipestype.sewercable Then 'cables
			sdh = PortVal(Text_dh.Text)
			If CDbl(sdh) = 0 Then
			Else
                For counter = 0 To listground.Items.Count - 1
                    If listground.Items(counter).Selected Then
                        t1 = InStr(listground.Items(counter).Text, ",")
                        ' The text before the first comma is the station, used for matching; the
                        ' part after the comma is the column-2 value.
                        t = Mid(listground.Items(counter).Text, 1, t1 - 1)
                        ts = Mid(listground.Items(counter).Text, t1 + 1)
                        newstatoin = CSng(ts) + CDbl(sdh)
                        For counter3 = 1 To PipesSectionsAcad_frm.listcables.Rows - 1
                            ' Stations are compared as numbers through PortVal, so differently
                            ' formatted text with the same value still matches. Every matching row
                            ' is updated, not only the first.
                            If PortVal(t) = PortVal(PipesSectionsAcad_frm.listcables.get_TextMatrix(counter3, 1)) And PipesSectionsAcad_frm.listcables.get_TextMatrix(counter3, 1) <> "" Then
                                PipesSectionsAcad_frm.listcables.set_TextMatrix(counter3, 5, makeC(CDbl(sdh) + PortVal(PipesSectionsAcad_frm.listcables.get_TextMatrix(counter3, 5))))
                                ' Moves the grid's current cell to the edited row, ending on
                                ' column 7.
                                PipesSectionsAcad_frm.listcables.row = counter3
                                PipesSectionsAcad_frm.listcables.col = 5
                                PipesSectionsAcad_frm.listcables.col = 7
                            End If
                        Next
                    End If
                Next

                ' When the last grid row holds a station, a blank row is added so an empty entry
                ' row remains available.
                If PipesSectionsAcad_frm.listcables.get_TextMatrix(PipesSectionsAcad_frm.listcables.Rows - 1, 1) <> "" Then
                    PipesSectionsAcad_frm.listcables.AddItem("", 0)
                End If
			End If
			Me.Close()
		ElseIf PipeType <> enumpipestype.gascable Then 
            ' Manhole pipelines ask for dH in an input box. A value that PortVal reads as zero
            ' exits without closing, so the user can choose again.
            sdh = InputBox("Enter dH:", "Add dH to manholes", "")
            If PortVal(sdh) = 0 Then
                Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
                Exit Sub
            End If
            If Dir(MODULE11.project & ".pip", FileAttribute.Normal) = "" Then
                Exit Sub
            End If
            pipenum = GetpipesID(pipesdb, PipesSectionsAcad_frm.cmbPipelineName.Text, False)
            ' Both loaders fill their output arrays from the database for this pipeline. Only
            ' stationsorted and Stations are used below.
            GetDat1(pipesdb, pipenum, MansNames, stationsorted, TopElev, TopElev1, bottomelevationorgin, Types, ds, Sectype, SewersName)
            Getdat2(pipesdb, pipenum, Cables, LuminaireDataorgin, Types1, Hasilat, stationorgin, ManLuminaire, Stations, ds1, DesignType, LuminaireDataSort)
            For counter = 0 To listman.Items.Count - 1
                If listman.Items(counter).Selected Then
                    ' The list index is used directly as the array index. This assumes listman
                    ' holds the same rows in the same order as the arrays, which breaks if any
                    ' rows were skipped during load.
                    topelevationorgin = Stations(counter) + PortVal(sdh)
                    For j = 1 To PipesSectionsAcad_frm.listmanholes.Rows - 1
                        CounterNum = 1
                        If PipesSectionsAcad_frm.listmanholes.get_TextMatrix(j, 2) <> "" And IsNumeric(PipesSectionsAcad_frm.listmanholes.get_TextMatrix(j, 2)) Then
                            ' The array station is passed through makeC before it is compared, so
                            ' it is rounded to the same display format as the grid text. This lets
                            ' equal stations match exactly.
                            t1 = CDbl(makeC(stationsorted(counter)))
                            t2 = CDbl(PipesSectionsAcad_frm.listmanholes.get_TextMatrix(j, 2))
                            If t1 = t2 Then
                                ' The matching row gets the new top elevation in column 4, and
                                ' column 7 is cleared.
                                PipesSectionsAcad_frm.listmanholes.set_TextMatrix(j, 4, makeC(topelevationorgin))
                                PipesSectionsAcad_frm.listmanholes.set_TextMatrix(j, 7, "")
                                PipesSectionsAcad_frm.listmanholes.row = j
                                PipesSectionsAcad_frm.listmanholes.col = 4
                                PipesSectionsAcad_frm.listmanholes.col = 5
                            End If
                        End If
                    Next
                End If
            Next
            Me.Close()
        Else
            ' Gas cables subtract dH from column 4 of the matching listdesign rows, the opposite
            ' sign to the sewer branch. For example, 1.20 with a dH of 0.3 becomes 0.90.
            sdh = PortVal(Text_dh.Text)
            If CDbl(sdh) = 0 Then
            Else
                For counter = 0 To listground.Items.Count - 1
                    If listground.Items(counter).Selected Then
                        t = listground.Items(counter).Text
                        ' In WinForms, SubItems(0) is the item's own text, so ts holds the
                        ' station, not the column-3 subitem.
                        ts = listground.Items(counter).SubItems(0).Text
                        newstatoin = CSng(ts) + CDbl(sdh)
                        For counter3 = 1 To PipesSectionsAcad_frm.listdesign.Rows - 1
                            If PortVal(t) = PortVal(PipesSectionsAcad_frm.listdesign.get_TextMatrix(counter3, 1)) And PipesSectionsAcad_frm.listdesign.get_TextMatrix(counter3, 1) <> "" Then
                                PipesSectionsAcad_frm.listdesign.set_TextMatrix(counter3, 4, makeC(PortVal(PipesSectionsAcad_frm.listdesign.get_TextMatrix(counter3, 4)) - CDbl(sdh)))
                                PipesSectionsAcad_frm.listdesign.row = counter3
                                PipesSectionsAcad_frm.listdesign.col = 4
                                PipesSectionsAcad_frm.listdesign.col = 7
                            End If
                        Next
                    End If
                Next

                If PipesSectionsAcad_frm.listdesign.get_TextMatrix(PipesSectionsAcad_frm.listdesign.Rows - 1, 1) <> "" Then
                    PipesSectionsAcad_frm.listdesign.AddItem("", 0)
                End If
            End If
            Me.Close()
        End If

        Exit Sub
' Shows the error text. The form stays open, and any grid cells already changed keep their new
' values.
ErrHandler:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub
	
    ''' <summary>
    ''' Only the toolbar item named "All" is handled; it selects every entry in the visible list.
    ''' </summary>
    Private Sub TooldH_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles TooldH.ItemClicked
        Dim ItemName As String = e.ClickedItem.Name
        Select Case ItemName
            Case "All"
                Markallbutton_Click()
        End Select
    End Sub
End Class
