''' <summary>
''' Dialog that lists a fixed ladder of drawing scales from 1:25 to 1:50000 in column 0 of ScaleList
''' and lets the user edit a value for each scale in column 1. On load, the values come from the
''' project's .scl file, read line by line into rows starting at 1, or from Scale_Default when no
''' such file exists. OK replaces blank or non-numeric entries with Scale_Default, writes the values
''' back to the .scl file in row order and copies them into Scale_Gl. The file's line order must
''' therefore match the row order.
''' </summary>
Friend Class Config
	Inherits System.Windows.Forms.Form
	Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
		Me.Close()
	End Sub

    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        ' Reapplies the window skin each time the form becomes visible, passing the handle as a
        ' 32-bit integer.
        If Visible Then ew.SkinFrameworEw.ApplyWindow(Handle.ToInt32)
    End Sub

    Private Sub Config_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim tmp As String
		' Any error, including one raised while reading the .scl file, jumps to reterr, which only
		' closes file 1, so rows filled before the error keep their values.
		On Error GoTo reterr
		Dim i, scaleValue As Short
		Dim lai As Short
		lai = 1
		If AppVerEnum = enumAppVersion.ACAD Then
			Me.Icon = My.Resources.CC10
		Else
			Me.Icon = My.Resources.zwcadcivil
		End If

		' Each row's label is written before AddItem appends the next blank row. scaleValue
		' carries the last scale into the next loop: this loop ends at 1:300, so the next one
		' starts at 1:350.
		For i = 1 To 12
			ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(i * 25)))
			ScaleList.AddItem("")
			scaleValue = i * 25
			lai = lai + 1
		Next 
		For i = 1 To 14
			ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(scaleValue + 50)))
			ScaleList.AddItem("")
			scaleValue = scaleValue + 50
			lai = lai + 1
		Next 
		For i = 1 To 2
			ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(scaleValue + 100)))
			ScaleList.AddItem("")
			scaleValue = scaleValue + 100
			lai = lai + 1
		Next 
		
		' 1:1250 is added without advancing scaleValue, so the following loop continues from 1200
		' and gives 1:1300.
		ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(scaleValue + 50)))
		ScaleList.AddItem("")
		
		lai = lai + 1
		For i = 3 To 10
			ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(scaleValue + 100)))
			ScaleList.AddItem("")
			scaleValue = scaleValue + 100
			lai = lai + 1
		Next 
		For i = 1 To 8
			ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(scaleValue + 250)))
			ScaleList.AddItem("")
			scaleValue = scaleValue + 250
			lai = lai + 1
		Next 
		For i = 1 To 8
			ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(scaleValue + 500)))
			ScaleList.AddItem("")
			scaleValue = scaleValue + 500
			lai = lai + 1
		Next 
		ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(9000)))
		ScaleList.AddItem("")
		lai = lai + 1
		ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(10000)))
		ScaleList.AddItem("")
		lai = lai + 1
		ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(20000)))
		ScaleList.AddItem("")
		lai = lai + 1
		ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(25000)))
		ScaleList.AddItem("")
		lai = lai + 1
		ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(30000)))
		ScaleList.AddItem("")
		lai = lai + 1
		ScaleList.set_TextMatrix(lai, 0, "1:" & Trim(Str(50000)))
		ScaleList.AddItem("")
		If Dir(project & ".scl") <> "" Then
			' File number 1 is closed first so that a handle still open under that number does not
			' make FileOpen fail.
			FileClose(1)
			FileOpen(1, project & ".scl", OpenMode.Input, OpenAccess.Default, OpenShare.Default)
			i = 1
			' Line n of the file fills column 1 of row n.
			Do While Not EOF(1)
				Input(1, tmp)
				ScaleList.set_TextMatrix(i, 1, tmp)
				i = i + 1
			Loop 
			FileClose(1)
		Else
			' Stops at Rows - 2, the same range okbutton_Click saves.
			For i = 1 To ScaleList.Rows - 2
				ScaleList.set_TextMatrix(i, 1, Scale_Default(i))
			Next 
		End If
		Exit Sub
reterr: 
		FileClose(1)
	End Sub

	Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
		Try
			' Scale_Gl is cleared first so it holds only the values saved in this pass.
			Array.Clear(Scale_Gl, 0, Scale_Gl.Length)
			FileClose(1)
			FileOpen(1, project & ".scl", OpenMode.Output, OpenAccess.Default, OpenShare.Default)
			Dim i As Short
			For i = 1 To ScaleList.Rows - 2
				If (ScaleList.get_TextMatrix(i, 1) <> "") Then
					' The replaced default, not the typed text, is what gets written to the file
					' and to Scale_Gl.
					If Not IsNumeric(ScaleList.get_TextMatrix(i, 1)) Then ScaleList.set_TextMatrix(i, 1, (Scale_Default(i)))
				Else
					ScaleList.set_TextMatrix(i, 1, (Scale_Default(i)))
				End If
				PrintLine(1, ScaleList.get_TextMatrix(i, 1))
				Scale_Gl(i) = ScaleList.get_TextMatrix(i, 1)
			Next i
			FileClose(1)
			' A number typed in fromc restarts the automatic point names after it.
			setnewauto(fromc.Text)
			Me.Close()
		Catch ex As Exception
			' On failure the form stays open after the message, and Scale_Gl may hold only the
			' rows processed before the error.
			FileClose(1)
			MsgBox(ex.Message)
		End Try
	End Sub

End Class
