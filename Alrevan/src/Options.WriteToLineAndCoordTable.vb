' Copies the line type, layer, width, closed and break settings from the topography or design
' option pages into a breakline record, closing a closed line by appending a copy of its first
' vertex. It also appends the named dx/dy rows of the coordinate system grid to the caller's
' arrays and keeps the road option groups on their pages set to the same choice.
Partial Class Options
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works on the caller's record in place. An error jumps to eh and leaves at once, so fields
    ''' written before the error stay written.
    ''' </summary>
    Private Function writetoline(ByRef myline As breakline_type) As Boolean
        On Error GoTo eh

        myline.Linetype = pageOptionsTopo.Linetype.SelectedIndex
        myline.Linelayer = pageOptionsTopo.Linelayer.SelectedIndex
        myline.Linewidth = pageOptionsTopo.Linewidth.SelectedIndex
        myline.closed = pageOptionsTopo.closed_Renamed.CheckState
        myline.BreakLine = pageOptionsTopo.Break.CheckState
        ' Closed holds a CheckState, so 1 means Checked. Lines with two or fewer vertices are
        ' never closed here, and neither is a line whose last vertex already equals its first in x
        ' and y.
        If myline.numberofcoor > 2 And myline.closed = 1 Then
            If myline.Coorx(1) <> myline.Coorx(myline.numberofcoor) Or myline.Coory(1) <> myline.Coory(myline.numberofcoor) Then
                writetoline = True
                ' Example: with 4 vertices, first (0,0) and last (5,5), the count becomes 5 and
                ' vertex 5 is set to (0,0). The True result tells the caller a vertex was added.
                myline.numberofcoor = myline.numberofcoor + 1
                ReDim Preserve myline.Coorx(myline.numberofcoor)
                ReDim Preserve myline.Coory(myline.numberofcoor)
                ReDim Preserve myline.CoorH(myline.numberofcoor)
                ' Coorrad grows with the other arrays so every array shares the new count, but its
                ' new slot is left unset.
                ReDim Preserve myline.Coorrad(myline.numberofcoor)
                ReDim Preserve myline.CoorName(myline.numberofcoor)
                myline.Coorx(myline.numberofcoor) = myline.Coorx(1)
                myline.Coory(myline.numberofcoor) = myline.Coory(1)
                myline.CoorH(myline.numberofcoor) = myline.CoorH(1)
                myline.CoorName(myline.numberofcoor) = myline.CoorName(1)
            End If
        End If

        Exit Function
eh:
    End Function

    ''' <summary>
    ''' Same steps as writetoline, but it reads the design page's controls.
    ''' </summary>
    Private Function writetolineDesign(ByRef myline As breakline_type) As Boolean
        On Error GoTo eh

        myline.Linetype = pageOptionsDesign.DLinetype.SelectedIndex
        myline.Linelayer = pageOptionsDesign.DLinelayer.SelectedIndex
        myline.Linewidth = pageOptionsDesign.DLinewidth.SelectedIndex
        myline.closed = pageOptionsDesign.Dclosed.CheckState
        myline.BreakLine = pageOptionsDesign.DBreak.CheckState
        If myline.numberofcoor > 2 And myline.closed = 1 Then
            If myline.Coorx(1) <> myline.Coorx(myline.numberofcoor) Or myline.Coory(1) <> myline.Coory(myline.numberofcoor) Then
                writetolineDesign = True
                myline.numberofcoor = myline.numberofcoor + 1
                ReDim Preserve myline.Coorx(myline.numberofcoor)
                ReDim Preserve myline.Coory(myline.numberofcoor)
                ReDim Preserve myline.CoorH(myline.numberofcoor)
                ReDim Preserve myline.Coorrad(myline.numberofcoor)
                ReDim Preserve myline.CoorName(myline.numberofcoor)
                myline.Coorx(myline.numberofcoor) = myline.Coorx(1)
                myline.Coory(myline.numberofcoor) = myline.Coory(1)
                myline.CoorH(myline.numberofcoor) = myline.CoorH(1)
                myline.CoorName(myline.numberofcoor) = myline.CoorName(1)
            End If
        End If

        Exit Function
eh:
    End Function

    ''' <summary>
    ''' Entries go after the caller's existing num entries, in arrays indexed from 1. For example,
    ''' num 2 and a grid of 5 rows reads rows 1 to 3, giving up to 5 entries.
    ''' </summary>
    Sub ReadFromCoordSystemTable(ByRef Names() As String, ByRef dx() As Double, ByRef dy() As Double, ByRef num As Short)
        On Error GoTo eh

        Dim i As Short
        Dim Grd As SDFGrid.SDFlexGrid
        Dim first As Short = num

        Grd = pageOptionsTopo.CoorSyslist
        If Grd.Rows > 2 Then
            ' Row 0 and the last grid row are never read, and rows with an empty first cell are
            ' skipped.
            For i = 1 To Grd.Rows - 2
                If Grd.TextMatrix(i, 0) <> "" Then
                    num = num + 1
                    ReDim Preserve Names(num)
                    ReDim Preserve dx(num)
                    ReDim Preserve dy(num)
                    Names(num) = Grd.TextMatrix(i, 0)
                    ' Empty cells leave that slot at its default. Text that cannot be converted to
                    ' Double raises an error that goes to eh.
                    If Grd.TextMatrix(i, 1) <> "" Then dx(num) = Grd.TextMatrix(i, 1)
                    If Grd.TextMatrix(i, 2) <> "" Then dy(num) = Grd.TextMatrix(i, 2)
                End If
            Next i
        End If
        Grd = Nothing
        Exit Sub
eh:
        ' The caller's count is put back, so a table read only in part is not applied.
        num = first
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub

    ''' <summary>
    ''' Choosing option 2 or 3 in one group checks the option with the same number in the other two
    ''' groups, across both road pages.
    ''' </summary>
    Sub opt2Horiz_CheckedChanged()
        pageOptionsRoads.opt2Ver.Checked = True
        pageOptionsRoads.opt2CS.Checked = True
    End Sub
    Sub opt3Horiz_CheckedChanged()
        pageOptionsRoads.opt3Ver.Checked = True
        pageOptionsRoads.opt3CS.Checked = True
    End Sub
    Sub opt2CS_CheckedChanged()
        pageOptionsRoads.opt2Ver.Checked = True
        pageOptionsRoadsHorizontal.opt2Horiz.Checked = True
    End Sub
    Sub opt3CS_CheckedChanged()
        pageOptionsRoads.opt3Ver.Checked = True
        pageOptionsRoadsHorizontal.opt3Horiz.Checked = True
    End Sub
    Sub opt2Ver_CheckedChanged()
        pageOptionsRoads.opt2CS.Checked = True
        pageOptionsRoadsHorizontal.opt2Horiz.Checked = True
    End Sub
    Sub opt3Ver_CheckedChanged()
        pageOptionsRoads.opt3CS.Checked = True
        pageOptionsRoadsHorizontal.opt3Horiz.Checked = True
    End Sub

End Class
