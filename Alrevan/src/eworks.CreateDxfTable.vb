' Builds an earthworks summary table as DXF LINE entities and text on the planes layer, appended
' to that layer's file. create_dxftable picks a scale and sets the column unit d and row height
' d1. It draws borders, headers and the checked columns, then one row per selected plane with cut,
' fill, area and perimeter figures. It ends with an optional Total row and closes the DXF section.
' The line helpers place coordinates from the globals tabX, tabY, tabw and tabh: column numbers
' are multiples of d from the left, and row numbers are multiples of d1 down from the top.
Imports System.Math
Imports SDFGrid.SDFGrid
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.PowerPacks
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.Win32

Partial Module eworks
  Sub create_dxftable()
    Dim p3, cont As Object
    Dim i, count As Object
    Dim vline, hline, nhvh As Short
    Dim gh() As Double = New Double(5) {}
    Dim l1() As Double = New Double(4) {}
    Dim hh() As Double = New Double(300) {}
    '
    Dim par As GeneralParameters.Parameters
    ' Any runtime error jumps to err1, which closes every open file and restores the default
    ' cursor.
    On Error GoTo err1
    generalParam.readparameters(par)
    '
    Dim Free As Object
    Dim vol As Double, v1 As Object
    Dim titlel(5), title2(5) As String
    '
    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
    '
    Dim i1() As Single
    Dim nh(,) As Short
    Dim msg, sl, l As String
    Dim dy, dx, ncols, nrows, j, k, m, n, nw, lines As Short
    Dim r1 As Double
    Dim pl As Short
    Dim ny_planes() As dplanes_type
    '
    If Ewplanes.Text = "Topo. planes earthworks" Then
      lines = 3
    Else
      lines = 4
    End If
    '
    sl = Trim(Str(LayersName("PlanesEW")))
    l = "LAYER" & sl
    pl = LayersName("PlanesEW")
    rx = lx + Nx * di
    ry = ly + ny * dj

    ' Grid node count, e.g. Nx = 10 and ny = 5 give 11 * 6 = 66 nodes.
    nn = (Nx + 1) * (ny + 1)
    '
    Dxftable(pl)
    FileClose(1)
    ' Entities are appended to the layer file, which is completed further down with ENDSEC and
    ' EOF.
    FileOpen(1, project + ".l" + sl, OpenMode.Append)
    FileClose(6)
    FileOpen(6, project + ".g", OpenMode.Random, , , 8)
    '
    If Ewplanes.Scales.SelectedIndex < 1 Then
      p3 = scale_check(EXTENTS_MAX.right_Renamed - EXTENTS_MAX.left_Renamed, EXTENTS_MAX.Top - EXTENTS_MAX.bottom)
    Else
      p3 = scale_c(Ewplanes.Scales.SelectedIndex)
    End If
    ' The column unit is 0.4% of the scale and the row height is 1.5 times that, e.g. p3 = 500
    ' gives d = 2 and d1 = 3.
    d = p3 * 0.004
    d1 = d * 1.5
    ' A zero height offset also clears the text box.
    vol = PortVal(Ewplanes.dH.Text)
    If vol = 0 Then Ewplanes.dH.Text = ""

    '************** column 4 and 5
    titlel(0) = convertstring("Cut", par.lang)
    title2(0) = convertstring("Volume", par.lang)
    titlel(1) = convertstring("Fill", par.lang)
    title2(1) = convertstring("Volume", par.lang)

    titlel(2) = convertstring("Cut", par.lang)
    title2(2) = convertstring("Area", par.lang) & " ~"
    titlel(3) = convertstring("Fill", par.lang)
    title2(3) = convertstring("Area", par.lang) & " ~"

    title2(4) = convertstring("Area", par.lang)
    title2(5) = convertstring("Perimeter", par.lang)

    '

    emakebordersVlines()
    msg = "No."

    emaketext(msg, 5, 2)

    emakeVline(6)
    ' 
    msg = convertstring("Name", par.lang)
    '
    emaketext(msg, 5, 7)

    emakeVline(23)
    '
    hline = 13
    For j = 0 To 4 + 1
      If Ewplanes.table(j).CheckState = CheckState.Checked Then
        hline = hline + 11
        emaketext(titlel(j), 4, hline)
        emaketext(title2(j), 5, hline)
        emakeVline(hline + 10)
      End If
    Next
    '
    '
    emakeHline(1)
    msg = Ewplanes.Captionbox.Text
    emaketext(msg, 2, 2)
    '
    emakeHline(3)
    emakeHline(6)
    ' The last list item is the Total entry, so only Count - 1 planes are copied.
    ReDim ny_planes(Ewplanes.planeslist.Items.Count - 2)
    For i = 0 To Ewplanes.planeslist.Items.Count - 2
      ny_planes(i).Initialize()
    Next
    '
    Select Case ew.sender.CheckState
      '
      Case CheckState.Unchecked
        '
        For i = 0 To Ewplanes.planeslist.Items.Count - 2
          With ny_planes(i)
            .numberofcoor = Planes(i).numberofcoor
            .Name = Planes(i).Name
            ' Coordinates are copied from index 0 through numberofcoor inclusive.
            For j = 0 To .numberofcoor
              .CoorName(j) = Planes(i).CoorName(j)
              .Coorx(j) = Planes(i).Coorx(j)
              .Coory(j) = Planes(i).Coory(j)
              .CoorH(j) = Planes(i).CoorH(j)
            Next j
            .Planetype = 0
          End With
        Next i
        '
      Case CheckState.Checked
        For i = 0 To Ewplanes.planeslist.Items.Count - 2
          With ny_planes(i)
            .numberofcoor = deplanes(i).numberofcoor
            .Name = deplanes(i).Name
            For j = 0 To .numberofcoor
              .CoorName(j) = deplanes(i).CoorName(j)
              .Coorx(j) = deplanes(i).Coorx(j)
              .Coory(j) = deplanes(i).Coory(j)
              .CoorH(j) = deplanes(i).CoorH(j)
            Next j
            .Planetype = deplanes(i).Planetype
          End With
        Next i
        '
    End Select
    For i = 0 To Ewplanes.planeslist.Items.Count - 2
      If Ewplanes.planeslist.GetSelected(i) Or totalonly Then
        With ny_planes(i)
          For j = 0 To 5
            gh(j) = 0
          Next
          '
          Select Case .Planetype
            '
            Case 0
              '
              ReDim i1(.numberofcoor)
              '
              Call rangeR(.Coorx, .Coory, i1, .numberofcoor, nh, nrows, ncols, dx, dy)
              ' Type 0 planes get cut/fill volumes and areas from a raster built by rangeR; type 1
              ' planes get them from mdplanes.lsupdatemap.
              Call cutfill(nh, nrows, ncols, dx, dy, gh(0), gh(1), gh(2), gh(3), vol, 0)
              '
              '
            Case 1
              '
              count = mdplanes.lsupdatemap(.numberofcoor, .CoorName, .Coorx, .Coory, .CoorH, 3, gh(0), gh(1), gh(2), gh(3), vol, 0)
              '
          End Select
          '
          k = i
          Call compute_gen(.numberofcoor, .Coorx, .Coory, .CoorH, gh(4), gh(5), hh, cont, Free, v1, k, lines)
          ' Cut and fill areas are capped at the plane's own area gh(4).
          If gh(2) > gh(4) Then gh(2) = gh(4)
          If gh(3) > gh(4) Then gh(3) = gh(4)
          '
          For j = 0 To 4
            l1(j) = l1(j) + gh(j)
          Next
          ' 
          If Ewplanes.planeslist.GetSelected(i) Then
            n = n + 1
            msg = Trim(Str(n))
            emaketext(msg, 6 + n, 2)
            emaketext(.Name, 6 + n, 7)
            '
            hline = 13
            For j = 0 To 4 + 1
              If Ewplanes.table(j).CheckState = CheckState.Checked Then
                hline = hline + 11
                msg = makestring(gh(j), False)
                emaketext(msg, 6 + n, hline)
              End If
            Next

          End If
        End With
      End If
    Next
    '
    emakeHline(7 + n)
    '
    If Ewplanes.planeslist.GetSelected(Ewplanes.planeslist.Items.Count - 1) Then
      '
      msg = "Total"
      emaketext(msg, 8 + n, 7)
      '
      hline = 13
      For j = 0 To 5 - 1
        If Ewplanes.table(j).CheckState = CheckState.Checked Then
          hline = hline + 11
          msg = makestring(l1(j), False)
          emaketext(msg, 8 + n, hline)
        End If
      Next j
      '
      emakeHline(9 + n)

    End If

    '
    PrintLine(1, "0") ' close the entity section of the dxf guide file*****
    PrintLine(1, "ENDSEC")  'see autocad dxf documentation
    '
    PrintLine(1, "0")
    PrintLine(1, "EOF")

    ' Closing all files also closes random file 6.
    FileClose()
    '
    For j = 0 To 4 + 1
      Ewplanes.table(j).Enabled = True
    Next j
    Ewplanes.Scales.Enabled = True
    Ewplanes.planeslist.Enabled = True
    '
    isLayerOn(LayersName("PlanesEW")) = 1 ' not deleted
    cil(LayersName("PlanesEW")) = True
    ACADrefresh("")
    '
    Exit Sub
err1:
    FileClose()
    System.Windows.Forms.Cursor.Current = Cursors.Default
  End Sub
  ''' <summary>
  ''' Draws the left and right outer borders, inset by half a column unit, from half a row above the
  ''' bottom to half a row below the top.
  ''' </summary>
  Sub emakebordersVlines()

    ' DXF group codes: 0 is the entity type, 8 the layer, 10/20 the start X/Y and 11/21 the end
    ' X/Y.
    PrintLine(1, "0")
    PrintLine(1, "LINE")
    PrintLine(1, "8")
    PrintLine(1, "LAYER" & Trim(Str(LayersName("PlanesEW"))))
    PrintLine(1, "10") 'line insert point of column
    PrintLine(1, tabX + d / 2)
    PrintLine(1, "20")
    Dim Y As Object = tabY + d1 / 2
    PrintLine(1, Y)
    PrintLine(1, "11")
    PrintLine(1, tabX + d / 2)
    PrintLine(1, "21")
    PrintLine(1, tabY + tabh - d1 / 2)
    '
    PrintLine(1, "0")
    PrintLine(1, "LINE")
    PrintLine(1, "8")
    PrintLine(1, "LAYER" & Trim(Str(LayersName("PlanesEW"))))
    PrintLine(1, "10") 'line insert point of column
    PrintLine(1, tabX + tabw - d / 2)
    PrintLine(1, "20")
    PrintLine(1, Y)
    PrintLine(1, "11")
    PrintLine(1, tabX + tabw - d / 2)
    PrintLine(1, "21")
    PrintLine(1, tabY + tabh - d1 / 2)
  End Sub
  '
  Sub emakeVline(ByRef Col As Object)
    '
    PrintLine(1, "0")
    PrintLine(1, "LINE")
    PrintLine(1, "8")
    PrintLine(1, "LAYER" & Trim(Str(LayersName("PlanesEW"))))
    PrintLine(1, "10") 'line insert point of column
    PrintLine(1, tabX + Col * d - d / 2)
    PrintLine(1, "20")
    Dim Y As Object = tabY + d1 / 2
    PrintLine(1, Y)
    PrintLine(1, "11")
    PrintLine(1, tabX + Col * d - d / 2)
    PrintLine(1, "21")
    PrintLine(1, tabY + tabh - 3 * d1 + d1 / 2)
  End Sub
  ''' <summary>
  ''' The horizontal rule spans the full inner width at half a row below row lin - 1, e.g. lin = 1
  ''' gives tabh - d1/2 from tabY, the top of the table.
  ''' </summary>
  Sub emakeHline(ByRef lin As Object)

    ' 
    PrintLine(1, "0")
    PrintLine(1, "LINE")
    PrintLine(1, "8")
    PrintLine(1, "LAYER" & Trim(Str(LayersName("PlanesEW"))))
    PrintLine(1, "10") 'line insert point of column
    PrintLine(1, tabX + d / 2)
    PrintLine(1, "20")
    PrintLine(1, tabY + tabh - lin * d1 + d1 / 2)
    PrintLine(1, "11")
    PrintLine(1, tabX + tabw - d / 2)
    PrintLine(1, "21")
    PrintLine(1, tabY + tabh - lin * d1 + d1 / 2)
    '
  End Sub
End Module
