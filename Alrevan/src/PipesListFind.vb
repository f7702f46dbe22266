' Searches column 0 of the Pipes_list grid for a row exactly equal to the typed text, then selects
' and scrolls to it and closes the dialog. If nothing matches, a message is shown and the dialog
' stays open. Runtime errors are cleared silently.
Option Strict Off
Option Explicit On
Imports ExtensionsUI

Friend Class PipesListFind
	Inherits System.Windows.Forms.Form
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
    ' Do NOT remove this function, this is where the dialog is set
    ' to the correct application's window. '
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then
            My.Forms.ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
        End If
    End Sub
	Private Sub cmdFind_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFind.Click
		On Error GoTo cmd_cancel
		Call FindPipeline((txtFindText.Text))
		
		Exit Sub
cmd_cancel: 
		Err.Clear()
		
	End Sub
	Private Sub FindPipeline(ByRef FindText As String)
		
		On Error GoTo errfind
		Dim I, rows As Short
		
		' Row 0 is never compared, so with only that one row, rows is 0 and the search falls
		' straight through to the not-found message.
		rows = CShort(Pipes_list.listpipes.Rows - 1)
		
		
		If rows > 0 Then
			
			For I = 1 To rows
				' Only a whole-cell equality counts; partial text never matches.
				If Pipes_list.listpipes.TextMatrix(I, 0) = FindText Then
					
					Pipes_list.listpipes.row = I
					Pipes_list.listpipes.TopRow = I
					Pipes_list.listpipes.Redraw = False
					
					Pipes_list.listpipes.Redraw = True
                    Call PaintROW(Pipes_list.listpipes, CShort(2), CShort(0))
					
					Pipes_list.listpipes.Redraw = True
					' Closing only on a match leaves the dialog open for another attempt after a
					' miss.
					Me.Close()
					Exit Sub
				End If
				
			Next I
		End If
		
		MsgBox("Pipe not found!", MsgBoxStyle.OkOnly, AppVerName)
		
		Exit Sub
errfind: 
		Err.Clear()
	End Sub
End Class
