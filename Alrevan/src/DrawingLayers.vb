Option Strict Off
Option Explicit On

''' <summary>
''' The drawing side of the layer files: clearing a layer of the drawing, waiting for the CAD,
''' and gathering the changed layer files into one file for import; reading a DXF entity.
''' </summary>
Module DrawingLayers

    ''' <summary>Erases every entity of the drawing on the layer. Mode is not read.</summary>
    Public Sub ACAD_ClearLayer(ByVal layer As String, ByVal mode As Short)
        Try
            Dim gone As New List(Of Object)
            For Each ent As Object In acadapp.ActiveDocument.ModelSpace
                If UCase(ent.Layer) = UCase(Trim(layer)) Then gone.Add(ent)
            Next
            For Each ent As Object In gone
                ent.Delete()
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Waits, at most the given number of checks (10 ms apart), until the CAD is idle.</summary>
    Public Sub WaitWhileACADBusy(ByVal checks As Integer)
        Try
            For i As Integer = 1 To Math.Max(1, Math.Min(checks, 1000))
                If acadapp Is Nothing OrElse acadapp.GetAcadState().IsQuiescent Then Exit Sub
                System.Threading.Thread.Sleep(10)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Gathers the entities of the layer files marked as changed (cil) into AppPath\importall.dxf,
    ''' under the header of the first of them. Returns its path, or "" when no changed layer file
    ''' holds entities. Reserved is not read.
    ''' </summary>
    Public Function Prepare_DxfImport_All(ByVal Reserved As Boolean) As String
        Dim result As New List(Of String)
        For n As Integer = 1 To Math.Min(LayersNum, UBound(cil))
            If Not cil(n) Then Continue For
            Dim file As String = project & ".l" & n
            If Not System.IO.File.Exists(file) Then Continue For
            Dim lines() As String = System.IO.File.ReadAllLines(file)
            Dim start As Integer = Array.IndexOf(lines, "ENTITIES") + 1
            If start = 0 Then Continue For
            Dim finish As Integer = Array.LastIndexOf(lines, "ENDSEC")
            If finish < start Then finish = lines.Length + 1
            If result.Count = 0 Then result.AddRange(lines.Take(start))
            result.AddRange(lines.Skip(start).Take(finish - 1 - start))
        Next
        If result.Count = 0 Then Return ""
        result.AddRange({"0", "ENDSEC", "0", "EOF"})
        System.IO.File.WriteAllLines(AppPath & "\importall.dxf", result)
        Return AppPath & "\importall.dxf"
    End Function

    ''' <summary>
    ''' Reads the group codes and values of a DXF entity from channel 1 into ENTITY(code) up to the
    ''' next code 0, whose value (the next entity's name) is left to read. False at the end of the file.
    ''' </summary>
    Public Function LoadEntity() As Boolean
        Try
            Array.Clear(ENTITY, 0, ENTITY.Length)
            Do While Not EOF(1)
                Dim code As Integer = CInt(Val(LineInput(1)))
                If code = 0 Then Return True
                Dim value As String = LineInput(1)
                If code >= 0 And code <= UBound(ENTITY) Then ENTITY(code) = value
            Loop
        Catch ex As Exception
        End Try
        Return False
    End Function

End Module
