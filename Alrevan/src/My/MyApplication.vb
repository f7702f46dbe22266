Namespace My
    ' The start of the program: the application framework creates the main window ew, whose
    ' Load event runs Main1 (splash and licence check) and Main2.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.Alrevan.ew
        End Sub
    End Class
End Namespace
