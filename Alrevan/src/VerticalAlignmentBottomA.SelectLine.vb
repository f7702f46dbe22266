' Collects every entity on the "VerEdit" layer of the active CAD document and reads line endpoints
' and polyline vertices into the ROADS.obd grid and into the dx/dy arrays returned by reference.
' Each X is copied unchanged, while each Y is shifted by Gmin*Scale_fact and then divided by
' Scale_fact. Rows are appended through AddRow3, ROADS.obd.row tracks the next row to fill, and
' crhn1 follows it. The grid is sorted afterwards only when sender is 0.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class VerticalAlignmentBottomA
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns True once a line or polyline has been read. dx and dy are indexed from 1 by grid
    ''' row, and nry receives the grid's row count. An error before the On Error Resume Next line
    ''' jumps to line1.
    ''' </summary>
    Function SelectLine(ByRef dx() As Single, ByRef dy() As Single, ByRef nry As Short, ByRef Temp As Object, ByRef FlagChange3 As Short, ByVal sender As Short) As Boolean 'ROADVERALIGN
        On Error GoTo line1
        dx = Nothing
        dy = Nothing
        nry = 0
        Dim a, ad As Object
        Dim Object1, K, m, n As Object
        Dim cobjB2g, caX6t As Object
        Dim crhn1 As Short
        Dim ctxt As String
        Dim AcadSelCode(4) As Short
        Dim AcadSelValue(4) As Object
        Dim ss2 As Object
        Dim yParameters As GeneralParameters.Parameters
        Dim bx(2) As Object
        Dim cp(2) As Double
        GlobalParams.generalParam.readparameters(yParameters)
        Dim Scale, DrScale As Single
        ROADS.GetSca(Scale, DrScale)
        ' Scale_fact is the ratio of the two scales, for example 1000 / 100 = 10. A zero ratio
        ' falls back to 10, so the later divisions by Scale_fact never divide by zero.
        Scale_fact = Scale / DrScale
        If Scale_fact = 0.0 Then
            Scale_fact = 10.0
        End If
        bx(0) = 0
        bx(1) = 0
        bx(2) = 0
        cp(0) = 0
        cp(1) = 0
        cp(2) = 0
        ' These arrays only fill the point arguments of the Select call.
        Dim MapArray As Object = VB6.CopyArray(bx)
        Dim MapPoint As Object = VB6.CopyArray(cp)
        Select Case RoadsVAList.Sel3.SelectedIndex
            Case 0, 1, 2
                ctxt = "VerEdit"
            Case 3
            Case Else
                ctxt = "VerEdit"
        End Select
        ' The filter wraps one layer test (group code 8 matched against ctxt) in or/and brackets,
        ' so only entities on that layer are taken.
        AcadSelCode(0) = -4
        AcadSelValue(0) = "<or"
        AcadSelCode(1) = -4
        AcadSelValue(1) = "<and"
        AcadSelCode(2) = 8
        AcadSelValue(2) = ctxt
        AcadSelCode(3) = -4
        AcadSelValue(3) = "and>"
        AcadSelCode(4) = -4
        AcadSelValue(4) = "or>"
        RestoreACADWindow(10)
        On Error Resume Next
        Err.Clear()
        ' Uses the active selection set. If reading it fails, a set named "currentselectionset" is
        ' added, and if adding fails too, the existing set with that name is reused.
        ss2 = ROADS.Doc1.ActiveSelectionSet
        If Err.Number <> 0 Then
            Err.Clear()
            ss2 = ROADS.Doc1.SelectionSets.Add("currentselectionset")
            If Err.Number <> 0 Then
                Err.Clear()
                ss2 = ROADS.Doc1.SelectionSets("currentselectionset")
            Else
                ss2 = ROADS.Doc1.ActiveSelectionSet
            End If
        End If
        ' Clearing first stops earlier picks from being read again. Mode 5 takes every entity that
        ' passes the filter.
        ss2.Clear()
        ss2.Select(5, MapArray, MapPoint, AcadSelCode, AcadSelValue)
        ss2 = ROADS.Doc1.ActiveSelectionSet
        Object1 = Gmin * Scale_fact
        ' Data starts at row 1, so the grid must have at least two rows.
        If ROADS.obd.rows = 1 Then ROADS.obd.rows = 2
        ROADS.obd.row = 1
        crhn1 = 1
        ' When AcadVersion is False, nothing is read and the function returns False.
        If AcadVersion = True Then
            Dim i As Short = -1
            i = ss2.count - 1
            ' An empty selection returns False and leaves the grid untouched. Otherwise columns 1
            ' to 3 of every data row are blanked before they are refilled.
            If i >= 0 Then
                For X As Object = 1 To ROADS.obd.rows - 1
                    ROADS.obd.TextMatrix(X, 1) = ""
                    ROADS.obd.TextMatrix(X, 2) = ""
                    ROADS.obd.TextMatrix(X, 3) = ""
                Next
            Else
                Return False
            End If
            crhn1 = 1
            For cobjB2g = 0 To i Step 1
                ' Entity names are compared in upper case. Any other entity type is skipped.
                Select Case UCase(ss2.Item(cobjB2g).EntityName)
                    Case UCase("ACDBLINE")
                        SelectLine = True
                        K = ss2.Item(cobjB2g)
                        n = ss2.Item(cobjB2g).startpoint
                        AddRow3(crhn1, ROADS.obd)
                        ROADS.obd.TextMatrix(crhn1, 1) = makeC((n(0)))
                        Object1 = Gmin * Scale_fact
                        ' Column 5 records the entity's index in the selection set unless
                        ' GlobalGas is 1.
                        If GlobalGas <> 1 Then ROADS.obd.TextMatrix(crhn1, 5) = cobjB2g
                        ' Worked example: Y = 5, Gmin = 2 and Scale_fact = 10 give (5 + 20) / 10 =
                        ' 2.5.
                        ROADS.obd.TextMatrix(crhn1, 2) = makeC(((makeC(n(1)) + Object1) / Scale_fact))
                        ' The arrays are regrown to the current row count on every point, keeping
                        ' earlier values, so index crhn1 always fits.
                        ReDim Preserve dx(ROADS.obd.rows)
                        ReDim Preserve dy(ROADS.obd.rows)
                        nry = ROADS.obd.rows
                        dx(crhn1) = makeC(n(0))
                        dy(crhn1) = makeC(((makeC(n(1)) + Object1) / Scale_fact))
                        ROADS.obd.row = ROADS.obd.row + 1
                        ' After the start point the row pointer moves on and a row is added, so
                        ' the end point lands on the next row.
                        crhn1 = ROADS.obd.row
                        AddRow3(ROADS.obd.row, ROADS.obd)
                        n = ss2.Item(cobjB2g).endpoint
                        AddRow3(crhn1, ROADS.obd)
                        If GlobalGas <> 1 Then ROADS.obd.TextMatrix(crhn1, 5) = cobjB2g
                        ROADS.obd.TextMatrix(crhn1, 1) = makeC(n(0))
                        ROADS.obd.TextMatrix(crhn1, 2) = makeC(((makeC(n(1)) + Object1) / Scale_fact))
                        ReDim Preserve dx(ROADS.obd.rows)
                        ReDim Preserve dy(ROADS.obd.rows)
                        nry = ROADS.obd.rows
                        dx(crhn1) = makeC(n(0))
                        dy(crhn1) = makeC(((makeC(n(1)) + Object1) / Scale_fact))
                        ROADS.obd.row = ROADS.obd.row + 1
                        crhn1 = ROADS.obd.row
                        AddRow3(ROADS.obd.row, ROADS.obd)
                        crhn1 = ROADS.obd.row
                    Case UCase("ACDB3DPOLYLINE"), UCase("ACDB2DPOLYLINE")
                        SelectLine = True
                        K = ss2.Item(cobjB2g)
                        Temp = K.coordinates
                        ' Holds one bulge per vertex, stored from index 1.
                        Dim varray((UBound(Temp) + 1) / 3 + 1) As Double
                        m = 0
                        ' Coordinates of 3D and 2D polylines come as flat X,Y,Z triples, so
                        ' stepping by 3 visits each vertex and caX6t+1 is its Y.
                        For caX6t = 0 To UBound(Temp) Step 3 'Only X array(s)
                            a = K.GetBulge(m)
                            varray(m + 1) = a
                            m = m + 1
                            AddRow3(crhn1, ROADS.obd)
                            ROADS.obd.TextMatrix(crhn1, 1) = makeC(CDbl(Temp(caX6t)))
                            Object1 = Gmin * Scale_fact
                            If GlobalGas <> 1 Then ROADS.obd.TextMatrix(crhn1, 5) = cobjB2g
                            ROADS.obd.TextMatrix(crhn1, 2) = makeC(((CDbl(Temp(caX6t + 1)) + Object1) / Scale_fact))
                            ReDim Preserve dx(ROADS.obd.rows)
                            ReDim Preserve dy(ROADS.obd.rows)
                            nry = ROADS.obd.rows
                            dx(crhn1) = makeC(CDbl(Temp(caX6t)))
                            dy(crhn1) = makeC(((CDbl(Temp(caX6t + 1)) + Object1) / Scale_fact))
                            ROADS.obd.row = ROADS.obd.row + 1
                            crhn1 = ROADS.obd.row
                            AddRow3(ROADS.obd.row, ROADS.obd)
                            crhn1 = ROADS.obd.row
                        Next caX6t
                    Case UCase("ACDBPOLYLINE")
                        SelectLine = True
                        K = ss2.Item(cobjB2g)
                        Temp = K.coordinates
                        ' Lightweight polyline coordinates are X,Y pairs, hence the step of 2.
                        ' Here the cells are written before AddRow3 is called for the row, and the
                        ' row counter advances afterwards.
                        For caX6t = 0 To UBound(Temp) Step 2 'Only X array(s)
                            ROADS.obd.TextMatrix(crhn1, 1) = makeC(CDbl(Temp(caX6t)))
                            If GlobalGas <> 1 Then ROADS.obd.TextMatrix(crhn1, 5) = cobjB2g
                            Object1 = Gmin * Scale_fact
                            ROADS.obd.TextMatrix(crhn1, 2) = makeC(((CDbl(Temp(caX6t + 1)) + Object1) / Scale_fact))
                            ReDim Preserve dx(ROADS.obd.rows)
                            ReDim Preserve dy(ROADS.obd.rows)
                            nry = ROADS.obd.rows
                            dx(crhn1) = makeC(CDbl(Temp(caX6t)))
                            dy(crhn1) = makeC(((CDbl(Temp(caX6t + 1)) + Object1) / Scale_fact))
                            crhn1 = ROADS.obd.row
                            AddRow3(ROADS.obd.row, ROADS.obd)
                            ROADS.obd.row = ROADS.obd.row + 1
                            crhn1 = ROADS.obd.row
                        Next caX6t
                    Case Else
                End Select
            Next cobjB2g
            ' Only a sender of 0 triggers Sort88; other callers keep the rows in selection order.
            If sender = 0 Then Sort88(ROADS.obd)
        End If
        Exit Function
line1:
        ' The function returns whatever SelectLine already held, which is False unless a supported
        ' entity had been read.
        ad = 0
        Exit Function
    End Function
End Class
