' Loads and lays out two views of a vertical-alignment form: a roads view with topo and design
' grids, and a walls view with station grids. LoadRoadsView and LoadWallsVertFrame read the
' general parameters to choose grid headers and combo items. ResizeRoadsView and
' ArrangeWallsVertFrame place each control relative to others set just before it, so the order of
' assignments matters. GetLocData reads the walls grids back into caller-supplied arrays, skipping
' header row 0 and numbering entries from 1.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class VerticalAlignmentBottomA
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region


    Private Sub LoadRoadsView()
        Dim param As GeneralParameters.Parameters
        ' Any error jumps to L0, whose Resume Next continues after the failing statement, so one
        ' bad setting is skipped and the rest of the layout still runs.
        On Error GoTo L0
        generalParam.readparameters(param)
        ' param2 is not declared in this method, so this second read refreshes a value kept for
        ' other members to use.
        generalParam.readparameters(param2)

        Bframe.Top = 2.6 * sheight
        Bframe.Visible = True

        ArcFrame.Top = 2.6 * sheight


        Choose_Renamed.SelectedIndex = 0


        Topo.Top = VB6.TwipsToPixelsY(200 * sheight)
        Topo1.Top = Topo.Top
        Label1.Top = Topo.Top - 10 * sheight
        Label2.Top = Label1.Top
        Buttons1.Top = Topo.Top - 5

        Buttons2.Top = Buttons1.Top
        Buttons1.Left = 30

        Modebox.Top = Label2.Height + Label2.Top + 7
        Design.Top = Topo.Top
        Design1.Top = Topo.Top
        AlternativeDes.Top = Topo.Top
        Utilities.Top = Topo.Top

        ' Buttons1.Left is set just above, so both topo grids start 5 pixels past its right edge;
        ' with Width 60 they sit at Left 95.
        Topo.Left = Buttons1.Left + Buttons1.Width + 5
        Topo1.Left = Buttons1.Left + Buttons1.Width + 5

        Longtdu.Modebox.SelectedIndex = 0

        Topo.Width = swidth * 80
        Topo1.Width = swidth * 80

        ' Topo1.Width must already be set; with swidth 10 it is 800, so Modebox lands 10 pixels
        ' and Buttons2 20 pixels past its right edge.
        Modebox.Left = Topo1.Left + Topo1.Width + 10
        Buttons2.Left = Topo1.Left + Topo1.Width + 20
        Bframe.Top = VB6.TwipsToPixelsY(40 * sheight)

        ' RT2 picks the last column header: 0 gives "2T" and any other value gives "R", and both
        ' strings pass through convertstring with the language setting.
        If param.RT2 = 0 Then
            Design.FormatString = MODULE11.convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<2T                ", param.lang)
        Else
            Design.FormatString = MODULE11.convertstring("<           |< ST                  |<  Elev                |<Slope(%)      |<R                 ", param.lang)
            Design.Refresh()
        End If

        LongdesT()
        ' ArcFrame is aligned to Design only after LongdesT has run.
        ArcFrame.Left = Design.Left


        ' Calls the activation handler directly, so its work runs now instead of waiting for the
        ' form to be activated.
        longtduA_Activated(Me, New System.EventArgs())
        Exit Sub
L0:
        Resume Next
    End Sub
    Private Sub ResizeRoadsView()
        Dim LN1 As Short
        Dim LN2 As Short
        Dim t As Object
        Dim d As Object

        ' Ta1 picks which grid pair is arranged and the LN1 code passed on; a value outside 0 to 3
        ' matches no case, so LN1 stays 0 and only the call below runs.
        Select Case Ta1
            Case 0 ' A axon
                LN1 = 0
                LN2 = 0
                t = Topo
                d = Design
                Arranget(LN1, LN2, t, d)

            Case 1, 2 ' B axon
                LN1 = 1
                LN2 = 0
                ' d and t swap roles here, but Topo1 is still passed before Design1, in the same
                ' order as the other cases.
                d = Topo1
                t = Design1
                Arranget(LN1, LN2, d, t)

            Case 3
                LN1 = 3
                LN2 = 0
                t = Topo
                d = Utilities
                Arranget(LN1, LN2, t, d)


        End Select

        ' Every tab then arranges Topo and Design again with that tab's LN1.
        LN2 = 0
        d = Topo
        t = Design
        Arranget(LN1, LN2, d, t)

        Label2.Left = Design.Left
        destype.Left = Design.Left + Label2.Width
        Label1.Left = Topo.Left
        Bframe.Left = Design.Left + Design.Width - Bframe.Width

        ' All five grids get the same height, 100 less than panesBottomHeight; 600 gives 500.
        Topo.Height = panesBottomHeight - 100
        Design.Height = panesBottomHeight - 100
        Topo1.Height = panesBottomHeight - 100
        Design1.Height = panesBottomHeight - 100
        Utilities.Height = panesBottomHeight - 100
    End Sub


    Private Sub LoadWallsVertFrame()

        cmbTopo.SelectedIndex = 0


        Dim param As GeneralParameters.Parameters
        generalParam.readparameters(param)

        ' The list is rebuilt on each load, so repeated calls do not duplicate items.
        Call cmbTopo.Items.Clear()

        ' Index 0 in the first layout and index 2 in the second are both "Existing G.L.", so that
        ' entry starts selected either way.
        If param.FormatWall = 0 Then
            Call cmbTopo.Items.Insert(0, MODULE11.convertstring("Existing G.L.", param.lang))
            Call cmbTopo.Items.Insert(1, MODULE11.convertstring("Designed G.L.", param.lang))
            Call cmbTopo.Items.Insert(2, MODULE11.convertstring("Road level", param.lang))
            cmbTopo.SelectedIndex = 0
        Else
            Call cmbTopo.Items.Insert(0, MODULE11.convertstring("Front G.L.", param.lang))
            Call cmbTopo.Items.Insert(1, MODULE11.convertstring("Back G.L.", param.lang))
            Call cmbTopo.Items.Insert(2, MODULE11.convertstring("Existing G.L.", param.lang))
            cmbTopo.SelectedIndex = 2
        End If
    End Sub
    Private Sub ArrangeWallsVertFrame()
        frWallsVert.Height = Me.Height
        frWallsVert.Width = Me.Width

        toolbarTopo.Left = 10
        ' The existing, basin and elevation grids share one left and one top, so they occupy the
        ' same area under cmbTopo.
        sdflexExist.Left = cmbTopo.Left
        sdflexBasin.Left = sdflexExist.Left
        sdflexElevations.Left = sdflexExist.Left
        sdflexWallData.Left = Panel2.Left + Panel2.Width + 5

        txtWallData.Left = sdflexWallData.Left

        cmbTopo.Top = 5
        sdflexExist.Top = cmbTopo.Top + cmbTopo.Height + 10
        sdflexBasin.Top = sdflexExist.Top
        sdflexElevations.Top = sdflexExist.Top
        sdflexWallData.Top = sdflexExist.Top
        toolbarWallData.Top = sdflexWallData.Top

        ' The gap is worked out in twips, so txtWallData ends 155 twips above the wall grid
        ' whatever the pixel size.
        txtWallData.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(sdflexWallData.Top) - VB6.PixelsToTwipsY(txtWallData.Height) - 155)

        ' Depends on frWallsVert.Height, set at the start; the grids stop 32 pixels above the
        ' frame's bottom.
        sdflexExist.Height = frWallsVert.Height - sdflexExist.Top - 32
        sdflexBasin.Height = sdflexExist.Height
        sdflexElevations.Height = sdflexExist.Height
        sdflexWallData.Height = sdflexExist.Height


        Dim k As Single
        ' The width is captured before any change and passed to ResizeWallsGrids as the previous
        ' width.
        Dim gridWidth As Single = VB6.PixelsToTwipsX(sdflexWallData.Width)
        ' k is the twips left from the wall grid's left edge to the frame's right edge, less 165;
        ' at 15 twips per pixel, frame Left 0 and Width 800 and grid Left 400 give 12000 - 6000 -
        ' 165 = 5835 twips, or 389 pixels.
        k = VB6.PixelsToTwipsX(frWallsVert.Left) + VB6.PixelsToTwipsX(frWallsVert.Width) - VB6.PixelsToTwipsX(sdflexWallData.Left) - 165
        ' Only a k below minus the current width collapses the grid; a k from there up to 0 leaves
        ' width and columns unchanged, and only a positive k resizes them.
        If k < -VB6.PixelsToTwipsX(sdflexWallData.Width) Then
            sdflexWallData.Width = 0
        ElseIf k > 0 Then
            sdflexWallData.Width = VB6.TwipsToPixelsX(k)
            ResizeWallsGrids(gridWidth, sdflexWallData)
        End If
    End Sub
    Public Sub GetLocData(ByRef Wtab As String(,), ByRef ntab As Short, ByRef lg() As Single, ByRef g() As Single, ByRef num As Short, ByRef lg2() As Single, ByRef g2() As Single, ByRef num2 As Short, ByRef LR() As Single, ByRef gr() As Single, ByRef numR As Short)
        On Error GoTo L0
        Dim c As Object

        ' ReDim without Preserve resets Singles to 0 and Strings to Nothing; slot 0 stays unused
        ' and counts run up to Rows - 1, which fits.
        ReDim Wtab(4, sdflexWallData.Rows - 1)
        ReDim lg2(sdflexExist.Rows - 1)
        ReDim g2(sdflexExist.Rows - 1)
        ReDim lg(sdflexBasin.Rows - 1)
        ReDim g(sdflexBasin.Rows - 1)
        ReDim LR(sdflexElevations.Rows - 1)
        ReDim gr(sdflexElevations.Rows - 1)
        ntab = sdflexWallData.Rows - 1
        ntab = 0


        num2 = 0

        Dim i, ii, nwt As Short
        With sdflexExist
            ' A row counts only when column 1 is filled, and kept rows are packed: filled rows 1
            ' and 3 become entries 1 and 2, with num2 = 2.
            For i = 1 To .Rows - 1
                .row = i : .col = 1
                If .Text <> "" Then

                    num2 = num2 + 1


                    ' Case 0 does nothing, so column 0 is never read, and a blank column 2 leaves
                    ' that entry at 0.
                    For ii = 0 To 2
                        Select Case ii
                            Case 0
                            Case 1
                                .col = 1
                                ' If CSng fails on non-numeric text, the handler passes the
                                ' error on to the caller.
                                If .Text <> "" Then lg2(num2) = CSng(.Text)
                            Case 2
                                .col = 2
                                If .Text <> "" Then g2(num2) = CSng(.Text)
                        End Select
                    Next ii
                End If
            Next i
        End With


        num = 0

        With sdflexBasin
            For i = 1 To .Rows - 1
                .row = i : .col = 1
                If .Text <> "" Then

                    num = num + 1

                    For ii = 0 To 2
                        Select Case ii
                            Case 0
                            Case 1
                                .col = 1
                                If .Text <> "" Then lg(num) = CSng(.Text)
                            Case 2
                                .col = 2
                                If .Text <> "" Then g(num) = CSng(.Text)
                        End Select
                    Next ii
                End If
            Next i
        End With


        ntab = 0

        nwt = 0

        With sdflexWallData

            ' Unlike the other grids, every wall row is copied, blank or not, so Wtab entry k
            ' matches grid row k and blank cells stay Nothing.
            For i = 1 To .Rows - 1
                .row = i : .col = 1


                If .Text <> "" Then nwt = nwt + 1

                ntab = ntab + 1


                For ii = 0 To 4

                    Select Case ii
                        Case 0
                        Case 1
                            .col = 1
                            If .Text <> "" Then Wtab(1, ntab) = .Text
                        Case 2
                            .col = 2
                            If .Text <> "" Then Wtab(2, ntab) = .Text
                        Case 3
                            .col = 3
                            If .Text <> "" Then Wtab(3, ntab) = .Text
                        Case 4
                            .col = 4
                            If .Text <> "" Then Wtab(4, ntab) = .Text

                    End Select

                Next ii


            Next i

        End With

        ' nwt counts rows with column 1 filled; when there are none, ntab becomes 0 and callers
        ' see an empty table, though Wtab keeps its size.
        If nwt = 0 Then ntab = 0


        numR = 0
        With sdflexElevations
            For i = 1 To .Rows - 1
                .row = i : .col = 1
                If .Text <> "" Then

                    numR = numR + 1

                    For ii = 0 To 2
                        Select Case ii
                            Case 0
                            Case 1
                                .col = 1
                                If .Text <> "" Then LR(numR) = CSng(.Text)
                            Case 2
                                .col = 2
                                If .Text <> "" Then gr(numR) = CSng(.Text)
                        End Select
                    Next ii
                End If
            Next i
        End With
        ' Fillnum10 runs on the wall grid only after all four grids have been read.
        Fillnum10(sdflexWallData)

        Exit Sub
L0:
        c = Err.Description
        ' Raises the error again with the same number, source and description, so the caller sees
        ' the original CSng or grid error.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub


End Class
