Option Strict Off
Option Explicit On
Partial Module ROADS
    ''' <summary>
    ''' Excel tab-delimited section text to the space-delimited text the section import reads:
    ''' tabs become spaces, blank lines are dropped. Returns 5 (the key is the first space-delimited
    ''' token), or 0 when the file cannot be read.
    ''' </summary>
    Public Function convertExcellTXT_Sec(ByVal inFile As String, ByVal outFile As String, ByVal mode As Short) As Short
        On Error GoTo e
        Dim lines As New List(Of String)
        For Each s As String In System.IO.File.ReadAllLines(inFile)
            s = Trim(Replace(s, vbTab, " "))
            If s <> "" Then lines.Add(s)
        Next
        System.IO.File.WriteAllLines(outFile, lines)
        Return 5
e:
        Return 0
    End Function

    ''' <summary>
    ''' The Pas section file (Sectionfile without its extension) to the ground (outTopo) and design
    ''' (outDes) files ReadCivilSECT reads: the file's lines go to outTopo as they are, outDes is
    ''' left empty. Returns 1, or 0 when there is no such file.
    ''' </summary>
    Public Function translateSection(ByVal Sectionfile As String, ByVal outTopo As String, ByVal outDes As String) As Short
        On Error GoTo e
        If Not System.IO.File.Exists(Sectionfile & ".Pas") Then Return 0
        System.IO.File.Copy(Sectionfile & ".Pas", outTopo, True)
        System.IO.File.WriteAllText(outDes, "")
        Return 1
e:
        Return 0
    End Function
End Module
