' Two members of the main form adjust its menus and toolbar to the current project. ShowHideM
' takes a mode flag and switches the window title together with a fixed set of command-bar items
' in the topography, design, general, earthworks, roads, walls, pipelines and geometry menus.
' change_control reads the road list from the project's ".rod" database and loads it into toolbar
' drop-down 12, which also sets currentroadname. Both members stop at their first error, so any
' changes made after the failing statement are not applied.
Option Strict Off
Option Explicit On

Partial Friend Class ew
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Flag 1 enables the command-bar items and Flag 0 disables them; any other value leaves the
    ''' form unchanged.
    ''' </summary>
    Private Sub ShowHideM(ByVal Flag As Short)
        On Error GoTo ErrorHandler
'UPGRADE_WARNING: Dim text1 is added below and is referenced more than once. Please view 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AFAB51-5F3D-4EEE-BE8D-3EBA519FD3F3"'
        Dim text1 As String
        ' Only the titles built when CivilEW is False use this suffix.
        text1 = " (Trial version)"
        If Flag = 1 Then
            ' When CivilEW is True, both modes show the menu bar and set the same title, so only
            ' the enabled state of the items below differs between the modes.
            If CivilEW = False Then
                CommandBarsMain.ActiveMenuBar.Visible = False
                Me.Text = AppVerName & text1 & "\Full Package (+Poles)- " & trueproject
            Else
                CommandBarsMain.ActiveMenuBar.Visible = True
                Me.Text = "for Civil Engineering Applications- " & trueproject
            End If
            ' This item list matches the Flag = 0 list below item for item, so a control added
            ' here also needs to be added there.
            ControlTopo.CommandBar.Controls.Item(3).Enabled = True
            ControlTopo.CommandBar.Controls.Item(3).Enabled = True
            ControlDesign.CommandBar.Controls.Item(2).Enabled = True
            ControlDesign.CommandBar.Controls.Item(3).Enabled = True
            ControlDesign.CommandBar.Controls.Item(4).Enabled = True
            ControlDesign.CommandBar.Controls.Item(5).Enabled = True
            ControlDesign.CommandBar.Controls.Item(6).Enabled = True
            ControlDesign.CommandBar.Controls.Item(7).Enabled = True
            ControlGeneral.CommandBar.Controls.Item(8).Enabled = True
            ControlEarthworks.CommandBar.Controls.Item(2).Enabled = True
            ControlEarthworks.CommandBar.Controls.Item(3).Enabled = True
            ControlEarthworks.CommandBar.Controls.Item(5).Enabled = True
            ControlEarthworks.CommandBar.Controls.Item(6).Enabled = True
            ControlEarthworks.CommandBar.Controls.Item(7).Enabled = True
            ControlGeneral.CommandBar.Controls.Item(5).Enabled = True
            ControlGeneral.CommandBar.Controls.Item(6).Enabled = True
            ControlRoads.CommandBar.Controls.Item(4).Enabled = True
            ControlRoads.CommandBar.Controls.Item(6).Enabled = True
            ControlRoads.CommandBar.Controls.Item(7).Enabled = True
            ControlRoads.CommandBar.Controls.Item(8).Enabled = True
            ControlRoads.CommandBar.Controls.Item(9).Enabled = True
            ControlWalls.CommandBar.Controls.Item(2).Enabled = True
            ControlWalls.CommandBar.Controls.Item(3).Enabled = True
            ControlWalls.CommandBar.Controls.Item(4).Enabled = True
            ControlWalls.CommandBar.Controls.Item(5).Enabled = True
            ControlWalls.CommandBar.Controls.Item(6).Enabled = True
            ControlPipelines.CommandBar.Controls.Item(2).Enabled = True
            ControlPipelines.CommandBar.Controls.Item(3).Enabled = True
            ControlPipelines.CommandBar.Controls.Item(4).Enabled = True
            ControlPipelines.CommandBar.Controls.Item(5).Enabled = True
            ControlPipelines.CommandBar.Controls.Item(6).Enabled = True
            ControlGeomenry.CommandBar.Controls.Item(13).Enabled = True
            ' CommandBarsMain(4) is changed only when a14 is set; otherwise that bar keeps
            ' whatever visibility it already had.
            If a14 Then
                CommandBarsMain(4).Visible = True
            End If
        ElseIf Flag = 0 Then
            If CivilEW = False Then
                CommandBarsMain.ActiveMenuBar.Visible = False
                Me.Text = AppVerName & text1 & "\Survey- " & trueproject
            Else
                CommandBarsMain.ActiveMenuBar.Visible = True
                Me.Text = "for Civil Engineering Applications- " & trueproject
            End If
            ' These are the same items as in the Flag = 1 branch, here set to False.
            ControlTopo.CommandBar.Controls.Item(3).Enabled = False
            ControlTopo.CommandBar.Controls.Item(3).Enabled = False
            ControlDesign.CommandBar.Controls.Item(2).Enabled = False
            ControlDesign.CommandBar.Controls.Item(3).Enabled = False
            ControlDesign.CommandBar.Controls.Item(4).Enabled = False
            ControlDesign.CommandBar.Controls.Item(5).Enabled = False
            ControlDesign.CommandBar.Controls.Item(6).Enabled = False
            ControlDesign.CommandBar.Controls.Item(7).Enabled = False
            ControlGeneral.CommandBar.Controls.Item(8).Enabled = False
            ControlEarthworks.CommandBar.Controls.Item(2).Enabled = False
            ControlEarthworks.CommandBar.Controls.Item(3).Enabled = False
            ControlEarthworks.CommandBar.Controls.Item(5).Enabled = False
            ControlEarthworks.CommandBar.Controls.Item(6).Enabled = False
            ControlEarthworks.CommandBar.Controls.Item(7).Enabled = False
            ControlGeneral.CommandBar.Controls.Item(5).Enabled = False
            ControlGeneral.CommandBar.Controls.Item(6).Enabled = False
            ControlRoads.CommandBar.Controls.Item(4).Enabled = False
            ControlRoads.CommandBar.Controls.Item(6).Enabled = False
            ControlRoads.CommandBar.Controls.Item(7).Enabled = False
            ControlRoads.CommandBar.Controls.Item(8).Enabled = False
            ControlRoads.CommandBar.Controls.Item(9).Enabled = False
            ControlWalls.CommandBar.Controls.Item(2).Enabled = False
            ControlWalls.CommandBar.Controls.Item(3).Enabled = False
            ControlWalls.CommandBar.Controls.Item(4).Enabled = False
            ControlWalls.CommandBar.Controls.Item(5).Enabled = False
            ControlWalls.CommandBar.Controls.Item(6).Enabled = False
            ControlPipelines.CommandBar.Controls.Item(2).Enabled = False
            ControlPipelines.CommandBar.Controls.Item(3).Enabled = False
            ControlPipelines.CommandBar.Controls.Item(4).Enabled = False
            ControlPipelines.CommandBar.Controls.Item(5).Enabled = False
            ControlPipelines.CommandBar.Controls.Item(6).Enabled = False
            ControlGeomenry.CommandBar.Controls.Item(13).Enabled = True
            If a14 Then
                CommandBarsMain(4).Visible = False
            End If
        End If

        ' This exit keeps the normal path out of ErrorHandler. Errors land in the empty handler
        ' and return silently, leaving the remaining items untouched.
        Exit Sub
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Fills toolbar drop-down 12 with the project's roads and selects the first. Any error,
    ''' including an empty Roadslist failing at MoveLast, is cleared and the drop-down keeps its
    ''' old contents.
    ''' </summary>
    Public Sub change_control()
        ' The handler clears the error and exits, so callers cannot tell a failed load from a
        ' successful one.
        On Error GoTo ControlError
        Dim ds As DAO.Recordset
        Dim i As Object
        Dim roadnames() As String
        ' ws and db are not local variables, so other code can see the database opened here.
        ws = DAODBEngine_definst.Workspaces(0)
        db = ws.OpenDatabase(project & ".rod")
        ' This flag is set right after the open and before any read, so it stays True even if a
        ' later step fails.
        DbOpen = True
        ds = db.OpenRecordset("select distinct *  from Roadslist ", , )
        ' A DAO RecordCount is complete only after the last record has been visited, which is why
        ' MoveLast runs before the count is read.
        ds.MoveLast()
        ' ReDim uses the count as the upper bound, so there is one spare slot. For 3 roads, the
        ' indices run from 0 to 3, and the loops below use 0 to 2.
        ReDim roadnames(ds.RecordCount)
        ' A second query supplies the rows in indexput order, and that order becomes the order of
        ' the drop-down entries.
        ds = db.OpenRecordset("select *  from Roadslist order by indexput", , )
        ds.MoveFirst()
        For i = 0 To UBound(roadnames) - 1
            roadnames(i) = ds.Fields("RoadName").Value
            ds.MoveNext()
        Next i
        ' Clearing happens only after every name has been read, so a read failure leaves the old
        ' entries in place.
        ToolBar.Controls.Item(12).Clear()
        For i = 0 To UBound(roadnames) - 1
            ToolBar.Controls.Item(12).AddItem(roadnames(i))
        Next i
        ToolBar.Controls.Item(12).Text = roadnames(0)
        ' The selected road is copied into currentroadname so that other code works with the first
        ' road in the list.
        currentroadname = ToolBar.Controls.Item(12).Text
        ' When DalmezaStyle is False, item 11 is left as it was rather than being enabled.
        If DalmezaStyle = True Then ToolBar.Controls.Item(11).Enabled = False
        Exit Sub
ControlError:
        Err.Clear()
    End Sub
End Class
