Option Strict Off
Option Explicit On

''' <summary>
''' Geometry Parameters: the settings the geometry panels read, the angle unit (gunits, 1 degrees,
''' 0 grads) and how new points are named (automatic T/D names, or numbers after the last one).
''' </summary>
Partial Friend Class GparamA

    Private Sub GparamA_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        Degrees.Checked = (p.gunits = 1)
        Grads.Checked = (p.gunits <> 1)
        Autonames.Checked = (globalauto <> 0)
        If globalauto = 0 And globalcounter > 0 Then Fromc.Text = CStr(globalcounter - 1)
    End Sub

    Private Sub okbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okbutton.Click
        Dim p As GeneralParameters.Parameters
        generalParam.readparameters(p)
        p.gunits = If(Degrees.Checked, 1, 0)
        p.Autoc = If(Autonames.Checked, 1, 0)
        generalParam.writeparameters(p)
        angleunits = p.gunits
        DegreesDistomat = p.gunits
        globalauto = p.Autoc
        ' Without automatic names a number typed here restarts the numbering after it.
        If Not Autonames.Checked And Trim(Fromc.Text) <> "" Then setnewauto(Fromc.Text)
        gchange = True
    End Sub

    Private Sub exitbutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles exitbutton.Click
        Call Close_Pane()
        Close()
    End Sub
End Class
