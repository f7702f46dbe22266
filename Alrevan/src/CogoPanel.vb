Option Strict Off
Option Explicit On

''' <summary>
''' What the Geometry menu's panels share. A panel's designer stacks its input rows (points and
''' values) with AddPoint and AddValue; below them come the list the input points are taken from
''' and the results go to (Topo or Design), the mode list (Locate: nearest project point in the
''' CAD, Pick: any point in the CAD, each filling the point rows in turn), and the buttons:
''' Compute runs the panel's Compute and shows its lines in Result, Add puts the computed points
''' into the points list under new names, Report writes the lines to the report window.
''' </summary>
Friend Class CogoPanel
    Inherits System.Windows.Forms.Form

    Public WithEvents Modebox As New ListBox
    Public Topo As New RadioButton
    Public Design As New RadioButton
    Public WithEvents okbutton As New Button
    Public WithEvents addbutton As New Button
    Public WithEvents reportbutton As New Button
    Public WithEvents exitbutton As New Button
    Public Result As New TextBox

    Protected Points As New List(Of CogoPoint)
    ''' <summary>The points and lines of the last computation.</summary>
    Public ResultX As New List(Of Double), ResultY As New List(Of Double), Lines As New List(Of String)
    Private NextTop As Integer = 6

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        StartPosition = FormStartPosition.Manual
        MaximizeBox = False : MinimizeBox = False
    End Sub

    Protected Function AddPoint(ByVal Caption As String) As CogoPoint
        Dim p As New CogoPoint(Caption)
        p.Location = New Point(4, NextTop)
        Controls.Add(p)
        Points.Add(p)
        NextTop += 26
        Return p
    End Function

    Protected Function AddValue(ByVal Caption As String, Optional ByVal Width As Integer = 80) As TextBox
        Dim l As New Label, t As New TextBox
        l.Text = Caption : l.SetBounds(4, NextTop + 3, 170, 16)
        t.SetBounds(254 - Width, NextTop, Width, 20)
        Controls.Add(l) : Controls.Add(t)
        NextTop += 26
        Return t
    End Function

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        Topo.Text = "Topo" : Topo.SetBounds(4, NextTop + 4, 60, 18) : Topo.Checked = True
        Design.Text = "Design" : Design.SetBounds(66, NextTop + 4, 70, 18)
        Modebox.Items.AddRange(New Object() {"Unused", "Locate", "Pick"})
        Modebox.SetBounds(150, NextTop, 104, 46)
        okbutton.Text = "Compute" : okbutton.SetBounds(4, NextTop + 52, 60, 24)
        addbutton.Text = "Add" : addbutton.SetBounds(68, NextTop + 52, 60, 24)
        reportbutton.Text = "Report" : reportbutton.SetBounds(132, NextTop + 52, 60, 24)
        exitbutton.Text = "Exit" : exitbutton.SetBounds(196, NextTop + 52, 58, 24)
        Result.Multiline = True : Result.ReadOnly = True : Result.ScrollBars = ScrollBars.Vertical
        Result.SetBounds(4, NextTop + 82, 250, 150)
        Controls.AddRange(New Control() {Topo, Design, Modebox, okbutton, addbutton, reportbutton, exitbutton, Result})
        ClientSize = New Size(258, NextTop + 238)
        Modebox.SelectedIndex = 0
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>The points list the panel of this form reads and adds to.</summary>
    Public Shared Function PointsList(ByVal Form As Form) As List(Of MyTopo.TDpoints)
        Dim p As CogoPanel = TryCast(Form, CogoPanel)
        If p IsNot Nothing AndAlso p.Design.Checked Then Return MyTopo.Dpontslist
        Return MyTopo.Tpontslist
    End Function

    ''' <summary>Computes the panel's results from its inputs; throws on missing or wrong input.</summary>
    Protected Overridable Sub Compute()
    End Sub

    Protected Function Num(ByVal Box As TextBox) As Double
        If Not IsNumeric(Box.Text.Replace(",", ".")) AndAlso Not IsNumeric(Box.Text) Then Throw New FormatException(Box.Text)
        Return Box.Text.ToDouble()
    End Function

    Protected Function Ang(ByVal Box As TextBox) As Double
        Return Cogo.AngleIn(Box.Text)
    End Function

    Protected Sub Out(ByVal Caption As String, ByVal Value As String)
        Lines.Add(Caption & ": " & Value)
    End Sub

    Protected Sub OutPoint(ByVal Caption As String, ByVal X As Double, ByVal Y As Double)
        ResultX.Add(X) : ResultY.Add(Y)
        Lines.Add(Caption & ": X " & makeC(X) & "  Y " & makeC(Y))
    End Sub

    ''' <summary>The points named in Box ("1,5,7" or ranges "10-25") from the points list, 1-based.</summary>
    Protected Function ListedPoints(ByVal Box As TextBox) As Ebordertype
        Dim found As Ebordertype
        ReDim found.points(30)
        For Each entry As String In Split(Box.Text, ",")
            If Trim(entry) <> "" Then analyzeFROMTO(Trim(entry), found, PointsList(Me))
        Next
        Return found
    End Function

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim param As GeneralParameters.Parameters
        generalParam.readparameters(param)
        ResultX.Clear() : ResultY.Clear() : Lines.Clear()
        Try
            Compute()
        Catch ex As Exception
            ResultX.Clear() : ResultY.Clear() : Lines.Clear()
            Lines.Add(convertstring("Missing or wrong data", param.lang))
        End Try
        If Lines.Count = 0 Then Lines.Add(convertstring("No solution", param.lang))
        Result.Text = Join(Lines.ToArray(), vbCrLf)
    End Sub

    ''' <summary>Adds the computed points to the chosen points list, each under the next free name.</summary>
    Private Sub addbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles addbutton.Click
        If ResultX.Count = 0 Then Exit Sub
        Dim surface As GlobalEnums.SurfacesType = If(Design.Checked, GlobalEnums.SurfacesType.Design, GlobalEnums.SurfacesType.Topography)
        surfaceFrm.InitFormData(surface, False)
        For i As Integer = 0 To ResultX.Count - 1
            Dim name As String = If(Design.Checked, designselect(), toposelect())
            surfaceFrm.AddRowToList(name, ResultX(i), ResultY(i), -999)
            Result.AppendText(vbCrLf & "+ " & name)
        Next
        Try
            cil(LayersName(If(Design.Checked, "Designpointsnames", "Topopointsnames"))) = True
        Catch ex As Exception
        End Try
        ResultX.Clear() : ResultY.Clear()
        gchange = True
    End Sub

    ''' <summary>The lines of the last computation as the report (.rptn) in the report window.</summary>
    Private Sub reportbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles reportbutton.Click
        If Lines.Count = 0 Then Exit Sub
        If Dir(project & ".rptn") <> "" Then Kill(project & ".rptn")
        Dim rows As New List(Of String) From {" ", Text, "+---------------------------------------------------------------------+"}
        rows.AddRange(Lines)
        rows.AddRange(New String() {"+---------------------------------------------------------------------+", " ", "***"})
        For Each r As String In rows
            If Not geom.greportaddnew(r) Then Exit Sub
        Next
        loader = Geom_report
        Compatibility.VB6.Support.ShowForm(greport, 0, Me)
    End Sub

    ''' <summary>Draws a line of the result in the drawing, on the current layer.</summary>
    Protected Sub DrawLine(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Try
            Dim p1() As Double = {x1, y1, 0}, p2() As Double = {x2, y2, 0}
            acadapp.ActiveDocument.ModelSpace.AddLine(p1, p2)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Locate or Pick: the CAD answers for each point row in turn until the user ends.</summary>
    Private Sub Modebox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Modebox.SelectedIndexChanged
        If Modebox.SelectedIndex <= 0 Then Exit Sub
        Try
            For Each p As CogoPoint In Points
                If Modebox.SelectedIndex = 1 Then
                    Dim xy(2) As Double, name As String = ""
                    If Not a14locatepoint(xy, name, p.Caption.Text & ":") Then Exit For
                    p.SetPoint(name, xy(0), xy(1))
                Else
                    Dim pick As Object = acadapp.ActiveDocument.Utility.GetPoint(, p.Caption.Text & ":")
                    p.SetPoint("<Noname>", pick(0), pick(1))
                End If
            Next
        Catch ex As Exception
        End Try
        Modebox.SelectedIndex = 0
    End Sub

    Private Sub exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles exitbutton.Click
        Call Close_Pane()
        Close()
    End Sub
End Class
