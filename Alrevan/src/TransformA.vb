' Lets the user give two points in an old coordinate system and the same two points in a new one,
' then applies that transformation to the topography and/or design surface. Each system has four
' coordinate boxes and two point-name boxes, filled by typing, by picking two named points in the
' CAD document, or by picking a line whose ends become the two points. The two mode combo boxes
' act as one-shot commands: each handler runs the chosen pick and then sets its box back to index
' 0, where no case matches. The OK button reads all eight boxes and passes them in point order to
' surfaceFrm.TransformationCoordinates once per checked surface.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class TransformA

	''' <summary>
	''' Clears both point pairs and their names so a new transformation can be entered, and puts
	''' focus on Op1x, the first box in the Enter-key chain. Also run from the toolbar's "Deleteb"
	''' item.
	''' </summary>
	Private Sub Command1_Click()
		Modebox.SelectedIndex = 0
		transformfirst = 0
		Np1x.Text = ""
		Np1y.Text = ""
		Np2x.Text = ""
		Np2y.Text = ""
		Op1x.Text = ""
		Op1y.Text = ""
		Op2x.Text = ""
		Op2y.Text = ""
		start1.Text = ""
		end1.Text = ""
		start2.Text = ""
		end2.Text = ""
		Op1x.Focus()
		Exit Sub

	End Sub
	
	''' <summary>
	''' Calls Close_Pane before closing the Transform form.
	''' </summary>
	Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles exitbutton.Click
		Call Close_Pane()
		Transform.Close()
		
	End Sub
	
	Private Sub TransformA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Also clears checker(33) and transformfirst, the same shared values that FormClosed and
		' Command1_Click reset.
		_ToolGeometry_0.Renderer = New ToolStripOverride
		Dim param As GeneralParameters.Parameters
		generalParam.readparameters(param)
		Modebox.Font = VB6.FontChangeName(Modebox.Font, "MS Sans Serif")
		' The window's position and size are twip amounts divided by sTwipsX or sTwipsY and scaled
		' by swidth and sheight. With swidth = 1 and sheight = 1 the (swidth - 1) and (sheight -
		' 1) terms vanish, so x = 6885 / sTwipsX, the width is 2700 / sTwipsX and the height is
		' 4800 / sTwipsY. The return value is kept only in this local a14.
		Dim a14 = Alrevan.SetWindowPos(Me.Handle.ToInt32, 0, 6885 / sTwipsX * swidth + (2700 / sTwipsX * (swidth - 1)), 0, 2700 / sTwipsX, 4800 / sTwipsY * sheight + (1920 / sTwipsY * (sheight - 1)), 16)
		' Setting index 0 raises SelectedIndexChanged, but index 0 matches no case in the mode
		' handlers, so no pick starts.
		Modebox.SelectedIndex = 0
		ModeboxNew.SelectedIndex = 0
		Alrevan.checker(33) = 0
		transformfirst = 0

	End Sub
	
	Private Sub TransformA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Converting the width to twips and back leaves a pixel value, so both divider lines run
        ' to the form's right edge.
        Me.Line3.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width))
        Me.Line4.X2 = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width))
    End Sub
	
	
	Private Sub TransformA_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the same checker slot that Load clears, so the form is marked as not open after
        ' it closes.
        Alrevan.checker(33) = 0
        Dim param As GeneralParameters.Parameters
    End Sub
	
	
	''' <summary>
	''' Nothing runs unless a14 is true. Index 2 takes the old points from a picked line and index 1
	''' takes them from two picked named points.
	''' </summary>
	Private Sub Modebox_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Modebox.SelectedIndexChanged
		Dim ptsel As String
		Dim p1x As Double
		Dim p1y As Double
		Dim p2x As Double
		Dim p2y As Double
		Dim CurrentLayer As Object
		Dim wtline As Object
		Dim screen1(2) As Double
		Dim screen2(2) As Double
		Dim selecm(10) As Short
		Dim wresult(10) As Object
		Dim l2 As Object
		Dim p(2) As Double
		Dim r(2) As Double
		
		' Any error in a pick or in drawing jumps to the end, which only resets the combo box. No
		' message is shown.
		On Error GoTo erro_Renamed
		If a14 Then
			Call RestoreACADWindow(0)
			
			Select Case Modebox.SelectedIndex
				
                Case 2
                    ' getline returns both end points of the line. A line's ends have no point
                    ' names, so both name boxes show "<Noname>".
                    If getline(p1x, p1y, p2x, p2y) Then
                        Op1x.Text = makeC(p1x)
                        Op1y.Text = makeC(p1y)
                        Op2x.Text = makeC(p2x)
                        Op2y.Text = makeC(p2y)
                        start1.Text = "<Noname>"
                        end1.Text = "<Noname>"
                        Me.Refresh()
                        ' A copy of the picked line is drawn in model space. Element 2 of each
                        ' array is left at 0, so z is 0. The active layer is saved first and set
                        ' back afterward, because SetUnused comes between the save and the
                        ' restore.
                        If BricscadVersion Then
                            CurrentLayer = icadDoc.activelayer
                            SetUnused()
                            screen1(0) = p1x
                            screen1(1) = p1y
                            screen2(0) = p2x
                            screen2(1) = p2y
                            l2 = icadDoc.ModelSpace.AddLine(screen1, screen2)
                            l2.update()
                            icadDoc.Regen(0)
                            icadDoc.activelayer = CurrentLayer
                        Else
                            CurrentLayer = acadapp.ActiveDocument.activelayer
                            SetUnused()
                            screen1(0) = p1x
                            screen1(1) = p1y
                            screen2(0) = p2x
                            screen2(1) = p2y
                            wtline = acadapp.ActiveDocument.ModelSpace.AddLine(screen1, screen2)
                            ew.CtlAutoCAD1.SetActiveLayer(CurrentLayer.name, CurrentLayer.color)
                        End If
                    End If
                Case 1
                    ' p is reused for the second pick, so the first point's coordinates must be
                    ' copied to the boxes before that pick overwrites them. The second prompt
                    ' appears only if the first pick succeeds.
                    If a14locatepoint(p, ptsel, "Old system. First point:") Then
                        start1.Text = ptsel
                        Op1x.Text = makeC(p(0))
                        Op1y.Text = makeC(p(1))
                        If a14locatepoint(p, ptsel, "Old system. Second point:") Then
                            end1.Text = ptsel
                            Op2x.Text = makeC(p(0))
                            Op2y.Text = makeC(p(1))
                        End If
                    End If
			End Select
			' Putting the box back to 0 raises this event again, but case 0 does nothing and the
			' index does not change, so the re-entry ends at once.
			Modebox.SelectedIndex = 0
			
			
		End If
		Exit Sub
		
erro_Renamed: 
        Modebox.SelectedIndex = 0
    End Sub
	
	
	''' <summary>
	''' Same flow as Modebox_SelectedIndexChanged, but it fills the new-system boxes (Np*, start2,
	''' end2). The AutoCAD branch restores the layer through SetCurrentLayer, not SetActiveLayer.
	''' </summary>
	Private Sub ModeboxNew_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ModeboxNew.SelectedIndexChanged
		Dim ptsel As String
		Dim p1x As Double
		Dim p1y As Double
		Dim p2x As Double
		Dim p2y As Double
		Dim CurrentLayer As Object
		Dim wtline As Object
		Dim screen1(2) As Double
		Dim screen2(2) As Double
		Dim selecm(10) As Short
		Dim wresult(10) As Object
		Dim l2 As Object
		Dim p(2) As Double
		Dim r(2) As Double
		
		On Error GoTo erro_Renamed
		
		If a14 Then
			Call RestoreACADWindow(0)
			
			Select Case ModeboxNew.SelectedIndex
				
                Case 2
                    If getline(p1x, p1y, p2x, p2y) Then
                        Np1x.Text = makeC(p1x)
                        Np1y.Text = makeC(p1y)
                        Np2x.Text = makeC(p2x)
                        Np2y.Text = makeC(p2y)
                        start2.Text = "<Noname>"
                        end2.Text = "<Noname>"
                        Me.Refresh()
                        If BricscadVersion Then
                            CurrentLayer = icadDoc.activelayer
                            SetUnused()
                            screen1(0) = p1x
                            screen1(1) = p1y
                            screen2(0) = p2x
                            screen2(1) = p2y
                            l2 = icadDoc.ModelSpace.AddLine(screen1, screen2)
                            l2.update()
                            icadDoc.Regen(0)
                            icadDoc.activelayer = CurrentLayer
                        Else
                            CurrentLayer = acadapp.ActiveDocument.activelayer
                            SetUnused()
                            screen1(0) = p1x
                            screen1(1) = p1y
                            screen2(0) = p2x
                            screen2(1) = p2y
                            wtline = acadapp.ActiveDocument.ModelSpace.AddLine(screen1, screen2)
                            ew.CtlAutoCAD1.SetCurrentLayer(CurrentLayer.name, CurrentLayer.color)
                        End If
                    End If
                Case 1
                    If a14locatepoint(p, ptsel, "New system. First point:") Then
                        start2.Text = ptsel
                        Np1x.Text = makeC(p(0))
                        Np1y.Text = makeC(p(1))
                        If a14locatepoint(p, ptsel, "New system. Second point:") Then
                            end2.Text = ptsel
                            Np2x.Text = makeC(p(0))
                            Np2y.Text = makeC(p(1))
                        End If
                    End If
			End Select
			ModeboxNew.SelectedIndex = 0
			
		End If
		Exit Sub
		
erro_Renamed: 
        ModeboxNew.SelectedIndex = 0

    End Sub
	
	''' <summary>
	''' Enter (code 13) moves focus along the chain Op1x, Op1y, Op2x, Op2y, Np1x, Np1y, Np2x, Np2y,
	''' then back to Op1x. Other keys pass through unchanged, and a zero code is marked handled.
	''' </summary>
	Private Sub Np1x_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Np1x.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Np1y.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Np1y_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Np1y.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Np2x.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Np2x_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Np2x.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Np2y.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Last box of the chain, so Enter wraps focus back to Op1x.
	''' </summary>
	Private Sub Np2y_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Np2y.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Op1x.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
		Dim answer As MsgBoxResult
		Dim param As GeneralParameters.Parameters
		generalParam.readparameters(param)
		
		On Error GoTo erro_Renamed
		' Cancel leaves the surfaces unchanged. The prompt and title are passed through
		' convertstring with the language from the parameters.
		answer = MsgBox(convertstring("About to make changes in points list!", param.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", param.lang))
		If answer = MsgBoxResult.Cancel Then
			Exit Sub
		End If
		printstatus(convertstring("Changing points list...", param.lang), -1)
		
		' If any of the eight coordinate boxes is empty, the status line is cleared and nothing is
		' changed. No message is shown.
		If Op1x.Text = "" Or Op1y.Text = "" Or Op2x.Text = "" Or Op2y.Text = "" Then
			printstatus("", -1)
			Exit Sub
		End If
		If Np1x.Text = "" Or Np1y.Text = "" Or Np2x.Text = "" Or Np2y.Text = "" Then
			printstatus("", -1)
			Exit Sub
		End If
		
		Dim nEnd2x, nEnd2y, nEnd1x, nEnd1y, oEnd2x, oEnd2y, oEnd1x, oEnd1y As Double
		oEnd1x = Op1x.Text.ToDouble()
		oEnd1y = Op1y.Text.ToDouble()
		oEnd2x = Op2x.Text.ToDouble()
		oEnd2y = Op2y.Text.ToDouble()
		nEnd1x = Np1x.Text.ToDouble()
		nEnd1y = Np1y.Text.ToDouble()
		nEnd2x = Np2x.Text.ToDouble()
		nEnd2y = Np2y.Text.ToDouble()
		' temp starts False. If Topography is checked it is set True for that call. The Design
		' block then flips it, so Design gets False when Topography was also run and True when
		' Design is the only surface. For example, with both boxes checked and temp not changed by
		' the first call, the calls receive True, then False.
		Dim temp As Boolean
		If Topo.CheckState = CheckState.Checked Then
			temp = True
			surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Topography)
			' Arguments go in point order: first the name and coordinates of point one in the old
			' system, then in the new system, then the same for point two.
			surfaceFrm.TransformationCoordinates(start1.Text, oEnd1x, oEnd1y, start2.Text, nEnd1x, nEnd1y, end1.Text, oEnd2x, oEnd2y, end2.Text, nEnd2x, nEnd2y, temp)
		End If
		If Design.CheckState = CheckState.Checked Then
			If temp Then
				temp = False
			Else
				temp = True
			End If
			surfaceFrm.InitFormData(GlobalEnums.SurfacesType.Design)
			surfaceFrm.TransformationCoordinates(start1.Text, oEnd1x, oEnd1y, start2.Text, nEnd1x, nEnd1y, end1.Text, oEnd2x, oEnd2y, end2.Text, nEnd2x, nEnd2y, temp)
		End If
		printstatus("", -1)
		Exit Sub
' Any failure while parsing the boxes or transforming clears the status line and shows the error
' text in a warning box.
erro_Renamed: 
        printstatus("", -1)
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, convertstring("Warning!", param.lang))

    End Sub
	
	''' <summary>
	''' Same Enter-key chaining as Np1x_KeyPress. Enter here moves focus to Op1y.
	''' </summary>
	Private Sub Op1x_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Op1x.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Op1y.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Op1y_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Op1y.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Op2x.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Op2x_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Op2x.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Op2y.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Enter here passes focus from the old-system boxes to the first new-system box.
	''' </summary>
	Private Sub Op2y_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Op2y.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			Np1x.Focus()
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Items are matched by name. "Report" matches but runs no code.
	''' </summary>
	Private Sub _ToolGeometry_0_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles _ToolGeometry_0.ItemClicked
		Select Case e.ClickedItem.Name
			Case "Deleteb"
				Call Command1_Click()
				
			Case "Report"
		End Select
	End Sub
End Class
