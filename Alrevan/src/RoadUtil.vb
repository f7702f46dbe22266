Option Strict Off
Option Explicit On

''' <summary>
''' The road utilities window; what it does follows convertCivil.Sender1 when it opens. For
''' "Rotate_points" it turns the points' blocks to the nearest line of the chosen layer. The
''' other modes (section and profile utilities) are handled by OtherModeLoad and OtherModeOk.
''' </summary>
Partial Friend Class RoadUtil
    Inherits System.Windows.Forms.Form
    Private Mode As String

    Partial Private Sub OtherModeLoad(ByVal mode As String)
    End Sub
    Partial Private Sub OtherModeOk(ByVal mode As String)
    End Sub

    Private Sub RoadUtil_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(p)
        Mode = convertCivil.Sender1
        If Mode = "Rotate_points" Then
            Me.Text = convertstring("Rotate by line at layer", p.lang)
            On Error Resume Next
            For Each l As Object In acadapp.ActiveDocument.Layers
                LayerList.Items.Add(l.Name)
            Next
            If LayerList.Items.Count > 0 Then LayerList.SelectedIndex = 0
        Else
            OtherModeLoad(Mode)
        End If
    End Sub

    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        If Mode = "Rotate_points" Then
            If LayerList.Text <> "" Then RotateBlocks.RotateByLayer(LayerList.Text)
            Me.Close()
        Else
            OtherModeOk(Mode)
        End If
    End Sub

    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
        Me.Close()
    End Sub

End Class
