''' <summary>
''' Records and draws straight line segments. current_line appends a line on the CURRENT layer to
''' the shared nlines array, logs it in nSequence to keep drawing order, and widens the drawing
''' extents. When either array runs out of room, it grows the array and retries. current_cross
''' builds a small plus sign from two current_line calls. Current_polyline instead adds a line
''' directly to the model space of the open Bricscad or AutoCAD document, and only when a14 is True.
''' </summary>
Module current

    Sub current_line(left_Renamed As Double, bottom As Double, right_Renamed As Double, Top As Double, colour As Integer)
        Dim COUNT, I As Object
        On Error GoTo OutOfBounds
        Dim ErrorCode As Object = 1
        ' The counter is raised before it is used, so it always equals the index of the newest
        ' line.
        nLineCount += 1 : I = nLineCount
        nlines(I).EndPts.left_Renamed = left_Renamed
        nlines(I).EndPts.Top = bottom
        nlines(I).EndPts.right_Renamed = right_Renamed
        nlines(I).EndPts.bottom = Top
        nlines(I).LayerID = nSetLayerID("CURRENT")
        nlines(I).EntityColor = colour
        nlines(I).Linetype = 0
        ' ErrorCode changes here so the handler can tell a subscript error in nlines from one in
        ' nSequence.
        ErrorCode = 0
        ' Each sequence entry pairs an entity type with that entity's index in its own array,
        ' keeping draw order across entity kinds.
        nSeqID += 1 : COUNT = nSeqID
        nSequence(COUNT).EntityType = LineType
        nSequence(COUNT).EntityID = I
        expandextents(left_Renamed, bottom)
        expandextents(right_Renamed, Top)
        Exit Sub
OutOfBounds:
        Select Case Err.Number
            Case 9
                Select Case ErrorCode
                    Case LineType
                        ' Grows nlines to 100 slots past the failing index, and Resume then reruns
                        ' the statement that failed.
                        ReDim Preserve nlines(I + 100)
                        Resume
                    Case Else
                        If nExpandSeqArray() Then Resume
                End Select
        End Select
    End Sub
    Sub Current_polyline(left_Renamed, bottom, right_Renamed, Top, colour)
        Dim COUNT, ErrorCode As Object
        Dim Xp(2), Yp(2) As Double
        On Error GoTo OutOfBounds1
        Dim Coordinate As Object
        If a14 = True Then
            If BricscadVersion = True Then
                icadDoc.Utility.SetVariable("USERI1", 2)
                icadDoc.Utility.SetVariable("USERI2", 0)
                icadDoc.Utility.SetVariable("USERI3", 0)
                icadDoc.Utility.SetVariable("USERI4", 0)
                icadDoc.Utility.SetVariable("USERI5", 0)
                icadDoc.Utility.SetVariable("USERR1", 1)
                icadDoc.Utility.SetVariable("USERR2", 0)
                icadDoc.Utility.SetVariable("USERR3", 0)
                icadDoc.Utility.SetVariable("USERR4", 0)
                icadDoc.Utility.SetVariable("USERR5", 0)
                ' Xp is the start point (left, bottom) and Yp the end point (right, top).
                Xp(0) = left_Renamed
                Xp(1) = bottom
                Yp(0) = right_Renamed
                Yp(1) = Top
                ' Both arrays hold three Doubles, so each point's Z coordinate stays 0.
                Coordinate = icadDoc.ModelSpace.AddLine(Xp, Yp)
                Coordinate.update()
                icadDoc.Regen(1)
            Else
                AcadFunctions.SetUnused()
                Xp(0) = left_Renamed
                Xp(1) = bottom
                Yp(0) = right_Renamed
                Yp(1) = Top
                Coordinate = acadapp.ActiveDocument.ModelSpace.AddLine(Xp, Yp)
                AppActivate("AutoCAD")
            End If
        End If
        Exit Sub
OutOfBounds1:
        Select Case Err.Number
            Case 9
                Select Case ErrorCode
                    Case Polyline
                        ReDim Preserve nPolynlines(COUNT + 100)
                        Resume
                    Case Else
                        If nExpandSeqArray() Then Resume
                End Select
        End Select
    End Sub
    Sub current_cross(X As Double, Y As Double, colour As Integer)
        Dim len As Object
        Dim size As Object = 300
        ' With size 300, len is 0.6, so a cross at (10, 5) spans (10, 4.4) to (10, 5.6) and (9.4,
        ' 5) to (10.6, 5).
        len = (size * 0.002)
        current_line(X, Y - len, X, Y + len, colour)
        current_line(X - len, Y, X + len, Y, colour)
    End Sub
End Module
