' Implements a form for viewing and editing the culverts of one road at a time, backed by a DAO
' project database and shared parameter settings. The selected road's culverts live in
' CurrentRoadCulverts, whose array index r matches grid row r of CulvertsList. Row 0 is the header
' and the last row is kept blank for new entries. UpdateCulverts copies the grid into that
' structure and FillCulvertsList copies it back, so every save, recompute or report first calls
' UpdateCulverts. The coefficient, frequency and compute-frequency checkbox are written back to
' the general parameters before each action that may use them.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

''' <summary>
''' Only one road's culverts are held at a time, so switching roads and closing the form must store
''' the current set before the structure is reset.
''' </summary>
Friend Class RoadCulverts
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Road names read from roadslist; after loading it always has one unused trailing slot, so
	''' RoadNum rather than UBound gives the count.
	''' </summary>
	Dim RoadsArray() As String
	Dim RoadNum As Short
	''' <summary>
	''' Grid row r maps to CulvertsArray(r); slots 0 to 50 are initialized, and num is the count of
	''' used rows starting at index 1.
	''' </summary>
	Dim CurrentRoadCulverts As rCulverts
	Dim ChangeCul As Boolean
    ''' <summary>
    ''' The checkbox is stored inverted: checked saves ComputeCulvertsFriq as False, unchecked as
    ''' True.
    ''' </summary>
    Private Sub cmdApplyCulverts_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApplyCulverts.Click
        Dim temprp As GeneralParameters.Parameters
        On Error GoTo L0
        GlobalParams.generalParam.readparameters(temprp)
        temprp.CulvertsCoof = CSng(Coof.Text)
        temprp.CulvertsFrequency = CSng(Freq.Text)
        If ComputeFreq.CheckState = System.Windows.Forms.CheckState.Checked Then
            temprp.ComputeCulvertsFriq = False
        Else
            temprp.ComputeCulvertsFriq = True
        End If
        GlobalParams.generalParam.writeparameters(temprp)
        ew.ProgressBar.Value = 0
        ew.ProgressBar.Visible = True
        ' Grid edits must reach CurrentRoadCulverts before the recompute reads it, and the grid is
        ' refilled afterwards from the same structure.
        UpdateCulverts()
        ew.ProgressBar.Value = 5
        UpdateCulvertsByroad()
        ew.ProgressBar.Value = 50
        FillCulvertsList(CurrentRoadCulverts)
        CulvertsList.row = 1
        ' Selects the first culvert and shows its dimensions, as a user click would.
        CulvertsList_ClickEvent(CulvertsList, New System.EventArgs())
        ACADrefresh("")
        ew.ProgressBar.Value = 100
        UnloadProgbar()
        Exit Sub
L0:
        ErrorMsg()
    End Sub
	
	Private Sub CulvertsList_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CulvertsList.ClickEvent
		PaintROW(CulvertsList, 2, 1)
		UpdateDimensionsList(CulvertsList.row)
	End Sub
	
	Private Sub CulvertsList_LeaveCell(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CulvertsList.LeaveCell
		' Column 2 (area) always shows the stored wArea after a cell is left, so an edit typed
		' there is replaced by the array value.
		If CulvertsList.col = 2 Then
			Dim crow As Short = CulvertsList.row
			With CurrentRoadCulverts.CulvertsArray(crow)
					CulvertsList.set_TextMatrix(crow, 2, .wArea)
			End With
		End If
	End Sub
	
	Private Sub CulvertsList_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CulvertsList.Leave
		On Error GoTo L0
		UpdateCulverts()
		Exit Sub
L0: ErrorMsg()
	End Sub
	
	''' <summary>
	''' Rebuilds the dimensions grid for culvert indc: Rows = 1 keeps only the header, each
	''' non-empty dimension string gets its own row, and empty entries are skipped.
	''' </summary>
	Sub UpdateDimensionsList(ByRef indc As Short)
		Dim i, UBoundNewList, varia As Short
		On Error GoTo L0
		DimensionsList.Rows = 1
		For i = 0 To UBound(CurrentRoadCulverts.CulvertsArray(indc).Dimensions)
			If CurrentRoadCulverts.CulvertsArray(indc).Dimensions(i) <> "" Then
				DimensionsList.AddItem("", 0)
				DimensionsList.set_TextMatrix(DimensionsList.Rows - 1, 0, CurrentRoadCulverts.CulvertsArray(indc).Dimensions(i))
			End If
		Next 
		UBoundNewList = DimensionsList.Rows - 1
		varia = UBoundNewList
		' When no dimension was added this checks header row 0. Otherwise it checks the last
		' dimension row, so a blank row is appended for a new entry.
		If DimensionsList.get_TextMatrix(varia, 0) <> "" Then
			DimensionsList.AddItem("", 0)
		End If
		Exit Sub
L0: ErrorMsg()
	End Sub
	
	Private Sub CulvertsList_RowColChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CulvertsList.RowColChange
		' GetAsyncKeyState is negative while the key is held down, so the dimensions list follows
		' only keyboard navigation; clicks go through CulvertsList_ClickEvent.
		If ((GetAsyncKeyState(Keys.Down) < 0) Or (GetAsyncKeyState(Keys.Up) < 0)) Then
			ChangeCul = True
			UpdateDimensionsList(CulvertsList.row)
		End If
	End Sub
	Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
		Close_Pane()
		Me.Close()
	End Sub
	
	
	''' <summary>
	''' Rebuilds num from the grid rather than adding to it. Rows 1 to Rows-2 are read, leaving out
	''' the header and the trailing blank row: with Rows = 5 it reads rows 1 to 3 and num becomes 3.
	''' </summary>
	Private Sub UpdateCulverts()
		On Error GoTo L0
		CurrentRoadCulverts.num = 0
		CurrentRoadCulverts.RoadId = Globalvalue
		Dim r As Short
		For r = 1 To CulvertsList.Rows - 2
			CurrentRoadCulverts.num = CurrentRoadCulverts.num + 1
			' An empty or non-numeric station or area makes CSng fail and jumps to L0, leaving num
			' at the rows read so far.
			CurrentRoadCulverts.CulvertsArray(r).Station = CSng(CulvertsList.get_TextMatrix(r, 1))
			CurrentRoadCulverts.CulvertsArray(r).wArea = CSng(CulvertsList.get_TextMatrix(r, 2))
			' Blank rainfall or duration cells keep whatever value the array slot already held,
			' rather than writing zero.
			If CulvertsList.get_TextMatrix(r, 3) <> "" Then CurrentRoadCulverts.CulvertsArray(r).Rainfall = CShort(CulvertsList.get_TextMatrix(r, 3))
			If CulvertsList.get_TextMatrix(r, 4) <> "" Then CurrentRoadCulverts.CulvertsArray(r).RainDurance = CShort(CulvertsList.get_TextMatrix(r, 4))
		Next 
		Exit Sub
L0: ErrorMsg()
	End Sub
	
	Private Sub RoadCulverts_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim temprp As GeneralParameters.Parameters
        On Error GoTo L0
        ReDim RoadsArray(0)
		CurrentRoadCulverts.Initialize()
		Dim i As Short
		Dim sstr0, sstr1 As String
		' Slots 0 to 50 are initialized so any grid row up to 50 has a ready entry.
		For i = 0 To 50
			CurrentRoadCulverts.CulvertsArray(i).Initialize()
		Next 
        ToolCulverts.AutoSize = False
        ToolCulverts.ImageScalingSize = GlobalParams.imageScalingSize
        ToolCulverts.AutoSize = True
        ToolCulverts.Renderer = New ToolStripOverride
        If Not FLAG1 Then
            CreateROADB()
            ' From here on errors in this procedure are skipped rather than sent to L0, so closing
            ' a workspace or database that is not open does not stop loading.
            On Error Resume Next
            ws.Close()
            db.Close()
            ws = Nothing
            db = Nothing
            ws = DAODBEngine_definst.Workspaces.Item(0)
            db = ws.OpenDatabase(project & ".rod")
            DbOpen = True
        Else
            ' With FLAG1 set the database is opened only when the project's .rod file already
            ' exists.
            If Dir(project & ".rod") <> "" Then
                DbOpen = False
                ws = DAODBEngine_definst.Workspaces.Item(0)
                db = ws.OpenDatabase(project & ".rod")
                DbOpen = True
            End If
        End If

        Call GetRoadsArray()
		If RoadNum > 0 Then
			For i = 0 To RoadNum - 1
				Roadselect.Items.Add(RoadsArray(i))
			Next i
		End If

		Dim j As Short
        GlobalParams.generalParam.readparameters(temprp)
        If Roadselect.Items.Count > 0 Then
            Dim k As Short
            For k = 1 To Roadselect.Items.Count
                For j = 0 To Rod_Lr - 1
                    Dim Rodclayraux As Short
                    ' Each road k gets its own block of Rod_Lr layers: for k = 2 and Rod_Lr = 5
                    ' the block starts at RoadsLayer + 5. Each name is the matching base layer
                    ' name with its last character dropped, trimmed, and k appended.
                    Rodclayraux = RoadsLayer + (k * Rod_Lr) - Rod_Lr
                    protocol(Rodclayraux + j) = Trim(VB.Left(layersNamesGlobal(RoadsLayer + j), Len(layersNamesGlobal(RoadsLayer + j)) - 1)) & k
                    layersNamesGlobal(Rodclayraux + j) = Trim(VB.Left(layersNamesGlobal(RoadsLayer + j), Len(layersNamesGlobal(RoadsLayer + j)) - 1)) & k
                Next j
                layersScaleIndex(RoadsLayer + (k * Rod_Lr) - Rod_Lr) = CShort(temprp.ScaTA)
            Next k
        End If
        Call AddToDB()
        GlobalParams.generalParam.readparameters(temprp)
        sstr0 = CStr(temprp.CurrentRoad1)
        sstr1 = CStr(temprp.currentroadname)
        ' Restores the last selected road only when the saved index is within the list; setting
        ' SelectedIndex here fires Roadselect_SelectedIndexChanged, which loads that road's
        ' culverts.
        If (Roadselect.Items.Count > 0) And (CDbl(sstr0) <= (Roadselect.Items.Count - 1)) Then
            Roadselect.SelectedIndex = CInt(sstr0)
        End If
        Coof.Text = Format(temprp.CulvertsCoof, "0.0")
        ' Defaults apply when the stored values are empty or zero: coefficient 0.4 and frequency
        ' 10.
        If Coof.Text = "" Or CSng(Coof.Text) = 0 Then Coof.Text = "0.4"
        Freq.Text = CStr(temprp.CulvertsFrequency)
        If Freq.Text = "" Or Freq.Text = "0" Then Freq.Text = "10"
        If CBool(temprp.ComputeCulvertsFriq) Then
            ComputeFreq.CheckState = Windows.Forms.CheckState.Unchecked
        Else
            ComputeFreq.CheckState = Windows.Forms.CheckState.Checked
        End If
        Exit Sub
L0: ErrorMsg()
    End Sub
	
	''' <summary>
	''' Opens the database only when it is not already open, and closes it again only in that case,
	''' so a connection owned by the caller stays open.
	''' </summary>
	Private Sub GetRoadsArray()
		Dim close_db As Boolean
		On Error GoTo L0
		If DbOpen = False Then
			OpenDb()
			close_db = True
		End If
		Dim sql As String
		sql = "select * from roadslist"
		Dim rs As DAO.Recordset
        rs = db.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)
		RoadNum = 0
		If rs.RecordCount <> 0 Then
			rs.MoveFirst()
			Do Until rs.EOF
				RoadsArray(UBound(RoadsArray)) = rs.Fields.Item("roadname").Value
				RoadNum = RoadNum + 1
				' The array grows after each stored name, so every record fills the slot made by
				' the previous step.
				ReDim Preserve RoadsArray(UBound(RoadsArray) + 1)
				rs.MoveNext()
			Loop 
		End If
		rs.Close()
		rs = Nothing
		If close_db Then
			CloseDb()
			DbOpen = False
		End If
		Exit Sub
L0: ErrorMsg()
	End Sub

	Private Sub RoadCulverts_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        Dim temprp As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(temprp)
		temprp.CurrentRoad1 = Roadselect.SelectedIndex
        ' Saves under Globalvalue when a road is loaded, and also when the grid holds at most the
        ' header and blank row. After DeleteCulverts cleared RoadId, that second case stores the
        ' empty set for the road.
        If CurrentRoadCulverts.RoadId <> "" Or CulvertsList.Rows <= 2 Then Call SetRoadCulverts(Globalvalue, CurrentRoadCulverts)
		If Coof.Text <> "" Then temprp.CulvertsCoof = CSng(Coof.Text)
		If Freq.Text <> "" Then temprp.CulvertsFrequency = CSng(Freq.Text)
		If ComputeFreq.CheckState = System.Windows.Forms.CheckState.Checked Then
			temprp.ComputeCulvertsFriq = False
		Else
			temprp.ComputeCulvertsFriq = True
        End If
        GlobalParams.generalParam.writeparameters(temprp)
		' The structure is reset so a later opening of the form does not see this road's culverts.
		With CurrentRoadCulverts
			Clear(.CulvertsArray)
			Dim r As Integer
			For r = 0 To 50
				.CulvertsArray(r).Initialize()
			Next 
			.num = 0
			.RoadId = ""
		End With
	End Sub
	
	Private Sub Roadselect_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect.SelectedIndexChanged
		Dim strc As String
		Dim Roadid As String
		On Error GoTo L0
		' Skipped when Roadselect_Enter has already saved and reset the structure, because it
		' leaves RoadId empty.
		If CurrentRoadCulverts.RoadId <> "" Then
			Call UpdateCulverts()
			Call SetRoadCulverts(CurrentRoadCulverts.RoadId, CurrentRoadCulverts)
			With CurrentRoadCulverts
				Clear(.CulvertsArray)
				Dim r As Integer
				For r = 0 To 50
					.CulvertsArray(r).Initialize()
				Next 
				.num = 0
				.RoadId = ""
			End With
			DimensionsList.Clear()
			DimensionsList.Rows = 2
		End If
		strc = Roadselect.Text
		Roadid = getroadid(strc)
		' Globalvalue becomes the active road id, which later saves in this form read.
		Globalvalue = Roadid
		GetRoadCulverts(Roadid, CurrentRoadCulverts)
		CurrentRoadCulverts.RoadId = Roadid
		If CurrentRoadCulverts.num > 0 Then
			FillCulvertsList(CurrentRoadCulverts)
			CulvertsList.row = 1
			CulvertsList_ClickEvent(CulvertsList, New System.EventArgs())
		Else
			' A road without culverts gets a header row plus one blank row; FormatString supplies
			' the column captions.
			CulvertsList.Rows = 2
			CulvertsList.Clear()
			CulvertsList.FormatString = "< No. |<St.      |<A [du.]  |<i [m/hr]|<t [min]"
		End If
		Exit Sub
L0: ErrorMsg()
    End Sub

    ''' <summary>
    ''' Rows = 1 keeps the header; rows 1 to num receive culverts 1 to num, and one blank row is
    ''' appended for a new entry.
    ''' </summary>
    Private Sub FillCulvertsList(ByRef Culverts As rCulverts)
        Dim j As Short
        On Error GoTo L0
        CulvertsList.row = CulvertsList.Rows - 1
        CulvertsList.Rows = 1
        For j = 1 To Culverts.num
            CulvertsList.AddItem("", 0)
            CulvertsList.set_TextMatrix(j, 0, Culverts.CulvertsArray(j).Name)
            CulvertsList.set_TextMatrix(j, 1, CStr(Culverts.CulvertsArray(j).Station))
            CulvertsList.set_TextMatrix(j, 2, CStr(Culverts.CulvertsArray(j).wArea))
            CulvertsList.set_TextMatrix(j, 3, CStr(Culverts.CulvertsArray(j).Rainfall))
            CulvertsList.set_TextMatrix(j, 4, CStr(Culverts.CulvertsArray(j).RainDurance))
        Next j
        CulvertsList.AddItem("", 0)
        Exit Sub
L0: ErrorMsg()
    End Sub

    ''' <summary>
    ''' Has no error handler of its own, so a failure here goes to the handler of cmdApplyCulverts.
    ''' </summary>
    Private Sub UpdateCulvertsByroad()
        Dim TempRp As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(TempRp)
        TempRp.CulvertsCoof = CSng(Coof.Text)
        TempRp.CulvertsFrequency = CSng(Freq.Text)
        If ComputeFreq.CheckState = System.Windows.Forms.CheckState.Checked Then
            TempRp.ComputeCulvertsFriq = False
        Else
            TempRp.ComputeCulvertsFriq = True
        End If
        GlobalParams.generalParam.writeparameters(TempRp)
        Dim i, o As Short
        Dim btypstr, bottypstr As String
        Dim stastr, staostr As String
        Dim currentroadidstr, tupd As String
        Dim layerValue As Single
        Dim tabout() As String
        Dim sta(), wa() As Double
        Dim dpt(), tperi(), tmann() As Single
        Dim tdiam As Short
        ' Roads are numbered from 1 here, one above their list index.
        i = Roadselect.SelectedIndex + 1
        '    =============================================
        o = i
        ' Layers 36 and 37 are looked up for this road, and o is set from i before each lookup.
        ' The returned type and station strings are passed to CulvertsNew, and each layer is
        ' switched on and marked in cil.
        GetLayer(36, btypstr, stastr, o, layerValue) 'Get the frst layer
        isLayerOn(o) = 1
        Call addtofileslist("l" & o)
        cil(o) = True
        o = i
        GetLayer(37, bottypstr, staostr, o, layerValue) 'Get the frst layer
        isLayerOn(o) = 1
        Call addtofileslist("l" & o)
        cil(o) = True
        '    =============================================
        tupd = Globalvalue
        ' Globalvalue is switched to the loaded road for the road-data read and restored
        ' afterwards.
        Globalvalue = CurrentRoadCulverts.RoadId
        currentroadidstr = Globalvalue
        Call GEtRoadData(tabout, sta, wa, dpt, tperi, tmann, tdiam, currentroadidstr, False, "")
        Call CulvertsNew(CurrentRoadCulverts.RoadId, sta, wa, dpt, tperi, tmann, tdiam, btypstr, stastr, bottypstr, staostr, CurrentRoadCulverts)
        Globalvalue = tupd
    End Sub
	''' <summary>
	''' Entering the combo stores the current grid under the active road and empties the structure
	''' before the user can pick another road.
	''' </summary>
	Private Sub Roadselect_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Roadselect.Enter
		On Error GoTo L0
		Call UpdateCulverts()
        Dim TempRp As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(TempRp)
        TempRp.CurrentRoad1 = Roadselect.SelectedIndex
		Call SetRoadCulverts(Globalvalue, CurrentRoadCulverts)
		GlobalParams.generalParam.writeparameters(TempRp)
		With CurrentRoadCulverts
			Clear(.CulvertsArray)
			Dim r As Integer
			For r = 0 To 50
				.CulvertsArray(r).Initialize()
			Next 
			.num = 0
			.RoadId = ""
		End With
		Exit Sub
L0: ErrorMsg()
	End Sub
	
	Private Sub UpCulvertsTool()
        Dim TempRp As GeneralParameters.Parameters
        On Error GoTo L0
        GlobalParams.generalParam.readparameters(TempRp)
        TempRp.CulvertsCoof = CSng(Coof.Text)
        TempRp.CulvertsFrequency = CSng(Freq.Text)
        If ComputeFreq.CheckState = System.Windows.Forms.CheckState.Checked Then
            TempRp.ComputeCulvertsFriq = False
        Else
            TempRp.ComputeCulvertsFriq = True
        End If
        GlobalParams.generalParam.writeparameters(TempRp)
		'fill grid and update db
		UpdateCulverts()
		' Grid values go into the structure first, then CulvertsUpdate works on it, and the grid
		' is refilled from the result.
		CulvertsUpdate(CurrentRoadCulverts)
        FillCulvertsList(CurrentRoadCulverts)
        CulvertsList.row = 1
        CulvertsList_ClickEvent(CulvertsList, New System.EventArgs())
        Exit Sub
L0: ErrorMsg()
	End Sub
	
	Private Sub DeleteCulverts()
		Dim butnum As Short
        Dim btypstr, bottypstr As String
        Dim stastr, staostr As String
        Dim layerValue As Single
		On Error GoTo L0
		butnum = CShort(MsgBox("About to erase all current road's culverts !", MsgBoxStyle.OkCancel, "Warning"))
		' MsgBox returns 1 for OK; Cancel leaves everything unchanged.
		If butnum = 1 Then
			Dim i, o As Short
			i = Roadselect.SelectedIndex + 1
			'    =============================================
			o = i
			GetLayer(36, btypstr, stastr, o, layerValue) 'Get the first layer
			isLayerOn(o) = 1
			Call addtofileslist("l" & o)
			cil(o) = True
			o = i
			GetLayer(37, bottypstr, staostr, o, layerValue) 'Get the first layer
			isLayerOn(o) = 1
			Call addtofileslist("l" & o)
			cil(o) = True
			'    =============================================
			CurrentRoadCulverts.RoadId = ""
			CurrentRoadCulverts.num = 0
			With CurrentRoadCulverts
				Clear(.CulvertsArray)
				Dim r As Integer
				For r = 0 To 50
					.CulvertsArray(r).Initialize()
				Next 
			End With
			' Leaves a header and one blank row, the same shape as a road without culverts.
			CulvertsList.Rows = 1
			CulvertsList.AddItem("", 0)
			DimensionsList.Rows = 2
			DimensionsList.Clear()
			Call ACADrefresh("")
		End If
		Exit Sub
L0: ErrorMsg()
	End Sub
	
	Private Sub CulvReport()
        Dim TempRp As GeneralParameters.Parameters
        Dim tcom As String
		On Error GoTo L0
        GlobalParams.generalParam.readparameters(TempRp)
        TempRp.CulvertsCoof = CSng(Coof.Text)
        TempRp.CulvertsFrequency = CSng(Freq.Text)
        If ComputeFreq.CheckState = System.Windows.Forms.CheckState.Checked Then
            TempRp.ComputeCulvertsFriq = False
        Else
            TempRp.ComputeCulvertsFriq = True
        End If
        GlobalParams.generalParam.writeparameters(TempRp)
		UpdateCulverts()
		'=============
		tcom = RoadUserName(CurrentRoadCulverts.RoadId)
		Call CulvertsReport(tcom, CurrentRoadCulverts)
        ' An already loaded report form is closed first so ShowDialog opens a fresh instance.
        If Not dosntload("greport") Then
            greport.Close()
        End If
        loader = 26
        greport.ShowDialog()
		greport.Listnew.Focus()
		Exit Sub
L0: ErrorMsg()
	End Sub
	
	Private Sub ToolCulverts_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolCulverts.ItemClicked
		' Toolbar buttons are told apart by their Name property.
		Select Case e.ClickedItem.Name
            Case "Updateb"
                UpCulvertsTool()
            Case "report"
                CulvReport()
            Case "deleteb"
                DeleteCulverts()
		End Select
	End Sub
End Class
