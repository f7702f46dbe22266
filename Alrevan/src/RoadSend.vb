Option Strict Off
Option Explicit On

''' <summary>
''' Chooses cross sections of the current road (the rows of the sections list). OK gives
''' NoCancel = True (and flagsendto; flagexall when every section is chosen), ROWS3/ROWS4 per list row (station; 2 when chosen), ROWS8/ROWS2 the chosen
''' stations and names (1-based); when a send was prepared (Tab1 set by SendForAll or a closure
''' box), the value is copied from the shown section to the chosen ones: the column colL (value
''' vall, or the shown section's own when none), or all the rows of Tab1 at the station when the
''' whole item is sent (ONE1 2, or no column). Titled "Delete Sections", it deletes the chosen sections.
''' </summary>
Partial Friend Class RoadSend
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub RoadSend_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        NoCancel = False
        SectList.Items.Clear()
        With RoadSection.SectionsList
            For r As Integer = 1 To .Rows - 1
                If .get_TextMatrix(r, 2) = "" Then Exit For ' the list's empty last row (Extract's list has none)
                SectList.Items.Add(.get_TextMatrix(r, 1) & "  " & .get_TextMatrix(r, 2))
            Next
        End With
    End Sub

    Private Sub AllButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AllButton.Click
        For i As Integer = 0 To SectList.Items.Count - 1
            SectList.SetItemChecked(i, True)
        Next
    End Sub

    Private Sub NoneButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NoneButton.Click
        For i As Integer = 0 To SectList.Items.Count - 1
            SectList.SetItemChecked(i, False)
        Next
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim n As Integer = SectList.Items.Count
        ReDim ROWS3(n) : ReDim ROWS4(n) : ReDim ROWS8(0) : ReDim ROWS2(0)
        Dim k As Integer = 0
        With RoadSection.SectionsList
            For i As Integer = 1 To n
                ROWS3(i) = MyCsng(ConvertPoint(.get_TextMatrix(i, 2)))
                If SectList.GetItemChecked(i - 1) Then
                    ROWS4(i) = 2
                    k += 1
                    ReDim Preserve ROWS8(k) : ReDim Preserve ROWS2(k)
                    ROWS8(k) = ROWS3(i) : ROWS2(k) = .get_TextMatrix(i, 1)
                End If
            Next
        End With
        NoCancel = True : flagsendto = True : flagexall = (k = n)
        If Text = "Delete Sections" Then
            DeleteSections(k)
        ElseIf Tab1 <> "" Then
            Send(k)
        End If
        Tab1 = ""
        Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        NoCancel = False : flagsendto = False
        Close()
    End Sub

    ''' <summary>Deletes the chosen sections from all the road's section tables and reloads the list.</summary>
    Private Sub DeleteSections(ByVal k As Integer)
        For i As Integer = 1 To k
            For Each t As String In {"names", "exist1", "basin1", "structure1", "DITCHL1", "DITCHR1", "Super", "Berma", "Utilities", "land", "Beside", "SideSlope", "sectLayers", "slopeLayer"}
                Try
                    Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pSt Double; delete * from [" & Globalvalue & t & "] where val(st)=[pSt]")
                    q.Parameters(0).Value = Val(makestring(ROWS8(i), False)) : q.Execute() ' by value: names keeps "50.00", exist1 "50"
                Catch
                End Try
            Next
        Next
        RoadSection.Roadselect_SelectedIndexChanged(RoadSection.Roadselect, New EventArgs())
    End Sub

    Private Sub Send(ByVal k As Integer)
        Try
            Dim src As String = Trim(RoadSection.station2.Text)
            Dim whole As Boolean = ONE1 = 2 Or colL = "" Or {"berma", "sideslope", "edgeslopes", "beside"}.Contains(LCase(colL))
            Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & Tab1 & "]", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Dim rows As New List(Of Object())
            Dim v As String = vall
            Do While Not rs.EOF
                If Trim(rs.Fields("st").Value & "") = src Or (IsNumeric(rs.Fields("st").Value & "") AndAlso MyCsng(ConvertPoint(rs.Fields("st").Value & "")) = MyCsng(ConvertPoint(src))) Then
                    Dim a(rs.Fields.Count - 1) As Object
                    For f As Integer = 0 To rs.Fields.Count - 1
                        a(f) = rs.Fields(f).Value
                    Next
                    rows.Add(a)
                    If Not whole And v = "" Then v = rs.Fields(colL).Value & ""
                End If
                rs.MoveNext()
            Loop
            For i As Integer = 1 To k
                Dim t As String = makestring(ROWS8(i), False)
                If t = makestring(MyCsng(ConvertPoint(src)), False) Then Continue For
                Dim q As DAO.QueryDef
                If whole Then
                    q = db.CreateQueryDef("", "PARAMETERS pSt Text; delete * from [" & Tab1 & "] where st=[pSt]")
                    q.Parameters(0).Value = t : q.Execute()
                    For Each a As Object() In rows
                        rs.AddNew()
                        For f As Integer = 0 To a.Length - 1
                            If Not IsDBNull(a(f)) Then rs.Fields(f).Value = a(f)
                        Next
                        rs.Fields("st").Value = t
                        rs.Update()
                    Next
                Else
                    q = db.CreateQueryDef("", "PARAMETERS pV Text, pSt Text; update [" & Tab1 & "] set [" & colL & "]=[pV] where st=[pSt]")
                    q.Parameters(0).Value = v : q.Parameters(1).Value = t : q.Execute()
                End If
                q = db.CreateQueryDef("", "PARAMETERS pSt Text; update [" & Globalvalue & "names] set updatesect=True where st=[pSt]")
                q.Parameters(0).Value = t : q.Execute()
            Next
        Catch
        End Try
    End Sub
End Class
