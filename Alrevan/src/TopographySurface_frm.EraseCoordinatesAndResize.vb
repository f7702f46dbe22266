' Removes selected coordinate rows from the surface form, tidies up when the form closes and lays
' out its controls on resize. EraseCoordinates rebuilds the current point list from the rows left
' unselected and stores it back as the topography or design list. It then refills the ListView
' with a trailing blank row, driving the progress bar across both passes. ListView rows must be in
' the same order as currentPointsList, since selection is read by the same index.
Imports Alrevan.SMACommands
Imports GlobalEnums
Imports ExtensionsUI
Partial Public Class TopographySurface_frm
    Inherits System.Windows.Forms.Form

    Public Sub EraseCoordinates()

        On Error GoTo err_

        percent = 0.0
        ew.ProgressBar.Value = percent
        ew.ProgressBar.Visible = True

        Dim adv As Object
        Dim NewitemsList As New List(Of ListViewItem)
        Dim localItem As ListViewItem
        Dim localCoordeal(5) As String
        Dim i As Object

        ' In the first pass each kept row adds 90 divided by the row count, so this pass reaches
        ' at most 90.
        adv = 90 / currentCoorList.Items.Count
        ''elimino dal list view gli item selezionati
        Dim newCoorlist As New List(Of TDpoints)
        For i = 0 To currentPointsList.Count - 1
            If currentCoorList.Items.Item(i).Selected = False Then ''se non selezionato lo aggiungo
                percent = percent + adv
                ew.ProgressBar.Value = percent
                newCoorlist.Add(currentPointsList(CInt(i)))
            End If
        Next i

        ' The remaining progress is spread over the kept rows, since percent / adv is their count.
        ' With 10 rows and 4 kept, adv is 9 and percent 36, then (100 - 36) / 4 = 16 per row,
        ' ending at 100.
        adv = (100.0 - percent) / (percent / adv)
        ''cancello tutto e se lo faccio anche per i design per ora funziona
        currentCoorList.Items.Clear()
        currentPointsList = newCoorlist
        If currentSurface = SurfacesType.Topography Then
            ' The surface's list now refers to the same list object, so later changes to
            ' currentPointsList apply to it too.
            Tpontslist = currentPointsList
        ElseIf currentSurface = SurfacesType.Design Then
            Dpontslist = currentPointsList
        End If

        ''riscrivo
        For i = 0 To currentPointsList.Count - 1
            percent = percent + adv
            ew.ProgressBar.Value = percent
            FromTDPlisttoCoorlist(currentPointsList(CInt(i)), localItem)
            NewitemsList.Add(localItem)
        Next i

        currentCoorList.Items.AddRange(NewitemsList.ToArray)
        currentCoorList.Items.Add("")
        currentCoorList.FocusedItem = currentCoorList.Items(currentCoorList.Items.Count - 1)
        surfaceFrm.SetCountRowsRange()
        ProgressBarFinish()

        Exit Sub
err_:
        ' On any error the routine stops here after closing file number 2, leaving the progress
        ' bar and list as they were when it failed.
        FileClose(2)

    End Sub

    Private Sub TopographySurface_frm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        SurfaceFormUnload()
        Logger.LogInfo("TopographySurface_frm_FormClosed")
    End Sub

    Private Sub TopographySurface_frm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            ' Nothing is moved before the form exists. Both coordinate lists get the same bounds
            ' below Coordeal, and FrameBox sits 10 pixels to the right of the current list,
            ' starting 8 pixels above the toolbar's bottom edge. Layout errors are ignored.
            If sender.created = True Then
                Dim posY1 As Integer = ToolbarTopo.Height
                Dim posY2 As Integer = posY1 + Coordeal.Height
                Dim tmpy As Integer = posY1 - 8

                Coordeal.SetBounds(1, posY1, Me.ClientRectangle.Width - FrameBox.Width - 22, Coordeal.Height)
                CoorListTopo.SetBounds(0, posY2, Me.ClientRectangle.Width - FrameBox.Width - 20, Me.ClientRectangle.Height - captionPanelHeight - posY2)
                CoorListDesign.SetBounds(0, posY2, Me.ClientRectangle.Width - FrameBox.Width - 20, Me.ClientRectangle.Height - captionPanelHeight - posY2)
                FrameBox.SetBounds(currentCoorList.Width + 10, tmpy, FrameBox.Width, Me.ClientRectangle.Height - captionPanelHeight - tmpy)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Column indexes of a coordinate row, following the subitem order MakeCoorlistLine reads,
    ''' where 1 to 4 are X, Y, Z and code.
    ''' </summary>
    Private Enum CooldealType As Integer
        Name = 0
        X = 1
        Y = 2
        Z = 3
        Code = 4
        Angle = 5
    End Enum

End Class
