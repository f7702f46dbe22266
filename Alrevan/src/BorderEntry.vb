Option Strict Off
Option Explicit On

''' <summary>
''' Entry of border points in the contours panels (and the other panels with a points list):
''' typed point names, ranges and codes, erasing points, and picking a line in the CAD.
''' Point k of a list is item k - 1 of the list box and slot k of the arrays.
''' </summary>
Module BorderEntry

    ''' <summary>
    ''' Adds the points the text of Coordeal names (comma-separated entries: a name, a range
    ''' "10-25", a name with "*", or "C:code", looked up in points; or "x y" coordinates) to
    ''' Coorlist and the arrays, and draws each new piece of the border from the last point.
    ''' </summary>
    Public Sub a14keydown_press(ByVal Coordeal As Control, ByVal Coorlist As ListBox, ByRef xs() As Double, ByRef ys() As Double, ByRef hs() As Single, ByRef names() As String, ByRef lastx As Double, ByRef lasty As Double, ByVal points As List(Of MyTopo.TDpoints))
        Dim found As Ebordertype
        ReDim found.points(30)
        For Each entry As String In Split(Trim(Coordeal.Text), ",")
            entry = Trim(entry)
            If entry = "" Then Continue For
            Dim xy() As String = entry.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If xy.Length = 2 AndAlso IsNumeric(xy(0)) AndAlso IsNumeric(xy(1)) Then
                If found.num + 1 > UBound(found.points) Then ReDim Preserve found.points(found.num + 30)
                found.num += 1
                found.points(found.num).X = Extensions.ToDouble(xy(0)) : found.points(found.num).Y = Extensions.ToDouble(xy(1))
                found.points(found.num).Name = entry : found.points(found.num).h = -5000
            ElseIf Left(entry, 1) = "*" Or Right(entry, 1) = "*" Then
                analyzeSTAR(entry, found, points)
            ElseIf UCase(Left(entry, 2)) = "C:" Then
                analyzeCODE(entry, found, points)
            Else
                analyzeFROMTO(entry, found, points)
            End If
        Next
        For i As Integer = 1 To found.num
            Dim n As Integer = Coorlist.Items.Count + 1
            If xs Is Nothing OrElse UBound(xs) < n Then ReDim Preserve xs(n + 10) : ReDim Preserve ys(n + 10)
            If hs IsNot Nothing AndAlso UBound(hs) < n Then ReDim Preserve hs(n + 10)
            If names IsNot Nothing AndAlso UBound(names) < n Then ReDim Preserve names(n + 10)
            With found.points(i)
                xs(n) = .X : ys(n) = .Y
                If hs IsNot Nothing Then hs(n) = .h
                If names IsNot Nothing Then names(n) = .Name
                Coorlist.Items.Add(.Name)
                If lastx <> -5000.55 And lasty <> -5000.55 Then CurrentPolyline(lastx, lasty, .X, .Y)
                lastx = .X : lasty = .Y
            End With
        Next
        If found.num > 0 Then
            Coorlist.SelectedIndex = Coorlist.Items.Count - 1
            Coordeal.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Erases the selected points of the list (the last one when none is selected) and closes
    ''' the gap in the arrays. Mode is not read.
    ''' </summary>
    Public Sub a14erasepoint(ByVal Coorlist As ListBox, ByRef xs() As Double, ByRef ys() As Double, ByRef hs() As Single, ByRef names() As String, Optional ByVal Mode As String = "")
        If Coorlist.Items.Count = 0 Then Exit Sub
        Dim gone As New List(Of Integer)
        For Each i As Integer In Coorlist.SelectedIndices
            gone.Add(i)
        Next
        If gone.Count = 0 Then gone.Add(Coorlist.Items.Count - 1)
        gone.Sort()
        For g As Integer = gone.Count - 1 To 0 Step -1
            Dim k As Integer = gone(g) + 1
            For j As Integer = k To Coorlist.Items.Count - 1
                If xs IsNot Nothing AndAlso j + 1 <= UBound(xs) Then xs(j) = xs(j + 1) : ys(j) = ys(j + 1)
                If hs IsNot Nothing AndAlso j + 1 <= UBound(hs) Then hs(j) = hs(j + 1)
                If names IsNot Nothing AndAlso j + 1 <= UBound(names) Then names(j) = names(j + 1)
            Next
            Coorlist.Items.RemoveAt(gone(g))
        Next
        If Coorlist.Items.Count > 0 Then Coorlist.SelectedIndex = Coorlist.Items.Count - 1
    End Sub

    ''' <summary>Asks the CAD for the two ends of a line. False when the user ends the prompt.</summary>
    Public Function getline(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double) As Boolean
        Try
            Dim p1 As Object = acadapp.ActiveDocument.Utility.GetPoint(, "First point:")
            Dim p2 As Object = acadapp.ActiveDocument.Utility.GetPoint(p1, "Second point:")
            x1 = p1(0) : y1 = p1(1) : x2 = p2(0) : y2 = p2(1)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
