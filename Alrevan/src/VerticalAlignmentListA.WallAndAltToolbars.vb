' Handles clicks on the form's wall toolbar and its alternatives toolbar, choosing an action by
' the clicked item's name. Wall actions work through shared state: names and wall data go into
' SpecialValue, Globalvalue and RwallDAT, the open drawing Doc1 is closed before dialogs open, and
' convertCivil.Sender1 is tagged before a dialog is shown. Alternatives actions each forward to
' one routine. Option Compare Text makes every string comparison here case-insensitive, including
' the item-name matches.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class VerticalAlignmentListA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parameters are read before the error trap is set, so a failure in readparameters does not
    ''' reach l1.
    ''' </summary>
    Private Sub toolbarWallVert_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles toolbarWallVert.ItemClicked
        Dim j As Object
        Dim i As Object
        Dim WallName, WAlignmentName, SAlignmentName, WallType_Renamed As String
        Dim parameters As GeneralParameters.Parameters

        Dim tmpDevelop As RoadLayout.Develop
        Dim ip, value, Sidemax As Short
        Dim SideStr() As String
        Dim Xdist() As Single
        Dim attach() As Short
        Dim res As Object
        GlobalParams.generalParam.readparameters(parameters)

        ' Any error jumps to l1, which reports it and leaves the handler, so later steps do not
        ' run after a failed call.
        On Error GoTo l1

        Select Case e.ClickedItem.Name
            Case "Update1"

                WallName = cmbWallSelect.Text
                ' The wall's section and wall alignment names obtained here are then copied into
                ' the shared SpecialValue and Globalvalue.
                Call GetWallGlobal(WallName, SAlignmentName, WAlignmentName, WallType_Renamed, ip, value)
                SpecialValue = WAlignmentName
                Globalvalue = SAlignmentName
                ' With an empty section alignment name, SectArray and GetWaAttach are skipped and
                ' Sidemax stays 0, so attach gets a single element at index 0.
                If SAlignmentName <> "" Then
                    Call SectArray(Globalvalue, SideStr, Xdist, Sidemax, 0)
                    Call GetWaAttach(RwallDAT, Sidemax, Globalvalue)
                End If

                ReDim attach(Sidemax)
                value = 0
                Call MergeRoadWalls(WallName, SAlignmentName, Xdist, attach, Sidemax, value)  'last zero is if 1 position just on location

                ' The merge still runs when there is no section alignment, but the handler leaves
                ' here before any prompt.
                If Globalvalue = "" Then Exit Sub
                res = MsgBox((convertstring("About to update Land Development in cross sections", parameters.lang)), MsgBoxStyle.OkCancel, AppVerName)
                ' A result of 1 is OK; Cancel skips the land development write but still reaches
                ' the FormatWall check below.
                If res = 1 Then
                    ' The loop starts at 1, so element 0 of RwallDAT is never written; each
                    ' station takes its right value from wa(7) and its left value from wa(-7).
                    For i = 1 To UBound(RwallDAT)
                        tmpDevelop.RdelopH1 = RwallDAT(i).wa(7)
                        tmpDevelop.LdelopH1 = RwallDAT(i).wa(-7)
                        Call PutLand(Globalvalue, RwallDAT(i).Station, tmpDevelop) 'add Land Develop
                    Next
                End If

                If parameters.FormatWall = 0 Then UpdateCrossSectionFromWall = True

            Case "PickStation"
                If AcadVersion = True Then
                    Call EraseFromDrawing(True, False, False)
                    ' The open drawing document is closed and released before the layout dialog is
                    ' shown.
                    If Not IsNothing(Doc1) And Not IsDBNull(Doc1) And Doc1 IsNot Nothing Then
                        Doc1.Close()
                        Doc1 = Nothing
                    End If

                    convertCivil.Sender1 = "wallver"

                    Call RestoreACADWindow(0)
                    Dim r As New RoadLayout_frm

                    Call RestoreACADWindow(10)
                    r.ShowDialog()
                End If
            Case "Init"
                If AcadVersion = True Then Call EraseFromDrawing(True, False, False)
                Dim dlg As New Wallinit
                ' A FormatWall value other than 0 or 1 leaves the dialog's view mode unset.
                Select Case parameters.FormatWall
                    Case 0
                        dlg.ViewMode_Renamed = FormViewMode.vmInitWallFormat1
                    Case 1
                        dlg.ViewMode_Renamed = FormViewMode.vmInitWallFormat2
                End Select
                dlg.ShowDialog()


            Case "Options"
                Menu_Options_Selected = 802
                frmOptions = New Options
                frmOptions.ShowDialog()
            Case "GetHeight"
                ' Unlike PickStation, the erase here runs whether or not AcadVersion is set.
                Call EraseFromDrawing(True, False, False)
                If AcadVersion = True Then
                    If Not IsNothing(Doc1) And Not IsDBNull(Doc1) And Doc1 IsNot Nothing Then
                        Doc1.Close()
                        Doc1 = Nothing
                    End If
                End If

                convertCivil.Sender1 = "wallheight"

                Dim r As New RoadWich
                r.cmbWallScan.BringToFront()
                ' Index 3 selects the fourth scan entry before the dialog opens.
                r.cmbWallScan.SelectedIndex = 3
                r.ShowDialog()
                ' After the dialog closes, any W19 other than -55 docks RoadUtil inside ew through
                ' SetParent and shows it.
                If W19 <> -55 Then 'COME FROM BUILD ALL
                    Call SetParent((My.Forms.RoadUtil.Handle.ToInt32), My.Forms.ew.Handle.ToInt32)
                    My.Forms.RoadUtil.Show()
                Else
                    Call ShowWall()
                End If

        End Select
        Exit Sub
' Every error in the handler lands here and is shown with its description before the handler
' exits.
l1:
        j = 0
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppVerName)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Each alternatives button name maps to one routine; an unmatched name does nothing.
    ''' </summary>
    Private Sub ToolAlt_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolAlt.ItemClicked
        Select Case e.ClickedItem.Name
            Case "newbutton" : Call NewAlternative()
            Case "Autobutton" : Call AutoAlternative()
            Case "copybutton" : Call CopyCenter()
            Case "pastebutton" : Call PasteCenter()
            Case "erasebutton" : Call EraseAlternative()
            Case "deleteall" : Call DeleteAlternatives()
            Case "setcenterline" : Call SetAsCenter()
        End Select
    End Sub


End Class
