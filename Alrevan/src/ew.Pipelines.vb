Option Strict Off
Option Explicit On

''' <summary>
''' The pipes vertical toolbar of the main window (commands 1231 to 1233), the counterpart of the
''' roads vertical one: they act on the pipelines sections form.
''' </summary>
Partial Friend Class ew

    ''' <summary>Saves the project from the sections form (its grids first).</summary>
    Private Sub Pipes_savebutton_Click()
        If isPipesSectionsFormLoad Then PipesSectionsAcad_frm.SaveProject()
    End Sub

    ''' <summary>Prints the sections: the sections output dialog in its print mode.</summary>
    Private Sub Pipe_Print_button_Click()
        If Not isPipesSectionsFormLoad Then Exit Sub
        gPipesPrintSect = True
        Dim f As New PipesDXF
        f.ShowDialog()
    End Sub

    ''' <summary>Writes the sections to DXF files: the sections output dialog.</summary>
    Private Sub Pipe_DXF_button_Click()
        If Not isPipesSectionsFormLoad Then Exit Sub
        gPipesPrintSect = False
        Dim f As New PipesDXF
        f.ShowDialog()
    End Sub

End Class
