' A dialog with two modes, chosen by TcoorDcoorFunctions.SecScaleFormsender. In mode 1, loading
' fills SysList from GetCoordSystems, and OK passes the chosen system's dx and dy to
' ConvertToNewCoordSystem for tcoor.Coorlist. In any other mode, OK passes the PortVal values of
' sh and sl to TSECT1.dxf_section. Errors appear in a message box.
Option Strict Off
Option Explicit On
Friend Class secscales
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Names, dx and dy are filled together by GetCoordSystems and read from index 1 to nums, so
	''' the same index gives a system's name and its offsets.
	''' </summary>
	Private Names() As String
	Private dx() As Double
	Private dy() As Double
	Private nums As Short
	Private Sub Cancelbutton_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cancelbutton_Renamed.Click
		
		Me.Close()
		
	End Sub
	Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
		MyBase.OnVisibleChanged(e)
		
		If Me.Visible Then
			ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
		End If
		
	End Sub

    Private Sub secscales_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim n As Object
        Dim par As GeneralParameters.Parameters
        On Error GoTo error1
        GlobalParams.generalParam.readparameters(par)
        If TcoorDcoorFunctions.SecScaleFormsender = 1 Then
            Name_Renamed.Visible = False
            NewSysPic.Visible = True
            TcoorDcoorFunctions.GetCoordSystems(Names, dx, dy, nums)
            If nums > 0 Then
                SysList.Enabled = True
                ' The list gets entries 1 to nums in order, so list position k holds array entry
                ' k+1.
                For n = 1 To nums
                    SysList.Items.Add(Names(n))
                Next n
                SysList.SelectedIndex = 0
            End If
        End If
        Exit Sub
error1:
        MsgBox(Err.Description)
    End Sub

    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        Dim j As Short
        On Error GoTo error1
        If TcoorDcoorFunctions.SecScaleFormsender = 1 Then
            If nums > 0 Then
                ' Turns the zero-based selection into the array index, e.g. the second item (index
                ' 1) reads dx(2) and dy(2).
                j = SysList.SelectedIndex + 1
                TcoorDcoorFunctions.ConvertToNewCoordSystem(tcoor.Coorlist, dx(j), dy(j))
            End If
        Else
            ' Minimized during the export; on an error the handler below restores it.
            DesignSectionPicture.WindowState = 1
            TSECT1.dxf_section(PortVal(sh.Text), PortVal(sl.Text))
            DesignSectionPicture.WindowState = 0
        End If
        ' Reached only when no error occurred, so on an error the dialog stays open.
        Close()
        Exit Sub
error1:
        If TcoorDcoorFunctions.SecScaleFormsender <> 1 Then DesignSectionPicture.WindowState = 0
        MsgBox(Err.Description)
    End Sub

End Class
