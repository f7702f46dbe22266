' Dialog that either regenerates road-drawing layers from per-road section data or, when Sender1
' is "wallver", works as a small point picker over wall data loaded when the form opens. Load
' restores the checkbox and interval settings from generalParam, and both okbutton_Click and
' closing write them back. OK walks the roadslist records, builds each road's station list with
' FillStar, passes the section arrays from RunSect to the drawing routines chosen by Lay, Con and
' Add_Renamed, and records each drawn layer in isLayerOn, cil and the files list. It then deletes
' leftover road layers, freezes or thaws LAYOUT layers, and restores Globalvalue and GlobalGas,
' which the per-road loop overwrites.
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class RoadLayout_frm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Wall arrays filled by GEtWallData when the form loads in "wallver" mode; xW, yW, rW and the
    ''' count nw are read again when a point is picked in Modebox_SelectedIndexChanged.
    ''' </summary>
    Dim ipw() As String
    Dim xW() As Double
    Dim yW() As Double
    Dim clW() As Single
    Dim rW() As Single
    Dim cl2W() As Single
    Dim nw As Short
    ''' <summary>
    ''' Set to zero by EraseStoredCount; nothing else in this class reads or writes it.
    ''' </summary>
    Dim StoredCount As Short
    Public Sub EraseStoredCount()
        StoredCount = 0
    End Sub
    ''' <summary>
    ''' Each time the form becomes visible, its window handle, as a 32-bit integer, is passed to
    ''' ew.SkinFrameworEw.ApplyWindow; hiding the form calls nothing.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then
            ew.SkinFrameworEw.ApplyWindow(Handle.ToInt32)
        End If
    End Sub
    ''' <summary>
    ''' Copies the st value of every record that is not hidden (hide1 null or anything but "*") and
    ''' has a non-null st into st3(1..num2) in recordset order, with st3(0) left at 0, and leaves
    ''' the recordset on its first record. Example: rows (hide1, st) = (null, 5), ("*", 10), ("x",
    ''' null), ("", 20) give st3 = {0, 5, 20} and num2 = 2. With no records, st3 and num2 keep
    ''' whatever the caller passed in.
    ''' </summary>
    Public Sub FillStar(ByRef st3() As Single, ByRef num2 As Short, ByRef Rsname As DAO.Recordset)

        On Error GoTo L1
LL:

        ' MoveLast then MoveFirst makes RecordCount cover the whole recordset, which DAO
        ' guarantees only after the last record has been visited; the loop count below depends on
        ' it.
        If Rsname.RecordCount Then
            Rsname.MoveLast() : Rsname.MoveFirst()
            ReDim st3(0)
            num2 = 0
            With Rsname
                For i As Short = 1 To .RecordCount
                    ' OrElse keeps the comparison with "*" from running on a DBNull value.
                    If IsDBNull(.Fields("hide1").Value) OrElse .Fields("hide1").Value <> "*" Then
                        If Not IsDBNull(.Fields("st").Value) Then
                            num2 = num2 + 1
                            ' The array grows by one for each kept value, so its upper bound
                            ' always equals num2.
                            ReDim Preserve st3(num2)
                            st3(num2) = .Fields("st").Value
                        End If
                    End If
                    .MoveNext()
                Next
            End With
            Rsname.MoveFirst()
        End If
        Exit Sub
L1:
        ' Error 438 is handled by closing the recordset, running AddToDB and reopening the current
        ' road's names table (Globalvalue & "names", ordered by indexput) before scanning again
        ' from LL. Any other error leaves the sub with st3 and num2 filled only as far as the scan
        ' got.
        If Err.Number = 438 Then
            Rsname.Close()
            AddToDB()
            Dim CalcData As Object = Trim(Globalvalue) & "names"

            Rsname = db.OpenRecordset("SELECT * FROM " & CalcData & "  order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)
            GoTo LL
        End If
        Dim erx As Object = 0
    End Sub
    Private Sub Ele1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ele1.KeyPress
        ' Enter (13) moves focus to Ele2. The key itself is passed on unchanged and is marked
        ' handled only for a zero character.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then Ele2.Focus()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        On Error GoTo L1
        ' In "wallver" mode the form hands back to Dimensions_frm, maximised and activated, and
        ' leaves Ext5 as it was. Every other mode clears Ext5 before closing. Any error jumps to
        ' L1 and ends the sub silently.
        Select Case Sender1
            Case "wallver"

                Dimensions_frm.WindowState = FormWindowState.Maximized
                Me.Close()
                Dimensions_frm.BringToFront()
                Dimensions_frm.Activate()
                Dimensions_frm.BringToFront()
                Exit Sub

        End Select
        Ext5 = False
        Me.Close()
        Exit Sub
L1:
    End Sub
    Private Sub RoadsL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim roadsHost As Object
        Dim erx As Object
        On Error GoTo L1
        Modebox.Font = fontModeBox
        If flagex3 Then flagupd = False
        Dim para As GeneralParameters.Parameters
        generalParam.readparameters(para)
        Modebox.Font = VB6.FontChangeName(Modebox.Font, "MS Sans Serif")
        ' Wallver mode shows Modebox, hides the road controls, loads the wall arrays and exits
        ' before the road option controls are laid out or restored.
        Select Case Sender1
            Case "wallver"

                Modebox.Visible = True
                ' Setting the index raises Modebox_SelectedIndexChanged, which returns at once
                ' because the index is not 1.
                Modebox.SelectedIndex = 0
                roadsHost.ROADS.Visible = False
                Me.Top = 0
                Me.Height = VB6.TwipsToPixelsY(3050)
                Me.Width = VB6.TwipsToPixelsX(roadsHost.width)
                Me.Left = VB6.TwipsToPixelsX(roadsHost.left)
                Me.Text = "Land Development Data"
                Current.Visible = False
                co.Visible = False

                ' Fills the class-level wall arrays and the count nw that the point pick in
                ' Modebox_SelectedIndexChanged reads later.
                GEtWallData(ipw, xW, yW, clW, rW, cl2W, nw, SpecialValue)
                Exit Sub
        End Select
        ' Road layout mode hides Ele1, Ele2, St5 and their labels. It then stacks co, Current and
        ' Frame1 down the left edge with 10- and 5-pixel gaps and puts both buttons 20 pixels
        ' below the top of Frame1.
        Ele1.Visible = False
        Ele2.Visible = False
        Label2.Visible = False
        Label3.Visible = False
        Label4.Visible = False
        St5.Visible = False

        co.Top = 10
        co.Left = 10
        Current.Top = co.Top + co.Height + 5
        Current.Left = co.Left
        Frame1.Top = Current.Top + Current.Height + 10
        Frame1.Width = co.Width
        Frame1.Left = co.Left

        Lay.CheckState = para.RoadL
        Con.CheckState = para.RoadC
        Add_Renamed.CheckState = para.RoadA
        Triangles.CheckState = para.RoadTri
        Current.CheckState = para.CurrentRoad5

        ' An interval below 0.001, including an unset 0, falls back to 0.2. Otherwise the stored
        ' value is shown through Str and Trim, e.g. 1.5 as "1.5".
        If para.Rintervals < 0.001 Then Intval.Text = 0.2 Else Intval.Text = Trim(Str(para.Rintervals))
        okbutton.Top = Frame1.Top + 20
        Exitbutton.Top = okbutton.Top

        If para.ShowJunctions Then
            ShowJunctions.CheckState = CheckState.Checked
        Else
            ShowJunctions.CheckState = CheckState.Unchecked
        End If
        Exit Sub
' Every error is skipped with Resume Next, so a failing line leaves its control as designed and
' loading carries on.
L1:
        erx = 0
        Resume Next
    End Sub
    Private Sub RoadsL_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim UnloadMode As System.Windows.Forms.CloseReason = eventArgs.CloseReason
        Dim erx As Object
        Dim walln2 As Object
        Dim sql As Object
        Dim ky As Object
        Dim para As GeneralParameters.Parameters
        Dim rs1 As DAO.Recordset
        Select Case ky
            Case Is < 0
                Error 5
            Case 1
                GoTo L1
        End Select

        ' The saved parameters are read first, so only the fields set below change when they are
        ' written back at the end. Triangles and ShowJunctions are saved only by okbutton_Click.
        generalParam.readparameters(para)
        para.RoadL = Lay.CheckState
        para.RoadC = Con.CheckState
        para.RoadA = Add_Renamed.CheckState
        If Intval.Text <> "" Then
            ' An empty interval box stores the 0.2 default instead of converting an empty string.
            para.Rintervals = PortVal(Intval.Text)
        Else
            para.Rintervals = 0.2
        End If
        para.CurrentRoad5 = Current.CheckState

        ' In wallver mode the wall named by Walls2.SpecialValue is looked up and its wallname is
        ' handed to RoadsVAList, but only when dosntload("LongtduListA") returns False.
        If Sender1 = "wallver" Then
            ''LongtduListA:Longitudinal dimensioning wall utility '''
            If Not dosntload("LongtduListA") Then

                ' If no database is open, the project's .rod file is created first when it is
                ' missing. It is then opened through workspace 0 and marked open in DbOpen, so
                ' later calls reuse it.
                If DbOpen = False Then
                    If Len(Dir(project & ".rod")) = 0 Then
                        CreateROADB()
                        CreateWallDB()
                    End If
                    ws = Nothing
                    db = Nothing

                    ws = DAODBEngine_definst.Workspaces(0)

                    db = ws.OpenDatabase(project & ".rod")
                    DbOpen = True
                End If
                sql = "select wallname from wallslist where name ='"

                ' Single quotes are doubled so the name stays a valid SQL string literal; e.g.
                ' Wall's End becomes 'Wall''s End'.
                sql = sql & Replace(Walls2.SpecialValue, "'", "''") & "'"
                rs1 = db.OpenRecordset(sql)
                ' With no matching row, walln2 stays Nothing and is still passed to
                ' UpdateWallData.
                If rs1.RecordCount > 0 Then
                    rs1.MoveFirst()

                    walln2 = CStr(rs1.Fields(0).Value)
                End If
                RoadsVAList.UpdateWallData(walln2)
                RoadsVAList.ShowWall()

            End If
        End If


        generalParam.writeparameters(para)
        Exit Sub
L1:
        erx = 0

        If rs1 IsNot Nothing Then
            rs1.Close()
            rs1 = Nothing
        End If


        eventArgs.Cancel = Cancel
    End Sub
    Private Sub Modebox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Modebox.SelectedIndexChanged
        Dim erx As Object
        Dim pt(2) As Double
        ' Only index 1 starts a pick. Index 0, including the reset made after each pick, returns
        ' at once.
        If Modebox.SelectedIndex <> 1 Then Exit Sub
        On Error GoTo L1

        ' RLW1 and RRW get upper bound nw, the wall count loaded by GEtWallData, and are discarded
        ' when the handler ends.
        Dim RLW1(nw) As Single
        Dim RRW(nw) As Single
        Dim ic As Single
        Dim kw As Single
        Dim lw As Short = 0
        Dim cross As Single
        Dim pk As Single

        ' When a14 is False nothing happens and Modebox stays at index 1.
        If a14 Then
            If a14pickpoint(pt, "Pick point:") Then
                ' The picked X and Y are passed with the wall arrays. Of the outputs, only ic is
                ' used afterwards: makestring formats it into St5.
                Oncenterline2A(xW, yW, RLW1, rW, RRW, nw, pt(0), pt(1), ic, kw, pk, cross, lw)
                St5.Text = makestring(ic, False)
                RestoreACADWindow(1)
                Modebox.SelectedIndex = 0
                Me.BringToFront()
                Ele1.Focus()
            Else
                Modebox.SelectedIndex = 0
            End If
        End If
        Exit Sub
' Any error is skipped with Resume Next, so the remaining steps, including the reset of Modebox,
' still run.
L1:
        erx = 0
        Resume Next
    End Sub
    Public Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click

        On Error GoTo L1
        Dim erx As Object
        Dim IP3D As Boolean
        Dim dl() As Single
        Dim ipark As Short
        Dim aplus() As Double
        Dim dw() As Double
        Dim azim2() As Single
        Dim SlopeHash() As Single
        Dim sectorslope() As Single
        Dim SectType As Short
        Dim Sta1H() As Single
        Dim FirstBackH() As Single
        Dim im8 As Short
        Dim him As Short
        Dim i2 As Object
        Dim depth2 As Single
        Dim depth3 As Single
        Dim depth4 As Single
        Dim Laystr As String
        Dim layername As String
        Dim proflaynam As String
        Dim proflayernum As String
        Dim IfcAPIlay1 As String
        Dim IfcAPIlay2 As String
        Dim IfcAPIlay3 As String
        Dim IfcAPIlay4 As String
        Dim LayerCount2 As Short
        Dim tr1Lay As Short
        Dim bottomlayer As Short
        Dim tr1Ch As Short
        Dim ty1 As Short
        Dim j1 As Short
        Dim Rsname As DAO.Recordset
        Dim RSNAme1 As DAO.Recordset
        Dim RsNames As DAO.Recordset
        Dim qdf As DAO.QueryDef
        Dim MyDocL As Object
        Dim i As Short
        Dim rn As Short
        Dim r As Short
        Dim istr As String
        Dim tx As String
        Dim lx As String
        Dim selectedlayer As String
        Dim ik As Object

        Dim data(3000) As String
        Dim par As GeneralParameters.Parameters
        generalParam.readparameters(par)
        Dim Labelselect(40) As RoadLayer_Name_Index
        Dim ar(Rod_Lr) As String

        ' In wallver mode OK does nothing; Exitbutton_Click and closing handle that mode.
        Select Case Sender1
            Case "wallver"
                GoTo EndL
        End Select

        ' When FFlag is set, the click only hides the form and clears the flag, so the next click
        ' runs the layout.
        If FFlag Then
            Me.Hide()
            FFlag = False
            Exit Sub
        End If
        ' LayOut5 stays True while layers are generated and is cleared only after a normal finish.
        LayOut5 = True


        generalParam.readparameters(par)

        ' The checkbox states are written once, then the interval and Current state are added and
        ' the parameters are written a second time. IPBlockMOde in the same parameters decides
        ' whether the drawing routines get IP3D = True.
        par.RoadL = Lay.CheckState
        par.RoadC = Con.CheckState
        par.RoadA = Add_Renamed.CheckState

        par.RoadTri = Triangles.CheckState

        If ShowJunctions.CheckState = CheckState.Checked Then
            par.ShowJunctions = True
        Else
            par.ShowJunctions = False
        End If

        generalParam.writeparameters(par)

        If par.IPBlockMOde Then
            IP3D = True
        End If

        If Intval.Text <> "" Then
            par.Rintervals = ConvertPoint(Intval.Text)
        Else

            par.Rintervals = 0.2
        End If

        par.CurrentRoad5 = Current.CheckState
        generalParam.writeparameters(par)

        Dim CurrentRoadIndex As Short = CurrentRoad
        Globroad = Globalvalue

        ' rlstr and TempGas keep the current road and gas flag, because the loop sets Globalvalue
        ' and GlobalGas for each road. The normal, abort and error exits restore them.
        Dim rlstr = Globalvalue
        Dim TempGas As Short = GlobalGas

        Cursor.Current = Cursors.WaitCursor

        If Not dosntload("RoadSection") Then
            RoadSection.WindowState = FormWindowState.Minimized
            ew.Refresh()
            surfaceFrm.Refresh()
        End If



        ' A temporary unnamed QueryDef returns road and roadname for every road. MoveLast and
        ' MoveFirst make Roadnumber the full count.
        qdf = db.CreateQueryDef("", "select  road,roadname from roadslist")
        Rsname = qdf.OpenRecordset
        qdf.Close()

        Count6 = 0
        Roadnumber = Rsname.RecordCount
        If Rsname.RecordCount Then
            Rsname.MoveLast()
            Rsname.MoveFirst()
        End If

        Roadnumber = Rsname.RecordCount

        Dim j As Short = 1

        ' The first pass adds the distinct rows of each road's Names table into Count6, and Count7
        ' then counts the distinct centerlines rows. j is 1 only during this pass, which the error
        ' handler checks for error 3078.
        For j1 = 1 To Rsname.RecordCount
            Dim uuu As String = CStr(Rsname.Fields(0).Value)
            Dim selectionD As String = CStr(Rsname.Fields(0).Value)
            Globalvalue = uuu


            Dim tabl = Trim(uuu & "Names")

            RSNAme1 = db.OpenRecordset("select distinct * from  " & tabl & " ")
            Count6 = Count6 + RSNAme1.RecordCount

            Rsname.MoveNext()
        Next
        j = 0

        RSNAme1 = db.OpenRecordset("select distinct * from  centerlines  ")
        Count7 = RSNAme1.RecordCount

        ' A result of 3 from DrawRoaDxf stops the run before any road is drawn, closing the form
        ' and restoring the saved globals.
        If DrawRoaDxf(db) = 3 Then

            Me.Close()
            ProgressBarFinish()
            Cursor.Current = Cursors.Default
            Globalvalue = rlstr
            GlobalGas = TempGas
            Exit Sub

        End If


        FirstRoad = True
        Rsname.MoveFirst()
        ' When every road is redrawn with triangles, DeleteFromRoadCoordinates runs once before
        ' the loop.
        If Current.CheckState = 0 And Triangles.CheckState = CheckState.Checked Then
            DeleteFromRoadCoordinates()
        End If

        For j1 = 1 To Rsname.RecordCount
            Dim tru2 As Boolean = False
            ' GlobalGas is 1 for a road whose name starts with "gas" in any letter case, but only
            ' when GasVer is set.
            If LCase(Strings.Left(Rsname.Fields(1).Value, 3)) = "gas" And GasVer = True Then

                GlobalGas = 1
            Else
                GlobalGas = 0
            End If
            Dim selectionD As String = Rsname.Fields(0).Value

            Dim uuu As String = Rsname.Fields(0).Value
            ' And binds tighter than Or. With Current unchecked every road is processed; with it
            ' checked, only the road equal to rlstr is. E.g. roads R1, R2 and R3 with rlstr = "R2"
            ' and Current checked process R2 alone.
            If rlstr = selectionD And Current.CheckState = 1 Or Current.CheckState = 0 Then
                Globalvalue = selectionD
                GetSect4(uuu, 1)

                ' MoveLast makes RecordCount full. A road with fewer than two centerline rows is
                ' not drawn and goes to the Else branch, which only registers its layers as off.
                RSNAme1 = db.OpenRecordset("select distinct * from  centerlines  where road='" & Replace(selectionD, "'", "''") & "'")
                If Not RSNAme1.EOF Then RSNAme1.MoveLast()
                If Not (RSNAme1.RecordCount < 2) Then
                    Dim tabl = Trim(selectionD) & "names"

                    RsNames = db.OpenRecordset("SELECT * FROM " & tabl & "  order by indexput", DAO.RecordsetTypeEnum.dbOpenDynaset)

                    ' Arrays left from the previous road are zeroed in place; their lengths are
                    ' kept.
                    If Not aplus Is Nothing Then Array.Clear(aplus, 0, aplus.Length)
                    If Not dw Is Nothing Then Array.Clear(dw, 0, dw.Length)
                    If Not SlopeHash Is Nothing Then Array.Clear(SlopeHash, 0, SlopeHash.Length)
                    If Not dl Is Nothing Then Array.Clear(dl, 0, dl.Length)
                    If Not Sta1H Is Nothing Then Array.Clear(Sta1H, 0, Sta1H.Length)
                    If Not FirstBackH Is Nothing Then Array.Clear(FirstBackH, 0, FirstBackH.Length)
                    Dim num9 As Short = 0
                    Dim NumAddChec As Short = 0

                    ' With LayINTERVAL2, the stored stations give only the first station and the
                    ' end. Sta1H(1) is the first stored station, later entries are multiples of
                    ' him up to the last stored station, and one extra zero slot follows. Example:
                    ' FirstBackH = {0, 3, 47, 95} with him = 20 runs i2 = 0, 20, 40, 60, 80 and
                    ' gives Sta1H = {0, 3, 20, 40, 60, 80, 0}, num9 = 6.
                    If par.LayINTERVAL2 Then
                        Call FillStar(FirstBackH, NumAddChec, RsNames)

                        ' im8 and him keep their values from earlier roads. im8 falls back to
                        ' Step1, then to 20, only while it is 0, and him never drops below im8.
                        If im8 = 0 Then im8 = par.Step1
                        If im8 = 0 Then im8 = 20
                        If him < im8 Then him = im8
                        If him = 0 Then him = im8

                        If NumAddChec Then
                            For i2 = FirstBackH(0) To FirstBackH(NumAddChec) Step him
                                num9 = num9 + 1
                                ReDim Preserve Sta1H(num9)
                                If num9 > 1 Then
                                    Sta1H(num9) = (num9 - 1) * him
                                Else
                                    If num9 = 0 Or num9 = 1 Then Sta1H(num9) = FirstBackH(num9)
                                End If
                            Next
                            num9 = num9 + 1
                            ReDim Preserve Sta1H(num9)
                        End If
                    Else

                        Call FillStar(Sta1H, num9, RsNames)

                    End If

                    ' RunSect receives the station list and the section arrays. The same arrays go
                    ' on to coordinates and to each drawing routine below, together with SectType,
                    ' which is not reset between roads.
                    Call RunSect(Labelselect, RsNames, dl, ipark, aplus, dw, azim2, SlopeHash, sectorslope, SectType, Lay.CheckState, j1, selectionD, Sta1H, num9, selectionD)

                    Dim RdNM As String = project
                    coordinates(RdNM, dl, ipark, aplus, dw, azim2, SlopeHash, sectorslope, SectType, selectionD)

                    ' Drawing needs at least one of Lay, Con and Add_Renamed checked and SectType
                    ' above 1. A check state of 0 means unchecked throughout this sub.
                    If (Lay.CheckState Or Con.CheckState Or Add_Renamed.CheckState) And SectType > 1 Then

                        ' Each layer below follows one pattern. tr1Lay is set back to j1, and
                        ' GetLayer with a layer-type number fills the name, index and depth.
                        ' Dxftable and isLayerOn = 0 prepare the layer. Only a drawing routine
                        ' returning True marks it on, sets cil and, for most routines, adds "l"
                        ' plus the layer number to the files list.
                        If Lay.CheckState <> 0 Then

                            tr1Lay = j1
                            Labelselect(3).numLayer = j1
                            LayerCount2 = j1

                            Dim qx As Object = j1

                            GetLayer(3, Laystr, layername, tr1Lay, depth2)

                            GetLayer(3, Labelselect(3).LayerName, Labelselect(3).LayerIndex, Labelselect(3).numLayer, Labelselect(3).ScaLayer)

                            isLayerOn(tr1Lay) = 0
                            Dxftable(tr1Lay)
                            ' D2 other than 0 selects Layout_Function, whose success also lists
                            ' the file. Otherwise Layout3D is used, which marks the layer on
                            ' without listing it.
                            If par.D2 <> 0 Then

                                If Layout_Function(RdNM, Laystr, layername, tr1Lay) Then
                                    isLayerOn(tr1Lay) = 1
                                    addtofileslist("l" & tr1Lay)
                                    cil(tr1Lay) = True
                                End If
                            Else

                                If Layout3D(RdNM, Laystr, layername) Then
                                    isLayerOn(tr1Lay) = 1
                                    cil(tr1Lay) = True
                                End If

                            End If

                            GetLayer(22, proflaynam, proflayernum, LayerCount2, depth2)


                            isLayerOn(LayerCount2) = 0
                            Dxftable(LayerCount2)

                            tr1Lay = j1
                            bottomlayer = j1

                            GetLayer(7, Laystr, layername, tr1Lay, depth2)
                            GetLayer(13, IfcAPIlay1, IfcAPIlay2, bottomlayer, depth3)
                            isLayerOn(tr1Lay) = 0
                            isLayerOn(bottomlayer) = 0
                            Dxftable(tr1Lay)
                            Dxftable(bottomlayer)

                            ' Layout2 reads Labelselect, filled for type 3 above. Triangles are
                            ' built for the road only when it succeeds and Triangles is checked.
                            tru2 = Layout2(RdNM, Labelselect, par.ShowSlopes, qx)

                            If tru2 And Triangles.CheckState = CheckState.Checked Then
                                BuildRoadTriangles(Globalvalue)
                            End If
                            tr1Lay = j1
                            GetLayer(6, Laystr, layername, tr1Lay, depth2)
                            Dxftable(tr1Lay)
                            isLayerOn(tr1Lay) = 0

                            ' data is indexed by layername from its sixth character on, so that
                            ' part must read as a whole number from 0 to 3000.
                            If SectLevel(Sta1H, num9, aplus, dw, azim2, SlopeHash, sectorslope, SectType, depth2, Laystr, layername, selectionD, IP3D, data(Mid(layername, 6))) Then
                                isLayerOn(tr1Lay) = 1
                                cil(tr1Lay) = True
                                addtofileslist("l" & tr1Lay)
                            End If

                            ' LayersNum keeps the highest layer number used so far.
                            If LayersNum < tr1Lay Then LayersNum = tr1Lay
                            tr1Lay = j1
                            GetLayer(8, Laystr, layername, tr1Lay, depth2)
                            Dxftable(tr1Lay)

                            bottomlayer = j1
                            GetLayer(32, IfcAPIlay1, IfcAPIlay2, bottomlayer, depth2)
                            Dxftable(bottomlayer)
                            isLayerOn(tr1Lay) = 0
                            If CLlevel(Sta1H, num9, aplus, dw, azim2, SlopeHash, sectorslope, SectType, selectionD, Laystr, layername, IfcAPIlay1, IfcAPIlay2, depth2, IP3D, data(Mid(layername, 6))) Then
                                isLayerOn(tr1Lay) = 1
                                cil(tr1Lay) = True
                                addtofileslist("l" & tr1Lay)
                                isLayerOn(bottomlayer) = 1
                                cil(bottomlayer) = True
                                addtofileslist("l" & bottomlayer)
                            End If

                            If LayersNum < tr1Lay Then LayersNum = tr1Lay
                            tr1Lay = j1
                            GetLayer(10, Laystr, layername, tr1Lay, depth2)

                            Dxftable(tr1Lay)
                            isLayerOn(tr1Lay) = 0
                            ' Division binds first, so the bar advances by 2 / Roadnumber; e.g. at
                            ' 40 with 4 roads percent is 40.5. A value above 100 is not assigned.
                            percent = ew.ProgressBar.Value + 2 / Roadnumber
                            If percent <= 100 Then ew.ProgressBar.Value = percent

                            SectLevel2(Labelselect, Sta1H, num9, IP3D, aplus, dw, azim2, SlopeHash, sectorslope, SectType, qx, data)

                            If LayersNum < tr1Lay Then LayersNum = tr1Lay
                            Dim ll As String = "Edges" & j1

                            ' ACAD_ClearLayer gets the road's Edges layer name, e.g. "Edges2" for
                            ' the second road.
                            ACAD_ClearLayer(ll, 2)

                        End If
                        If LayersNum < tr1Lay Then LayersNum = tr1Lay


                        tr1Lay = tr1Lay + 2

                        If Con.CheckState <> 0 Then

                            tr1Lay = j1

                            bottomlayer = j1

                            tr1Ch = j1


                            GetLayer(4, Laystr, layername, tr1Lay, depth2)
                            GetLayer(11, IfcAPIlay1, IfcAPIlay2, bottomlayer, depth3)
                            GetLayer(12, IfcAPIlay3, IfcAPIlay4, tr1Ch, depth4)

                            Dxftable(tr1Lay)
                            Dxftable(bottomlayer)

                            Dxftable(tr1Ch)
                            isLayerOn(tr1Lay) = 0
                            isLayerOn(bottomlayer) = 0
                            isLayerOn(tr1Ch) = 0
                            If LayersNum < tr1Ch Then LayersNum = tr1Ch
                            ' Contours takes the interval straight from the text box through
                            ' ConvertPoint, not from the saved parameter. Its success turns on all
                            ' three layers (types 4, 11 and 12).
                            If Contours(RdNM, ConvertPoint(Intval.Text), depth2, Laystr, layername, IfcAPIlay1, IfcAPIlay2, IfcAPIlay3, IfcAPIlay4, tr1Lay, bottomlayer, tr1Ch, data) Then
                                cil(tr1Lay) = True
                                isLayerOn(tr1Lay) = 1
                                addtofileslist("l" & tr1Lay)
                                cil(bottomlayer) = True
                                isLayerOn(bottomlayer) = 1
                                addtofileslist("l" & bottomlayer)
                                cil(tr1Ch) = True
                                isLayerOn(tr1Ch) = 1
                                addtofileslist("l" & tr1Ch)

                            End If

                        End If

                        DoEventsSafetly()
                        If Add_Renamed.CheckState <> 0 Then

                            tr1Lay = j1


                            GetLayer(5, Laystr, layername, tr1Lay, depth2)
                            Dxftable(tr1Lay)

                            ' The depth for sectDist comes from the first that applies: a global
                            ' ScaTA of 1 or more, then the layer's own scale index of 1 or more,
                            ' otherwise scale_check on the width and height of EXTENTS_MAX.
                            ' Example: ScaTA 0 and layersScaleIndex = 3 give scale_c(3).
                            If par.ScaTA >= 1 Then
                                depth2 = scale_c(CShort(par.ScaTA))

                            Else

                                If layersScaleIndex(tr1Lay) >= 1 Then
                                    depth2 = scale_c(layersScaleIndex(tr1Lay))
                                Else

                                    depth2 = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
                                End If
                            End If

                            isLayerOn(tr1Lay) = 0

                            If sectDist(Sta1H, num9, aplus, dw, azim2, SlopeHash, sectorslope, SectType, depth2, Laystr, layername, data(Mid(layername, 6))) Then

                                cil(tr1Lay) = True
                                isLayerOn(tr1Lay) = 1
                                addtofileslist("l" & tr1Lay)

                            End If

                        End If

                    End If

                Else

                    ' A road with fewer than two centerline rows draws nothing. Each of its layer
                    ' types, including 23 to 32, is registered off with cil set.
                    tr1Lay = j1
                    GetLayer(2, Laystr, layername, tr1Lay, depth2)
                    isLayerOn(tr1Lay) = 0
                    cil(tr1Lay) = True

                    tr1Lay = j1
                    GetLayer(3, Laystr, layername, tr1Lay, depth2)
                    isLayerOn(tr1Lay) = 0
                    cil(tr1Lay) = True

                    tr1Lay = j1
                    GetLayer(7, Laystr, layername, tr1Lay, depth2)
                    isLayerOn(tr1Lay) = 0
                    cil(tr1Lay) = True

                    tr1Lay = j1
                    GetLayer(6, Laystr, layername, tr1Lay, depth2)
                    isLayerOn(tr1Lay) = 0

                    tr1Lay = j1
                    GetLayer(8, Laystr, layername, tr1Lay, depth2)
                    isLayerOn(tr1Lay) = 0

                    If LayersNum < tr1Lay Then LayersNum = tr1Lay

                    tr1Lay = j1
                    GetLayer(5, Laystr, layername, tr1Lay, depth2)
                    isLayerOn(tr1Lay) = 0
                    cil(tr1Lay) = True

                    tr1Lay = j1
                    GetLayer(13, Laystr, layername, tr1Lay, depth2)
                    isLayerOn(tr1Lay) = 0
                    cil(tr1Lay) = True

                    tr1Lay = j1
                    GetLayer(14, Laystr, layername, tr1Lay, depth2)
                    isLayerOn(tr1Lay) = 0
                    cil(tr1Lay) = True

                    tr1Lay = j1
                    GetLayer(10, Laystr, layername, tr1Lay, depth2)
                    isLayerOn(tr1Lay) = 0
                    cil(tr1Lay) = True

                    For ty1 = 23 To 32

                        tr1Lay = j1

                        GetLayer(ty1, Laystr, layername, tr1Lay, depth2)
                        isLayerOn(tr1Lay) = 0
                        cil(tr1Lay) = True
                    Next
                    If LayersNum < tr1Lay Then LayersNum = tr1Lay

                    Dim dl2 As String = "Edges" & j1
                    ACAD_ClearLayer(dl2, 2)

                    ' protocol is read at the layer number left by the last GetLayer (type 32) and
                    ' at the number after it. A value starting with "NULL" in any letter case adds
                    ' type 15 or 16 respectively.
                    If LCase(Strings.Left(protocol(tr1Lay), 4)) = LCase("NULL") Then

                        tr1Lay = j1


                        GetLayer(15, Laystr, layername, tr1Lay, depth2)
                        isLayerOn(tr1Lay) = 0
                        cil(tr1Lay) = True

                    End If

                    If LCase(Strings.Left(protocol(tr1Lay + 1), 4)) = LCase("NULL") Then

                        tr1Lay = j1

                        GetLayer(16, Laystr, layername, tr1Lay, depth2)
                        isLayerOn(tr1Lay) = 0
                        cil(tr1Lay) = True

                    End If

                End If

                ' Layers for each unchecked option, or for every option when SectType is below 2,
                ' are registered off here. Types 6 and 8 get only cil. This also runs after the
                ' Else branch above, where SectType still holds the previous road's value.
                If Lay.CheckState = 0 Or Con.CheckState = 0 Or Add_Renamed.CheckState = 0 Or SectType < 2 Then

                    If Lay.CheckState = 0 Or SectType < 2 Then

                        tr1Lay = j1

                        GetLayer(3, Laystr, layername, tr1Lay, depth2)
                        isLayerOn(tr1Lay) = 0
                        cil(tr1Lay) = True

                        tr1Lay = j1

                        GetLayer(7, Laystr, layername, tr1Lay, depth2)
                        isLayerOn(tr1Lay) = 0
                        cil(tr1Lay) = True

                        tr1Lay = j1

                        GetLayer(6, Laystr, layername, tr1Lay, depth2)
                        cil(tr1Lay) = True


                        tr1Lay = j1
                        GetLayer(8, Laystr, layername, tr1Lay, depth2)
                        cil(tr1Lay) = True

                        If LayersNum < tr1Lay Then LayersNum = tr1Lay

                        tr1Lay = j1


                        GetLayer(13, Laystr, layername, tr1Lay, depth2)
                        isLayerOn(tr1Lay) = 0
                        cil(tr1Lay) = True

                    End If

                    If Con.CheckState = 0 Or SectType < 2 Then

                        tr1Lay = j1
                        bottomlayer = j1
                        tr1Ch = j1


                        GetLayer(4, Laystr, layername, tr1Lay, depth2)

                        GetLayer(11, IfcAPIlay1, IfcAPIlay2, bottomlayer, depth3)

                        GetLayer(12, IfcAPIlay3, IfcAPIlay4, tr1Ch, depth4)

                        Dxftable(tr1Lay)
                        Dxftable(bottomlayer)
                        Dxftable(tr1Ch)

                        isLayerOn(tr1Lay) = 0
                        isLayerOn(bottomlayer) = 0
                        isLayerOn(tr1Ch) = 0


                        tr1Lay = j1


                        GetLayer(4, Laystr, layername, tr1Lay, depth2)
                        isLayerOn(tr1Lay) = 0
                        cil(tr1Lay) = True

                        cil(bottomlayer) = True
                        cil(tr1Ch) = True

                    End If

                    If Add_Renamed.CheckState = 0 Or SectType < 2 Then


                        tr1Lay = j1


                        GetLayer(5, Laystr, layername, tr1Lay, depth2)
                        isLayerOn(tr1Lay) = 0
                        cil(tr1Lay) = True
                        If LayersNum < tr1Lay Then LayersNum = tr1Lay
                    End If

                End If

            End If

            Rsname.MoveNext()
        Next


        ' CreateObjptrRoad runs once after all roads when Triangles is checked.
        If Triangles.CheckState = CheckState.Checked Then

            CreateObjptrRoad()
        End If

        FillRoadLayerNames(ar)

        CutUntillSpace(ar)

        ' The last character of each of the first Rod_Lr road layer names is dropped before road
        ' numbers are appended to them below; e.g. a 9-character name keeps its first 8.
        For rn = 0 To Rod_Lr - 1
            ar(rn) = Strings.Left(ar(rn), Len(ar(rn)) - 1)
        Next

        On Error GoTo L1
        ' The layer collection comes from icadDoc when BricscadVersion is set, otherwise from
        ' acadapp's active document after RestoreACADWindow(100). Its names are copied into layerD
        ' for the lookups below.
        If BricscadVersion Then
            MyDocL = icadDoc.Layers
        Else

            RestoreACADWindow(100)

            MyDocL = acadapp.ActiveDocument.Layers
        End If

        Dim layerD() As String
        ReDim layerD(MyDocL.count - 1)

        For i = 0 To MyDocL.count - 1

            If BricscadVersion Then
                layerD(i) = MyDocL.Item(i).Name
            Else

                layerD(i) = MyDocL(i).Name
            End If

        Next
        On Error Resume Next

        ' Layers numbered past the last road (RecordCount + 1 to 50, e.g. 4 to 50 with three
        ' roads) are collected into the comma-separated selectedlayer if they exist in the
        ' drawing. Centerline and SECTCENTERLEVELS layers are always checked; the road layer names
        ' only with Current unchecked.
        For i = Rsname.RecordCount + 1 To 50

            istr = Trim(Str(i))
            tx = "Centerline" & istr
            lx = tx
            If FindStringInArray(layerD, lx) Then selectedlayer = selectedlayer & lx & ","
            On Error GoTo L1

            lx = "SECTCENTERLEVELS" & istr
            If FindStringInArray(layerD, lx) Then selectedlayer = selectedlayer & lx & ","
            On Error GoTo L1

            For r = 0 To Rod_Lr - 1
                If Current.CheckState = 0 Then
                    lx = ar(r) & istr
                    If FindStringInArray(layerD, lx) Then selectedlayer = selectedlayer & lx & ","
                End If

            Next 'r = 0 To Rod_Lr - 1

        Next

        On Error Resume Next

        ' i ends one past its last loop value, 51 whenever there are at most 50 roads, so this
        ' copies the colour of SECTCENTERLEVELS1 to that numbered layer. Resume Next skips the
        ' line when either layer is missing.
        MyDocL.Item("SECTCENTERLEVELS" & Trim(Str(i))).color = MyDocL.Item("SECTCENTERLEVELS1").color

        ' With Current unchecked, the SECTCENTERLEVELS layers of the existing roads 1 to
        ' RecordCount are put on the deletion list as well.
        If Current.CheckState = 0 Then
            lx = "SECTCENTERLEVELS1"
            If FindStringInArray(layerD, lx) Then selectedlayer = selectedlayer & lx & ","
        End If
        For i = 2 To Rsname.RecordCount

            If Current.CheckState = 0 Then
                lx = "SECTCENTERLEVELS" & CStr(i)
                If FindStringInArray(layerD, lx) Then selectedlayer = selectedlayer & lx & ","
            End If
        Next

        ' DeleteRoadLayers receives the whole list at once, then UpdateLayers and ACADrefresh
        ' follow.
        DeleteRoadLayers(selectedlayer)
        UpdateLayers()
        Dim blank As String = ""

        ACADrefresh(blank)

        ' When RoadSection is loaded with flagex2 and not flagex3, the numbers after the first
        ' backslash of its Roadselect1 items name the LAYOUT layers to freeze, or only the
        ' selected item's when Current is checked. With flagex3 the numbers come from
        ' fillroadsindex, and in the remaining case the same layers are thawed. Every freeze or
        ' thaw needs a14 and BricscadVersion False, and the first case also needs Ext5.
        If Not dosntload("Roadsection") And flagex2 And Not flagex3 Then

            Dim mn(RoadSection.Roadselect1.Items.Count) As Short
            For ik = 0 To RoadSection.Roadselect1.Items.Count - 1

                ' The text after the first backslash becomes the number, e.g. "North road\3" gives
                ' 3. An item with no backslash converts its whole text. mn has one element more
                ' than there are items, and that last element stays 0.
                mn(ik) = Strings.Right(VB6.GetItemString(RoadSection.Roadselect1, ik), Len(VB6.GetItemString(RoadSection.Roadselect1, ik)) - InStr(VB6.GetItemString(RoadSection.Roadselect1, ik), "\"))

            Next

            If Current.CheckState = 0 Then

                If a14 And Ext5 And BricscadVersion = False Then
                    For ik = 0 To RoadSection.Roadselect1.Items.Count - 1
                        ' A zero entry freezes nothing.
                        If mn(ik) Then
                            acadapp.ActiveDocument.Layers.Item(Trim("LAYOUT" & CStr(mn(ik)))).Freeze = True
                        End If

                    Next

                    acadapp.ActiveDocument.Regen(0)
                End If
            Else

                Dim bs As Short = Strings.Right(RoadSection.Roadselect1.Text, Len(RoadSection.Roadselect1.Text) - InStr(RoadSection.Roadselect1.Text, "\"))

                If a14 And Ext5 And BricscadVersion = False Then
                    If bs Then
                        acadapp.ActiveDocument.Layers.Item(Trim("LAYOUT" & CStr(bs))).Freeze = True
                    End If
                    acadapp.ActiveDocument.Regen(0)
                End If

            End If
        Else

            If Not dosntload("Roadsection") And flagex3 Then

                Dim FreezeLay() As Short
                fillroadsindex(FreezeLay)
                If Current.CheckState = 0 Then

                    If a14 And BricscadVersion = False Then

                        For ik = 0 To UBound(FreezeLay)
                            If FreezeLay(ik) Then
                                acadapp.ActiveDocument.Layers.Item(Trim("LAYOUT" & CStr(FreezeLay(ik)))).Freeze = True
                            End If
                        Next
                        acadapp.ActiveDocument.Regen(0)
                    End If
                Else

                    ' CurrentRoad is set to myroadind before it picks the FreezeLay entry.
                    If CurrentRoad <> myroadind Then CurrentRoad = myroadind

                    Dim bs As Short = FreezeLay(CurrentRoad)

                    If a14 And BricscadVersion = False Then
                        If bs Then
                            acadapp.ActiveDocument.Layers.Item(Trim("LAYOUT" & CStr(bs))).Freeze = True
                        End If


                        acadapp.ActiveDocument.Regen(0)

                    End If


                End If

            Else


                Dim FreezeLay2() As Short
                fillroadsindex(FreezeLay2)
                If Current.CheckState = 0 Then

                    If a14 And BricscadVersion = False Then

                        For ik = 0 To UBound(FreezeLay2)
                            If FreezeLay2(ik) Then
                                acadapp.ActiveDocument.Layers.Item(Trim("LAYOUT" & CStr(FreezeLay2(ik)))).Freeze = False
                            End If

                        Next
                        acadapp.ActiveDocument.Regen(0)
                    End If
                Else

                    Dim bs As Short = FreezeLay2(CurrentRoad)

                    If a14 And BricscadVersion = False Then
                        If bs Then
                            acadapp.ActiveDocument.Layers.Item(Trim("LAYOUT" & CStr(bs))).Freeze = False
                        End If
                        acadapp.ActiveDocument.Regen(0)
                    End If

                End If

            End If

        End If

        On Error Resume Next

        ' Here i is left by the loop from 2, so it is RecordCount + 1 (2 with fewer than two
        ' roads), and the colour goes to that SECTCENTERLEVELS layer.
        MyDocL.Item("SECTCENTERLEVELS" & Trim(Str(i))).color = MyDocL.Item("SECTCENTERLEVELS1").color

        ' Normal finish: the recordsets are released, LayOut5 is cleared, the form closes, the
        ' saved road and gas flag come back and the progress bar ends at 100.
        layerD = Nothing

        Rsname.Close()
        Rsname = Nothing
        RsNames = Nothing
        LayOut5 = False

        Me.Close()


        Cursor.Current = Cursors.Default

        Globalvalue = rlstr
        GlobalGas = TempGas
        ew.ProgressBar.Value = 100
        ProgressBarFinish()

        If Not dosntload("RoadsL") Then

            Me.Close()
        End If

        Ext5 = False

EndL:
        Exit Sub


L1:
        ' Error 3078 is resumed only while j is 1, which holds only during the counting pass.
        ' Errors 52 and 13 are always resumed past.
        If Err.Number = 3078 And j = 1 Then

            Resume Next

        End If

        If Err.Number = 52 Or Err.Number = 13 Then

            Resume Next

        End If

        ' Error 55 is VB's file-already-open error; file numbers 1 to 6, 11 and 20 are closed.
        If Err.Number = 55 Then
            FileClose(1)
            FileClose(2)
            FileClose(5)
            FileClose(6)

            FileClose(4)
            FileClose(20)
            FileClose(11)
            FileClose(3)
        End If

        ' Globalvalue is restored only when a road was current at the start. The gas flag is
        ' always restored, and the progress bar finishes before the form closes.
        If rlstr <> "" Then
            Globalvalue = rlstr

        End If

        GlobalGas = TempGas
        ew.ProgressBar.Value = 100
        ProgressBarFinish()

        erx = 0
        Me.Close()

        Cursor.Current = Cursors.Default
        ' Error 55 runs the failing statement again once its files are closed. Any other error is
        ' shown after the cleanup above, and the run ends.
        If Err.Number = 55 Then Resume
        MsgBox(Err.Description)

    End Sub

End Class
