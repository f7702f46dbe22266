' Handles key and mouse events for the left-side and right-side entry fields of the road-section
' form. Most key handlers share one shape: Enter (code 13) moves focus to the next field in a
' fixed chain, and any other key marks the current section as changed. Marking a section changed
' means setting ROADS.FLAG10, calling ROADS.UpdateSectionUpdateField for ROADS.CurrentSect,
' writing "True" into column 15 of the selected SectionsList row, and raising
' RoadSectLayers.ChangeLDitch or ChangeRDitch. Releasing the right mouse button passes the control
' to ROADS.SendForAll. The two CmbShould combo boxes switch which of two overlapping field sets is
' shown, and two KeyUp handlers copy a field's text into a depth field.
Partial Class RoadSection
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' While ROADS.fromfillr is True this returns at once, so it changes neither the enabled state
	''' nor the changed marks. Checked enables DhR and OffsR, and Unchecked disables them.
	''' Indeterminate matches no Case and leaves both as they are, but once past the guard the
	''' section is still marked changed below.
	''' </summary>
	Private Sub ChGrR_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChGrR.CheckStateChanged
		If ROADS.fromfillr Then Exit Sub
		Select Case ChGrR.CheckState
			Case System.Windows.Forms.CheckState.Unchecked
				DhR.Enabled = False
				OffsR.Enabled = False
			Case System.Windows.Forms.CheckState.Checked
				DhR.Enabled = True
				OffsR.Enabled = True
		End Select
		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		' CStr(True) writes the text "True" into column 15 of whichever SectionsList row is
		' currently selected, not a row looked up from CurrentSect.
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
		RoadSectLayers.ChangeRDitch = True
	End Sub
	Private Sub ChGrR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ChGrR.MouseUp
		' Only the right button forwards the check box to ROADS.SendForAll. Other buttons do
		' nothing, and this handler never marks the section changed.
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(ChGrR)
	End Sub
	Private Sub CmbShouldL_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbShouldL.SelectedIndexChanged
		' Index 0 shows the DisL, SlLC, DisL1, SrLC set and hides DLF, SlLF, DisLF, SrLF, and
		' index 1 does the reverse. Any other index, including -1 when nothing is selected,
		' matches no Case and leaves visibility and positions as they were. Changing the selection
		' does not mark the section changed.
		Select Case CmbShouldL.SelectedIndex
			Case 0
				DLF.Visible = False
				SlLF.Visible = False
				DisLF.Visible = False
				SrLF.Visible = False

				DisL.Visible = True
				SlLC.Visible = True
				DisL1.Visible = True
				SrLC.Visible = True
			Case 1
				DLF.Visible = True
				SlLF.Visible = True
				DisLF.Visible = True
				SrLF.Visible = True

				DisL.Visible = False
				SlLC.Visible = False
				DisL1.Visible = False
				SrLC.Visible = False

				' Each field shown takes the Top and Left of the field it replaces, so both sets
				' use the same slots. For example, DLF moves to where DisL sits. Case 0 moves
				' nothing, so the first set keeps its designed place.
				DLF.Top = DisL.Top
				SlLF.Top = SlLC.Top
				DisLF.Top = DisL1.Top
				SrLF.Top = SrLC.Top

				DLF.Left = DisL.Left
				SlLF.Left = SlLC.Left
				DisLF.Left = DisL1.Left
				SrLF.Left = SrLC.Left
		End Select
	End Sub
	Private Sub CmbShouldR_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbShouldR.SelectedIndexChanged
		' This mirrors CmbShouldL for the right side: index 0 shows DisR, SlRC, DisR1, SrRC, index
		' 1 shows DRF, SlRF, DisRF, SrRF in their places, and any other index changes nothing.
		Select Case CmbShouldR.SelectedIndex
			Case 0
				DRF.Visible = False
				SlRF.Visible = False
				DisRF.Visible = False
				SrRF.Visible = False

				DisR.Visible = True
				SlRC.Visible = True
				DisR1.Visible = True
				SrRC.Visible = True
			Case 1
				DRF.Visible = True
				SlRF.Visible = True
				DisRF.Visible = True
				SrRF.Visible = True

				DisR.Visible = False
				SlRC.Visible = False
				DisR1.Visible = False
				SrRC.Visible = False

				DRF.Top = DisR.Top
				SlRF.Top = SlRC.Top
				DisRF.Top = DisR1.Top
				SrRF.Top = SrRC.Top

				DRF.Left = DisR.Left
				SlRF.Left = SlRC.Left
				DisRF.Left = DisR1.Left
				SrRF.Left = SrRC.Left
		End Select
	End Sub
	Private Sub DepthLC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DepthLC.KeyPress
		' Asc gives the character code, and 13 is Enter. Enter only moves focus to DepthLF and
		' does not mark the section. Every other key, Backspace included, marks the section
		' changed and raises ChangeLDitch.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DepthLF.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeLDitch = True
		End If
		' KeyAscii is never altered, so this writes back the same character. Handled becomes True
		' only when the typed character itself has code 0, so any other keystroke still reaches
		' the text box.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' This is the right-side counterpart of DepthLC_KeyPress: Enter moves to DepthRF, and other
	''' keys mark the section changed and raise ChangeRDitch.
	''' </summary>
	Private Sub DepthRC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DepthRC.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DepthRF.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Enter continues the right chain DepthRC, DepthRF, DisR, SlRC, DisR1, SrRC.
	''' </summary>
	Private Sub DepthRF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DepthRF.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DisR.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' The marking runs after the optional right-click SendForAll and on release of any button, so
	''' a left click alone is enough to mark the section changed and raise ChangeLDitch.
	''' </summary>
	Private Sub DhL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DhL.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(DhL)
		RoadSectLayers.ChangeLDitch = True
		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
	End Sub
	''' <summary>
	''' This matches DhL_MouseUp for the right side: releasing any button marks the section changed
	''' and raises ChangeRDitch.
	''' </summary>
	Private Sub DhR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DhR.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(DhR)
		RoadSectLayers.ChangeRDitch = True
		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
	End Sub
	''' <summary>
	''' Enter moves on to SrLC, continuing the left chain SlLC, DisL1, SrLC.
	''' </summary>
	Private Sub DisL1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DisL1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			SrLC.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeLDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>
	''' This handles right-click only, and releasing a button here never marks the section changed.
	''' </summary>
	Private Sub DisL1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DisL1.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(DisL1)
	End Sub
	''' <summary>
	''' Enter moves on to SrRC, the last field of the right chain.
	''' </summary>
	Private Sub DisR1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DisR1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			SrRC.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Like DhL, releasing any button here marks the section changed, not only a right-click.
	''' </summary>
	Private Sub DLF_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DLF.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(DLF)
		RoadSectLayers.ChangeLDitch = True
		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
	End Sub
	''' <summary>
	''' As in DLF_MouseUp, releasing any button marks the section changed, here raising
	''' ChangeRDitch.
	''' </summary>
	Private Sub DRF_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DRF.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(DRF)
		RoadSectLayers.ChangeRDitch = True
		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
	End Sub
	''' <summary>
	''' The marking sits outside the If, so Enter both moves focus to DepthLC and marks the section
	''' changed, unlike most key handlers here.
	''' </summary>
	Private Sub FrSecEdL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FrSecEdL.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DepthLC.Focus()
		End If
		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

		RoadSectLayers.ChangeLDitch = True
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub FrSecEdL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles FrSecEdL.KeyUp
		' KeyCode holds the key without modifier bits, so Shift+5 yields the same code as 5 and
		' also triggers the copy.
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' Key codes 33 to 121, Backspace (8) and the main-keyboard period (Keys.OemPeriod, 190)
		' copy the text into DepthLC. Space (32) falls outside. After it, DepthLC keeps
		' its old text until a key in range is released. Delete (46) and the numpad digits (96 to
		' 105) fall inside.
		If (KeyCode > 32 And KeyCode < 122) Or KeyCode = System.Windows.Forms.Keys.Back Or KeyCode = System.Windows.Forms.Keys.OemPeriod Then
			DepthLC.Text = FrSecEdL.Text
		End If
	End Sub
	Private Sub FrSecEdL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles FrSecEdL.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(FrSecEdL)
	End Sub
	Private Sub DepthLC_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DepthLC.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(DepthLC)
	End Sub
	''' <summary>
	''' Releasing any button marks the section changed and raises ChangeLDitch, in addition to the
	''' right-click SendForAll.
	''' </summary>
	Private Sub DisLF_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DisLF.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(DisLF)
		RoadSectLayers.ChangeLDitch = True
		ROADS.FLAG10 = True

		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))

	End Sub
	''' <summary>
	''' Enter moves to SlRC, because DisR sits between DepthRF and SlRC in the right chain.
	''' </summary>
	Private Sub DisR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DisR.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			SlRC.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Enter moves to SlRF, continuing the chain SrRF, DisRF, SlRF, DRF used while index 1 of
	''' CmbShouldR is selected.
	''' </summary>
	Private Sub DisRF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DisRF.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			SlRF.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' As in DisLF_MouseUp, releasing any button marks the section changed.
	''' </summary>
	Private Sub DisRF_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DisRF.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(DisRF)
		RoadSectLayers.ChangeRDitch = True
		ROADS.FLAG10 = True

		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
	End Sub
	Private Sub DisR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DisR.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(DisR)
	End Sub
	Private Sub FrSecEdR_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles FrSecEdR.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' This uses the same key filter as FrSecEdL_KeyUp. KeyUp fires after the key has changed
		' the text, so the copy already holds the new character. For example, typing 5 after 1.2
		' copies 1.25 into DepthRC.
		If (KeyCode > 32 And KeyCode < 122) Or KeyCode = System.Windows.Forms.Keys.Back Or KeyCode = System.Windows.Forms.Keys.OemPeriod Then
			DepthRC.Text = FrSecEdR.Text
		End If
	End Sub
	''' <summary>
	''' HL only raises ChangeLDitch, for every key including Enter. It never sets FLAG10, updates
	''' the stored field, writes the grid or moves focus.
	''' </summary>
	Private Sub HL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles HL.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		RoadSectLayers.ChangeLDitch = True
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub HL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles HL.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(HL)
	End Sub
	''' <summary>
	''' This is the right-side counterpart of HL_KeyPress: every key raises only ChangeRDitch.
	''' </summary>
	Private Sub HR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles HR.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		RoadSectLayers.ChangeRDitch = True
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub HR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles HR.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(HR)
	End Sub
	''' <summary>
	''' Enter moves to DisL1. Other keys mark the section changed and raise ChangeLDitch.
	''' </summary>
	Private Sub SlLC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SlLC.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DisL1.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeLDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Enter moves to DLF, ending the chain SrLF, DisLF, SlLF, DLF used while index 1 of CmbShouldL
	''' is selected.
	''' </summary>
	Private Sub SlLF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SlLF.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DLF.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeLDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub SlRC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SlRC.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DisR1.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub SlRF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SlRF.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DRF.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>
	''' The Enter branch is empty, so Enter leaves focus on SrLC and marks nothing. SrLC ends the
	''' left chain.
	''' </summary>
	Private Sub SrLC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SrLC.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then

		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeLDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>
	''' Enter moves to DisLF, the next field in the chain of the second field set.
	''' </summary>
	Private Sub SrLF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SrLF.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DisLF.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeLDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>
	''' As in SrLC_KeyPress, Enter does nothing here, and SrRC ends the right chain.
	''' </summary>
	Private Sub SrRC_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SrRC.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then

		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>
	''' Enter moves to DisRF, the second field of the chain shown when CmbShouldR is at index 1.
	''' </summary>
	Private Sub SrRF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles SrRF.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			DisRF.Focus()
		Else
			ROADS.FLAG10 = True
			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>
	''' Like HL, ThickL only raises ChangeLDitch. It leaves FLAG10, the stored field and the grid
	''' untouched.
	''' </summary>
	Private Sub ThickL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ThickL.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		RoadSectLayers.ChangeLDitch = True
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub ThickL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ThickL.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(ThickL)
	End Sub
	''' <summary>
	''' Only ChangeRDitch is raised, so neither the grid column nor the stored update field records
	''' the change.
	''' </summary>
	Private Sub ThickR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ThickR.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		RoadSectLayers.ChangeRDitch = True
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub ThickR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles ThickR.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(ThickR)
	End Sub
	''' <summary>
	''' Enter moves to FrSecEdL, whose handler moves on to DepthLC, so the left chain runs WidL,
	''' FrSecEdL, DepthLC, DepthLF.
	''' </summary>
	Private Sub WidL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WidL.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			FrSecEdL.Focus()
		Else
			ROADS.FLAG10 = True

			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeLDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub WidL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles WidL.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(WidL)
	End Sub
	''' <summary>
	''' Enter moves to FrSecEdR, whose KeyUp handler copies its text into DepthRC.
	''' </summary>
	Private Sub WidR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles WidR.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			FrSecEdR.Focus()
		Else
			ROADS.FLAG10 = True

			ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
			SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
			RoadSectLayers.ChangeRDitch = True
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub WidR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles WidR.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(WidR)
	End Sub
	''' <summary>
	''' Enter moves to RR, but ChangeRDitch is raised for every key, Enter included. Nothing here
	''' sets FLAG10, the stored field or the grid column.
	''' </summary>
	Private Sub RL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RL.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			RR.Focus()
		End If
		RoadSectLayers.ChangeRDitch = True
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub RL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles RL.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(RL)
	End Sub
	''' <summary>
	''' The marking follows the If rather than an Else, so pressing Enter here marks the section
	''' changed as well as moving focus to WidR.
	''' </summary>
	Private Sub RR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RR.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			WidR.Focus()
		End If

		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
		RoadSectLayers.ChangeRDitch = True
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub RR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles RR.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(RR)
	End Sub
	''' <summary>
	''' Enter moves to LR. As in RR_KeyPress, the marking after the If runs for every key, Enter
	''' included, and raises ChangeLDitch.
	''' </summary>
	Private Sub LL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles LL.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			LR.Focus()
		End If

		ROADS.FLAG10 = True
		ROADS.UpdateSectionUpdateField(ROADS.CurrentSect, True, ROADS.Globalvalue, ROADS.db)
		SectionsList.set_TextMatrix(SectionsList.row, 15, CStr(True))
		RoadSectLayers.ChangeLDitch = True
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' This handles right-click only, and a mouse release here never marks the section changed.
	''' </summary>
	Private Sub LL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LL.MouseUp
		If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then ROADS.SendForAll(LL)
	End Sub
#End Region
End Class
