Option Strict Off
Option Explicit On

''' <summary>
''' Divides a water supply line into design points: at every point of its line (IP), every given
''' distance, or both; added to the design points already there or replacing them.
''' </summary>
Friend Class PipesDivisionDlg
    Inherits System.Windows.Forms.Form

    Private ReadOnly pipelineName As String

    Public Sub New(ByVal pipelineName As String)
        InitializeComponent()
        Me.pipelineName = pipelineName
        Text = " Pipe's division - " & pipelineName
    End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
    End Sub

    Private Sub PipesDivisionDlg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        txtDistance.Text = makestring(If(p.WS_EveryIntervals > 0, p.WS_EveryIntervals, 20))
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim state As GlobalEnums.PipesDivisionState = GlobalEnums.PipesDivisionState.None
        If chkEveryIp.Checked Then state = state Or GlobalEnums.PipesDivisionState.EveryIp
        If chkEveryDistance.Checked Then state = state Or GlobalEnums.PipesDivisionState.EveryDistance
        Dim dist As Single = ROADS.PortVal(txtDistance.Text)
        If state = GlobalEnums.PipesDivisionState.None Or (chkEveryDistance.Checked And dist <= 0) Then Exit Sub
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        p.WS_EveryIntervals = dist
        GlobalParams.generalParam.writeparameters(p)
        PipesSectionsAcad_frm.PipesWSDivision(state, dist, chkAdd.Checked)
        Me.Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub
End Class
