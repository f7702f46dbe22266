' Handles edits to the left and right side controls of the road-section form and records that the
' current cross section has changed. Each editing handler follows the same sequence: it sets
' FLAG10, calls ROADS.UpdateSectionUpdateField for CurrentSect, puts True in column 15 of the
' selected SectionsList row, and sets ChangeLDitch or ChangeRDitch for its side. Right-button
' releases pass the control to ROADS.SendForAll, and Enter in the text fields moves focus along a
' fixed chain. Option buttons ignore changes while ROADS.fromfilll or ROADS.fromfillr is True, and
' two further handlers toggle the asterisk rows and dispatch toolbar commands.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports ExtensionsUI
Partial Friend Class RoadSection
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that the Handles OptAtStL.CheckedChanged and OptAtStL.MouseUp clauses
    ''' below can bind to it; a Handles clause only compiles against a WithEvents field.
    ''' </summary>
    Public WithEvents OptAtStL As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Also WithEvents, for the same reason: OptFrStL_CheckedChanged and OptFrStL_MouseUp attach
    ''' through Handles clauses.
    ''' </summary>
    Public WithEvents OptFrStL As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' Enter moves focus to WidL. Unlike DisLF_KeyPress, the edit marks below run for every key,
    ''' including Enter, so pressing Enter alone still flags the section as edited.
    ''' </summary>
    Private Sub LR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles LR.KeyPress
        ' Asc gives the character code, and 13 is Enter. The code is kept in KeyAscii so it can be
        ' written back to KeyChar at the end, following the key-filter pattern where a value of 0
        ' discards the keystroke.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            WidL.Focus()
        End If
        FLAG10 = 1
        ' Records the edit against CurrentSect, while the grid flag on the next line goes on
        ' SectionsList.row; both have to refer to the same section for the two marks to agree.
        ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        ChangeLDitch = True 'FOR CHANGES IN LAYERS
        ' Writes KeyAscii back to the event; nothing in this handler changes it, so the key
        ' reaches the text box unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A code of 0 marks the key as handled, so the text box does not receive it.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub LR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles LR.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ' Only the right button calls SendForAll, and it passes the control itself; a release
            ' of any other button does nothing here.
            ROADS.SendForAll(LR)
        End If
    End Sub

    ''' <summary>
    ''' Enter only moves focus to SlLF, and every other key marks the section and the left side as
    ''' changed. The mark is made when the key is pressed, before the text box applies the
    ''' character.
    ''' </summary>
    Private Sub DisLF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DisLF.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            SlLF.Focus()
        Else
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
            ChangeLDitch = True 'FOR CHANGES IN LAYERS
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DisL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DisL.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter moves focus to SlLC; together with DepthLF, which sends Enter to DisL, this gives
        ' the Enter chain DepthLF, DisL, SlLC through these left-side fields.
        If KeyAscii = 13 Then
            SlLC.Focus()
        Else

            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
            ChangeLDitch = True 'FOR CHANGES IN LAYERS
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DisL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DisL.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(DisL)
        End If
    End Sub

    Private Sub DepthRF_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DepthRF.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(DepthRF)
        End If
    End Sub

    Private Sub DepthLF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DepthLF.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            DisL.Focus()
        Else

            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
            ChangeLDitch = True 'FOR CHANGES IN LAYERS
            ' Besides the left-side flag, this field also sets ChangeLDitchFill; no other handler
            ' in this file sets it.
            ChangeLDitchFill = True
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DisR1_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DisR1.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(DisR1)
        End If
    End Sub

    Private Sub DepthRC_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DepthRC.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(DepthRC)
        End If
    End Sub

    Private Sub DepthLF_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles DepthLF.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(DepthLF)
        End If
    End Sub

    ''' <summary>
    ''' As in LR_KeyPress, the marks are made for Enter too, and Enter also moves focus to DepthRC.
    ''' This field sets ChangeRDitch, the right-side flag.
    ''' </summary>
    Private Sub FrSecEdR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles FrSecEdR.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            DepthRC.Focus()
        End If
        FLAG10 = 1
        ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        ChangeRDitch = True 'FOR CHANGES IN LAYERS
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the MouseUp handlers that only forward right clicks, this one marks the section as
    ''' edited after a release of any mouse button, so a plain left click on FrSecEdR flags the
    ''' right side as changed.
    ''' </summary>
    Private Sub FrSecEdR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles FrSecEdR.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(FrSecEdR)
        End If
        FLAG10 = 1
        ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        ChangeRDitch = True 'FOR CHANGES IN LAYERS
    End Sub

    ''' <summary>
    ''' Enter moves focus to DhL, and other keys set the left-side flag. This sub carries no Handles
    ''' clause, so it runs only where it is attached to an event in some other way.
    ''' </summary>
    Private Sub OffsL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            DhL.Focus()
        Else
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
            ChangeLDitch = True 'FOR CHANGES IN LAYERS
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Forwards OffsL to SendForAll on a right-button release; like OffsL_KeyPress, it has no
    ''' Handles clause.
    ''' </summary>
    Private Sub OffsL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OffsL)
        End If
    End Sub

    ''' <summary>
    ''' Right-side counterpart of OffsL_KeyPress: Enter moves to DhR, and other keys set
    ''' ChangeRDitch.
    ''' </summary>
    Private Sub OffsR_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles OffsR.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            DhR.Focus()
        Else
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True
            'FIND EDITED CROSS SECTION
            ChangeRDitch = True 'FOR CHANGES IN LAYERS
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub OffsR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles OffsR.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OffsR)
        End If
    End Sub

    ''' <summary>
    ''' CheckedChanged fires both for the button being cleared and for the one being set. The
    ''' Checked test lets only the newly selected button record the edit, so switching within a
    ''' group marks the section once.
    ''' </summary>
    Private Sub OptAtDesL_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptAtDesL.CheckedChanged
        ' eventSender is typed Object, so .Checked is resolved by late binding, which depends on
        ' Option Strict Off at the top of the file.
        If eventSender.Checked Then
            ' While ROADS.fromfilll is True, the handler leaves before setting any flag, so checks
            ' made while that flag is raised do not mark the section or the left side as edited.
            If ROADS.fromfilll = True Then Exit Sub
            ChangeLDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = True

            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub

    Private Sub OptAtDesL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles OptAtDesL.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptAtDesL)
        End If
    End Sub

    ''' <summary>
    ''' Right-side counterpart of OptAtDesL_CheckedChanged: it is gated by ROADS.fromfillr instead
    ''' and sets ChangeRDitch.
    ''' </summary>
    Private Sub OptAtDesR_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptAtDesR.CheckedChanged
        If eventSender.Checked Then
            If ROADS.fromfillr = True Then Exit Sub
            ChangeRDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = True

            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub

    Private Sub OptAtDesR_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles OptAtDesR.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptAtDesR)
        End If
    End Sub

    ''' <summary>
    ''' Same gate and marks as OptAtDesL_CheckedChanged: it acts only when newly checked and only
    ''' while ROADS.fromfilll is not True.
    ''' </summary>
    Private Sub OptAtStL_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptAtStL.CheckedChanged
        If eventSender.Checked Then
            If ROADS.fromfilll = True Then Exit Sub
            ChangeLDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = True
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub

    Private Sub OptAtStL_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles OptAtStL.MouseUp
        If eventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptAtStL)
        End If
    End Sub

    ''' <summary>
    ''' Any button release marks the right side as edited; the right button also calls SendForAll
    ''' before the marks are made.
    ''' </summary>
    Private Sub SrRF_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles SrRF.MouseUp

        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(SrRF)
        End If
        ChangeRDitch = True 'FOR CHANGES IN LAYERS
        FLAG10 = 1
        ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION

    End Sub

    ''' <summary>
    ''' The SrRC, SrLC, SlRC and SlLC handlers only forward right clicks and never mark the section,
    ''' unlike SrRF, SrLF, SlRF and SlLF, which mark it on any release.
    ''' </summary>
    Private Sub SrRC_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles SrRC.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(SrRC)
        End If
    End Sub

    Private Sub SrLF_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles SrLF.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(SrLF)
        End If
        ChangeLDitch = True 'FOR CHANGES IN LAYERS
        FLAG10 = 1
        ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION

    End Sub

    ''' <summary>
    ''' A left click on SrLF raises both this Click and SrLF_MouseUp, so the same flags are set and
    ''' UpdateSectionUpdateField is called twice for one click.
    ''' </summary>
    Private Sub SrLF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SrLF.Click
        ChangeLDitch = True 'FOR CHANGES IN LAYERS
        FLAG10 = 1
        ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
    End Sub

    Private Sub SrLC_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles SrLC.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(SrLC)
        End If
    End Sub

    ''' <summary>
    ''' Same as SrRF_MouseUp: any button release sets ChangeRDitch and marks the section, and a
    ''' right release also forwards SlRF.
    ''' </summary>
    Private Sub SlRF_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles SlRF.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(SlRF)
        End If
        ChangeRDitch = True 'FOR CHANGES IN LAYERS
        FLAG10 = 1
        ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION

    End Sub

    Private Sub SlRC_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles SlRC.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(SlRC)
        End If
    End Sub

    ''' <summary>
    ''' Left-side counterpart of SlRF_MouseUp: any release sets ChangeLDitch and marks the section.
    ''' </summary>
    Private Sub SlLF_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles SlLF.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(SlLF)
        End If
        ChangeLDitch = True 'FOR CHANGES IN LAYERS
        FLAG10 = 1
        ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
        SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
    End Sub

    Private Sub SlLC_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles SlLC.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(SlLC)
        End If
    End Sub

    Private Sub OptSideR_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles OptSideR.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptSideR)
        End If
    End Sub

    ''' <summary>
    ''' Right-side option gated by fromfillr; it marks only when it becomes checked and that flag is
    ''' not True.
    ''' </summary>
    Private Sub OptSideR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptSideR.CheckedChanged
        If sender.Checked Then
            If ROADS.fromfillr = True Then Exit Sub
            ChangeRDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub

    Private Sub OptSideL_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles OptSideL.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptSideL)
        End If
    End Sub

    Private Sub OptFrStR_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles OptFrStR.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptFrStR)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as OptSideR_CheckedChanged: it is gated by fromfillr and sets ChangeRDitch.
    ''' </summary>
    Private Sub OptFrStR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptFrStR.CheckedChanged
        If sender.Checked Then
            If ROADS.fromfillr = True Then Exit Sub
            ChangeRDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub

    Private Sub OptFrStL_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles OptFrStL.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptFrStL)
        End If
    End Sub

    ''' <summary>
    ''' Left-side version, gated by fromfilll and setting ChangeLDitch.
    ''' </summary>
    Private Sub OptFrStL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptFrStL.CheckedChanged
        If sender.Checked Then
            If ROADS.fromfilll = True Then Exit Sub
            ChangeLDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub

    Private Sub OptFrDesR_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles OptFrDesR.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptFrDesR)
        End If
    End Sub

    ''' <summary>
    ''' Right-side version, gated by fromfillr.
    ''' </summary>
    Private Sub OptFrDesR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptFrDesR.CheckedChanged
        If sender.Checked Then
            If ROADS.fromfillr = True Then Exit Sub
            ChangeRDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub
    Private Sub OptFrDesL_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles OptFrDesL.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptFrDesL)
        End If
    End Sub

    ''' <summary>
    ''' Left-side version, gated by fromfilll.
    ''' </summary>
    Private Sub OptFrDesL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptFrDesL.CheckedChanged
        If sender.Checked Then
            If ROADS.fromfilll = True Then Exit Sub
            ChangeLDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub

    Private Sub OptEdgeR_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles OptEdgeR.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptEdgeR)
        End If
    End Sub

    Private Sub OptEdgeL_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles OptEdgeL.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptEdgeL)
        End If
    End Sub

    ''' <summary>
    ''' Right-side edge option, gated by fromfillr like the other right-side option buttons.
    ''' </summary>
    Private Sub OptEdgeR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptEdgeR.CheckedChanged
        If sender.Checked Then
            If ROADS.fromfillr = True Then Exit Sub
            ChangeRDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub

    ''' <summary>
    ''' Left-side edge option, gated by fromfilll like the other left-side option buttons.
    ''' </summary>
    Private Sub OptEdgeL_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptEdgeL.CheckedChanged
        If sender.Checked Then
            If ROADS.fromfilll = True Then Exit Sub
            ChangeLDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True 'FIND EDITED CROSS SECTION
        End If
    End Sub

    Private Sub OptAtStR_MouseUp(ByVal sender As System.Object, ByVal EventArgs As System.Windows.Forms.MouseEventArgs) Handles OptAtStR.MouseUp
        If EventArgs.Button = System.Windows.Forms.MouseButtons.Right Then
            ROADS.SendForAll(OptAtStR)
        End If
    End Sub

    ''' <summary>
    ''' Right-side version, gated by fromfillr; it sets the same flags as the other right-side
    ''' options.
    ''' </summary>
    Private Sub OptAtStR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptAtStR.CheckedChanged
        If sender.Checked Then
            If ROADS.fromfillr = True Then Exit Sub
            ChangeRDitch = True 'FOR CHANGES IN LAYERS
            FLAG10 = 1
            ROADS.UpdateSectionUpdateField(CurrentSect, True, Globalvalue, db)
            SectionsList.TextMatrix(SectionsList.row, 15) = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the hide-intermediate setting to the grid and saves it. The current parameters are
    ''' read first, so writeparameters rewrites the full set with only
    ''' Hide_Intermediate_Cross_Sections changed.
    ''' </summary>
    Private Sub HideIntermediate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideIntermediate.Click
        Dim j As Short
        Dim CurrentParams As GeneralParameters.Parameters

        ' Any error jumps to ERR_Renamed and is cleared without a message. If that happens before
        ' writeparameters, the stored setting stays as it was, even though some rows may already
        ' have changed height.
        On Error GoTo ERR_Renamed
        GlobalParams.generalParam.readparameters(CurrentParams)

        If HideIntermediate.CheckState = System.Windows.Forms.CheckState.Checked Then
            CurrentParams.Hide_Intermediate_Cross_Sections = True
            ' The loop starts at 1, so row 0 is never tested. Rows whose column 0 holds an
            ' asterisk get height 0, which hides them; with Rows = 5, rows 1 to 4 are checked.
            For j = 1 To SectionsList.Rows - 1
                If SectionsList.TextMatrix(j, 0) = "*" Then
                    SectionsList.RowHeight(j) = 0
                End If
            Next
        Else
            CurrentParams.Hide_Intermediate_Cross_Sections = False

            For j = 1 To SectionsList.Rows - 1
                If SectionsList.TextMatrix(j, 0) = "*" Then
                    ' Height 255 makes an asterisk row visible again; rows without an asterisk
                    ' keep whatever height they already had in both branches.
                    SectionsList.RowHeight(j) = 255
                End If
            Next
        End If

        ' Writes the whole parameter set back with the changed flag; it is reached only when
        ' nothing above raised an error.
        GlobalParams.generalParam.writeparameters(CurrentParams)

        Exit Sub
ERR_Renamed:
        Err.Clear()
    End Sub
    ''' <summary>
    ''' Dispatches toolbar buttons by the clicked item's Name. Because of On Error Resume Next, a
    ''' failing call is skipped and execution continues with the next statement, so no error leaves
    ''' this handler.
    ''' </summary>
    Private Sub Toolbar6_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Toolbar6.ItemClicked
        On Error Resume Next
        Select Case e.ClickedItem.Name
        Case "Copy_All"
            CopyALL1()
        Case "Paste_All"
            PastALL1()
        Case "GetDall"
            ' WhichType is set to True before GetDall, GetAll and DhCMD; the other commands leave
            ' it unchanged.
            WhichType = True
            ROADS.GetDAll()

        Case "GetAll"
            WhichType = True
            GetTallNew()

        Case "TopoClearall"
            ' TopoClearall clears the section data through RoadSect and does not touch WhichType.
            RoadSect.ClearSectionsData()


        Case "DhCMD"
            WhichType = True
            dH11()
        Case "ramp"
            ' RampsWhich runs first; if it leaves W19 at -55, the handler returns before any
            ' layers are changed.
            RampsWhich()
            If W19 = -55 Then
                Exit Sub
            End If
            ' Otherwise the layers for Which1 are applied and the road layers are reloaded for
            ' Globalvalue. Both side selection handlers are then called directly with an empty
            ' EventArgs, so the left and right lists refresh as if the user had changed their
            ' selection.
            RampsLayers(Which1)
            GetLayersRoad(Globalvalue)
            Call LeftT_SelectedIndexChanged(LeftT, New System.EventArgs())
            Call RightT_SelectedIndexChanged(RightT, New System.EventArgs())
            ' The cursor is reset to the default last; under Resume Next this line still runs if
            ' one of the calls above fails.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Select
    End Sub
End Class
