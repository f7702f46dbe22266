' A dialog that shows the auto-design stations of the pipeline picked in PipesSectionsAcad_frm's
' combo box in a grid, lets the user edit or clear them, and writes them back on OK. Load and save
' each resolve the pipeline name to an ID through GetpipesID, so that combo box must keep the same
' name while the dialog is open. The grid keeps a header in row 0, data from row 1, and one
' trailing blank row.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class Pipes_designRange
	Inherits System.Windows.Forms.Form
	Protected Overrides Sub OnVisibleChanged(ByVal e As System.EventArgs)
		MyBase.OnVisibleChanged(e)
		' The skin is re-applied every time the form becomes visible, not only on its first show.
		If Me.Visible Then ew.SkinFrameworEw.ApplyWindow(Me.Handle.ToInt32)
	End Sub
	Private Sub Exitbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Exitbutton.Click
		Me.Close()
	End Sub

    Private Sub Pipes_designRange_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo err_
        If AppVerEnum = AppVer.Acad Then
            Me.Icon = My.Resources.CC10
        Else
            Me.Icon = My.Resources.zwcadcivil
        End If
        Dim errors As Boolean

        Dim pipelineToModify As String, pipeID As Short

        pipelineToModify = PipesSectionsAcad_frm.cmbPipelineName.Text

        pipeID = GetpipesID(pipesdb, pipelineToModify, errors)


        Dim i As Short
        Dim Stations As Single(), OR_cut As Single(), OR_fill As Single(), Decleration As Single()

        Dim nStations As Short




        ' The arrays come back 1-based, and the loop below reads indices 1 to nStations.
        GetAutoDesignStations(pipeID, Stations, OR_cut, OR_fill, Decleration, nStations)


        TooldH.AutoSize = False

        TooldH.ImageScalingSize = imageScalingSize
        TooldH.AutoSize = True
        TooldH.Renderer = New ToolStripOverride
        '----------------------------------------------------------
        If nStations > 0 Then

            ' Each AddItem appends a row, but the values go into row i. The grid therefore always
            ' has one more row than the data. With Rows starting at 2 and 3 stations, rows 1-3
            ' hold data and row 4 stays blank.
            For i = 1 To nStations
                Stlist.AddItem("")
                Stlist.TextMatrix(i, 0) = Stations(i)
                Stlist.TextMatrix(i, 1) = OR_cut(i)
                Stlist.TextMatrix(i, 2) = OR_fill(i)
                Stlist.TextMatrix(i, 3) = Decleration(i)
            Next

        End If


        Exit Sub
' On any error the message is shown and the dialog stays open, with whatever rows were filled so
' far.
err_:

        MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppVerName)
        Err.Clear()

    End Sub

    Private Sub okbutton_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles okbutton.Click
        On Error GoTo err_


        Dim Stations(), OR_cutDes(), OR_fillDes(), Decleration() As Single
        Dim errors As Boolean
        Dim i, nStations As Short
        Dim pipelineToModify As String, pipeID As Short

        pipelineToModify = PipesSectionsAcad_frm.cmbPipelineName.Text

        pipeID = GetpipesID(pipesdb, pipelineToModify, errors)

        ' Rows = 5 gives nStations = 3, so row 4, the trailing blank row, is skipped. With only
        ' the header and blank row, nothing is written and the stored stations stay as they were.
        If Stlist.Rows > 2 Then
            nStations = Stlist.Rows - 2
            ' Index 0 of each array stays unused, which matches the 1-based layout that
            ' GetAutoDesignStations returns.
            ReDim Stations(nStations), OR_cutDes(nStations), OR_fillDes(nStations), Decleration(nStations)
            For i = 1 To Stlist.Rows - 2
                ' Option Strict Off converts the cell text to Single. Non-numeric text raises an
                ' error that jumps to err_, and the dialog stays open without saving.
                Stations(i) = Stlist.TextMatrix(i, 0)
                OR_cutDes(i) = Stlist.TextMatrix(i, 1)
                OR_fillDes(i) = Stlist.TextMatrix(i, 2)
                Decleration(i) = Stlist.TextMatrix(i, 3)
            Next




            SetAutoDesignStations(pipeID, Stations, OR_cutDes, OR_fillDes, Decleration, nStations)
        End If
        ' The dialog closes whether or not anything was saved.
        Me.Close()
        Exit Sub
err_:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation, AppVerName)
        Err.Clear()
    End Sub

    Private Sub TooldH_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TooldH.ItemClicked


        Dim intResponse As Short
        Dim ButtonName As String
        ButtonName = e.ClickedItem.Name

        Select Case ButtonName
            Case "del"
                intResponse = MsgBox("About to erase all table data. Do you want to continue?", MsgBoxStyle.OkCancel, AppVerName)

                If intResponse = MsgBoxResult.Ok Then
                    ' Setting Rows to 1 keeps only the header, and setting it to 2 adds back the
                    ' blank row. This is the empty state that okbutton_Click saves nothing from.
                    ' Stored data changes only when OK is clicked.
                    Stlist.Rows = 1
                    Stlist.Rows = 2
                End If

        End Select

    End Sub
End Class
