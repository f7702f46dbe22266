' Lets the user edit crossing types (type, description and minimum clearance) in a grid that is
' backed by the cross_type table of the shared pipes database. On load, the form opens and checks
' the database, then fills the grid from the table, keeping a blank last row for new entries. OK
' validates the clearances, deletes every stored record, writes back each row that has a type and
' description, and closes the form. Closing the form closes the database that load opened. The
' toolbar's delete and erase buttons remove the selected row or all rows.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class Crossings_status
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reapplies the skin each time the form becomes visible, passing the window handle as a 32-bit
    ''' integer.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
        MyBase.OnVisibleChanged(e)
        If Me.Visible Then
            ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
        End If
    End Sub
    ''' <summary>
    ''' Leaves the header row 0 and data row 1, then blanks row 1. For example, with Rows = 5 the
    ''' loop runs for v = 2 to 4, three removals, leaving Rows = 2.
    ''' </summary>
    Private Sub Clearallbutton_Click()
        On Error GoTo ErrHandler
        Dim v As Short
        If CrossType.Rows > 2 Then
            For v = 2 To CrossType.Rows - 1
                ' Always removes index 2 because the later rows shift up after each removal.
                Call CrossType.RemoveItem(2)
            Next
        End If
        CrossType.set_TextMatrix(1, 0, "")
        CrossType.set_TextMatrix(1, 1, "")
        CrossType.set_TextMatrix(1, 2, "")
' Also reached on normal completion, so errors and success both simply exit.
ErrHandler:
        Exit Sub
    End Sub
    Private Sub commanddelete_Click()

        On Error GoTo ErrHandler
        ' When only one data row remains, it is blanked rather than removed, so the grid keeps a
        ' row to type into.
        If CrossType.Rows > 2 Then
            Call CrossType.RemoveItem(CrossType.row)
        Else
            CrossType.set_TextMatrix(1, 0, "")
            CrossType.set_TextMatrix(1, 1, "")
            CrossType.set_TextMatrix(1, 2, "")
        End If

ErrHandler:
        Exit Sub

    End Sub
    Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click

        Me.Close()

    End Sub
    Private Sub pipes_crossings_status_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo ErrHandler

        With Me.ToolCrossingStatus
            .AutoSize = False
            .ImageScalingSize = imageScalingSize
            .AutoSize = True
            .Renderer = New ToolStripOverride()
        End With

        ' Both the open and the check must succeed before the queries below use pipesdb; any error
        ' exits the load silently.
        Call OpenpipesDB(pipesdb)
        Call Check_pipesDB(pipesdb)

        Dim crossrecord As DAO.Recordset
        Dim crossquery As Object
        Dim I As Short

        ' Trims the grid to header plus one row. For example, Rows = 4 removes row 1 twice.
        For I = 1 To CrossType.Rows - 2
            Call CrossType.RemoveItem(1)
        Next

        crossquery = pipesdb.CreateQueryDef("", "select * from cross_type")
        crossrecord = crossquery.OpenRecordset
        If crossrecord.RecordCount <> 0 Then
            ' Moving to the last record makes RecordCount cover the whole recordset before the
            ' count loop uses it.
            crossrecord.MoveLast()
            crossrecord.MoveFirst()
            For I = 1 To crossrecord.RecordCount
                ' Records with a null type are skipped, but MoveNext still advances past them.
                If Not IsDBNull(crossrecord.Fields("type").Value) Then
                    CrossType.set_TextMatrix(CrossType.Rows - 1, 0, crossrecord.Fields("type").Value)
                    CrossType.set_TextMatrix(CrossType.Rows - 1, 1, crossrecord.Fields("description").Value)
                    If Not IsDBNull(crossrecord.Fields("cross_min").Value) Then
                        CrossType.set_TextMatrix(CrossType.Rows - 1, 2, makestring(crossrecord.Fields("cross_min").Value, False))
                    Else
                        ' A missing clearance is shown as the default 0.30.
                        CrossType.set_TextMatrix(CrossType.Rows - 1, 2, "0.30")
                    End If

                    ' Appends a fresh blank row after each filled one, so writes always target
                    ' Rows - 1 and the grid ends with an empty input row.
                    CrossType.AddItem("", 0)
                End If

                crossrecord.MoveNext()

            Next I
        End If

        Exit Sub

ErrHandler:
        Exit Sub

    End Sub
    Private Sub pipes_crossings_status_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error GoTo ErrHandler
        Call Closepipesdb(pipesdb)
        Exit Sub
ErrHandler:
        Exit Sub
    End Sub
    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        On Error GoTo ErrHandler
        Dim v As Object
        Dim crossquery As Object
        Dim I As Short
        Dim Ep As Short
        Dim crossrecords As DAO.Recordset
        ' Rows 1 to Rows - 2 skip the trailing blank row. Only rows with all three cells filled
        ' are checked, and the first non-numeric clearance cancels the save.
        For Ep = 1 To CrossType.Rows - 2
            If CrossType.get_TextMatrix(Ep, 0) <> "" And CrossType.get_TextMatrix(Ep, 1) <> "" And CrossType.get_TextMatrix(Ep, 2) <> "" Then
                If Not IsNumeric(CrossType.get_TextMatrix(Ep, 2)) Then
                    MsgBox("The clearance in row " & Ep & " must be a number.")
                    Exit Sub
                End If
            End If
        Next
        crossquery = pipesdb.CreateQueryDef("", "select * from cross_type")
        crossrecords = crossquery.OpenRecordset
        ' Clears the entire table before the grid contents are re-inserted.
        If crossrecords.RecordCount <> 0 Then
            crossrecords.MoveLast()
            v = crossrecords.RecordCount
            crossrecords.MoveFirst()
            For I = 1 To v
                crossrecords.Delete()
                crossrecords.MoveNext()
            Next I
        End If
        '==========
        For Ep = 1 To CrossType.Rows - 2
            crossrecords.AddNew()
            If CrossType.get_TextMatrix(Ep, 0) <> "" And CrossType.get_TextMatrix(Ep, 1) <> "" Then
                crossrecords.Fields("type").Value = Trim(CrossType.get_TextMatrix(Ep, 0))
                crossrecords.Fields("description").Value = Trim(CrossType.get_TextMatrix(Ep, 1))
                ' A blank clearance is stored as 0.3, matching the default shown on load.
                If CrossType.get_TextMatrix(Ep, 2) <> "" Then
                    crossrecords.Fields("cross_min").Value = CSng(CrossType.get_TextMatrix(Ep, 2))
                Else
                    crossrecords.Fields("cross_min").Value = 0.3
                End If

                crossrecords.Update()
            End If
        Next
        ' Closing raises FormClosed, which closes pipesdb.
        Me.Close()
        Exit Sub

ErrHandler:
        Exit Sub

    End Sub
	Private Sub ToolCrossingStatus_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Deletebutton.Click, Erasebutton.Click
		
		Dim eventButton As System.Windows.Forms.ToolStripItem = eventSender
		On Error Resume Next
		'Build a case to test values of the button.
		Select Case eventButton.Name
			Case "Deletebutton"
                commanddelete_Click()
			Case "Erasebutton"
                Clearallbutton_Click()
			Case Else
		End Select
	End Sub
End Class
