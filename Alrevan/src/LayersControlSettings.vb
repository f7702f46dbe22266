''' <summary>
''' A settings form for editing a table that maps each program layer name to a drawing layer name
''' and a style, with the table kept in shared arrays indexed from 1 to LayersNum. On load, the grid
''' is filled from AlreVanLayersNames, layersnames and layersstyles, and column 2 gets a combo list
''' of the names read by acad.GetDwtStyles. OK copies the grid rows back into those arrays and
''' passes them to CivilLayers.UpdateLayers. The toolbar reads and writes the table as
''' pipe-separated text lines ending in "EOF". The key handlers fill column 3 from
''' CivilLayers.GetLayer, and OK copies that column into Oldlayersnames.
''' </summary>
Friend Class LayersControlSettings
    ''' <summary>
    ''' These are filled by acad.GetDwtStyles on load, and entries 0 to numstyles - 1 are read for
    ''' the style combo.
    ''' </summary>
    Dim DwtStyles() As acad.AcadStyle
    Dim numstyles As Short

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles exitbutton.Click
        Me.Close()
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then
            ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
        End If
    End Sub

    Private Sub LayersControlSettings_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim layers As Short
        Dim index As Short

        Dim common As New System.Collections.Generic.List(Of String)

        ' Any failure jumps to Errorhandler, which clears the error and leaves the grid as far as
        ' it got. A normal run also falls through into that label.
        On Error GoTo Errorhandler

        ' AutoSize is switched off while the image scaling size changes and back on afterwards, so
        ' the strip sizes itself again.
        ToolLayers.AutoSize = False
        ToolLayers.ImageScalingSize = imageScalingSize
        ToolLayers.AutoSize = True
        ToolLayers.Renderer = New ToolStripOverride

        acad.GetDwtStyles(DwtStyles, numstyles, True)

        If AppVerEnum = 0 Then
            Me.Icon = My.Resources.Resources.CC10
        Else
            Me.Icon = My.Resources.Resources.zwcadcivil
        End If

        common.Clear()

        ' The combo choices for column 2 are only registered when at least one style was found.
        If numstyles > 0 Then
            For index = 0 To numstyles - 1
                common.Add(DwtStyles(index).Names)
            Next
            LayersList.ComboAddItem((2), common)
        End If

        LayersList.InitComboList((LayersList.Cols), LayersNum)


        ' Row 0 is the header, so data rows run from 1 to LayersNum. Column 0 holds the program
        ' name, column 1 the drawing layer and column 2 the style.
        For layers = 1 To LayersNum
            LayersList.AddItem("", 0)
            LayersList.TextMatrix(layers, 0) = AlreVanLayersNames(layers)
            LayersList.TextMatrix(layers, 1) = layersnames(layers)
            LayersList.TextMatrix(layers, 2) = layersstyles(layers)
            LayersList.SetComboList(2, layers, True)
        Next


Errorhandler:
        Err.Clear()
        Exit Sub

    End Sub

    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim layers As Short

        On Error GoTo errorokbutton
        ' Only rows below Rows - 1 are copied. For example, with Rows = 12, rows 1 to 10 go back
        ' to the arrays and any higher index keeps its old value.
        For layers = 1 To LayersNum
            If layers < LayersList.Rows - 1 Then
                AlreVanLayersNames(layers) = LayersList.TextMatrix(layers, 0)
                layersnames(layers) = LayersList.TextMatrix(layers, 1)
                ' Column 3 holds the layer that the key handlers looked up for the row's column 0
                ' name.
                Oldlayersnames(layers) = LayersList.TextMatrix(layers, 3)
                layersstyles(layers) = LayersList.TextMatrix(layers, 2)
            End If
        Next
        CivilLayers.UpdateLayers(layersnames, AlreVanLayersNames, layersstyles)

' This label is reached after success and after an error, so the form always closes. An early
' error skips UpdateLayers.
errorokbutton:
        Err.Clear()
        Me.Close()
        Exit Sub

    End Sub

    ''' <summary>
    ''' One handler serves both toolbar items and picks the action by the item's Name.
    ''' </summary>
    Private Sub ToolLayers_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles saveb.Click, openb.Click
        Dim sendBy As ToolStripItem = eventSender

        On Error GoTo ErrorToolLayers
        Select Case sendBy.Name
            Case "openb"
                Call OpenLayersFromTxt()
            Case "saveb"
                Call SaveLayersToTxt()
        End Select

ErrorToolLayers:
        Err.Clear()
        Exit Sub
    End Sub

    Private Sub OpenLayersFromTxt()
        Dim p As GeneralParameters.Parameters

        Dim ans As Object
        Dim tmps() As String
        Dim BuffStr As String
        Dim cfe As String
        Dim i As Short
        Dim num As Short
        Dim Msg As Object
        Dim savedNames As Array = Nothing
        Dim savedOld As Array = Nothing
        Dim savedStyles As Array = Nothing

        On Error GoTo errorh
        ' The language in p is used by every convertstring call below.
        generalParam.readparameters(p)

again:
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Title = convertstring("Open", p.lang)
        OpenFileDialog1.Filter = "Text files (*.Txt)|*.txt"
        OpenFileDialog1.FilterIndex = 1

        OpenFileDialog1.FileName = lastFileName
        OpenFileDialog1.InitialDirectory = lastDirect

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The extension is forced to ".txt". lastDirect keeps the left part of the path,
            ' dropping GetDir(lastFileName) + 1 characters.
            cfe = cut_point(OpenFileDialog1.FileName) & ".txt"
            lastFileName = cfe
            lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)
            FileClose(1)
            ' Opening and closing at once makes a missing file raise error 53 before the erase
            ' warning. The handler then offers to show the dialog again.
            FileOpen(1, cfe, OpenMode.Input)
            FileClose(1)
            Msg = MsgBox(convertstring("About to erase all old data", p.lang), MsgBoxStyle.OkCancel, convertstring("Warning", p.lang))
            System.Windows.Forms.Cursor.Current = Cursors.Default
            If Msg = vbCancel Then
                Exit Sub
            End If

            ' Snapshots let the Case Else handler restore the arrays if reading fails partway.
            ' layersstyles is not cleared, only overwritten line by line.
            savedNames = CType(layersnames.Clone(), Array)
            savedOld = CType(Oldlayersnames.Clone(), Array)
            savedStyles = CType(layersstyles.Clone(), Array)
            Array.Clear(layersnames, 0, layersnames.Length)
            Array.Clear(Oldlayersnames, 0, Oldlayersnames.Length)

            FileClose(1)
            FileOpen(1, cfe, OpenMode.Input)
            i = 1
            ' Each line with at least three pipe fields fills the next index from 1, while shorter
            ' lines and the "EOF" line are skipped. num ends as the count of accepted lines.
            While Not EOF(1)
                BuffStr = LineInput(1)
                If BuffStr <> "EOF" Then
                    tmps = Split(BuffStr, "|")
                    If tmps.Length > 2 Then
                        ' Only fields 1 and 2 are read. For "Roads|C-ROAD|Standard", the layer
                        ' becomes "C-ROAD" and the style "Standard", while column 0 keeps
                        ' AlreVanLayersNames.
                        LayersNames(i) = tmps(1)
                        LayersStyles(i) = tmps(2)
                        num = i
                        i = i + 1
                    End If
                End If
            End While
            FileClose(1)
            ' With no accepted line, the grid is left untouched even though the name arrays were
            ' cleared.
            If num > 0 Then

                With LayersList
                    .Clear()
                    .FormatString = "<AlreVan layers name           |<AutoCAD layers name               |<Styles               "
                    ' Rows is num + 2: one header row, num data rows and one extra row.
                    .Rows = num + 2

                    For i = 1 To (num)
                        .TextMatrix(i, 0) = AlreVanLayersNames(i)
                        .TextMatrix(i, 1) = Layersnames(i)
                        .TextMatrix(i, 2) = Layersstyles(i)

                    Next
                End With
            Else

            End If

            System.Windows.Forms.Cursor.Current = Cursors.Default

        End If
        Exit Sub

errorh:
        ' Error 53 offers a retry. 32755 leaves without a message. Any other error closes the
        ' file, restores the snapshots if they were taken and reports the error.
        Select Case (Err.Number)
            Case (53)
                ans = MsgBox(convertstring("File not found!", p.lang), MsgBoxStyle.OkCancel, convertstring("Error message", p.lang))
                If ans = MsgBoxResult.Ok Then Resume again
            Case (32755)
                Exit Sub
            Case Else
                FileClose(1)
                If savedNames IsNot Nothing Then
                    Array.Copy(savedNames, layersnames, savedNames.Length)
                    Array.Copy(savedOld, Oldlayersnames, savedOld.Length)
                    Array.Copy(savedStyles, layersstyles, savedStyles.Length)
                End If
                System.Windows.Forms.Cursor.Current = Cursors.Default
                MsgBox(Err.Description, MsgBoxStyle.Critical, convertstring("Error message", p.lang))
        End Select
    End Sub
    Private Sub SaveLayersToTxt()
        Dim p As GeneralParameters.Parameters
        Dim OpenDwgFilePath As Object
        Dim ans As Short

        Dim fileExist As Short

        Dim i As Object
        ' These are fixed buffers indexed 1 to LayersNum, so they assume LayersNum stays within
        ' 5000.
        Dim layNames(5000) As String
        Dim layStyles(5000) As String
        Dim idLines(5000) As String

        On Error GoTo Erro
again:
        generalParam.readparameters(p)
        SaveFileDialog1.Title = convertstring("Save as text file", p.lang)
        SaveFileDialog1.Filter = "Text Files (*.txt)|*.txt"
        SaveFileDialog1.FilterIndex = 1

        SaveFileDialog1.FileName = lastFileName
        SaveFileDialog1.InitialDirectory = OpenDwgFilePath

        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            lastFileName = SaveFileDialog1.FileName
            lastDirect = Strings.Left(lastFileName, Len(lastFileName) - GetDir(lastFileName) - 1)

            fileExist = 1

            ' Opening for input succeeds only if the file exists, which leads to the overwrite
            ' prompt. If it is missing, the error reaches Erro with fileExist = 1 and resumes at
            ' again1, skipping the prompt.
            FileOpen(1, (SaveFileDialog1.FileName), OpenMode.Input)
            FileClose()
            ans = MsgBox(convertstring("File name already exist!, overwrite?", p.lang), MsgBoxStyle.OkCancel, convertstring("warning!", p.lang))
again2:
            ' Cancel returns to the save dialog.
            If ans = MsgBoxResult.Cancel Then GoTo again
again1:
            FileClose()

            ' The flag is reset so later errors are not taken for a missing file.
            fileExist = 0

            For i = 1 To LayersNum

                ' Rows outside the grid leave their buffer entries Nothing, which are written as
                ' empty fields.
                If i < LayersList.Rows Then
                    idLines(i) = LayersList.TextMatrix(i, 0)
                    layNames(i) = LayersList.TextMatrix(i, 1)
                    layStyles(i) = LayersList.TextMatrix(i, 2)
                End If

            Next

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            SaveFileDialog1.FileName = cut_point(SaveFileDialog1.FileName) & ".txt"
            FileOpen(1, (SaveFileDialog1.FileName), OpenMode.Output)
            If LayersNum > 0 Then
                For i = 1 To LayersNum
                    ' Each line reads column 0|column 1|column 2, followed by a final "EOF" line,
                    ' which is the layout OpenLayersFromTxt accepts.
                    PrintLine(1, idLines(i) & "|" & layNames(i) & "|" & layStyles(i))
                Next
                PrintLine(1, ("EOF"))
            Else
                PrintLine(1, ("EOF"))
            End If
            FileClose(1)

        End If
        GoTo ErrorFile
' A missing file resumes writing. 32755 skips the message. Any other error is reported before the
' cursor is reset.
Erro:
        If fileExist = 1 Then
            Resume again1
        End If

        ' Any other error is reported and then falls through to ErrorFile.
        If Err.Number = 32755 Then
            Resume ErrorFile
        End If
        MsgBox(Err.Description, MsgBoxStyle.Critical, convertstring("Error message", p.lang))
ErrorFile:
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub LayersList_KeyDownEvent(ByVal Sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyDownEventArgs) Handles LayersList.KeyDownEvent


        On Error GoTo LayersList_KeyDownEvent_Error
        With LayersList
            ' While column 1 is current, column 3 gets CivilLayers.GetLayer of the row's column 0
            ' text. This lookup runs on every key-down and key-press, before the key changes the
            ' cell.
            If .col = 1 Then
                .TextMatrix(.row, 3) = CivilLayers.GetLayer(.TextMatrix(.row, 0))
            End If
        End With

LayersList_KeyDownEvent_Exit:
        Exit Sub

LayersList_KeyDownEvent_Error:
        Err.Clear()
        Exit Sub
    End Sub

    Private Sub LayersList_KeyPressEvent(ByVal Sender As System.Object, ByVal e As SDFGrid.SDFlexGrid.KeyPressEventArgs) Handles LayersList.KeyPressEvent

        Try
            With LayersList
                If .col = 1 Then
                    ' This repeats the key-down lookup, and any exception is swallowed so typing
                    ' is never interrupted.
                    .TextMatrix(.row, 3) = CivilLayers.GetLayer(.TextMatrix(.row, 0))
                End If

            End With

        Catch ex As Exception

        End Try

    End Sub

End Class
