' Arranges the dimensions form's controls, loads stored wall dimensions into the Dimen grid and
' the caller's arrays, refreshes the toolbar after colour changes, keeps the TypicalList station
' rows in order, and chooses which grid is shown. ArrangeRest stacks controls from top to bottom
' by converting each position to twips, adding gaps scaled by sheight or swidth, and converting
' back to pixels. GetWall22 reads records in which each value is two fixed 20-character slices.
' InsertRow saves a running wall counter through generalParam, so each call continues from the
' stored number. Errors are trapped by On Error handlers.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Friend Class Dimensions_frm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The skin is applied after the base handler runs, and again each time the form becomes
    ''' visible.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32())
    End Sub

    Sub ArrangeRest()
        VScroll1.Height = Pic.Height
        ' Values are converted to twips so they can be added to gaps that are multiples of
        ' sheight, then converted back to pixels.
        Picture1.Top = TwipsToPixelsY(PixelsToTwipsY(VScroll1.Height) + PixelsToTwipsY(VScroll1.Top))
        HScroll1.Top = Picture1.Top
        CoordCrossFrame.Top = TwipsToPixelsY(PixelsToTwipsY(HScroll1.Top) + PixelsToTwipsY(HScroll1.Height))
        Modebox1.Top = TwipsToPixelsY(PixelsToTwipsY(HScroll1.Top) + PixelsToTwipsY(HScroll1.Height) + sheight * 20)
        combo_topo.Top = TwipsToPixelsY(PixelsToTwipsY(CoordCrossFrame.Top) + sheight * 30 + PixelsToTwipsY(CoordCrossFrame.Height))
        Wdata1.Top = TwipsToPixelsY(PixelsToTwipsY(combo_topo.Top) + sheight * 35)
        combo_topo.Left = Exist.Left
        ' Setting the index to 0 raises combo_topo_SelectedIndexChanged if it was different, which
        ' brings Exist to the front.
        combo_topo.SelectedIndex = 0
        Exist.Top = TwipsToPixelsY(PixelsToTwipsY(combo_topo.Top) + PixelsToTwipsY(combo_topo.Height) + sheight * 30)
        Elevations.Top = Exist.Top
        Name1.Left = TwipsToPixelsX(PixelsToTwipsX(Label1.Left) + PixelsToTwipsX(Label1.Width) + swidth * 10)
        Name1.Top = Label1.Top
        Basin.Top = Exist.Top
        Wdata.Top = Exist.Top
        ' When Dimen is visible it sits 100*sheight above Exist and Buttons1 lines up with it;
        ' otherwise Buttons1 lines up with Exist.
        If Dimen.visible Then
            Dimen.Top = TwipsToPixelsY(PixelsToTwipsY(Exist.Top) - 100 * sheight)
            Buttons1.Top = Dimen.Top
        Else
            Buttons1.Top = Exist.Top
        End If
    End Sub


    Function GetWall22(ByRef aa() As String, ByRef B() As String, ByRef c() As String, ByRef d() As String, ByRef e() As String, ByRef s1() As Single, ByRef s2() As Single, ByRef s3() As Single, ByRef height1() As String, ByRef Mindist() As String, ByRef Pop() As String)
        On Error GoTo algh
        Dim i, j As Object
        Dim r1 As DAO.Recordset
        Dim qd As DAO.QueryDef
        Dim tabele1 As String
        Dim t As String
        Dim GetWall As Object

        If DbOpen Then
            tabele1 = "walldimen"
            ' The parameterized query filters on the wall key SpecialValue and the trimmed
            ' station3 text.
            qd = db.CreateQueryDef("", "PARAMETERS pWall Text, pSt Text; select * from " & tabele1 & " where wall=[pWall] and st=[pSt]")
            qd.Parameters("pWall").Value = SpecialValue
            qd.Parameters("pSt").Value = Trim(station3.Text)
            r1 = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            ' If there is no record for this station and TypicalList is on row 1, the query is run
            ' again on the wall key alone.
            If (r1.RecordCount = 0) And (TypicalList.row = 1) Then
                r1.Close()
                qd = db.CreateQueryDef("", "PARAMETERS pWall Text; select * from " & tabele1 & " where wall=[pWall]")
                qd.Parameters("pWall").Value = SpecialValue
                r1 = qd.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
            End If
            If r1.RecordCount <> 0 Then
                With Dimen
                    ' Grid rows 2–6 read fields 1–5, row 7 is skipped, and rows 8–10 read fields
                    ' 6–8; for example, row 9 reads field 7.
                    For j = 2 To .Rows - 1
                        If j <> 7 Then
                            .row = j
                            Select Case j
                                Case 2, 3, 4, 5, 6
                                    t = r1.Fields(j - 1).Value
                                Case 8, 9, 10
                                    t = r1.Fields(j - 2).Value
                            End Select
                            ' Each field holds two columns: i=1 takes characters 1–20 and i=2
                            ' takes characters 21–40.
                            For i = 1 To 2
                                If IsNumeric(Mid(t, (i - 1) * 20 + 1, 20)) Then
                                    .TextMatrix(j, i) = MyCsng(Mid(t, (i - 1) * 20 + 1, 20))
                                Else
                                    .TextMatrix(j, i) = Trim(Mid(t, (i - 1) * 20 + 1, 20))
                                End If
                                Select Case j
                                    Case 2
                                        If IsNumeric(Mid(t, (i - 1) * 20 + 1, 20)) Then
                                            aa(i) = PortVal(Mid(t, (i - 1) * 20 + 1, 20))
                                        Else
                                            aa(i) = Trim(Mid(t, (i - 1) * 20 + 1, 20))
                                        End If
                                    Case 3
                                        ' B and c are overwritten only when the slice is not
                                        ' blank, so earlier values survive, while d and e are
                                        ' always overwritten with the untrimmed slice.
                                        If Trim(Mid(t, (i - 1) * 20 + 1, 20)) <> "" Then B(i) = Mid(t, (i - 1) * 20 + 1, 20)
                                    Case 4
                                        If Trim(Mid(t, (i - 1) * 20 + 1, 20)) <> "" Then c(i) = Mid(t, (i - 1) * 20 + 1, 20)
                                    Case 5
                                        d(i) = Mid(t, (i - 1) * 20 + 1, 20)
                                    Case 6
                                        e(i) = Mid(t, (i - 1) * 20 + 1, 20)
                                    Case 8
                                        ' If CSng fails on text that is not numeric, the handler
                                        ' resumes at the next line, so that element keeps its
                                        ' earlier value and the loop goes on.
                                        s1(i) = CSng(Mid(t, (i - 1) * 20 + 1, 20))
                                    Case 9
                                        s2(i) = CSng(Trim(Mid(t, (i - 1) * 20 + 1, 20)))
                                    Case 10
                                        s3(i) = CSng(Mid(t, (i - 1) * 20 + 1, 20))
                                End Select
                            Next
                        End If
                    Next
                End With
            End If
            r1.Close()
            GetWall = 0
        End If
        Exit Function
algh:
        ' Any error is cleared and execution resumes at the following statement, so one bad field
        ' does not stop the whole load.
        Err.Clear()
        Resume Next
        GetWall = 0
    End Function
Sub SetColor2(ByRef index1 As Short)
	Dim color55 As Object
	Dim Index2 As Object
	On Error GoTo algh
	Index2 = index1
	
	' Codes 1501–1504 select which Color1 property is set; any other code skips the assignment but
	' still refreshes the toolbar.
	Select Case index1
		Case 1501
			Color1.WGL = color55
		Case 1502
			Color1.WDL = color55
		Case 1503
			Color1.Wsl = color55
		Case 1504
			Color1.Des_2 = color55
	End Select
	
	ctlPictureBox.Refresh()
	
	CommandBars1.Icons = imlToolbarIcons4.Icons
	
	CommandBars1.RecalcLayout()
	
	' The resize handler is called directly so the toolbar is laid out again with the new icons.
	CommandBars1_ResizeEvent(CommandBars1, New System.EventArgs())
	
	' The picture box is detached and its image cleared here and also on the error path, so it is
	' released either way.
	Me.Controls.Remove(ctlPictureBox)
    ctlPictureBox.Image = Nothing
    Exit Sub
algh:
    Me.Controls.Remove(ctlPictureBox)
    ctlPictureBox.Image = Nothing
End Sub
Sub SetColorBegin()
	Dim color55 As Object
	Dim Index2 As Object
	On Error GoTo algh
	Index2 = 7
	color55 = Color1.WGL
	' color55 is an Object passed to an Integer parameter; if the conversion fails, control jumps
	' to algh and the remaining steps are skipped.
	draw(index2, color55)
	
	
	Index2 = 8
	color55 = Color1.WDL
	draw(index2, color55)
	
	Index2 = 9
	color55 = Color1.Wsl
	draw(index2, color55)
	
	Index2 = 10
	color55 = Color1.Des_2
	draw(index2, color55)
	
	SetColor1()
	Dim arguments As DXFINPro51.MergeEnum
	' arguments is never assigned, so Regen receives the enum's default value.
	Pic.Regen(arguments)
	CommandBars1.RecalcLayout()

	CommandBars1_ResizeEvent(CommandBars1, New System.EventArgs())

	Me.Controls.Remove(ctlPictureBox)
    ctlPictureBox.Image = Nothing
    Exit Sub
algh:
    Me.Controls.Remove(ctlPictureBox)
    ctlPictureBox.Image = Nothing
End Sub
''' <summary>
''' Both arguments go unused; each call only refreshes the picture box and reassigns the toolbar
''' icons.
''' </summary>
Private Sub draw(ByVal Index2 As Short, ByVal color55 As Integer)

	ctlPictureBox.Refresh()
	CommandBars1.Icons = imlToolbarIcons4.Icons
	
End Sub
    Function InsertRow(ByRef i As Short, ByRef Station As Double)
        Dim t1 As String
        Dim APARAMETERS As GeneralParameters.Parameters
        On Error GoTo algh


        ' Parameters are read on every call, so InDex7 starts from the stored WallIndex.
        generalParam.readparameters(APARAMETERS)
        InDex7 = APARAMETERS.WallIndex
        ' Row 1 gets 0 in column 1 and the station in column 2, and row 2 is then seeded with the
        ' station and the Dist1 distance if it is empty or missing.
        If i = 1 Then
            TypicalList.TextMatrix(i, 1) = 0
            TypicalList.TextMatrix(i, 2) = makestring(Station, False)
            If TypicalList.Rows > 2 Then
                If TypicalList.TextMatrix(2, 1) = "" Then
                    TypicalList.TextMatrix(2, 1) = makestring(Station, False)
                    TypicalList.TextMatrix(2, 2) = makestring(CSng(Dist1.Text), False)
                End If
            Else
                If TypicalList.Rows = 2 Then
                    ' AddItem with index 2 inserts a new row 2, since the grid only had a header
                    ' row and row 1.
                    TypicalList.AddItem("", 2)
                    If TypicalList.TextMatrix(2, 5) = "" Then
                        InDex7 = InDex7 + 1
                        TypicalList.TextMatrix(2, 5) = "r" & InDex7
                        APARAMETERS.WallIndex = InDex7
                        generalParam.writeparameters(APARAMETERS)
                    End If
                    TypicalList.TextMatrix(2, 1) = makestring(Station, False)
                    TypicalList.TextMatrix(2, 2) = makestring(CSng(Dist1.Text), False)
                End If
            End If
        Else

            ' For later rows the values are swapped: with row 2 column 2 = "50" and row 3 column 1
            ' = "40", row 2 column 2 becomes "40" and row 3 column 2 becomes "50".
            t1 = TypicalList.TextMatrix(i - 1, 2)
            TypicalList.TextMatrix(i - 1, 2) = TypicalList.TextMatrix(i, 1)
            TypicalList.TextMatrix(i, 2) = t1
            ' A row with no id gets "r" plus the next counter value, and the counter is saved at
            ' once so ids are not reused.
            If TypicalList.TextMatrix(i, 5) = "" Then
                InDex7 = InDex7 + 1
                TypicalList.TextMatrix(i, 5) = "r" & InDex7
                APARAMETERS.WallIndex = InDex7
                generalParam.writeparameters(APARAMETERS)
            End If


        End If
        Fillnum10(TypicalList)
        Exit Function
algh:
        ' Only type mismatches resume, such as CSng on non-numeric Dist1 text; any other error
        ' leaves the function with the edits made so far.
        If Err.Number = 13 Then Resume Next
    End Function
  Function LastTopo()
        Dim i As Object
        On Error GoTo theerr
        ' The scan starts at the last row of column 1 and moves upward, stopping at the first
        ' non-empty cell; row 0 is never checked, and if every cell is empty MaxTopo is left
        ' unchanged.
        Exist.row = Exist.Rows - 1
        Exist.col = 1
        For i = 1 To Exist.Rows - 1
            If Exist.Text <> "" Then
                MaxTopo = CSng(ConvertPoint(Exist.Text))
                Exit For
            End If
            Exist.row = Exist.row - 1
        Next
        ' The column is reset to 0 on the normal exit path.
        Exist.col = 0
        Exit Function
theerr:
        If Err.Number = 13 Then Resume Next

    End Function
    Public Sub combo_topo_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles combo_topo.SelectedIndexChanged
        ' Exist, Basin and Elevations share the same Top from ArrangeRest, so bringing one to the
        ' front decides which grid is seen.
        Select Case combo_topo.SelectedIndex

            Case 0
                Exist.BringToFront()

            Case 1
                Basin.BringToFront()

            Case 2
                Elevations.BringToFront()
        End Select
    End Sub


End Class
