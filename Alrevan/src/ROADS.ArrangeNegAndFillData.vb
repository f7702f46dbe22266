Option Strict Off
Option Explicit On

Partial Module ROADS

    ' The section point numbers (indexput) of points in any order, by their offsets: left points
    ' end at 40, the centre (offset 0) takes 41 and right points start at 42, as ReadCivilSECT
    ' numbers them.
    Private Function SideIndexput(ByVal offs As List(Of Single)) As Short()
        Dim ord() As Integer = Enumerable.Range(0, offs.Count).OrderBy(Function(i) offs(i)).ToArray()
        Dim nL As Integer = offs.Where(Function(v) v < 0).Count()
        Dim r(offs.Count - 1) As Short, nx As Integer = 42
        For k As Integer = 0 To ord.Length - 1
            Dim o As Single = offs(ord(k))
            If o < 0 Then
                r(ord(k)) = Math.Max(1, 41 - nL + k)
            ElseIf o = 0 And k = nL Then
                r(ord(k)) = 41
            Else
                r(ord(k)) = Math.Min(81, nx) : nx += 1
            End If
        Next
        Return r
    End Function

    ''' <summary>Numbers the points of every station of the names list Rec in the section table by their offsets (SideIndexput).</summary>
    Public Sub ArrangeNeg(ByRef Rec As DAO.Recordset, ByVal table As String)
        Try
            If Rec.RecordCount = 0 Then Exit Sub
            Rec.MoveFirst()
            Do While Not Rec.EOF
                Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Text; select * from [" & table & "] where trim(st)=[pSt]")
                q.Parameters(0).Value = Trim(Rec.Fields("st").Value & "")
                Dim rs As DAO.Recordset = q.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenDynaset)
                Dim offs As New List(Of Single)
                Do While Not rs.EOF
                    offs.Add(MyCsng(rs.Fields("offset").Value & ""))
                    rs.MoveNext()
                Loop
                If offs.Count > 0 Then
                    Dim ix() As Short = SideIndexput(offs)
                    rs.MoveFirst()
                    For k As Integer = 0 To ix.Length - 1
                        rs.Edit()
                        rs.Fields("indexput").Value = ix(k)
                        rs.Update()
                        rs.MoveNext()
                    Next
                End If
                rs.Close()
                Rec.MoveNext()
            Loop
        Catch ex As Exception
            Logger.LogError("ArrangeNeg " & table & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the station gathered from a sections file: ground (S3) to EXIST1 (ii), design (S2)
    ''' to BASIN1 (bc), structure (S1) to structure1 (aw), numbered by offset; then empties them.
    ''' </summary>
    Public Sub FillData(ByRef ii As DAO.Recordset, ByRef S3 As Section, ByRef bc As DAO.Recordset, ByRef S2 As Section, ByRef aw As DAO.Recordset, ByRef S1 As Section)
        WriteSection(ii, S3)
        WriteSection(bc, S2)
        WriteSection(aw, S1)
    End Sub

    Private Sub WriteSection(ByRef rs As DAO.Recordset, ByRef s As Section)
        Dim offs As New List(Of Single), el As New List(Of Single)
        For k As Integer = 0 To 80
            If s.INDEXPUT(k) <> 0 Then offs.Add(s.offset(k)) : el.Add(s.Elev(k))
        Next
        If offs.Count > 0 Then
            Dim ix() As Short = SideIndexput(offs)
            For k As Integer = 0 To offs.Count - 1
                rs.AddNew()
                rs.Fields("st").Value = s.st
                rs.Fields("offset").Value = offs(k)
                rs.Fields("Elevation").Value = el(k)
                rs.Fields("INDEXPUT").Value = ix(k)
                rs.Update()
            Next
        End If
        Array.Clear(s.offset, 0, s.offset.Length)
        Array.Clear(s.Elev, 0, s.Elev.Length)
        Array.Clear(s.INDEXPUT, 0, s.INDEXPUT.Length)
    End Sub

    ' Adds the offset/level pairs of one line of a sections file (from column 21) to a section at
    ' slot idx (1-based, moves on); wide: the .Sec layout of Savesect (13 columns a pair, level in
    ' thousandths), else the CS-out layout (12 columns, hundredths). Left, right: the offset range.
    Private Function AddPairs(ByRef s As Section, ByVal line As String, ByVal wide As Boolean, ByRef idx As Short, ByRef right As Single, ByRef left As Single) As Boolean
        Dim w As Integer = If(wide, 13, 12)
        For n As Integer = 0 To 4
            Dim p As Integer = 21 + n * w
            Dim o As String = Trim(Mid(line, p, 6)), e As String = Trim(Mid(line, p + w - 6, 6))
            If o = "" Or e = "" Or Not IsNumeric(o) Or Not IsNumeric(e) Or idx < 1 Or idx > 81 Then Continue For
            s.offset(idx - 1) = Val(o) / 100
            s.Elev(idx - 1) = Val(e) / If(wide, 1000, 100)
            s.INDEXPUT(idx - 1) = idx
            right = Math.Max(right, s.offset(idx - 1)) : left = Math.Min(left, s.offset(idx - 1))
            idx += 1
            AddPairs = True
        Next
    End Function

    ''' <summary>One CS-out line of a layer (station in hundredths) into its section; Inflag set once it has points; fx / fv the right / left offset range.</summary>
    Public Sub FILLinARRCSout(ByRef rs As DAO.Recordset, ByRef S As Section, ByVal line As String, ByRef Inflag As Boolean, ByVal station As Single, ByRef fx As Single, ByRef fv As Single, ByRef idx As Short)
        S.st = station / 100
        If AddPairs(S, line, False, idx, fx, fv) Then Inflag = True
    End Sub

    ''' <summary>One line of a Sec / CS-out file (station in hundredths) into the section; changed set once it has points; iEnd / iStart the offset range.</summary>
    Public Sub FILLinARRCSoutNew(ByRef xName As DAO.Recordset, ByRef sections As Section, ByVal line As String, ByRef changed As Boolean, ByVal station As Single, ByRef iEnd As Single, ByRef iStart As Single, ByRef GSizeH As Short)
        sections.st = station / 100
        If AddPairs(sections, line, Len(line) > 82, GSizeH, iEnd, iStart) Then changed = True
    End Sub

End Module
