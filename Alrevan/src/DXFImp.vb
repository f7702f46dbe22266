''' <summary>
''' Reads point geometry from an open DXF text file (file number 1) into one of two coordinate
''' lists, while widening a caller-held X/Y bounding box. Each loader calls LoadEntity and takes
''' coordinates from ENTITY by DXF group code: 10/20/30 for a point, and 11/21/31 for a line's
''' second point. Each point becomes a ListView row in tcoor or dcoor and is mirrored into
''' Tpontslist or Dpontslist through AddRowToTDlist. The target is chosen by comparing sender with
''' the "Topopointsnames" layer entry. Any runtime error jumps to Err_, so the caller gets False
''' instead of an exception.
''' </summary>
Module DXFimp

    Function loadPOLYLINE(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef sender As Short) As Boolean
        On Error GoTo Err_

        Dim itemx As System.Windows.Forms.ListViewItem

        Dim nextstring1 As String
        Dim count As String
        Dim texts As String
        Dim myParams As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(myParams)
        Dim GetEntity As Integer
        GetEntity = LoadEntity()

        ' The line read right after the polyline header must be "VERTEX". On a mismatch the user
        ' is only shown a message, and reading goes on with the next entity anyway.
        nextstring1 = LineInput(1)
        If nextstring1 <> "VERTEX" Then MsgBox(convertstring("Polyline read error", myParams.lang))

        GetEntity = LoadEntity()

        Dim ptx As Double
        Dim pty As Double
        Dim h As Single

        ' h is a Single, so the elevation keeps less precision than X and Y.
        ptx = PortVal(ENTITY(10))
        pty = PortVal(ENTITY(20))
        h = PortVal(ENTITY(30))

        ' Only X and Y widen the box, and the box is passed ByRef. For example, with x1 = 5 and x2
        ' = 8, a vertex at ptx = 3 moves x1 to 3 and leaves x2 at 8.
        If ptx < x1 Then x1 = ptx
        If ptx > x2 Then x2 = ptx
        If pty < y1 Then y1 = pty
        If pty > y2 Then y2 = pty

        ' Rows go to the tcoor list only when sender equals the "Topopointsnames" layer entry.
        ' Every other layer goes to dcoor.
        If sender = LayersName.Item("Topopointsnames") Then

            ' The new row's first column is the list's current item count, so rows are numbered
            ' from 0. A list that already holds 3 rows labels the new one "3".
            count = tcoor.Coorlist.Items.Count
            itemx = New System.Windows.Forms.ListViewItem(count)

            itemx.SubItems.Add(makestring(ptx, False))
            itemx.SubItems.Add(makestring(pty, False))
            itemx.SubItems.Add(makestring(h, False))
            itemx.SubItems.Add("")
            tcoor.Coorlist.Items.Add(itemx)
            AddRowToTDlist(itemx, Tpontslist)
        Else
            count = dcoor.Coorlist.Items.Count
            itemx = New System.Windows.Forms.ListViewItem(count)

            itemx.SubItems.Add(makestring(ptx, False))
            itemx.SubItems.Add(makestring(pty, False))
            itemx.SubItems.Add(makestring(h, False))

            itemx.SubItems.Add("")

            dcoor.Coorlist.Items.Add(itemx)
            AddRowToTDlist(itemx, Dpontslist)
        End If
        PrintLine(2, texts)

        ' Lines are read until one equals "SEQEND" exactly. Lines other than "VERTEX" are skipped.
        ' If the end of the file comes first, LineInput raises an error and the function returns
        ' False.
        While nextstring1 <> "SEQEND"
            nextstring1 = LineInput(1)
            If nextstring1 = "VERTEX" Then

                GetEntity = LoadEntity()
                ' The counter is raised only for vertices inside this loop, so the first vertex is
                ' not counted.
                Mdistomat2.count += 1

                ptx = PortVal(ENTITY(10))
                pty = PortVal(ENTITY(20))
                h = PortVal(ENTITY(30))

                If ptx < x1 Then x1 = ptx
                If ptx > x2 Then x2 = ptx
                If pty < y1 Then y1 = pty
                If pty > y2 Then y2 = pty


                If sender = LayersName.Item("Topopointsnames") Then
                    count = tcoor.Coorlist.Items.Count
                    itemx = New System.Windows.Forms.ListViewItem(count)

                    itemx.SubItems.Add(makestring(ptx, False))
                    itemx.SubItems.Add(makestring(pty, False))
                    itemx.SubItems.Add(makestring(h, False))
                    itemx.SubItems.Add("")

                    tcoor.Coorlist.Items.Add(itemx)
                    AddRowToTDlist(itemx, Tpontslist)
                Else
                    count = dcoor.Coorlist.Items.Count
                    itemx = New System.Windows.Forms.ListViewItem(count)

                    itemx.SubItems.Add(makestring(ptx, False))
                    itemx.SubItems.Add(makestring(pty, False))
                    itemx.SubItems.Add(makestring(h, False))
                    itemx.SubItems.Add("")

                    dcoor.Coorlist.Items.Add(itemx)
                    AddRowToTDlist(itemx, Dpontslist)
                End If
                PrintLine(2, texts)

            End If
        End While

        ' This line is reached only once "SEQEND" has been read.
        loadPOLYLINE = True
        Exit Function
Err_:
        loadPOLYLINE = False
    End Function

    Function loadLINE(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef sender As Short) As Boolean
        On Error GoTo Err_
        Dim count As String
        Dim texts As String
        Dim itemx As System.Windows.Forms.ListViewItem
        ' If LoadEntity reports failure, the function exits with its default value, False.
        If Not LoadEntity() Then Exit Function

        Dim ptx As Double
        Dim pty As Double
        Dim h As Single

        ' The start point comes from group codes 10/20/30.
        ptx = PortVal(ENTITY(10))
        pty = PortVal(ENTITY(20))
        h = PortVal(ENTITY(30))

        If sender = LayersName.Item("Topopointsnames") Then

            count = tcoor.Coorlist.Items.Count
            itemx = New System.Windows.Forms.ListViewItem(count)

            itemx.SubItems.Add(makestring(ptx, False))
            itemx.SubItems.Add(makestring(pty, False))
            itemx.SubItems.Add(makestring(h, False))
            itemx.SubItems.Add("")
            tcoor.Coorlist.Items.Add(itemx)
            AddRowToTDlist(itemx, Tpontslist)
        Else
            count = dcoor.Coorlist.Items.Count
            itemx = New System.Windows.Forms.ListViewItem(count)

            itemx.SubItems.Add(makestring(ptx, False))
            itemx.SubItems.Add(makestring(pty, False))
            itemx.SubItems.Add(makestring(h, False))

            itemx.SubItems.Add("")

            dcoor.Coorlist.Items.Add(itemx)
            AddRowToTDlist(itemx, Dpontslist)
        End If
        PrintLine(2, texts)

        ' The box is widened after the row is added. Both steps use the same ptx and pty, so their
        ' order does not change the result.
        If ptx < x1 Then x1 = ptx
        If ptx > x2 Then x2 = ptx
        If pty < y1 Then y1 = pty
        If pty > y2 Then y2 = pty
        ' The end point comes from group codes 11/21/31. It is handled like the start point and
        ' adds a second row.
        ptx = PortVal(ENTITY(11))
        pty = PortVal(ENTITY(21))
        h = PortVal(ENTITY(31))

        If sender = LayersName.Item("Topopointsnames") Then
            count = tcoor.Coorlist.Items.Count
            itemx = New System.Windows.Forms.ListViewItem(count)

            itemx.SubItems.Add(makestring(ptx, False))
            itemx.SubItems.Add(makestring(pty, False))
            itemx.SubItems.Add(makestring(h, False))
            itemx.SubItems.Add("")
            tcoor.Coorlist.Items.Add(itemx)
            AddRowToTDlist(itemx, Tpontslist)
        Else
            count = dcoor.Coorlist.Items.Count
            itemx = New System.Windows.Forms.ListViewItem(count)

            itemx.SubItems.Add(makestring(ptx, False))
            itemx.SubItems.Add(makestring(pty, False))
            itemx.SubItems.Add(makestring(h, False))
            itemx.SubItems.Add("")

            dcoor.Coorlist.Items.Add(itemx)
            AddRowToTDlist(itemx, Dpontslist)
        End If
        PrintLine(2, texts)
        If ptx < x1 Then x1 = ptx
        If ptx > x2 Then x2 = ptx
        If pty < y1 Then y1 = pty
        If pty > y2 Then y2 = pty

        loadLINE = True
        Exit Function
Err_:
        loadLINE = False
    End Function
End Module
