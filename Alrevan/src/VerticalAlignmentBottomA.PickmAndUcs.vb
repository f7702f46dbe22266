' Form logic for a vertical alignment window that works with the active AutoCAD drawing.
' IsDataPresent checks whether the grids hold any rows past their first two, choosing which grids
' to check from the wall format parameter. Pickm keeps taking points picked in the drawing until
' Esc is pressed. For each point it shows a station, an elevation and the ground and design slopes
' at that station. Ucs5 asks for a slope and sets up a user coordinate system tilted by it. Both
' drawing methods rely on On Error Resume Next, so Esc or bad input sets Err instead of throwing.
Option Explicit On
Partial Friend Class VerticalAlignmentBottomA
	Inherits System.Windows.Forms.Form

    Public WithEvents Panel2 As System.Windows.Forms.Panel
    Public WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents Get21 As System.Windows.Forms.ToolStripButton
    Public WithEvents TopoClear1 As System.Windows.Forms.ToolStripButton
    Public WithEvents toolbarTopo As ExtensionsUI.ToolStripEx
    Public WithEvents EraseWallData As System.Windows.Forms.ToolStripButton
    Public WithEvents EraseWallDataRow As System.Windows.Forms.ToolStripButton
    Public WithEvents toolbarWallData As ExtensionsUI.ToolStripEx

	''' <summary>
	''' Returns False for any FormatWall value other than 0 or 1, because neither case assigns the
	''' result.
	''' </summary>
	Public Function IsDataPresent() As Boolean
		Dim GeneralParameters As Alrevan.GeneralParameters.Parameters
		GlobalParams.generalParam.readparameters(GeneralParameters)
		Select Case GeneralParameters.FormatWall
			Case 0
				' Each grid counts as filled only when it has more than two rows, so two rows
				' alone still read as empty.
				IsDataPresent = IIf(sdflexWallData.Rows > 2 Or sdflexExist.Rows > 2, True, False)
			Case 1
				IsDataPresent = IIf(sdflexWallData.Rows > 2 Or sdflexElevations.Rows > 2, True, False)
		End Select
    End Function
    Public Property ViewMode() As FormViewMode
        Get
            Return vmViewMode
        End Get
        Set(ByVal value As FormViewMode)
            vmViewMode = value
        End Set
    End Property
    ''' <summary>
    ''' Each pass recomputes Scale_fact and rereads the left-side design data and the topo grid
    ''' before asking for a point.
    ''' </summary>
    Public Sub Pickm()
        On Error Resume Next
        Dim X As Object, keyword As Object
        Dim Sta As Single, Ele As Single
        Dim Topox(), Topoy() As Single
        Dim Nodel As Short
        Dim Ele1(), Ele2() As Single
        Dim Endpt() As Single
        Dim convert() As String
        Dim DesignX(), DesignY() As Single
        Dim rGmin As Object
        Dim GeneralParameters As Alrevan.GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(GeneralParameters)
        Dim Nodec As Short
        Dim Skip As Boolean
        Dim mScale, mScaleDes As Single
        Dim StopoText, SdesignText As String
        ROADS.GetSca(mScale, mScaleDes)
        ' Scale_fact is the ratio of the two drawing scales, and both the elevation and the slope
        ' input are scaled by it.
        Scale_fact = mScale / mScaleDes
        While Not Skip
            RestoreACADWindow(0)
            ROADS.getdesigndata(Ele1, Ele2, Endpt, Nodel, ESideType.ES_LEFT, DesignX, convert, Nodec, DesignY)
            ' nele is reset on every pass, so Topox and Topoy are rebuilt from the grid each time,
            ' using indexes 1 to nele and leaving index 0 unused.
            nele = 0
            Longtdu.Topo.row = 1
            For keyword = 1 To Longtdu.Topo.Rows
                Longtdu.Topo.col = 1
                ' A row is skipped when its column 1 is blank, so gaps in the grid do not leave
                ' holes in the point arrays.
                If Longtdu.Topo.Text <> "" Then
                    nele = nele + 1
                    ReDim Preserve Topox(nele)
                    Topox(nele) = CSng(Longtdu.Topo.Text)
                    Longtdu.Topo.col = 2
                    ReDim Preserve Topoy(nele)
                    Topoy(nele) = CSng(Longtdu.Topo.Text)
                End If
                Longtdu.Topo.row = Longtdu.Topo.row + 1
            Next keyword
            Longtdu.Topo.Redraw = True
            ROADS.Doc1.Utility.InitializeUserInput(128, "")
            Err.Clear()
            X = ROADS.Doc1.Utility.GetPoint(, "Pick Point/(Esc)nd:")
            ' Pressing Esc during GetPoint raises an error, which is kept in Err by On Error
            ' Resume Next and ends the loop.
            If Err.Number Then
                Skip = True
            Else
                Sta = 0 : Ele = 0
                Sta = makestring(X(0), False)
                rGmin = Gmin * Scale_fact
                ' Moves the picked Y value from drawing units back to a true elevation, for
                ' example Gmin 100, Scale_fact 10 and Y 50 give (50 + 1000) / 10 = 105.
                Ele = (X(1) + rGmin) / Scale_fact
                ' A result of exactly -5000 leaves the box blank instead of showing the number.
                If Sta <> -5000 Then
                    StBox.Text = makestring(Sta, False)
                Else
                    StBox.Text = ""
                End If
                If Ele <> -5000 Then
                    EleBox.Text = makestring(Ele, False)
                Else
                    EleBox.Text = ""
                End If
                StBox.Refresh()
                EleBox.Refresh()
                StopoText = ""
                SdesignText = ""
                ' Both slopes are measured at the raw X of the picked point, not at the rounded
                ' station shown in StBox.
                SdesignText = DesignSlope(Ele1, Ele2, Endpt, Nodel, X(0))
                StopoText = GroudSlope(Topox, Topoy, nele, X(0))
                If StopoText <> "" Then Stopo.Text = StopoText Else Stopo.Text = ""
                If SdesignText <> "" Then Sdesign.Text = SdesignText Else Sdesign.Text = ""
                Stopo.Refresh()
                Sdesign.Refresh()
            End If
        End While
        Design.Redraw = True
    End Sub
    Public Sub Ucs5()
        On Error Resume Next
        Dim i As Object
        Dim GeneralParameters As Alrevan.GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(GeneralParameters)
        Dim Inputx As String
        Dim Skip As Boolean
        Dim mScale, mScaleDes As Single
        ROADS.GetSca(mScale, mScaleDes)
        Scale_fact = mScale / mScaleDes
        i = Design.row
        Longtdu.Topo.Redraw = True
        ' In the branch where AcadVersion is False, the UCS is first reset to World, so the new
        ' UCS is built from World axes and not from any UCS left active.
        If AcadVersion = True Then
            ROADS.Doc1.Utility.InitializeUserInput(128, "")
            Inputx = ROADS.Doc1.Utility.getstring(1, vbCrLf & "Enter Slope /(Esc)nd:")
            ' The UCS command is given NEW and option 3, taking the default origin and then an
            ' X-axis point of 100 along and slope times Scale_fact up, so that a slope of 2 with
            ' Scale_fact 10 gives the point 100,20,0.
            acadapp.ActiveDocument.SendCommand("UCS" & vbCr & "NEW" & vbCr & "3" & vbCr & vbCr & "100," & CSng(Inputx) * Scale_fact & ",0" & vbCr & vbCr)
        Else
            acadapp.ActiveDocument.SendCommand("UCS" & vbCr & "w" & vbCr & vbCr & vbCr)
            ROADS.Doc1.Utility.InitializeUserInput(128, "")
            Inputx = ROADS.Doc1.Utility.getstring(1, vbCrLf & "Enter Slope /(Esc)nd:")

            acadapp.ActiveDocument.SendCommand("UCS" & vbCr & "NEW" & vbCr & "3" & vbCr & vbCr & "100," & CSng(Inputx) * Scale_fact & ",0" & vbCr & vbCr)
        End If


        ' Esc at the prompt, or text that CSng cannot convert, leaves an error here, and that
        ' clears the ArcMode check box.
        If Err.Number <> 0 Then

            ArcMode.CheckState = System.Windows.Forms.CheckState.Unchecked
            Skip = True
        Else
        End If
        Exit Sub
EndIt:
        If Err.Number = 13 Then
            Resume Next
        End If
        i = 0
    End Sub

End Class
