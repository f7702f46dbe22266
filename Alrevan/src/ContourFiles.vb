Option Strict Off
Option Explicit On

''' <summary>Reading the polylines of contour layer files and bringing one layer file into the drawing.</summary>
Module ContourFiles

    ''' <summary>The file number the contour readers read from.</summary>
    Public InNum As Short

    ''' <summary>
    ''' Reads the next vertex of the polyline being read on channel slot (its pairs from "0
    ''' VERTEX" to its flags, 70) into x, y, z and returns "VERTEX"; returns the entity met instead
    ''' ("SEQEND" when the polyline ends), and "SEQEND" at the end of the file.
    ''' </summary>
    Public Function Read_next_vertex(ByVal slot As Short, ByRef x As Single, ByRef y As Single, ByRef z As Single) As String
        Dim inVertex As Boolean = False
        Try
            Do While Not EOF(slot)
                Dim code As String = Trim(LineInput(slot)), value As String = Trim(LineInput(slot))
                Select Case code
                    Case "0"
                        If value <> "VERTEX" Then Return value
                        inVertex = True
                    Case "10" : x = CSng(Val(value))
                    Case "20" : y = CSng(Val(value))
                    Case "30" : z = CSng(Val(value))
                    Case "70" : If inVertex Then Return "VERTEX"
                End Select
            Loop
        Catch ex As Exception
        End Try
        Return "SEQEND"
    End Function

    ''' <summary>
    ''' Copies layer file FileName (layer number slot) to AppPath\importit.dxf, the file the
    ''' drawing imports, ending it with ENDSEC/EOF when it is not ended. Returns that path, or ""
    ''' when the layer file is missing or holds no entity.
    ''' </summary>
    Public Function Prepare_Dxf1Layer(ByVal slot As Short, ByVal FileName As String) As String
        Try
            If Not System.IO.File.Exists(FileName) Then Return ""
            Dim lines As New List(Of String)(System.IO.File.ReadAllLines(FileName))
            If Not lines.Contains("ENTITIES") Then Return ""
            If lines.Count < 2 OrElse lines(lines.Count - 1) <> "EOF" Then lines.AddRange({"0", "ENDSEC", "0", "EOF"})
            Dim target As String = AppPath & "\importit.dxf"
            System.IO.File.WriteAllLines(target, lines)
            Return target
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Module
