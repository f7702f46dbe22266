' Erases the drawing through the host document, exposes wall measurements as properties, rebuilds
' the left and right edge data for the long profile, and writes a chosen profile grid to a
' fixed-width text file. EraseFromDrawing calls Lockyours with values derived from its flags,
' sends the erase command, and then calls Lockyours again with zeros. RoadEdges5 and Saveas each
' use On Error GoTo to jump to their own cleanup, which resets the progress bar and cursor. Saveas
' reads W23 after the RoadWich dialog closes to decide which grid to export. Option Compare Text
' makes the string comparisons here case-insensitive.
Option Compare Text

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Gas3d As System.Windows.Forms.RadioButton
    Public WithEvents GasVert As System.Windows.Forms.RadioButton
    Public WithEvents GasFrame As System.Windows.Forms.Panel
    Public WithEvents btnApplyWall As System.Windows.Forms.Button
    Public WithEvents btnCloseWall As System.Windows.Forms.Button

    ''' <summary>
    ''' Each flag is inverted into a Short, so True becomes 0 and False becomes 1. The values go to
    ''' Lockyours in the order VerEdit, UserData, AlreVan, which is not the parameter order here.
    ''' Nothing happens unless AcadVersion is true and Doc1 is set.
    ''' </summary>
    Public Sub EraseFromDrawing(Optional ByVal blVerEdit As Boolean = False, Optional ByVal blAlreVan As Boolean = False, Optional ByVal blUserData As Boolean = False)
        Dim aLang As GeneralParameters.Parameters, sVerEdit As Short, SCustom As Short, SData As Short

        GlobalParams.generalParam.readparameters(aLang)

        If AcadVersion Then
            If blVerEdit Then
                sVerEdit = 0
            Else
                sVerEdit = 1
            End If

            If blAlreVan Then
                SCustom = 0
            Else
                SCustom = 1
            End If

            If blUserData Then
                SData = 0
            Else
                SData = 1
            End If

            If Not IsNothing(Doc1) And Not IsDBNull(Doc1) Then
                If Doc1 IsNot Nothing Then
                    ' Lockyours is called with the derived values just before the erase and with
                    ' all zeros just after, so the erase runs between the two calls.
                    Lockyours(sVerEdit, SData, SCustom, Doc1)
                    ' The command string answers the ERASE selection prompt with "all", and the
                    ' second carriage return ends the selection.
                    Doc1.SendCommand("erase" & vbCr & "all" & vbCr & vbCr)
                    Lockyours(0, 0, 0, Doc1)
                End If
            End If
        End If
    End Sub

#Region "Prop"

    Public ReadOnly Property DXFType() As Short
        Get
            Return iDxfType
        End Get
    End Property

    Public ReadOnly Property IsWallDfxLoaded() As Boolean
        Get
            Return blWallDfxLoaded
        End Get
    End Property

    Public ReadOnly Property SelectedWall() As String
        Get
            Return cmbWallSelect.Text
        End Get
    End Property

    Public ReadOnly Property WallVertFrom() As Single
        Get
            Return sngLeft
        End Get
    End Property

    Public WriteOnly Property ViewMode_Renamed() As FormViewMode
        'UPGRADE_NOTE: Value se actualizó a Value_Renamed. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        'UPGRADE_NOTE: ViewMode se actualizó a ViewMode_Renamed. Haga clic aquí para obtener más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
        Set(ByVal Value_Renamed As FormViewMode)
            vmViewMode = Value_Renamed
        End Set
    End Property

    Public ReadOnly Property VerticalScale() As Single
        Get
            ' This is the ratio of vertical length to vertical height. Single division does not
            ' throw on a zero height: it gives Infinity, or NaN when both values are zero.
            VerticalScale = sngVertLength / sngVertHeight
        End Get
    End Property

    Public ReadOnly Property wallLength() As Single
        Get
            Return sngWallLength
        End Get
    End Property

    Public ReadOnly Property WallVertHeight() As Single
        Get
            Return sngVertHeight
        End Get
    End Property

    Public ReadOnly Property WallVertLength() As Single
        Get
            Return sngVertLength
        End Get
    End Property

    Public ReadOnly Property WallVertTo() As Single
        Get
            Return sngRight
        End Get
    End Property

    ''' <summary>
    ''' Fetches left and right edge data with GetRS3 and stops if either returned check value is
    ''' nonzero. Otherwise it feeds the road's left (-1) and right (1) edge stations and elevations
    ''' to LongDitchDat, then rebuilds the profile with BuildLong(True).
    ''' </summary>
    Sub RoadEdges5()

        Dim CdnEdgeLstart1() As Single
        Dim CdnEdgeRStart1() As Single
        Dim CdnEDgeLst1() As Single
        Dim CdnEdgeRst1() As Single
        Dim CHECKLSTART As Short
        Dim CchekLstart As Object
        Dim CHECKRSTART As Short
        Dim CE1, CE2 As Single()
        Dim aLang As GeneralParameters.Parameters

        GlobalParams.generalParam.readparameters(aLang)

        ' Any runtime error jumps to L0, which finishes the progress bar and restores the cursor
        ' without showing a message.
        On Error GoTo L0
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ew.ProgressBar.Value = 0
        ew.ProgressBar.Visible = True
        'UPGRADE_WARNING: No se actualizó el valor predeterminado de CHECKLstart. Haga clic aquí para más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        'UPGRADE_WARNING: No se actualizó el valor predeterminado de CchekLstart. Haga clic aquí para más información: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'

        GetRS3(CdnEdgeLstart1, CdnEDgeLst1, CdnEdgeRStart1, CdnEdgeRst1, CchekLstart, CHECKRSTART)


        ' A nonzero check from either side ends the method before LongDitchDat is called.
        If CHECKRSTART <> 0 Or CchekLstart <> 0 Then
            ew.ProgressBar.Value = 100
            ProgressBarFinish()
            MsgBox(convertstring("Can't get edges! ditches exists!", aLang.lang), MsgBoxStyle.OkOnly, AppVerName)
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If

        LongDitchDat(-1, 0, ROADS.Estationl, CE1, ROADS.Eelevl, ROADS.Enuml, CHECKLSTART, 1)
        ' CHECKRSTART is the same variable that GetRS3 filled. CHECKLSTART is a separate Short,
        ' distinct from the CchekLstart returned by GetRS3.
        LongDitchDat(1, 0, ROADS.Estationr, CE2, ROADS.Eelevr, ROADS.Enumr, CHECKRSTART, 1)
        BuildLong((True))
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        System.Windows.Forms.Cursor.Current = Cursors.Default
        Exit Sub

' Reached only through an error, because the normal path leaves with Exit Sub just above.
L0:
        ew.ProgressBar.Value = 100
        ProgressBarFinish()
        System.Windows.Forms.Cursor.Current = Cursors.Default


    End Sub

    ''' <summary>
    ''' Asks through RoadWich which grid to export, then asks for a file name. It writes one
    ''' 40-character line per grid row: column 1 from position 1, column 2 at positions 13-23, and,
    ''' for the design grid, an optional third value at 25-35.
    ''' </summary>
    Public Sub Saveas()
        Dim aLang As GeneralParameters.Parameters
        Dim i As Object
        Dim prstring As String
        Dim ntim1 As Object
        Dim SWTRL, SWTRL1, SL, SWTRR, SR As Object
        Dim NTIM5 As Object
        Dim k As Object

        On Error GoTo L0

        GlobalParams.generalParam.readparameters(aLang)

        Dim OBJ23 As New RoadWich
        OBJ23.WhichLong.BringToFront()
        OBJ23.ShowDialog()
        ' If W23 is -55 after the dialog, the method returns before asking for a file.
        If W23 = -55 Then
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Exit Sub
        End If

' Jump target used when the user declines to overwrite an existing file, so the save dialog is
' shown again.
try1:
        With SaveFileDialog1
            .FileName = ""
            .Title = convertstring("Save table as section", aLang.lang) & " " & convertstring("file", aLang.lang) & ""
            .Filter = "Roads Sections (*.Sel)|*.Sel|All files (*.*)|*.*"
            .FilterIndex = 1
            ' This immediately replaces the blank FileName set above with the last name used.
            .FileName = eworks.lastFileName
            .InitialDirectory = eworks.lastDirect

            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                eworks.lastFileName = .FileName
                ' The directory is the file name with GetDir's count plus one separator character
                ' removed from the end. It is stored before .sel may be appended, so lastFileName
                ' can lack the extension.
                eworks.lastDirect = Microsoft.VisualBasic.Left(eworks.lastFileName, Len(eworks.lastFileName) - GetDir(eworks.lastFileName) - 1)

                ' Appends .sel only under the first filter; under All files the name is kept. For
                ' example, "road" becomes "road.sel", while "road.SEL" is left unchanged.
                If Trim(UCase(Microsoft.VisualBasic.Right(.FileName, 3))) <> UCase("sel") And .FilterIndex = 1 Then
                    .FileName = .FileName & ".sel"
                End If
            Else
                System.Windows.Forms.Cursor.Current = Cursors.Default
                Exit Sub
            End If
        End With
        ' Dir returns an empty string when the path does not exist. OK goes on and overwrites the
        ' file; Cancel returns to try1.
        If FileSystem.Dir(SaveFileDialog1.FileName) <> "" Then
            ntim1 = MsgBox(convertstring("File name already exist!", aLang.lang), MsgBoxStyle.OkCancel, convertstring("Warning!", aLang.lang))
            If ntim1 = vbCancel Then GoTo try1
        End If

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' File number 3 is closed first in case it is still open. OpenMode.Output then truncates
        ' any existing file.
        FileClose(3)
        FileOpen(3, SaveFileDialog1.FileName, OpenMode.Output)
        ' Each line starts as 40 spaces, so fields that are never written stay blank and keep
        ' every line the same width.
        prstring = Space(40)
        Select Case W23

            Case 0
                With MODULE11.Longtdu.Topo
                    ' Topo rows run from 1 to Rows-2, so the header row 0 and the last row are not
                    ' written.
                    For i = 1 To .Rows - 2
                        .row = i
                        .col = 1
                        prstring = LSet(makestring(CSng(.Text), False), Len(prstring))
                        .col = 2
                        ' The Mid statement overwrites at most 11 characters starting at position
                        ' 13 and never changes the 40-character length, so longer text is cut off.
                        Mid(prstring, 13, 11) = makestring(CSng(.Text), False)
                        PrintLine(3, prstring)
                        prstring = Space(40)
                    Next
                End With

            Case 1
                With MODULE11.Longtdu.Design
                    For i = 1 To .Rows - 1
                        .row = i
                        .col = 1
                        prstring = LSet(makestring(CSng(.Text), False), Len(prstring))
                        .col = 2
                        Mid(prstring, 13, 11) = makeC(CSng(.Text))
                        .col = 4
                        ' Column 4 is used only when it is filled. Its header text in row 0
                        ' decides whether a value is computed or the cell text is copied as is.
                        If .Text <> "" Then
                            MODULE11.Longtdu.Design.col = 4
                            MODULE11.Longtdu.Design.row = 0

                            If Trim(UCase(MODULE11.Longtdu.Design.Text)) = UCase("r") Then

                                .col = 4
                                .row = i
                                ' The computed value needs a row before and a row after, so only
                                ' rows 2 to Rows-2 get one. Row 1 and the last row leave positions
                                ' 25-35 blank.
                                If .Rows > 1 And .row >= 2 And .row <= .Rows - 2 Then
                                    .row = i - 1
                                    .col = 2
                                    SWTRL1 = CSng(.Text)
                                    .col = 1
                                    SL = CSng(.Text)
                                    .row = i
                                    .col = 2
                                    SWTRL = CSng(.Text)
                                    .col = 1
                                    SR = CSng(.Text)


                                    ' NTIM5 is the change in column 2 divided by the change in
                                    ' column 1, from the previous row to this one. A zero column-1
                                    ' step leaves NTIM5 at its earlier value.
                                    If (SR - SL) <> 0 Then _
                                    NTIM5 = (SWTRL - SWTRL1) / (SR - SL)

                                    .row = i
                                    .col = 2
                                    SWTRL1 = CSng(.Text)
                                    .col = 1
                                    SL = CSng(.Text)
                                    .row = i + 1
                                    .col = 2
                                    SWTRL = CSng(.Text)
                                    .col = 1
                                    SR = CSng(.Text)


                                    ' k is the same ratio taken from this row to the next, and it
                                    ' also keeps its earlier value on a zero step.
                                    If (SR - SL) <> 0 Then _
                                    k = (SWTRL - SWTRL1) / (SR - SL)
                                    .row = i
                                    .col = 4
                                    SWTRR = CSng(.Text)
                                    ' Column 4 is multiplied by the change in ratio. For example,
                                    ' rows (100,10), (200,12), (300,10) with column 4 equal to 50
                                    ' give NTIM5 = 0.02 and k = -0.02, so the result is 50 * 0.04
                                    ' = 2.
                                    ntim1 = SWTRR * Math.Abs(k - NTIM5)

                                    Mid(prstring, 25, 11) = makestring(ntim1, False)
                                End If
                            Else
                                ' Only the row is restored; the column is still 4, so this row's
                                ' column-4 text is copied.
                                .row = i
                                Mid(prstring, 25, 11) = makestring((.Text), False)
                            End If
                        End If

                        PrintLine(3, prstring)
                        prstring = Space(40)
                    Next i
                End With


            ' Writes Design1 rows 1 to Rows-1, and empty cells are written as -5000 instead of a
            ' number.
            Case 3
                With MODULE11.Longtdu.Design1
                    For i = 1 To .Rows - 1
                        .row = i
                        .col = 1
                        If .Text = "" Then
                            prstring = LSet("-5000", Len(prstring))
                        Else
                            prstring = LSet(makestring(CSng(.Text), False), Len(prstring))
                        End If
                        .col = 2
                        If .Text = "" Then
                            Mid(prstring, 13, 11) = "-5000"
                        Else
                            Mid(prstring, 13, 11) = makeC(CSng(.Text))
                        End If
                        PrintLine(3, prstring)
                        prstring = Space(40)
                    Next
                End With

            ' Produces the same output as case 3, from the same Design1 grid.
            Case 2
                With MODULE11.Longtdu.Design1
                    For i = 1 To .Rows - 1
                        .row = i
                        .col = 1
                        If .Text = "" Then
                            prstring = LSet("-5000", Len(prstring))
                        Else
                            prstring = LSet(makestring(CSng(.Text), False), Len(prstring))
                        End If
                        .col = 2
                        If .Text = "" Then
                            Mid(prstring, 13, 11) = "-5000"
                        Else
                            Mid(prstring, 13, 11) = makeC(CSng(.Text))
                        End If
                        PrintLine(3, prstring)
                        prstring = Space(40)
                    Next
                End With
        End Select
        FileClose(3)
' L0 is reached after a normal close and on error. Error 13 (type mismatch) continues at the next
' statement. Any other error closes file 3 and shows the error message.
L0:
        If Err.Number = 13 Then Resume Next
        If Err.Number <> 0 Then
            FileClose(3)
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, AppVerName)
        End If
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub
#End Region 'Prop
End Class
