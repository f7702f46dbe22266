Option Strict Off
Option Explicit On

''' <summary>
''' Defines the cross sections of the current road: one every interval metres from the first to
''' the last station (the road's length when none is given) and, when asked, one at each IP's
''' station. Stations the road already has are kept; new ones are named by their station and
''' added to &lt;road&gt;names in station order.
''' </summary>
Partial Friend Class RoadSectConfig
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub RoadSectConfig_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim ip() As String, X(), Y() As Double, c1(), r(), c2() As Single, n As Short, tot As Object, ox, oy As Object
        FromText.Text = "0"
        If GEtRoadData(ip, X, Y, c1, r, c2, n, Globalvalue, False, "") AndAlso n > 1 Then
            RoadCenterLine.OnCenterLine(X, Y, c1, r, c2, n, 0, 0, ox, oy, tot)
            ToText.Text = makestring(tot, False)
        End If
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim a As Double = MyCsng(ConvertPoint(FromText.Text)), b As Double = MyCsng(ConvertPoint(ToText.Text)), d As Double = MyCsng(ConvertPoint(StepText.Text))
        If d <= 0 Or b < a Then
            MsgBox("Wrong data", MsgBoxStyle.Exclamation, AppVerName)
            Exit Sub
        End If
        Dim st As New SortedSet(Of Double)
        Dim s As Double = a
        Do While s < b - 0.0001
            st.Add(Math.Round(s, 3)) : s += d
        Loop
        st.Add(Math.Round(b, 3))
        If AtIP.Checked Then
            Dim ip() As String, X(), Y() As Double, c1(), r(), c2() As Single, n As Short, si, o, ins As Object
            If GEtRoadData(ip, X, Y, c1, r, c2, n, Globalvalue, False, "") Then
                For i As Integer = 2 To n - 1
                    RoadCenterLine.Oncenterline2A(X, Y, c1, r, c2, n, X(i), Y(i), si, o, ins)
                    If si >= a And si <= b Then st.Add(Math.Round(CDbl(si), 3))
                Next
            End If
        End If
        AddSections(st)
        Close()
    End Sub

    ''' <summary>Adds the stations the road lacks to its sections list and renumbers the list by station.</summary>
    Public Shared Sub AddSections(ByVal st As IEnumerable(Of Double))
        Try
            Dim t As String = Globalvalue & "names"
            Dim have As New Dictionary(Of Double, Boolean)
            Dim rs As DAO.Recordset = db.OpenRecordset("select * from [" & t & "]", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Do While Not rs.EOF
                have(MyCsng(ConvertPoint(rs.Fields("st").Value & ""))) = True
                rs.MoveNext()
            Loop
            For Each s As Double In st
                If have.ContainsKey(CSng(s)) Then Continue For
                rs.AddNew()
                rs.Fields("st").Value = CStr(CSng(s)) ' as the section tables write and find it (trim(st) = "50")
                rs.Fields("name").Value = makestring(s, False)
                rs.Fields("hide1").Value = ""
                rs.Fields("indexput").Value = 0
                rs.Fields("UpdateSect").Value = True
                rs.Update()
            Next
            rs.Close()
            rs = db.OpenRecordset("select * from [" & t & "]", DAO.RecordsetTypeEnum.dbOpenDynaset)
            Dim l As New List(Of Single)
            Do While Not rs.EOF
                l.Add(MyCsng(ConvertPoint(rs.Fields("st").Value & ""))) : rs.MoveNext()
            Loop
            l.Sort()
            rs.MoveFirst()
            Do While Not rs.EOF
                rs.Edit() : rs.Fields("indexput").Value = l.IndexOf(MyCsng(ConvertPoint(rs.Fields("st").Value & ""))) + 1 : rs.Update()
                rs.MoveNext()
            Loop
            rs.Close()
            RoadSection.Roadselect_SelectedIndexChanged(RoadSection.Roadselect, New EventArgs())
        Catch
        End Try
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close()
    End Sub
End Class
