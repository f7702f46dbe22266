' Four routines turn one survey point (a name, X, Y, height, a code and an angle) into values,
' reading it from a text line, a MyTopo.TDpoints record or a ListView row. coor_findSTR,
' CoorFindFromList and the ListView overload of coor_find write the shared module fields findn,
' findx, findY, findh, gCOD and gAngle, and each first resets them to -5000.555, -5000, empty text
' or zero, so those values remain wherever a field is not found. The string overload of coor_find
' returns raw text through ByRef arguments instead. Each routine uses On Error to end quietly, so
' a failure leaves the remaining fields at their reset values, and an empty entry or one starting
' with "/" yields nothing.
Partial Module MODULE11

    Public Sub coor_findSTR(A As String)
        On Error GoTo L0
        findn = "" : findx = -5000.555 : findY = -5000.555 : findh = -5000.000 : gCOD = "" : gAngle = 0
        ' Lon is a Short, so a line longer than 32767 characters overflows here and On Error ends
        ' the routine with every field still at its reset value.
        Dim I As Short, Lon As Short = Len(A)
        If Lon = 0 Or Left(A, 1) = "/" Then Exit Sub
        Dim reply As String, B As Short, J As Short
        ' With DecimalComma set, only spaces separate fields because the comma is the decimal
        ' mark; a number containing "." goes through PortVal, any other through CDbl under the
        ' current culture.
        If DecimalComma = True Then
            I = 0 'coor Name 
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While reply = " " And I < Lon
            If I = Lon Then
                If reply <> " " Then findn = reply
                Exit Sub
            End If
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until reply = " " Or I = Lon
            If I = Lon And reply <> " " Then I = I + 1
            findn = Mid(A, B, I - B)
            If I >= Lon Then Exit Sub
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While reply = " " And I < Lon
            'coor X
            If I = Lon Then
                If reply <> " " Then findx = PortVal(reply)
                Exit Sub
            End If
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until reply = " " Or I = Lon
            If I = Lon And reply <> " " Then I = I + 1
            If InStr(1, Mid(A, B, I - B), ".") Then
                findx = PortVal(Mid(A, B, I - B))
            Else
                findx = CDbl(Mid(A, B, I - B))
            End If
            If I >= Lon Then Exit Sub
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While reply = " " And I < Lon
            'coor Y
            If I = Lon Then
                If reply <> " " Then findY = PortVal(reply)
                Exit Sub
            End If
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until reply = " " Or I = Lon
            If I = Lon And reply <> " " Then I = I + 1
            If InStr(1, Mid(A, B, I - B), ".") Then
                findY = PortVal(Mid(A, B, I - B))
            Else
                findY = CDbl(Mid(A, B, I - B))
            End If
            If I >= Lon Then Exit Sub
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While reply = " " And I < Lon
            'coor H
            If I = Lon Then
                If reply <> " " Then findh = PortVal(reply)
                Exit Sub
            End If
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until reply = " " Or I = Lon
            If I = Lon And reply <> " " Then I = I + 1
            If InStr(1, Mid(A, B, I - B), ".") Then
                findh = PortVal(Mid(A, B, I - B))
            Else
                findh = CDbl(Mid(A, B, I - B))
            End If
            If I >= Lon Then Exit Sub
            ' J counts the characters stepped over between the height and the next token, so k
            ' separators give J = k.
            J = 0
            '  * * * coor COD
            Do : I = I + 1 : J = J + 1 : reply = Mid(A, I, 1) : Loop While reply = " " And I < Lon
            'coor COD
            If I = Lon Then
                If reply <> " " Then gCOD = reply
                Exit Sub
            End If
            ' A gap of six or more spaces means the code column is blank: gCOD becomes three
            ' spaces and the token found is read as the angle at label 1, skipping the
            ' one-character check.
            If J > 5 Then gCOD = Space(3) : GoTo 1
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until reply = " " Or I = Lon
            If I = Lon And reply <> " " Then I = I + 1
            gCOD = Mid(A, B, I - B)
            If I >= Lon Then Exit Sub
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While reply = " " And I < Lon
            ' gAngle
            If I = Lon Then
                If reply <> " " Then gAngle = PortVal(reply)
                Exit Sub
            End If
1:          B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until reply = " " Or I = Lon
            If I = Lon And reply <> " " Then I = I + 1
            ' The angle is stored without its sign; the one-character case above uses PortVal and
            ' does not take Abs.
            gAngle = Math.Abs(CDbl(Mid(A, B, I - B))) 'gAngle
            If I >= Lon Then Exit Sub
        Else
            I = 0 'coor Name 
            ' Without DecimalComma, commas separate fields as well as spaces, and runs of mixed
            ' separators collapse, so "P1, 100.5,200.25" gives three fields; every number goes
            ' through PortVal.
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
            If I = Lon Then
                If reply <> " " And reply <> "," Then findn = reply
                Exit Sub
            End If
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            findn = Mid(A, B, I - B)
            If I >= Lon Then Exit Sub
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
            'coor X
            If I = Lon Then
                If reply <> " " And reply <> "," Then findx = PortVal(reply)
                Exit Sub
            End If
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            findx = PortVal(Mid(A, B, I - B))
            If I >= Lon Then Exit Sub
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
            'coor Y
            If I = Lon Then
                If reply <> " " And reply <> "," Then findY = PortVal(reply)
                Exit Sub
            End If
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            findY = PortVal(Mid(A, B, I - B))
            If I >= Lon Then Exit Sub
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
            'coor H
            If I = Lon Then
                If reply <> " " And reply <> "," Then findh = PortVal(reply)
                Exit Sub
            End If
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            findh = PortVal(Mid(A, B, I - B))
            If I >= Lon Then Exit Sub
            J = 0
            '  * * * coor COD
            Do : I = I + 1 : J = J + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
            'coor COD
            If I = Lon Then
                If reply <> " " And reply <> "," Then gCOD = reply
                Exit Sub
            End If
            ' Same rule as the DecimalComma branch: six or more separators leave the code as three
            ' spaces and send the token to the angle.
            If J > 5 Then gCOD = Space(3) : GoTo 2
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            gCOD = Mid(A, B, I - B)
            If I >= Lon Then Exit Sub
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
            ' gAngle
            If I = Lon Then
                If reply <> " " And reply <> "," Then gAngle = PortVal(reply)
                Exit Sub
            End If
2:          B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            gAngle = Math.Abs(CDbl(Mid(A, B, I - B))) 'gAngle
            If I >= Lon Then Exit Sub
        End If
        Exit Sub
' A conversion error lands here; fields parsed before it keep their values and the rest stay
' reset.
L0:
    End Sub
    ''' <summary>
    ''' Copies the record's fields straight across and relies on implicit conversion from the
    ''' record's types.
    ''' </summary>
    Public Sub CoorFindFromList(itemTDPoints As MyTopo.TDpoints)
        On Error GoTo L0
        findn = "" : findx = -5000.555 : findY = -5000.555 : findh = -5000.000 : gCOD = "" : gAngle = 0
        If itemTDPoints.name = "" Or itemTDPoints.name.GetLeft(1) = "/" Then Exit Sub
        findn = itemTDPoints.name
        findx = itemTDPoints.x
        findY = itemTDPoints.y
        ' An empty z leaves findh at -5000, and the angle is only taken when both z and angle are
        ' non-empty.
        If itemTDPoints.z <> "" Then findh = CDbl(itemTDPoints.z)
        If IsNothing(itemTDPoints.code) = False Then gCOD = itemTDPoints.code
        If itemTDPoints.z <> "" And itemTDPoints.angle <> "" Then gAngle = itemTDPoints.angle

        Exit Sub
L0:     Dim Err = Information.Err
    End Sub
    ''' <summary>
    ''' Columns are read in the order name, X, Y, Z, code, angle, and the cell text is converted
    ''' implicitly to the field types.
    ''' </summary>
    Public Sub coor_find(viewItem As System.Windows.Forms.ListViewItem)
        On Error GoTo L0
        findn = "" : findx = -5000.555 : findY = -5000.555 : findh = -5000.000 : gCOD = "" : gAngle = 0
        If viewItem.Text = "" Or viewItem.Text.GetLeft(1) = "/" Then Exit Sub
        findn = viewItem.Text
        ' Text that cannot be converted, or a missing subitem, jumps to L0, leaving this field and
        ' every later one at its reset value.
        findx = viewItem.SubItems.Item(1).Text 'coor X
        findY = viewItem.SubItems.Item(2).Text 'coor Y
        findh = viewItem.SubItems.Item(3).Text 'coor Z
        gCOD = viewItem.SubItems.Item(4).Text 'coor COD
        gAngle = viewItem.SubItems.Item(5).Text 'coor gAngle

        Exit Sub
L0:
    End Sub
    ''' <summary>
    ''' Returns each field as raw text with no numeric conversion, and places each token in a column
    ''' by the width of the gap before it, so a blank column in a fixed-width line stays empty
    ''' rather than taking the next value.
    ''' </summary>
    Public Sub coor_find(A As String, ByRef coorName As String, ByRef coorX As String, ByRef coorY As String, ByRef coorZ As String, ByRef coorCode As String, ByRef coorAngle As String)
        On Error GoTo L0
        Dim I As Short, B As Short, Lon As Short = Len(A)
        coorName = "" : coorX = "" : coorY = "" : coorZ = "" : coorCode = "" : coorAngle = ""
        If Lon = 0 Or Left(A, 1) = "/" Then Exit Sub
        I = 1
        Dim reply As String
        Dim words() As String = A.Split(" ")
        Dim position As Integer = InStr(I, A, " ")
        If position > 0 Then coorName = A.Substring(0, position - 1)
        'coor Name 
        I = 0
        ' coorName is set again here from the first token, after skipping leading spaces and
        ' commas.
        Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
        If I = Lon Then
            If reply <> " " And reply <> "," Then coorName = reply
            Exit Sub
        End If
        B = I
        Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
        If I = Lon And reply <> " " And reply <> "," Then I = I + 1
        coorName = Mid(A, B, I - B)
        If I >= Lon Then Exit Sub
        ' B is left on the separator that ended the previous token, so after the skip I - B is the
        ' gap width used to decide whether a column was left blank.
        B = I
        Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
        'coor X
        If I = Lon Then
            If reply <> " " And reply <> "," Then coorX = reply
            Exit Sub
        End If
        ' A wide gap marks an empty column. The span here is measured from the end of the name,
        ' so if the next token starts 11 or more characters after it, X stays empty and that token
        ' is read as Y.
        If (I - B) < 11 Then
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            coorX = Mid(A, B, I - B)
            If I >= Lon Then Exit Sub
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
        Else
            B = I
        End If
        'coor Y
        If I = Lon Then
            If reply <> " " And reply <> "," Then coorY = reply
            Exit Sub
        End If
        ' After X was skipped, B was reset to I, so this gap is 0 and the same token is read as Y;
        ' otherwise a gap of 11 or more separators leaves Y empty.
        If (I - B) < 11 Then
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            coorY = Mid(A, B, I - B)
            If I >= Lon Then Exit Sub
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
        Else
            B = I
        End If
        'coor H
        If I = Lon Then
            If reply <> " " And reply <> "," Then coorZ = reply
            Exit Sub
        End If
        ' The height column is judged empty at a gap of 9 or more separators, and its token moves
        ' on to the code.
        If (I - B) < 9 Then
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            coorZ = Mid(A, B, I - B)
            If I >= Lon Then Exit Sub
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
        Else
            B = I
        End If
        'coor COD
        If I = Lon Then
            If reply <> " " And reply <> "," Then coorCode = reply
            Exit Sub
        End If

        ' Three or more separators leave the code empty and make the token the angle: after a
        ' height of "12.5" followed by "   45", I - B = 3, so coorCode is "" and coorAngle is
        ' "45".
        If (I - B) < 3 Then
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
            If I = Lon And reply <> " " And reply <> "," Then I = I + 1
            coorCode = Mid(A, B, I - B)
            If I >= Lon Then Exit Sub
            B = I
            Do : I = I + 1 : reply = Mid(A, I, 1) : Loop While (reply = " " Or reply = ",") And I < Lon
        Else
            B = I
        End If
        ' The angle runs to the next separator or the end of the line, and any text after it is
        ' ignored.
        B = I
        Do : I = I + 1 : reply = Mid(A, I, 1) : Loop Until (reply = " " Or reply = "," Or I = Lon)
        If I = Lon And reply <> " " And reply <> "," Then I = I + 1
        coorAngle = Mid(A, B, I - B)
        If I >= Lon Then Exit Sub
        Exit Sub
L0:
    End Sub

End Module
