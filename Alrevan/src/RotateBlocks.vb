Option Strict Off
Option Explicit On

''' <summary>
''' Turns the points' blocks (block references and their attributes) to the direction of lines:
''' of one picked line (RevereseBlocks), or of the nearest line on a layer (RotateByLayer). The
''' angle is kept readable, between -90 and 90 degrees.
''' </summary>
Public Module RotateBlocks

    ''' <summary>The direction of the segment of the line or polyline e nearest to (px, py), and its distance.</summary>
    Private Function SegAngle(ByVal e As Object, ByVal px As Double, ByVal py As Double, ByRef ang As Double, ByRef d As Double) As Boolean
        Dim c() As Double, k As Integer = 3
        On Error GoTo L0
        Select Case UCase(e.ObjectName)
            Case "ACDBLINE"
                Dim a As Object = e.StartPoint, b As Object = e.EndPoint
                c = New Double() {a(0), a(1), 0, b(0), b(1), 0}
            Case "ACDBPOLYLINE"
                c = e.Coordinates : k = 2
            Case "ACDB2DPOLYLINE", "ACDB3DPOLYLINE"
                c = e.Coordinates
            Case Else
                Return False
        End Select
        d = Double.MaxValue
        For i As Integer = 0 To c.Length \ k - 2
            Dim x1 As Double = c(i * k), y1 As Double = c(i * k + 1), x2 As Double = c((i + 1) * k), y2 As Double = c((i + 1) * k + 1)
            Dim l2 As Double = (x2 - x1) ^ 2 + (y2 - y1) ^ 2
            If l2 = 0 Then Continue For
            Dim t As Double = Math.Max(0, Math.Min(1, ((px - x1) * (x2 - x1) + (py - y1) * (y2 - y1)) / l2))
            Dim dd As Double = Math.Sqrt((x1 + t * (x2 - x1) - px) ^ 2 + (y1 + t * (y2 - y1) - py) ^ 2)
            If dd < d Then d = dd : ang = Math.Atan2(y2 - y1, x2 - x1)
        Next
        Return d < Double.MaxValue
L0:
        Return False
    End Function

    ''' <summary>Turns the block reference and its attributes round its insertion point to the angle (kept readable).</summary>
    Public Sub TurnBlock(ByVal blk As Object, ByVal ang As Double)
        Do While ang > Math.PI / 2 : ang -= Math.PI : Loop
        Do While ang <= -Math.PI / 2 : ang += Math.PI : Loop
        Dim ip As Object = blk.InsertionPoint, da As Double = ang - blk.Rotation
        blk.Rotation = ang
        For Each a As Object In blk.GetAttributes()
            Dim p As Object = a.InsertionPoint
            Dim dx As Double = p(0) - ip(0), dy As Double = p(1) - ip(1)
            a.InsertionPoint = New Double() {ip(0) + dx * Math.Cos(da) - dy * Math.Sin(da), ip(1) + dx * Math.Sin(da) + dy * Math.Cos(da), p(2)}
            a.Rotation = ang
        Next
        blk.Update()
    End Sub

    ''' <summary>Turns the blocks the user selects to the direction of the line picked first.</summary>
    Public Sub RevereseBlocks(ByRef sel As Object)
        Dim ent As Object = Nothing, pt As Object = Nothing, ang, d As Double
        Dim ft(0) As Short, fd(0) As Object
        On Error GoTo L0
        RestoreACADWindow(100)
        acadapp.ActiveDocument.Utility.GetEntity(ent, pt, "Select line: ")
        ft(0) = 0 : fd(0) = "INSERT"
        somefunc.ACAD_GetActiveSelectionSet(sel)
        sel.Clear()
        sel.SelectOnScreen(ft, fd)
        For Each b As Object In sel
            Dim ip As Object = b.InsertionPoint
            If SegAngle(ent, ip(0), ip(1), ang, d) Then TurnBlock(b, ang)
        Next
L0:
        Err.Clear()
    End Sub

    ''' <summary>Turns every block of the drawing to the nearest line on the layer; returns how many.</summary>
    Public Function RotateByLayer(ByVal layer As String) As Integer
        Dim lines As New List(Of Object), blocks As New List(Of Object), ang, d, best, a As Double
        For Each e As Object In acadapp.ActiveDocument.ModelSpace
            If UCase(e.ObjectName) = "ACDBBLOCKREFERENCE" Then
                blocks.Add(e)
            ElseIf UCase(e.Layer) = UCase(layer) Then
                lines.Add(e)
            End If
        Next
        For Each b As Object In blocks
            Dim ip As Object = b.InsertionPoint, found As Boolean = False
            best = Double.MaxValue
            For Each l As Object In lines
                If SegAngle(l, ip(0), ip(1), a, d) AndAlso d < best Then best = d : ang = a : found = True
            Next
            If found Then TurnBlock(b, ang) : RotateByLayer += 1
        Next
    End Function

End Module
