Option Strict Off
Option Explicit On

''' <summary>
''' The extract options of the current road (roadslist.param: attach, by, get-all digits and the
''' step, as the extract screen reads them; also EACH0, Each1, EaCH2, STEP6 and the parameters).
''' </summary>
Partial Friend Class RoadExtractSTAT
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub RoadExtractSTAT_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        AttachCheck.Checked = EACH0 <> 0
        ByTypicals.Checked = Each1 <> 0
        GetTopoCheck.Checked = EaCH2 <> 0
        StepText.Text = CStr(If(STEP6 = 0, 20, STEP6))
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        EACH0 = If(AttachCheck.Checked, 1, 0) : Each1 = If(ByTypicals.Checked, 1, 0) : EaCH2 = If(GetTopoCheck.Checked, 1, 0)
        STEP6 = CShort(Math.Max(1, Val(ConvertPoint(StepText.Text))))
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        p.Attach6 = EACH0 : p.Each1 = Each1 : p.EaCH2 = EaCH2 : p.Step1 = STEP6
        GlobalParams.generalParam.writeparameters(p)
        Try
            Dim q As DAO.QueryDef = db.CreateQueryDef("", "PARAMETERS pP Text, pR Text; update roadslist set param=[pP] where road=[pR]")
            q.Parameters(0).Value = EACH0 & Each1 & EaCH2 & STEP6 : q.Parameters(1).Value = Globalvalue
            q.Execute()
        Catch
        End Try
        Close()
    End Sub

    Private Sub Exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Exitbutton.Click
        Close()
    End Sub
End Class
