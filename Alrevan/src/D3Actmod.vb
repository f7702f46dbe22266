Option Strict Off
Option Explicit On

''' <summary>The roads database (project.rod) on the shared ROADS.db and ROADS.ws.</summary>
Module D3Actmod
    Public Sub OpenDb()
        ws = DAODBEngine_definst.Workspaces(0)
        db = ws.OpenDatabase(project & ".rod")
        DbOpen = True
    End Sub

    Public Sub CloseDb()
        If Not db Is Nothing Then db.Close()
        db = Nothing
        DbOpen = False
    End Sub
End Module
