' Redraws the vertical alignment of a selected wall and keeps the related grids, text boxes and
' stored parameters in step. UpdateWallData drives the work in a fixed order. It loads the wall,
' reads the range and scale fields through UpdateWallParams, and measures the wall along its
' centre line. It then loads the stored wall info from the roadslist and wallslist tables, draws
' through LongWall or LongWallA according to FormatWall, and writes the info back if it changed.
' GetExistGL refills the existing-ground or elevations grid only when that grid is nearly empty.
' The two event handlers manage the minimum-datum text box and save its checkbox state to the
' shared parameters.
Option Compare Text
Option Strict Off
Option Explicit On
Partial Friend Class VerticalAlignmentListA
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Decides whether the active grid needs refilling by counting its data rows, skipping header
    ''' row 0, whose column 1 or 2 holds text. If fewer than two rows are filled, it rebuilds the
    ''' profile from the wall geometry and long-section files and writes it into the same grid.
    ''' </summary>
    Private Sub GetExistGL()
        Dim varDummy, i As Object,
            strCorFile As String,
            strGFile As String,
            strTriFile As String,
            tabKp() As String,
            tabX() As Double,
            tabY() As Double,
            tabH() As Single,
            tabHg() As Single,
            tabDist() As Single,
            tabTa() As Single,
            iCode As Short

        Dim tabDist2() As Single,
            nbrRows As Short,
        iformat As Short,
        pSdfGrid As SDFGrid.SDFlexGrid

        Dim generalParam As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(generalParam)

        ' FormatWall 0 checks sdflexExist and 1 checks sdflexElevations. Any other value leaves
        ' iformat at 0, so the refill below runs.
        Select Case generalParam.FormatWall
            Case 0
                With Longtdu.sdflexExist
                    .Redraw = False
                    For i = 1 To .Rows - 1
                        If .TextMatrix(i, 1) <> "" Or .TextMatrix(i, 2) <> "" Then
                            iformat = iformat + 1
                        End If
                    Next
                    .Redraw = True
                End With
            Case 1
                With Longtdu.sdflexElevations
                    .Redraw = False
                    For i = 1 To .Rows - 1
                        If .TextMatrix(i, 1) <> "" Or .TextMatrix(i, 2) <> "" Then
                            iformat = iformat + 1
                        End If
                    Next
                    .Redraw = True
                End With
        End Select
        ' A profile needs at least two points. With one filled row, iformat is 1 and the grid is
        ' rebuilt. With two or more filled rows, the user's data is left untouched.
        If iformat < 2 Then
            strGFile = project & ".g"
            strCorFile = project & ".cor"
            strTriFile = project & ".tri"

            GEtWallData(tabKp, tabX, tabY, tabH, tabHg, tabDist, iCode, SpecialValue)

            ' GetLongData returns tabTa and tabDist2, which feed FillTable below. The project file
            ' names built just above are passed in as its input files.
            GetLongData(tabX, tabY, tabH, tabHg, tabDist, iCode, varDummy, tabTa, tabDist2, nbrRows, strGFile,
                        strCorFile, strTriFile, 5, 0, "")

            ' The FillTable index (0 or 2) and the grid passed to Fillnum10 must match the grid
            ' counted above. Otherwise the wrong table would be refilled.
            If generalParam.FormatWall = 0 Then
                Longtdu.FillTable(0, tabTa, tabDist2)
                pSdfGrid = Longtdu.sdflexExist
                Fillnum10(pSdfGrid)
            Else
                Longtdu.FillTable(2, tabTa, tabDist2)
                pSdfGrid = Longtdu.sdflexElevations
                Fillnum10(pSdfGrid)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Makes strCurWall the displayed wall and rebuilds its drawing. Steps run in order because
    ''' later calls depend on shared fields set earlier: SpecialValue, Globalvalue,
    ''' sngLeft/sngRight, the scale values and iDxfType.
    ''' </summary>
    Sub UpdateWallData(ByVal strCurWall As String)
        Dim varDummy As Object
        Dim sngBegin As Double, sngEnd As Double
        Dim iformat As Short
        Dim strDummy As String
        Dim generalParam As GeneralParameters.Parameters
        Dim tabKp() As String,
            tabX() As Double,
            tabY() As Double,
            iCode As Short,
            tabH() As Single,
            tabHg() As Single,
            tabDist() As Single
        Dim tabT2(,) As String,
            nbrT2 As Short,
            Tlc() As Single,
            Tfc() As Single,
            nbrTc As Short,
            tabDistS() As Single,
            tabTaS() As Single,
            nbrS As Short,
            tabDist2() As Single,
            tabTa2() As Single,
            nbrRows As Short
        Dim varTABELT() As String,
            varTABELH() As Single,
            varSects As Short
        Dim wallatt() As Walls.RWALL_1
        ' Until On Error Resume Next further down, any error jumps to the handler, which logs it
        ' and leaves the sub.
        On Error GoTo ErrorHandler
        Dim rs As DAO.Recordset
        g_AppLogger.Log("UpdateWallData ", 1)
        ' The progress bar advances by 2, 5 and 15 in this method, 22 in total.
        ew.ProgressBar.Value += 2
        g_AppLogger.Log("UpdateWallData 1", 1)
        strDisplayedWall = strCurWall
        CurrentWall = cmbWallSelect.SelectedIndex
        ' Dir returns an empty string when the file is absent, so Kill runs only when an old
        ' wall.dxf exists.
        If Len(Dir(AppPath & "\" & "wall.dxf")) Then Kill(AppPath & "\" & "wall.dxf")
        g_AppLogger.Log("UpdateWallData 2", 1)
        AddToWalls()
        GetWallGlobal(strCurWall, ROADS.Globalvalue, SpecialValue, strDummy, iformat, 0)
        g_AppLogger.Log("UpdateWallData 3", 1)
        ' Must run before drawing: it sets the scale values, the datum state and an initial
        ' sngLeft/sngRight from the text boxes.
        UpdateWallParams()

        GlobalParams.generalParam.readparameters(generalParam)

        ' With AcadVersion set, output goes to a dwg named after SpecialValue (iDxfType 1).
        ' Otherwise iDxfType 0 is used.
        If AcadVersion = True Then
            strWallDwg = AppPath & "\" & "Noname_Ver" & SpecialValue & ".dwg"
            iDxfType = 1
            WallSect1 = 1
        Else
            iDxfType = 0
        End If
        g_AppLogger.Log("UpdateWallData 4", 1)
        ' CurrentWall is saved to the shared parameters, then read back so the local copy matches
        ' what was stored.
        generalParam.CurrentWall = CurrentWall
        GlobalParams.generalParam.writeparameters(generalParam)

        GlobalParams.generalParam.readparameters(generalParam)

        g_AppLogger.Log("UpdateWallData 5", 1)
        ew.ProgressBar.Value += 5
        GEtWallData(tabKp, tabX, tabY, tabH, tabHg, tabDist, iCode, SpecialValue)
        g_AppLogger.Log("UpdateWallData 6", 1)
        ' OnCenterLine3 returns the wall length in sngWallLength. The range is then reset to the
        ' whole wall (0 to length), overriding the From/To values read by UpdateWallParams.
        OnCenterLine3(tabX, tabY, tabH, tabHg, tabDist, iCode, 0, 0, sngEnd, sngBegin, sngWallLength)
        Me.lblTotal.Text = makestring(sngWallLength, False)
        Me.rtxtTo.Text = Me.lblTotal.Text
        sngRight = sngWallLength
        sngLeft = 0
        'INit
        Longtdu.InitSdflexGrids(True, True, True, True)
        ew.ProgressBar.Value += 15
        g_AppLogger.Log("UpdateWallData 7", 1)
        Longtdu.GetLocData(tabT2, nbrT2, Tlc, Tfc, nbrTc, tabDistS, tabTaS, nbrS, tabDist2, tabTa2, nbrRows)
        SectArray(Globalvalue, varTABELT, varTABELH, varSects, False)
        GetWaAttach(wallatt, varSects, Globalvalue)
        ' Doubling single quotes keeps a road name such as O'Hara from ending the SQL string
        ' literal.
        rs = db.OpenRecordset("select * from roadslist where road='" & Replace(Globalvalue, "'", "''") & "' ;")
        ' From here on, a failing statement is skipped. A missing record therefore leaves the
        ' defaults set just below in place.
        On Error Resume Next
        ' Defaults to 50 spaces, replaced only when the roadslist field holds text.
        WallINFOS.Value = Space(50)
        If Len(rs.Fields.Item("wallinfo").Value) > 0 Then WallINFOS.Value = rs.Fields.Item("wallinfo").Value
        rs.Close()
        rs = db.OpenRecordset("select * from  wallslist where name='" & Replace(SpecialValue, "'", "''") & "' ;")
        ' nwallA stays 1, and nwallB becomes the wallslist wallinfo value when it is not null.
        ' GetWa then loads wallDAT using these two values.
        nwallA = 1
        nwallB = 0
        If Not IsDBNull(rs.Fields.Item("wallinfo").Value) Then nwallB = rs.Fields.Item("wallinfo").Value
        rs.Close()
        GetWa(wallDAT, nwallA, nwallB, SpecialValue)
        ' Raises iCode to at least 2. For example, a geometry code of 0 or 1 is drawn as 2.
        If iCode < 2 Then iCode = 2
        g_AppLogger.Log("UpdateWallData 8", 1)
        Select Case generalParam.FormatWall
            Case 0
                LongWall(strCurWall, tabX, tabY, tabH, tabHg, iCode, tabDist, sngLeft, sngRight, tabT2, nbrT2, Tlc,
                         Tfc, nbrTc, tabDistS, tabTaS, nbrS, tabDist2, tabTa2, nbrRows, sngVertLength, sngVertHeight,
                         iDxfType, 0, varDummy)
            Case 1
                g_AppLogger.Log("UpdateWallData 9", 1)
                ' With fewer than two section points, the full long-data arrays are copied in so
                ' LongWallA still has a profile. CopyArray gives independent copies, not shared
                ' references.
                If nbrS < 2 Then
                    tabDistS = CType(Microsoft.VisualBasic.Compatibility.VB6.Support.CopyArray(tabDist2), Single())
                    tabTaS = CType(Microsoft.VisualBasic.Compatibility.VB6.Support.CopyArray(tabTa2), Single())
                    nbrS = nbrRows
                End If
                Dim FirstTurnName As String
                Dim FirstTurnNum As Short

                FirstTurnName = GetWallPrefix(SpecialValue)
                FirstTurnNum = GetWallFirstTurnNum(SpecialValue)

                ' There are three cases. With both a prefix and a turn number, both are passed.
                ' With a number but no prefix, an empty prefix is passed. When the number is -1, 0
                ' and an empty prefix are passed, even if a prefix exists.
                If Len(FirstTurnName) > 0 And FirstTurnNum > -1 Then
                    g_AppLogger.Log("UpdateWallData 10", 1)
                    LongWallA(strCurWall, tabX, tabY, tabHg, iCode, sngLeft, sngRight, tabDist2, tabTa2, nbrRows,
                              tabDistS, tabTaS, nbrS, Tlc, Tfc, nbrTc, tabT2, nbrT2, sngVertLength,
                              sngVertHeight, iDxfType, 0, 0, FirstTurnNum, FirstTurnName)
                Else
                    If FirstTurnNum > -1 Then
                        g_AppLogger.Log("UpdateWallData 11", 1)
                        LongWallA(strCurWall, tabX, tabY, tabHg, iCode, sngLeft, sngRight, tabDist2, tabTa2, nbrRows,
                                  tabDistS, tabTaS, nbrS, Tlc, Tfc, nbrTc, tabT2, nbrT2, sngVertLength,
                                  sngVertHeight, iDxfType, 0, 0, FirstTurnNum, "")
                    Else
                        g_AppLogger.Log("UpdateWallData 12", 1)
                        LongWallA(strCurWall, tabX, tabY, tabHg, iCode, sngLeft, sngRight, tabDist2, tabTa2, nbrRows,
                                  tabDistS, tabTaS, nbrS, Tlc, Tfc, nbrTc, tabT2, nbrT2, sngVertLength,
                                  sngVertHeight, iDxfType, 0, 0, 0, "")
                    End If
                End If
        End Select
        SetYMinimum(False)
        g_AppLogger.Log("UpdateWallData 13", 1)
        ' Only an edit flagged through MyChange is written back, and the flag is then cleared so
        ' the next redraw does not save again.
        If MyChange = True And Len(Globalvalue) > 0 Then
            db.Execute("update roadslist  set roadslist.wallinfo ='" & Replace(WallINFOS.Value, "'", "''") & "' where road='" & Replace(Globalvalue, "'", "''") & "' ;")
            SaveWa(wallDAT, nwallA, nwallB)
            MyChange = False
        End If
        Exit Sub
ErrorHandler:
        Err()
        g_AppLogger.Log("UpdateWallData error" & Err.Description, 1)
    End Sub
    ''' <summary>
    ''' Converts the form's text boxes into the shared drawing fields. Invalid input falls back to
    ''' defaults that depend on FormatWall.
    ''' </summary>
    Private Sub UpdateWallParams()
        Dim generalParam As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(generalParam)
        On Error GoTo ErrorHandler
        ' Non-numeric length gives 100 for FormatWall 0 and 200 for 1. Any other format keeps the
        ' previous sngVertLength.
        If IsNumeric(Me.rtxtLength.Text) Then sngVertLength = CType(Me.rtxtLength.Text, Single) Else If generalParam.FormatWall = 0 Then sngVertLength = 100 Else If generalParam.FormatWall = 1 Then sngVertLength = 200
        ' A zero or negative length becomes 1 for FormatWall 0, not 100. For example, "abc" gives
        ' 100 but "0" gives 1.
        If sngVertLength = 0 Or sngVertLength < 0 Then If generalParam.FormatWall = 0 Then sngVertLength = 1 Else If generalParam.FormatWall = 1 Then sngVertLength = 200
        ' Height follows the same pattern, using 1000 for format 0 and 200 for format 1 in both
        ' the non-numeric and the non-positive case.
        If IsNumeric(Me.rtxtHeight.Text) Then sngVertHeight = CType(Me.rtxtHeight.Text, Single) Else If generalParam.FormatWall = 0 Then sngVertHeight = 1000 Else If generalParam.FormatWall = 1 Then sngVertHeight = 200
        If sngVertHeight = 0 Or sngVertHeight < 0 Then If generalParam.FormatWall = 0 Then sngVertHeight = 1000 Else If generalParam.FormatWall = 1 Then sngVertHeight = 200
        ' Non-numeric From or To values become 0. UpdateWallData later resets both to the full
        ' wall length.
        If IsNumeric(Me.rtxtFrom.Text) Then sngLeft = CType(Me.rtxtFrom.Text, Single) Else sngLeft = 0
        If IsNumeric(Me.rtxtTo.Text) Then sngRight = CType(Me.rtxtTo.Text, Single) Else sngRight = 0
        ' When unlocked, Wbas2 is cleared. When locked, SetYMinimum(True) recalculates the datum.
        If Me.chbUnlockWallDatum.CheckState = CheckState.Checked Then
            generalParam.UnlockWallsDatum = True
            Walls.Wbas2 = 0
        Else
            generalParam.UnlockWallsDatum = False
            SetYMinimum(True)
        End If

        Exit Sub
ErrorHandler:
        Err()
        g_AppLogger.Log("UpdateWallParams error" & Err.Description, 1)
    End Sub
    ''' <summary>
    ''' On leaving the box, text that is not numeric is replaced with Min5.
    ''' </summary>
    Private Sub txtMinDatum_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtMinDatum.Leave
        If Not IsNumeric(Me.txtMinDatum.Text) Then
            Me.txtMinDatum.Text = ""
            Me.txtMinDatum.Text = Min5
        End If
    End Sub
    ''' <summary>
    ''' Shows the minimum-datum box, preset to Min5, only while checked, and stores the checkbox
    ''' state as a Short. Unchecked stores 0, Checked 1 and Indeterminate 2. Any exception here is
    ''' ignored.
    ''' </summary>
    Private Sub UlockDatum_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UlockDatum.CheckStateChanged
        Dim generalParam As GeneralParameters.Parameters
        Try

            If Me.UlockDatum.CheckState = CheckState.Checked Then
                Me.txtMinDatum.Enabled = True
                Me.txtMinDatum.Visible = True
                Me.txtMinDatum.Text = Min5
            Else
                Me.txtMinDatum.Enabled = False
                Me.txtMinDatum.Visible = False
                Me.txtMinDatum.Text = ""
            End If

            GlobalParams.generalParam.readparameters(generalParam)
            generalParam.UncheckDatumParam = CShort(Me.UlockDatum.CheckState)
            GlobalParams.generalParam.writeparameters(generalParam)

        Catch ex As Exception

        End Try
    End Sub
End Class
