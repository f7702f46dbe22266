Option Strict Off
Option Explicit On

''' <summary>
''' Wall init: fills the wall data of the walls vertical alignment (station, top, base) every
''' Interval metres from From to To, the top the given height above the existing ground and the
''' base the given depth under it (the ground of the existing ground grid: in format 1 the
''' ground grid, in format 2 the existing G.L grid), then saves and redraws the wall.
''' </summary>
Friend Class Wallinit
    Inherits System.Windows.Forms.Form

    Private Format2 As Boolean

    Public WriteOnly Property ViewMode_Renamed() As FormViewMode
        Set(ByVal value As FormViewMode)
            Format2 = (value = FormViewMode.vmInitWallFormat2)
        End Set
    End Property

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub Wallinit_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        On Error Resume Next
        txtFrom.Text = "0"
        txtTo.Text = RoadsVAList.lblTotal.Text
        txtInterval.Text = "5"
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Dim f As Double = Val(txtFrom.Text), t As Double = Val(txtTo.Text), stp As Double = Val(txtInterval.Text)
        If Not (IsNumeric(txtHeight.Text) And IsNumeric(txtDepth.Text)) Or stp <= 0 Or t <= f Then
            MsgBox(convertstring("Missing or wrong data", p.lang), MsgBoxStyle.OkOnly, AppVerName)
            Exit Sub
        End If
        Dim gs As New List(Of Double) From {0}, ge As New List(Of Double) From {0}
        With If(Format2, Longtdu.sdflexElevations, Longtdu.sdflexExist)
            For r As Integer = 1 To .Rows - 1
                If IsNumeric(.get_TextMatrix(r, 1)) And IsNumeric(.get_TextMatrix(r, 2)) Then gs.Add(PortVal(.get_TextMatrix(r, 1))) : ge.Add(PortVal(.get_TextMatrix(r, 2)))
            Next
        End With
        If gs.Count < 3 Then
            MsgBox(convertstring("Missing or wrong data", p.lang), MsgBoxStyle.OkOnly, AppVerName)
            Exit Sub
        End If
        Dim xs() As Double = gs.ToArray(), ys() As Double = ge.ToArray()
        With Longtdu.sdflexWallData
            .Rows = 1
            Dim s As Double = f
            Do
                Dim z As Object = 0
                OnLong(xs, ys, xs.Length - 1, s, z)
                .AddItem(vbTab & makestring(s, False) & vbTab & makestring(z + Val(txtHeight.Text), False) & vbTab & makestring(z - Val(txtDepth.Text), False) & vbTab)
                If s >= t Then Exit Do
                s = Math.Min(s + stp, t)
            Loop
            .AddItem("")
            .Change = True
        End With
        Fillnum10(Longtdu.sdflexWallData)
        RoadsVAList.UpdateWall()
        ' UpdateWallData steps the bar on from 0, as after a wall chosen in the box (ShowWall leaves it at 100).
        ew.ProgressBar.Value = 0
        RoadsVAList.UpdateWallData(RoadsVAList.cmbWallSelect.Text)
        RoadsVAList.ShowWall()
        Me.Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub
End Class
