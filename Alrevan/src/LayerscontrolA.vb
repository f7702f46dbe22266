' Manages a form that lists user layers kept in slots 60 to 70 of the shared layerson and protocol
' arrays, letting the user add a named layer, erase selected layers and export them to DXF. The
' toolbar click handler dispatches by item name to the add, erase, export and settings routines; a
' new name is typed into a hidden text box whose Enter key calls addanewlayer. Each layer's data
' sits in a file named from project plus ".l" and the slot number, which erase deletes and export
' reads. After each change Refresh_layers_list rebuilds the list before showcurrentlayer reads its
' selection.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class LayerscontrolA

    Inherits System.Windows.Forms.Form

    Public Sub addanewlayer()
        Dim IINTn As Short
        Dim y As String
        Dim ss As String
        y = Me.hidetext.Text

        For IINTn = 60 To 70
            If layerson(IINTn) = 0 Then Exit For
        Next IINTn

        If IINTn = 71 Then IINTn = 70
        layerson(IINTn) = 1
        ' The name is padded into a 24-character buffer because the first 24 characters of
        ' protocol hold the layer name. The Mid statement never grows ss, so a name longer than 24
        ' characters is cut to 24.
        ss = Space(24)
        Mid(ss, 1, Len(y)) = y
        Mid(protocol(IINTn), 1, 24) = ss
        ' Hides the name entry controls and shows the layer name label again.
        hidetext.Visible = False
        hidelabel.Visible = False
        Lname.Visible = True
        Refresh_layers_list()
        showcurrentlayer()
    End Sub

    ''' <summary>
    ''' Items(1) is DeleteL and Items(2) is DXF, following the AddRange order. Both are disabled
    ''' when the list is empty or no row is selected. DXF is also disabled for rows whose attachednumber is 2.
    ''' </summary>
    Public Sub showcurrentlayer()
        If Llist.Items.Count = 0 OrElse Llist.SelectedIndex < 0 Then
          Lname.Text = ""
          ToolLayersControl.Items(2).Enabled = False
          ToolLayersControl.Items(1).Enabled = False
        Else

          ' The list row index is also the index into attachednumber, which maps each row to its
          ' layer slot.
          Lname.Text = VB6.GetItemString(Llist, Llist.SelectedIndex)
          If attachednumber(Llist.SelectedIndex) <> 2 Then
            ToolLayersControl.Items(2).Enabled = True
          Else
            ToolLayersControl.Items(2).Enabled = False
          End If
          ToolLayersControl.Items(1).Enabled = True
        End If
    End Sub

  Private Sub DXF_button_Click()
    Dim pp As GeneralParameters.Parameters
    Dim kk As Object
    Dim prompt As String
    Dim jj As Object
    Dim layernumber As Short
    Dim layerindex As Integer
    Dim ifound As Boolean
    Dim exporting As Boolean
    Dim l1 As String, l2 As String, k1 As String, k2 As String, z As String
    Dim i As String, s As String, c1 As Object

    On Error GoTo error_handler
    ' Label 1 is the retry point: cancelling the overwrite prompt returns here to show the save
    ' dialog again.
    generalParam.readparameters(pp)
1:  'ShowDxf:
    SaveFileDialog1.FileName = ""
    SaveFileDialog1.Title = convertstring("Export DXF", pp.lang)
    SaveFileDialog1.Filter = "DXF (*.dxf)|*.dxf"
    SaveFileDialog1.FilterIndex = 1
    SaveFileDialog1.FileName = lastFileName
    SaveFileDialog1.InitialDirectory = lastDirect
    If SaveFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
    lastFileName = SaveFileDialog1.FileName
    lastDirect = VB.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
    Dim dxffile As String = cut_point(SaveFileDialog1.FileName) & ".dxf"
    FileClose(1)
    ' Opening the file for input only tests whether it already exists. A missing file raises error
    ' 53, which the handler resumes at label 2 because exporting is still False.
    FileOpen(1, dxffile, OpenMode.Input)
    FileClose()
    generalParam.readparameters(pp)
    kk = MsgBox(convertstring("File name already exist!, overwrite?", pp.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", pp.lang))
    ' MsgBox returns 2 for Cancel, which goes back to the dialog; OK continues into the export at
    ' label 2.
    If kk = 2 Then GoTo 1
2:  'SorolIntc:
    ' From here on, error 53 means a layer file is missing rather than the target being new, so
    ' the handler reports an error instead.
    exporting = True
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    prompt = convertstring("Creating DXF...", pp.lang)
    printstatus(prompt, -1)
    Layerscontrol.Refresh()


    ' Builds the DXF layer name for each slot by trimming the first 24 characters of protocol and
    ' dropping every space, so "My Layer" becomes "MyLayer". It is stored at index slot minus 2 in
    ' dxfnames, and unused slots get "NULL".
    For layerindex = 60 To 70

        If layerson(layerindex) = 1 Then
            ifound = True

            ' szuroket symbol nevre ->dxf layernev
            z = VB.Left(protocol(layerindex), 24)
            z = Trim(z)
            s = ""
            For kk = 1 To Len(z)
                i = Mid(z, kk, 1)
                If i = " " Then
                Else
                    s = s & i
                End If
            Next kk
            VB6.SetItemString(My.Forms.ew.Controls("dxfnames"), layerindex - 2, s)

        Else
            VB6.SetItemString(My.Forms.ew.Controls("dxfnames"), layerindex - 2, "NULL")
        End If

    Next layerindex

    FileClose(2)

    FileOpen(2, dxffile, OpenMode.Output)


    'Heading:
    PrintLine(2, "0")
    PrintLine(2, "SECTION")
    PrintLine(2, "2")
    PrintLine(2, "HEADER")
    PrintLine(2, "9")
    PrintLine(2, "$ACADVER")
    PrintLine(2, "1")
    PrintLine(2, "AC1009")
    PrintLine(2, "9")
    PrintLine(2, "$TEXTSTYLE")
    PrintLine(2, "7")
    PrintLine(2, "MONOTXT")
    PrintLine(2, "0")
    PrintLine(2, "ENDSEC")

    ' The BLOCKS section is written only when at least one slot is in use. Blocks come from every
    ' active slot, not just the selected rows.
    If ifound Then

        'Blocks section:
        PrintLine(2, "0")
        PrintLine(2, "SECTION")
        PrintLine(2, "2")
        PrintLine(2, "BLOCKS")

        'Blocok kiirasa:
        For jj = 60 To 70
            If layerson(jj) = 1 Then
                FileClose(1)

                ' Str puts a leading space before positive numbers, so Trim is needed: slot 60
                ' gives project & ".l60".
                FileOpen(1, project & ".l" & Trim(Str(jj)), OpenMode.Input)
                c1 = False

                ' Reads the layer file as group code and value line pairs, skipping pairs until a
                ' "0 SECTION" pair is followed by a "2 BLOCKS" pair.
                While Not EOF(1) And Not c1
                    k1 = LineInput(1)
                    k2 = LineInput(1)
                    If Val(k1) = 0 Then
                        If Trim(k2) = "SECTION" Then
                            l1 = LineInput(1)
                            l2 = LineInput(1)
                            If Val(l1) = 2 Then
                                If Trim(l2) = "BLOCKS" Then
                                    c1 = True
                                End If
                            End If
                        End If
                    End If
                End While
                If c1 Then
                    c1 = False
                    While Not EOF(1) And Not c1

                        ' Pressing Esc ends the export at once: all files are closed and the
                        ' routine returns without writing the closing records.
                        If GetAsyncKeyState(Keys.Escape) < 0 Then
                            prompt = "<Cancel>"
                            printstatus(prompt, -1)
                            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                            FileClose()

                            Exit Sub
                        End If
                        k1 = LineInput(1)
                        k2 = LineInput(1)
                        If Val(k1) = 0 Then
                            If Trim(k2) = "ENDSEC" Then c1 = True
                        End If
                        If Not c1 Then
                            PrintLine(2, k1)
                            ' Group code 8 carries the layer name, so its value is swapped for the
                            ' slot's name from dxfnames while every other pair is copied
                            ' unchanged.
                            If Val(k1) = 8 Then
                                PrintLine(2, VB6.GetItemString(My.Forms.ew.Controls("dxfnames"), jj - 2))
                            Else
                                PrintLine(2, k2)
                            End If
                        End If
                    End While

                End If
            End If
        Next jj
        PrintLine(2, "0")
        PrintLine(2, "ENDSEC")
    End If



    PrintLine(2, "0")
    PrintLine(2, "SECTION")
    PrintLine(2, "2")
    PrintLine(2, "ENTITIES")


    'Objektumok kiirasa:

    For jj = 0 To Llist.Items.Count - 1

        If Llist.GetSelected(jj) Then


            layernumber = attachednumber(jj)
            FileClose(1)
            FileOpen(1, project & ".l" & Trim(Str(layernumber)), OpenMode.Input)
            c1 = False

            While Not EOF(1) And Not c1
                k1 = LineInput(1)
                k2 = LineInput(1)
                If Val(k1) = 0 Then
                    If Trim(k2) = "SECTION" Then
                        l1 = LineInput(1)
                        l2 = LineInput(1)
                        If Val(l1) = 2 Then
                            If Trim(l2) = "ENTITIES" Then
                                c1 = True
                            End If
                        End If
                    End If
                End If
            End While
            If c1 Then
                c1 = False
                While Not EOF(1) And Not c1

                    If GetAsyncKeyState(Keys.Escape) < 0 Then
                        prompt = "<Cancel>"
                        printstatus(prompt, -1)
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                        FileClose()

                        Exit Sub
                    End If
                    k1 = LineInput(1)
                    k2 = LineInput(1)
                    If Val(k1) = 0 Then
                        If Trim(k2) = "ENDSEC" Then c1 = True
                    End If
                    If Not c1 Then
                        PrintLine(2, k1)
                        If Val(k1) = 8 Then
                            PrintLine(2, VB6.GetItemString(My.Forms.ew.Controls("dxfnames"), layernumber - 2))
                        Else
                            PrintLine(2, k2)
                        End If
                    End If
                End While

            End If
        End If
    Next jj


    ' Closes the ENTITIES section and ends the file with the EOF record.
    PrintLine(2, "0")
    PrintLine(2, "ENDSEC")
    PrintLine(2, "0")
    PrintLine(2, "EOF")
    FileClose(1)
    FileClose(2)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    prompt = ""
    printstatus(prompt, -1)

    Exit Sub
error_handler:
    ' Error 53 before label 2 means the target file does not exist yet, so export continues at
    ' label 2. Case 32755 falls through to the cleanup below. Any other error shows a message
    ' and then goes to the cleanup.
    Select Case Err.Number
        Case 53
            If Not exporting Then Resume 2
            ' Error 53 after export has started means a layer file could not be opened, so the
            ' user is told before the cleanup at label 3.
            MsgBox(convertstring("Error in creating the DXF", pp.lang), MsgBoxStyle.Information, convertstring("Error message", pp.lang))
            Resume 3
        Case 32755
        Case Else
            MsgBox(convertstring("Error in creating the DXF", pp.lang), MsgBoxStyle.Information, convertstring("Error message", pp.lang))
            Resume 3
    End Select
3:
    ' Shared cleanup closes all open files, restores the cursor and clears the status line.
    FileClose()
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    prompt = ""
    printstatus(prompt, -1)

  End Sub

  Private Sub erasebutton_Click()
    Dim pp As GeneralParameters.Parameters
    Dim layernumber As Object
    Dim j As Object
    Dim k As Object
    Dim nullstr As String

    On Error GoTo error_handler
    generalParam.readparameters(pp)
    j = MsgBox(convertstring("About to erase layers!", pp.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", pp.lang))
    ' MsgBox returns 2 when the user presses Cancel.
    If j = 2 Then Exit Sub
    Refresh()
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
    ' The list is rebuilt only after the loop, so row indexes and attachednumber stay aligned
    ' while layers are being erased.
    For k = 0 To Llist.Items.Count - 1
        If Llist.GetSelected(k) Then
            layernumber = attachednumber(k)
            ' If Kill raises error 53 (file not found) or 55 (file already open), Resume Next
            ' still continues with the lines that free the slot.
            Kill(project & ".l" & Trim(Str(layernumber)))
            ' Frees the slot so that newcoor_Click and addanewlayer can reuse it.
            layerson(layernumber) = 0
            cil(layernumber) = True
        End If
    Next k
    Refresh_layers_list()
    showcurrentlayer()
    nullstr = ""
    ACADrefresh(nullstr)
    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    Exit Sub

error_handler:
    Select Case Err.Number
        Case 53, 55
            Resume Next
        ' Any other error skips the remaining selected rows, but the list, buttons and drawing are
        ' still refreshed.
        Case Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Arrow
            Refresh_layers_list()
            showcurrentlayer()
            nullstr = ""
            ACADrefresh(nullstr)
            Exit Sub
    End Select
  End Sub

  Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles exitbutton.Click
    ' Closing this pane also closes the Colors and Layerscontrol forms.
    Close_Pane()
    Colors.Close()
    Layerscontrol.Close()
  End Sub

  Private Sub LayerscontrolA_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    Dim formstring As Object
    Dim pp As GeneralParameters.Parameters
    generalParam.readparameters(pp)
    With Me.ToolLayersControl
      ' AutoSize is switched off while the image size changes and then on again, so the strip
      ' resizes to fit the new images.
      .AutoSize = False
      .ImageScalingSize = imageScalingSize
      .AutoSize = True
      .Renderer = New ToolStripOverride
      .Items(0).Visible = False

      ' Items(2), the DXF button, starts hidden.
      .Items(2).Visible = False

    End With
    Refresh_layers_list()
    showcurrentlayer()

    hidelabel.Visible = False
    hidetext.Visible = False

    formstring = True

  End Sub

  Private Sub hidetext_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles hidetext.KeyPress
    Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
    Dim returnvalue As Object
    Dim pp As GeneralParameters.Parameters
    generalParam.readparameters(pp)

    Select Case KeyAscii
      ' Enter with a blank name warns and keeps focus in the box. Otherwise it creates the layer
      ' and hides the entry controls.
      Case 13
        If Trim(hidetext.Text) = "" Then
          MsgBox(convertstring("Enter a layer's name", pp.lang), MsgBoxStyle.Information, convertstring("Attention!", pp.lang))
          hidetext.Focus()
        Else
          addanewlayer()
          hidelabel.Visible = False
          hidetext.Visible = False
        End If

      ' Esc hides the name entry without creating a layer.
      Case 27
        hidetext.Visible = False
        hidelabel.Visible = False
        returnvalue = True
    End Select
    eventArgs.KeyChar = Chr(KeyAscii)
    If KeyAscii = 0 Then
      eventArgs.Handled = True
    End If
  End Sub

  Private Sub Llist_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Llist.SelectedIndexChanged

    ' Updates the name label and the enabled state of the DeleteL and DXF buttons for the new
    ' selection.
    showcurrentlayer()

  End Sub

  Private Sub newcoor_Click()
    Dim pp As GeneralParameters.Parameters
    Dim ifound As Boolean
    Dim jj As Short
    generalParam.readparameters(pp)

    Lname.Visible = False
    ' Checks for a free slot before asking for a name. This means addanewlayer, reached only
    ' through the Enter key, is not normally called when all slots are taken.
    For jj = 60 To 70
      If layerson(jj) = 0 Then
        ifound = True
        Exit For
      End If
    Next jj
    If Not ifound Then
      MsgBox(convertstring("Erase symbol's layers in order to add a new layer", pp.lang), MsgBoxStyle.Information, convertstring("Attention!", pp.lang))
      Exit Sub
    Else
      hidelabel.Visible = True
      hidetext.Visible = True
      hidetext.Text = ""
      hidetext.Focus()
    End If

  End Sub

  Private Sub Layers_Settings()
    Dim layerscolor As New LayersControlSettings()
    ' Opens the layer settings dialog modally.
    layerscolor.ShowDialog

  End Sub

  Private Sub ToolLayersControl_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolLayersControl.ItemClicked
    ' Errors raised inside this dispatcher are ignored. The routines it calls set their own error
    ' handlers.
    On Error Resume Next
    Select Case e.ClickedItem.Name
      'Create a new layer:
      Case "NewL"
        newcoor_Click()
        Exit Sub
        'Erase layers
      Case "DeleteL"
        erasebutton_Click()
      Case "DXF"
        DXF_button_Click()
      Case "Layersb"
        Layers_Settings()
        Exit Sub
    End Select

  End Sub


End Class
