' Event handlers and helpers for the coordinate-entry form, a list of point rows with a row of
' edit boxes above it. On load, the form reads the project's .tco file into the list and mirrors
' each row into MyTopo.Tpontslist. After that, edits in the boxes are written back to the focused
' row and to the same index in Tpontslist, so the two lists must stay index-aligned. ErasePoint
' also depends on that alignment. Toolbar clicks are dispatched by item name to command routines,
' including placing a coordinates table whose size comes from the project's .rptn report.
Option Strict Off
Option Explicit On

Partial Public Class TcoorA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sizes the coordinates table from the report file and then either places it at a picked point
    ''' or hands placement off through ewgenfirst.
    ''' </summary>
    Private Sub LocateTableOnDWG()
        Dim prm As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(prm)

        Dim tablestring As System.String
        Dim i7 As [Object]
        Dim scaleEW As Single
        Dim ScalePoints As Single
        Dim TextScale As Single
        Dim gendirpoint(2) As Double
        Dim dirpoint(2) As Double

        On Error GoTo L0
        ' The report must exist before anything is sized; a missing file ends the routine here
        ' instead of reaching the error handler.
        If Dir$(project + ".rptn") = "" Then
            MsgBox("Create Coordinates report first!", MsgBoxStyle.Exclamation, AppVerName)
            Exit Sub
        End If
        ' With no usable scale index on the GeneralEW layer, the scale is derived from the drawing
        ' extents; otherwise it is looked up in scale_c.
        If layersScaleIndex(LayersName("GeneralEW")) < 1 Then
            scaleEW = scale_check(
                                      EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed,
                                      EXTENTS_MAX.top - EXTENTS_MAX.bottom)
        Else
            scaleEW = scale_c(layersScaleIndex(LayersName("GeneralEW")))
        End If
        ' Point and text sizes are fixed fractions of the drawing scale, e.g. scaleEW 500 gives
        ' ScalePoints 2 and TextScale 3.
        ScalePoints = scaleEW * 0.004
        TextScale = ScalePoints * 1.5
        tabh = 0
        Cursor.Current = Cursors.WaitCursor
        i7 = 0
        FileClose(1)
        FileOpen(1, project + ".rptn", OpenMode.Input)
        ' The whole file is read so that tabh ends as the line count, which later becomes the
        ' table height.
        Do While Not EOF(1)
            tablestring = LineInput(1)
            tabh = tabh + 1
            If tabh = 2 Then
                ' The second line is accepted only when its first 30 characters equal one of the
                ' two headings exactly, so other report types are rejected.
                If Mid(tablestring, 1, 30) <> "COORDINATES" And Mid(tablestring, 1, 30) <> "רשימת נקודות טופוגראפיה" Then
                    Cursor.Current = Cursors.Default
                    MsgBox(CStr(convertstring("No report has been computed", prm.lang)), MsgBoxStyle.Information, "Error message")
                    FileClose(1)
                    Exit Sub
                End If
            End If
        Loop
        FileClose(1)
        Cursor.Current = Cursors.Default

        ' Converts the line count to drawing units, e.g. 20 lines at TextScale 3 give a height of
        ' 60 and, with ScalePoints 2, a width of 140.
        tabh = tabh * TextScale
        tabw = 70 * ScalePoints
        If a14 = True Then
            ' The table is drawn on the TopoTable layer only when a14tablepick returns True.
            If a14tablepick(tabX, tabY) = True Then
                Dim layer As Short = LayersName("TopoTable")
                topo_dxftable(layer)
            End If
        Else
            ' Without a14, no table is drawn here; only the status prompt is shown and ewgenfirst
            ' is set to 1.
            printstatus(convertstring("Locate table...", prm.lang), -1)
            ewgenfirst = 1
        End If

        Return

        ' ERROR HANDLER ==========================================================================================
L0:
        Select Case Err.Number
            ' Error 53 is the runtime's file-not-found error, reported as a missing report; any
            ' other error leaves silently.
            Case 53
                MsgBox(CStr(convertstring("No report has been computed", prm.lang)), MsgBoxStyle.Information, "Error message")
                Cursor.Current = Cursors.Default
            Case Else
                Return
        End Select
    End Sub
    ''' <summary>
    ''' Removes the point named Pname from either the T list (mode 1) or the D list (mode 2),
    ''' deleting the same index from the matching form's Coorlist so both stay aligned.
    ''' </summary>
    Sub ErasePoint(ByRef Pname As String, ByRef mode As Short)
        On Error GoTo L0

        Select Case mode
            Case 1
                Dim j As [Object]
                ' Scans from the end down to index 1, so row 0 is never examined, and stops at the
                ' first match, which is the last matching row in the list.
                For j = MyTopo.Tpontslist.Count - 1 To 1 Step -1
                    ' CoorFindFromList leaves the row's point name in findn, which is compared
                    ' with Pname.
                    Call CoorFindFromList(MyTopo.Tpontslist.Item(j))
                    If findn = Pname Then
                        tcoor.Coorlist.Items.RemoveAt(j)
                        MyTopo.RemoveRowTDlist(j, MyTopo.Tpontslist)
                        Exit For
                    End If
                Next j
            ' Any mode other than 1 or 2 removes nothing.
            Case 2
                Dim i As Object
                For i = MyTopo.Dpontslist.Count - 1 To 1 Step -1
                    Call CoorFindFromList(MyTopo.Dpontslist.Item(i))
                    If findn = Pname Then
                        dcoor.Coorlist.Items.RemoveAt(i)
                        MyTopo.RemoveRowTDlist(i, MyTopo.Dpontslist)
                        Exit For
                    End If
                Next i
        End Select
        Exit Sub

L0:
        ' Every error is ignored, so a failed lookup or removal leaves the lists as they were at
        ' that point.
        Select Case Err.Number
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Builds the DPI-scaled fonts and column widths, loads the .tco file into the list and
    ''' Tpontslist, and leaves the last row selected.
    ''' </summary>
    Private Sub TcoorA_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim prm As GeneralParameters.Parameters
        Call GlobalParams.generalParam.readparameters(prm)

        Dim coorst As String
        Dim i7 As Object
        Dim xValue, yValue, zValue, s, t As String
        Dim aa() As String
        Dim i As Short
        Dim fcp(5) As String
        Dim n As Short
        On Error GoTo L0
        i7 = 0
        ModeBox.SelectedIndex = 0
        Cursor.Current = Cursors.WaitCursor
        ' The bold font grows with DPI_Scale, e.g. a DPI_Scale of 96 adds 3.2 points to the form's
        ' font size.
        Dim boxFont As Font = New Drawing.Font(Coordeal.Font.FontFamily, Font.Size + GlobalParams.DPI_Scale / 30, FontStyle.Bold, GraphicsUnit.Point, CType(1, Byte), True)

        ToolbarTopo.AutoSize = False
        ToolbarTopo.ImageScalingSize = GlobalParams.imageScalingSize
        ToolbarTopo.AutoSize = True

        Coordeal.Font = boxFont
        Coorlist.Font = boxFont
        CoordealName.Font = boxFont
        CoordealX.Font = boxFont

        CoordealY.Font = boxFont
        CoordealY.Refresh()

        CoordealZ.Font = boxFont
        CoordealCode.Font = boxFont
        CoordealAngle.Font = boxFont
        ModeBox.Font = GlobalParams.fontModeBox

        ' The first four columns take the name box's width and the last two take the code box's
        ' width, so columns line up under the edit boxes.
        Coorlist.Columns.Item(0).Width = CoordealName.Width
        Coorlist.Columns.Item(1).Width = CoordealName.Width
        Coorlist.Columns.Item(2).Width = CoordealName.Width
        Coorlist.Columns.Item(3).Width = CoordealName.Width
        Coorlist.Columns.Item(4).Width = CoordealCode.Width
        Coorlist.Columns.Item(5).Width = CoordealCode.Width
        FileOpen(1, project & ".tco", OpenMode.Input)
        Do While Not EOF(1)
            coorst = LineInput(1)
            ' Splitting on single spaces yields empty tokens for runs of spaces; these are
            ' skipped, so fcp collects the non-empty fields in order.
            aa = Split(coorst, " ")
            ReDim fcp(5)
            n = 0
            ' A line with no space (UBound 0), including an empty line, produces no row.
            If UBound(aa) > 0 Then
                For i = 0 To UBound(aa)
                    If aa(i) <> "" Then
                        fcp(n) = aa(i)
                        n = n + 1
                    End If
                Next i
                ' The first field becomes the item text (column 0) and the next four become
                ' columns 1–4; column 5 is not filled from the file.
                xValue = fcp(0)
                yValue = fcp(1)
                zValue = fcp(2)
                s = fcp(3)
                t = fcp(4)
                Dim lvItem As New ListViewItem(xValue)
                lvItem.SubItems.Add(yValue)
                lvItem.SubItems.Add(zValue)
                lvItem.SubItems.Add(s)
                lvItem.SubItems.Add(t)

                ' Rows are gathered in items and added in one AddRange between BeginUpdate and
                ' EndUpdate, while each is mirrored into Tpontslist at the same position.
                items.Add(lvItem)
                ' --| listview for draw coordinate
                MyTopo.AddRowToTDlist(lvItem, MyTopo.Tpontslist)

            End If
        Loop
        Coorlist.BeginUpdate()
        Coorlist.Items.AddRange(items.ToArray())
        Coorlist.EndUpdate()
        ' An empty file still yields one blank row in both lists, so later code that focuses or
        ' selects a row always has one.
        If Coorlist.Items.Count = 0 Then
            Coorlist.Items.Add("")
            MyTopo.AddRowToTDlist(Coorlist.Items(0), MyTopo.Tpontslist)
        End If

        FileClose(1)

        ToolbarTopo.Renderer = New ToolStripOverride()
        ' Selects the last row; the next line reselects that same row through SelectedIndices(0).
        Coorlist.Items(Coorlist.Items.Count - 1).Selected = True
        Coorlist.Items(Coorlist.SelectedIndices(0)).Selected = True
        Cursor.Current = Cursors.Default
        Exit Sub

L0:
        Select Case Err.Number
            ' On file-not-found, an empty .tco is created and Resume retries the FileOpen that
            ' failed, which then reads nothing.
            Case 53
                FileClose(1)
                FileOpen(1, project & ".tco", OpenMode.Output)
                FileClose(1)
                Resume
            Case Else
                ' Any other error skips the failing statement and loading continues.
                Resume Next
        End Select
    End Sub
    ''' <summary>
    ''' Stacks the edit row under the toolbar and the list under the edit row, and puts FrameBox to
    ''' the right of the list; runs only once the form has been created.
    ''' </summary>
    Private Sub TcoorA_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        Try
            If sender.created Then
                Dim toolbarHeigth As Integer = ToolbarTopo.Height
                Dim coorDealHeigth As Integer = toolbarHeigth + Coordeal.Height
                Dim frameMargin As Integer = toolbarHeigth - 8
                Coordeal.SetBounds(1, toolbarHeigth, Me.ClientRectangle.Width - FrameBox.Width - 22, Coordeal.Height)
                ' The list's height takes what is left below the edit row after the caption panel
                ' height is removed.
                Coorlist.SetBounds(0, coorDealHeigth, Me.ClientRectangle.Width - FrameBox.Width - 20, Me.ClientRectangle.Height - GlobalParams.captionPanelHeight - coorDealHeigth)
                FrameBox.SetBounds(Coorlist.Width + 10, frameMargin, FrameBox.Width, Me.ClientRectangle.Height - GlobalParams.captionPanelHeight - frameMargin)
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub ToolbarTopo_ItemClicked(sender As System.Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolbarTopo.ItemClicked
        On Error Resume Next
        ' Any pending AutoCAD command is reset before the clicked command runs.
        AcadCommands.ResetAcadCommand()

        ' Dispatch uses the ToolStrip item's Name, so renaming an item in the designer breaks its
        ' case here.
        Select Case e.ClickedItem.Name
            Case "Clearall"
                clearall_button_Click()
            Case "Insert"
                insert_button_click()
            Case "Freeze"
                Freeze_button_Click()
            Case "Saveas"
                Saveas_button_Click()

            Case "Erasee"
                Erase_button_Click()
            Case "Markall" : Markallbutton_Click()
            Case "Locate" : Locate_button_Click()
            Case "LoadFrom" : Loadfrom_button_Click()
            Case "Copy" : copy_button_click()
            Case "Paste" : paste_button_click()
            Case "Status"
                ' The options selector is set before the dialog is constructed and shown modally;
                ' the dialog is disposed when it closes.
                Menu_Options_Selected = 300
                frmOptions = New Options()
                frmOptions.ShowDialog()
                frmOptions.Dispose()

            Case "Plush" : plush_Click()
            Case "Print" : printbutton_Click()
            Case "Sort" : Sortbutton_Click()
            Case "Distomat" : SSCommand1_Click()
            Case "Undo" : undobutton_Click()
            Case "Find" : find_button_Click()
            Case "Autonumbers" : Command2_Click()
            Case "Exchange" : Exchange_Click()
            Case "dH" : Command1_Click()
            Case "Update" : UpdateBlocksRotation()
            Case "Report" : CoordinatesReport()
            Case "Locatetable" : LocateTableOnDWG()
            Case "Filtertext" : FilterCoordinatesText()
            Case "NewSystem" : NewCoordinatesSystem()
        End Select
    End Sub

    Private Sub Coorlist_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Coorlist.MouseClick
        Try
            ' Loads the clicked row into the edit boxes; a click with no focused item raises an
            ' exception that is swallowed.
            If Coorlist.FocusedItem.Index <> -1 Then TopographyGeometry.CoorDealBuilder(Coorlist.FocusedItem)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Selected rows are painted gray with black text, and other cells use default drawing.
    ''' </summary>
    Private Sub Coorlist_DrawSubItem(sender As Object, e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles Coorlist.DrawSubItem
        Try
            If e.Item.Selected Then
                e.Graphics.FillRectangle(Brushes.Gray, e.Bounds)
                Dim m As Short = 2
                ' Shifts the text left as DPI grows, e.g. a DPI_Scale of 48 gives an offset of 1
                ' pixel and 72 gives 0.
                Dim n As Short = 3 - GlobalParams.DPI_Scale / 24
                Dim textFont As Font = Coorlist.Font
                TextRenderer.DrawText(e.Graphics, e.SubItem.Text, textFont, New Drawing.Point(e.Bounds.Left + n, e.Bounds.Top + m), Color.Black)
            Else
                e.DrawDefault = True
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub Coorlist_MouseEnter(sender As Object, e As EventArgs) Handles Coorlist.MouseEnter
        ' Owner drawing, and so the custom DrawSubItem painting, starts only after the mouse first
        ' enters the list.
        Coorlist.OwnerDraw = True
    End Sub

    ''' <summary>
    ''' Each edit box forwards its change with its own CooldealType, which picks the list column to
    ''' update.
    ''' </summary>
    Private Sub CoordealName_TextChanged(sender As System.Object, e As System.EventArgs) Handles CoordealName.TextChanged
        CoordealTextChanged(CooldealType.Name)
    End Sub
    Private Sub CoordealX_TextChanged(sender As System.Object, e As System.EventArgs) Handles CoordealX.TextChanged
        CoordealTextChanged(CooldealType.X)
    End Sub
    Private Sub CoordealY_TextChanged(sender As System.Object, e As System.EventArgs) Handles CoordealY.TextChanged
        CoordealTextChanged(CooldealType.Y)
    End Sub
    Private Sub CoordealZ_TextChanged(sender As System.Object, e As System.EventArgs) Handles CoordealZ.TextChanged
        CoordealTextChanged(CooldealType.Z)
    End Sub
    Private Sub CoordealCode_TextChanged(sender As System.Object, e As System.EventArgs) Handles CoordealCode.TextChanged
        CoordealTextChanged(CooldealType.Code)
    End Sub
    Private Sub CoordealAngle_TextChanged(sender As System.Object, e As System.EventArgs) Handles CoordealAngle.TextChanged
        CoordealTextChanged(CooldealType.Angle)
    End Sub

    ''' <summary>
    ''' Key-down handlers pass the key code, the field type and the event args to the shared
    ''' CoordealKeyDown.
    ''' </summary>
    Private Sub CoordealName_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CoordealName.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Name, e)
    End Sub
    Private Sub CoordealX_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CoordealX.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.X, e)
    End Sub
    Private Sub CoordealY_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CoordealY.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Y, e)
    End Sub
    Private Sub CoordealZ_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CoordealZ.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Z, e)
    End Sub
    Private Sub CoordealCode_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CoordealCode.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Code, e)
    End Sub
    Private Sub CoordealAngle_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles CoordealAngle.KeyDown
        Dim KeyCode As Short = e.KeyCode
        CoordealKeyDown(KeyCode, CooldealType.Angle, e)
    End Sub

    ''' <summary>
    ''' Key-press handlers convert the typed character to its code with Asc before calling the
    ''' shared CoordealKeyPress.
    ''' </summary>
    Private Sub CoordealName_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealName.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Name)
    End Sub
    Private Sub CoordealX_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealX.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.X)
    End Sub
    Private Sub CoordealY_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealY.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Y)
    End Sub
    Private Sub CoordealZ_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealZ.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Z)
    End Sub
    Private Sub CoordealCode_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealCode.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Code)
    End Sub
    Private Sub CoordealAngle_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CoordealAngle.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        CoordealKeyPress(KeyAscii, CooldealType.Angle)
    End Sub

    ''' <summary>
    ''' Writes the one changed edit box into its column of the focused row, saving an undo entry
    ''' first and then syncing Tpontslist at the same index.
    ''' </summary>
    Private Sub CoordealTextChanged(ByVal coordealType As CooldealType)
        ' While CoorDealNotChange is set, box changes are not written back to the list.
        If CoorDealNotChange Then Exit Sub
        Dim line As String
        Dim line1 As String
        Dim line_textchanged As String
        Dim i As Short
        Dim pos As Integer
        Dim pos1 As Integer
        Try
            If Coorlist.FocusedItem Is Nothing Then
                ' With no focused row, row 0 becomes focused; Load guarantees at least one row
                ' exists.
                Coorlist.Items(0).Focused = True
            End If
            If Coorlist.FocusedItem.Index > -1 Then
                ' line1 holds the row's current contents, and line is built from the edit boxes;
                ' the row is written only when the two differ.
                TopographyGeometry.MakeCoorlistLine(Coorlist.FocusedItem, line_textchanged)
                line1 = line_textchanged
            End If
            line = MakeCoorlistLineFromCoorDeal()

            ' With block mode checked, box edits never reach the list.
            If Block_mode.CheckState = CheckState.Unchecked Then
                If line1 <> line Then
                    If Coorlist.FocusedItem.Index > -1 Then
                        ' The row's old line is saved for undo before any column changes.
                        addtundo(0, Coorlist.FocusedItem.Index, line1)
                        ' The single-column blank row created by Load is padded to six columns so
                        ' that SubItems(1) to SubItems(5) exist.
                        If Coorlist.FocusedItem.SubItems.Count = 1 Then
                            Coorlist.FocusedItem.SubItems.Add("")
                            Coorlist.FocusedItem.SubItems.Add("")
                            Coorlist.FocusedItem.SubItems.Add("")
                            Coorlist.FocusedItem.SubItems.Add("")
                            Coorlist.FocusedItem.SubItems.Add("")
                        End If
                        Select Case coordealType
                            Case CooldealType.Name
                                Coorlist.FocusedItem.Text = CoordealName.Text
                            Case CooldealType.X
                                ' Decimal commas become points in X, Y and Z, e.g. "12,5" is
                                ' stored as "12.5"; name, code and angle are copied unchanged.
                                Coorlist.FocusedItem.SubItems(1).Text = CoordealX.Text.Replace(",", ".")
                            Case CooldealType.Y
                                Coorlist.FocusedItem.SubItems(2).Text = CoordealY.Text.Replace(",", ".")
                            Case CooldealType.Z
                                Coorlist.FocusedItem.SubItems(3).Text = CoordealZ.Text.Replace(",", ".")
                            Case CooldealType.Code
                                Coorlist.FocusedItem.SubItems(4).Text = CoordealCode.Text
                            Case CooldealType.Angle
                                Coorlist.FocusedItem.SubItems(5).Text = CoordealAngle.Text
                        End Select
                        ' Tpontslist is updated at the focused row's index, keeping it aligned
                        ' with Coorlist for ErasePoint and drawing.
                        MyTopo.updateRowToTDlist(Coorlist.FocusedItem, MyTopo.Tpontslist, Coorlist.FocusedItem.Index)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

End Class
