' Station data is copied into, searched in and cleared from the form's grids, with the grid chosen
' by CurPipeType: 3 uses listcables, 2 uses listdesign, and any other value uses listmanholes.
' copy_st_Click fills the chosen grid's station columns from listtopo and then runs
' okbutton_Click. DesClear_Click asks for OK or Cancel before emptying data columns and setting
' FlagVerChanged. FindClosedStation returns, through ByRef arguments, the listdesign row whose
' column 1 station lies nearest a given station. Several procedures use On Error GoTo to a label
' at their end, so a runtime error ends them silently and keeps any changes already made.
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class PipesSectionsAcad_frm
    Inherits System.Windows.Forms.Form



    Private Sub copy_st_Click()
        'This sub copy the table of topography data to the table of data location for cable or manhole depending on the type of pipe.
        On Error GoTo err_
        Dim curParams As GeneralParameters.Parameters
        Dim i
        generalParam.readparameters(curParams)
        ' The grid is checked first, and any numeric value in its station column stops the copy
        ' before anything is written.
        If CurPipeType = 3 Then
            For i = 1 To listcables.Rows - 1
                If listcables.TextMatrix(i, 2) <> "" And IsNumeric(listcables.TextMatrix(i, 2)) Then
                    MsgBox(convertstring("Copy occurs only when there are no stations in manholes table", curParams.lang), MsgBoxStyle.MsgBoxSetForeground Or MsgBoxStyle.Information)
                    Exit Sub
                End If
            Next
            ' Row i of listtopo goes to row i of the target grid, and blank topo rows leave that
            ' target row untouched. For example, with listcables at 2 rows and topo rows 1 to 3
            ' filled, one row is added at i = 2 and another at i = 3.
            For i = 1 To listtopo.Rows - 1
                If listtopo.TextMatrix(i, 0) <> "" Then
                    If listcables.Rows - 1 < i Then listcables.addItem("")
                    listcables.TextMatrix(i, 2) = listtopo.TextMatrix(i, 0)
                    listcables.TextMatrix(i, 3) = listtopo.TextMatrix(i, 1)
                End If
            Next
            If listcables.Rows = i - 1 Then listcables.addItem("")
        ElseIf CurPipeType = 2 Then ' Design table
            For i = 1 To listdesign.Rows - 1
                If listdesign.TextMatrix(i, 1) <> "" And IsNumeric(listdesign.TextMatrix(i, 1)) Then
                    If curParams.lang = 3 Then
                        MsgBox("La copia se producirב solamente en caso de no existir una estaciףn en la tabla de diseסo ", MsgBoxStyle.MsgBoxSetForeground Or MsgBoxStyle.Information)
                    Else
                        MsgBox("Copy occurs only when there are no stations in design table", MsgBoxStyle.MsgBoxSetForeground Or MsgBoxStyle.Information)
                    End If
                    Exit Sub
                End If
            Next
            For i = 1 To listtopo.Rows - 1
                If listtopo.TextMatrix(i, 0) <> "" Then
                    If listdesign.Rows - 1 < i Then listdesign.addItem("")
                    listdesign.TextMatrix(i, 1) = listtopo.TextMatrix(i, 0)
                    listdesign.TextMatrix(i, 2) = listtopo.TextMatrix(i, 1)
                End If
            Next
            If listdesign.Rows = i - 1 Then listdesign.addItem("")
        Else 'manholes sewage
            For i = 1 To listmanholes.Rows - 1
                If listmanholes.TextMatrix(i, 2) <> "" And IsNumeric(listmanholes.TextMatrix(i, 2)) Then
                    MsgBox(convertstring("Copy occurs only when there are no stations in manholes table", curParams.lang), MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxSetForeground)
                    Exit Sub
                End If
            Next
            For i = 1 To listtopo.Rows - 1
                If listtopo.TextMatrix(i, 0) <> "" Then
                    If listmanholes.Rows - 1 < i Then listmanholes.addItem("")
                    ' Only this branch passes the station through makeC before storing it.
                    listmanholes.TextMatrix(i, 2) = makeC(listtopo.TextMatrix(i, 0)) '            this is a string variable the conversion
                    listmanholes.TextMatrix(i, 3) = listtopo.TextMatrix(i, 1)
                End If
            Next
            If listmanholes.Rows = i - 1 Then listmanholes.addItem("")
        End If
        ' The sub reaches this call only when the guard passed and no error was raised, and it
        ' passes btnOk as the sender.
        okbutton_Click(btnOk, New System.EventArgs())
' An error jumps here with no message, and rows copied before the error stay in the grid.
err_:
    End Sub


    Private Sub DesClear_Click() ' Erasing all the rows in the grid
        'It checks the type of pipe and clears the corresponding table.
        On Error GoTo Err_
        ' Both i and ans are Short, and ans receives the MsgBox result.
        Dim i, ans As Short
        Dim curParams As GeneralParameters.Parameters
        generalParam.readparameters(curParams)
        If CurPipeType = 3 Then
            ans = MsgBox(convertstring("About to erase all manholes details", curParams.lang), MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.Critical, convertstring("Warning", curParams.lang))
            ' Only Cancel aborts, so FlagVerChanged stays unchanged when the user declines.
            If ans = MsgBoxResult.Cancel Then Exit Sub
            FlagVerChanged = True
            ' The station and value columns 2 and 3 that copy_st_Click fills are kept, column 6 is
            ' also left alone, and only columns 4, 5, 7 and 8 are emptied.
            For i = 1 To listcables.Rows - 1
                listcables.TextMatrix(i, 4) = "" 'ground level
                listcables.TextMatrix(i, 5) = "" 'designed level
                listcables.TextMatrix(i, 7) = "" 'cable data
                listcables.TextMatrix(i, 8) = "" 'co-ordinates
            Next
        ElseIf CurPipeType = 2 Then ' clearing all table's values
            If curParams.lang = 3 Then
                ans = MsgBox("Sobre el diseסo de borrado", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.Critical, convertstring("Warning", curParams.lang))
            Else
                ans = MsgBox("About to erase design", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.Critical, "Warning")
            End If


            If ans = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            FlagVerChanged = True
            ' When pipesCompupeAirValve is 1, the grid shrinks to its header plus one row and
            ' columns 1 to 11 are blanked, so stations are lost too. Otherwise every row is kept
            ' and only columns 3 to 5 are cleared.
            If curParams.pipesCompupeAirValve = 1 Then
                listdesign.Rows = 2
                listdesign.TextMatrix(1, 1) = ""
                listdesign.TextMatrix(1, 2) = ""
                listdesign.TextMatrix(1, 3) = ""
                listdesign.TextMatrix(1, 4) = ""
                listdesign.TextMatrix(1, 5) = ""
                listdesign.TextMatrix(1, 6) = ""
                listdesign.TextMatrix(1, 7) = ""
                listdesign.TextMatrix(1, 8) = ""
                listdesign.TextMatrix(1, 9) = ""
                listdesign.TextMatrix(1, 10) = ""
                listdesign.TextMatrix(1, 11) = ""
            Else
                For i = 1 To listdesign.Rows - 1
                    listdesign.TextMatrix(i, 3) = ""
                    listdesign.TextMatrix(i, 4) = ""
                    listdesign.TextMatrix(i, 5) = ""
                Next
            End If
        ElseIf CurPipeType <> 2 Then ' manhole sewage in the new mapping
            ans = MsgBox(convertstring("About to erase all manholes details", curParams.lang), MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.Critical, convertstring("Warning", curParams.lang))
            If ans = MsgBoxResult.Cancel Then Exit Sub
            FlagVerChanged = True
            ' Columns 2 and 3, which hold the copied station data, survive, and columns 4 to 12
            ' are cleared.
            For i = 1 To listmanholes.Rows - 1
                listmanholes.TextMatrix(i, 4) = ""
                listmanholes.TextMatrix(i, 5) = ""
                listmanholes.TextMatrix(i, 6) = ""
                listmanholes.TextMatrix(i, 7) = ""
                listmanholes.TextMatrix(i, 8) = ""
                listmanholes.TextMatrix(i, 9) = ""
                listmanholes.TextMatrix(i, 10) = ""
                listmanholes.TextMatrix(i, 11) = ""
                listmanholes.TextMatrix(i, 12) = "" 'manhole data holds -sv/wt type
            Next
        End If
Err_:
    End Sub

    Private Sub DhCMD_Click()
        ' The label and text box are made visible before pipes_dh is shown modeless (style 0) with
        ' this form as its owner.
        pipes_dh.Label_dh.visible = True
        pipes_dh.Text_dh.visible = True
        VB6.ShowForm(pipes_dh, 0, Me)

    End Sub

    Private Sub CommandBarsPipes_ResizeEvent(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CommandBarsPipes.ResizeEvent
        Try
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' gPipesPrintSect is cleared and percent is set to 67 before the PipesDXF dialog opens
    ''' modally, and the dialog is disposed once it closes.
    ''' </summary>
    Private Sub DXF_button_Click()
        gPipesPrintSect = False
        percent = 67
        Dim PipesDXF_ As PipesDXF
        PipesDXF_ = New PipesDXF '                    get the user's choice of files.
        PipesDXF_.ShowDialog()
        PipesDXF_.Dispose()
    End Sub


    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        MyBase.OnClosed(e)

    End Sub

    ''' <summary>
    ''' Only rows 1 to Rows - 2 are searched, so the grid's last row is never read, and the outputs
    ''' stay unchanged when Rows is 2 or less.
    ''' </summary>
    Private Sub FindClosedStation(ByRef clickedst As Single, ByRef existst As Single, ByRef IND As Short)
        'This sub finds the station of the design table closest to the station that the user double clicked.
        On Error GoTo Err_
        Dim i
        Dim ind1 As Short
        If listdesign.Rows > 2 Then
            ' The loop stops at the first row whose station is at least clickedst, which means the
            ' stations are expected in ascending order.
            For i = 1 To listdesign.Rows - 2
                If CSng(listdesign.TextMatrix(i, 1)) >= clickedst Then
                    ind1 = i
                    Exit For
                End If
            Next
            ' If no row qualified, ind1 keeps its default 0 and i ends at Rows - 1, so the last
            ' searched row is returned.
            If i = listdesign.Rows - 1 And ind1 = 0 Then 'if click is over last station
                existst = CSng(listdesign.TextMatrix(listdesign.Rows - 2, 1))
                IND = listdesign.Rows - 2
            ElseIf ind1 <= listdesign.Rows - 2 And ind1 > 1 Then
                Dim d1, d2
                d1 = System.Math.Abs(clickedst - CSng(listdesign.TextMatrix(ind1 - 1, 1)))
                d2 = System.Math.Abs(clickedst - CSng(listdesign.TextMatrix(ind1, 1)))
                If d1 <= d2 Then
                    existst = CSng(listdesign.TextMatrix(ind1 - 1, 1))
                    IND = ind1 - 1
                Else
                    existst = CSng(listdesign.TextMatrix(ind1, 1))
                    IND = ind1
                End If
            ElseIf ind1 = 1 Then 'if click is over first station
                existst = CSng(listdesign.TextMatrix(ind1, 1))
                IND = ind1
            End If
        End If
' A non-numeric cell makes CSng raise an error that lands here, and the outputs keep whatever they
' held.
Err_:
        If Err.Number = 0 Then Exit Sub
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible = True Then
            ' The skin is applied again each time the form becomes visible, using the window
            ' handle narrowed to Int32.
            ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
        End If
    End Sub
End Class
