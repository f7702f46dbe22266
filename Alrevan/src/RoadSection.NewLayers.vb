' Fills the left and right insert-layer combo boxes of the RoadSection form from the shared layer
' tables, picks the insert object that matches each side's selected tab, names the base layer of
' each table and realigns the scroll bars and right-side pickers. NewLayers reads AllLayers,
' AllDesignLayers, AllStructureLayers and the DesTypePointer and StructTypePointer counts, so
' those must be filled before it runs. It leaves each combo at index 0, which WhatTableOfLayer
' treats as "no insert layer chosen". Because of Option Compare Text, every layer-name test below
' ignores letter case, so "stripping" matches "Stripping".
Option Compare Text
Option Explicit On
Imports SDFGrid

Partial Friend Class RoadSection
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Declaring these controls WithEvents lets Handles clauses elsewhere in the class bind to
    ''' their events.
    ''' </summary>
    Public WithEvents SdFlexGrid1 As SDFGrid.SDFlexGrid
    Public WithEvents Label68 As System.Windows.Forms.Label
    Public WithEvents Label69 As System.Windows.Forms.Label
    Public WithEvents Label70 As System.Windows.Forms.Label
    Public WithEvents Eraseg As System.Windows.Forms.ToolStripButton
    Public WithEvents Copyg As System.Windows.Forms.ToolStripButton
    Public WithEvents Pasteg As System.Windows.Forms.ToolStripButton
    Public WithEvents Openg As System.Windows.Forms.ToolStripButton
    Public WithEvents Saveg As System.Windows.Forms.ToolStripButton
    Public WithEvents Defaultg As System.Windows.Forms.ToolStripButton
    Public WithEvents ToolbarGuardrails As ExtensionsUI.ToolStripEx
    Public WithEvents Copy_All As System.Windows.Forms.ToolStripButton
    Public WithEvents QuickSect As System.Windows.Forms.ToolStripButton
    Public WithEvents attachditch As System.Windows.Forms.ToolStripButton
    Public WithEvents Label75 As System.Windows.Forms.Label
    Public WithEvents Label74 As System.Windows.Forms.Label
    Public WithEvents Label77 As System.Windows.Forms.Label
    Public WithEvents Label76 As System.Windows.Forms.Label
    Public WithEvents OffsL As ExtensionsUI.TextBoxEx
    Public WithEvents ChGrL As System.Windows.Forms.CheckBox
    Public WithEvents Panel10 As System.Windows.Forms.Panel
    Public WithEvents Panel9 As System.Windows.Forms.Panel
    Public WithEvents Panel8 As System.Windows.Forms.Panel
    Public WithEvents Panel11 As System.Windows.Forms.Panel
    Public WithEvents Panel15 As System.Windows.Forms.Panel
    Public WithEvents Panel14 As System.Windows.Forms.Panel
    Public WithEvents Panel13 As System.Windows.Forms.Panel
    Public WithEvents Panel12 As System.Windows.Forms.Panel
    Public WithEvents Panel19 As System.Windows.Forms.Panel
    Public WithEvents Panel21 As System.Windows.Forms.Panel
    Public WithEvents Panel18 As System.Windows.Forms.Panel
    Public WithEvents Panel22 As System.Windows.Forms.Panel
    Public WithEvents Panel20 As System.Windows.Forms.Panel
    Public WithEvents Panel23 As System.Windows.Forms.Panel
#End Region

    ''' <summary>
    ''' The base call runs first so that Visible handlers still fire. The window handle, narrowed to
    ''' Int32, is passed to ApplyWindow every time the form becomes visible, not only the first
    ''' time.
    ''' </summary>
    Protected Overrides Sub OnVisibleChanged(e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Visible Then
            My.Forms.ew.SkinFrameworEw.ApplyWindow(Handle.ToInt32())
        End If
    End Sub
    ''' <summary>
    ''' Tab index 0, 1 or 2 selects the existing, design or structure insert object for that side. A
    ''' value is assigned only when that side's combo selection is above 0. For example, LeftT at 1
    ''' with cmbInsertLayersL at 3 gives objL = DesInsert. A combo index of 0, or a tab index
    ''' outside 0 to 2, leaves the caller's ByRef argument unchanged.
    ''' </summary>
    Private Sub WhatTableOfLayer(ByRef objL As Object, ByRef objR As Object)

        Select Case LeftT.SelectedIndex
            Case 0
                If cmbInsertLayersL.SelectedIndex > 0 Then
                    objL = ExistInsert
                End If

            Case 1
                If cmbInsertLayersL.SelectedIndex > 0 Then
                    objL = DesInsert
                End If

            Case 2
                If cmbInsertLayersL.SelectedIndex > 0 Then
                    objL = StructInsert
                End If
        End Select
        Select Case RightT.SelectedIndex
            Case 0
                If cmbInsertLayersR.SelectedIndex > 0 Then
                    objR = ExistInsertR
                End If
            Case 1
                If cmbInsertLayersR.SelectedIndex > 0 Then
                    objR = DesInsertR
                End If
            Case 2
                If cmbInsertLayersR.SelectedIndex > 0 Then
                    objR = StructInsertR
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Stacks the corner box under VScroll1 and lines HScroll1 up with it, so VScroll1's height
    ''' must be set before the Top values are read. Any exception is swallowed, so a failure
    ''' part-way leaves the earlier positions applied and the later ones untouched.
    ''' </summary>
    Public Sub ArrangeRest()
        Try
            VScroll1.Height = Pic.Height
            VScroll1.Height = Pic.Height
            CornerBoxPicture.Top = VScroll1.Height + VScroll1.Top
            HScroll1.Top = CornerBoxPicture.Top

            ' CInt rounds halves to even, so the added 0.5 moves the frame down by 0 or 1 pixel.
            ' For example, 100.5 becomes 100 and 101.5 becomes 102.
            CoordCrossFrame.Top = CInt(HScroll1.Top + HScroll1.Height + 0.5)
            ' The gap after RightT scales with Exist's width. If Exist is 200 wide, the combo
            ' starts 15 pixels to the right of RightT.
            cmbInsertLayersR.Left = CInt(RightT.Left + RightT.Width + Exist.Width * 0.075)
            ColorLayerR.Left = CInt(RightT.Left + RightT.Width + 6.33)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The parameters are read again on every call, so a change of language shows up the next time
    ''' this runs. Only slot 0 of the chosen table is renamed, made visible and given its colour. An
    ''' Index outside 0 to 2 does nothing.
    ''' </summary>
    Private Sub NameLayerMain(ByRef Index As Short)
        Dim genParams As GeneralParameters.Parameters
        GlobalParams.generalParam.readparameters(genParams)
        Select Case Index
            Case 0
                AllLayers(0).LayerName = convertstring("Existing G.L.", genParams.lang)
                AllLayers(0).Visible = True
                AllLayers(0).layercolor = Color8.GL
            Case 1
                AllDesignLayers(0).LayerName = convertstring("Designed G.L.", genParams.lang)
                AllDesignLayers(0).Visible = True
                AllDesignLayers(0).layercolor = Color8.DL
            Case 2
                AllStructureLayers(0).LayerName = convertstring("Structure", genParams.lang)
                AllStructureLayers(0).layercolor = Color8.sl
                AllStructureLayers(0).Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' indLR picks the combo (0 left, 1 right) and nIndex picks the source table (0 existing, 1
    ''' design, 2 structure). Setting SelectedIndex to 0 afterwards throws if nothing was added, and
    ''' ErrHandl then skips that assignment.
    ''' </summary>
    Private Sub NewLayers(ByRef nIndex As Short, ByRef indLR As Short)
        'clear the combo box 
        On Error GoTo ErrHandl
        Dim i As Object
        Select Case indLR
            Case 0
                cmbInsertLayersL.Items.Clear()

                Select Case nIndex
                    Case 0 'EXIST
                        ' Blank slots are skipped. "Stripping" is listed only while it is visible,
                        ' and any other name apart from "SlopeStrip" and "Ramps" is always listed.
                        ' Those two names appear only when they sit in slot 9 and slot 9 is
                        ' visible. For example, "Ramps" in visible slot 9 is listed, but "Ramps"
                        ' in slot 12 never is.
                        For i = 0 To 30
                            If Not AllLayers(i).LayerName = "" Then
                                If (Not AllLayers(i).LayerName = "SlopeStrip") And (Not AllLayers(i).LayerName = "Ramps") Then
                                    If AllLayers(i).LayerName = "Stripping" Then
                                        If AllLayers(i).Visible Then
                                            cmbInsertLayersL.Items.Add(AllLayers(i).LayerName)
                                        End If
                                    Else
                                        'add all Layers of Existing Layer
                                        cmbInsertLayersL.Items.Add(AllLayers(i).LayerName)
                                    End If
                                Else
                                    If (AllLayers(9).Visible And i = 9) Then
                                        cmbInsertLayersL.Items.Add(AllLayers(i).LayerName)
                                    End If
                                End If

                            End If
                        Next i

                    Case 1 'DESIGN
                        ' Slot 0 is added even when its name is blank, so combo index 0 always
                        ' holds the base design layer.
                        cmbInsertLayersL.Items.Add(AllDesignLayers(0).LayerName)
                        ' Walks down from the highest used slot. With DesTypePointer = 3 and all
                        ' names set, the order is slots 0, 3, 2, 1.
                        For i = DesTypePointer To 1 Step -1
                            If AllDesignLayers(i).LayerName <> "" Then
                                cmbInsertLayersL.Items.Add(AllDesignLayers(i).LayerName)
                            End If
                        Next i
                    Case 2
                        ' Structure layers follow the same order as design layers: slot 0 first,
                        ' then StructTypePointer down to 1.
                        cmbInsertLayersL.Items.Add(AllStructureLayers(0).LayerName)

                        For i = StructTypePointer To 1 Step -1
                            If Not AllStructureLayers(i).LayerName = "" Then
                                cmbInsertLayersL.Items.Add(AllStructureLayers(i).LayerName)
                            End If
                        Next i
                End Select
                cmbInsertLayersL.SelectedIndex = 0
            Case 1
                ' The right-side combo gets the same filtering and ordering as the left, so
                ' changes to one branch must be repeated in the other.
                cmbInsertLayersR.Items.Clear()
                Select Case nIndex
                    Case 0 'EXIST
                        For i = 0 To 30
                            If Not AllLayers(i).LayerName = "" Then
                                If (Not AllLayers(i).LayerName = "SlopeStrip") And (Not AllLayers(i).LayerName = "Ramps") Then
                                    If AllLayers(i).LayerName = "Stripping" Then
                                        If AllLayers(i).Visible Then
                                            cmbInsertLayersR.Items.Add(AllLayers(i).LayerName)
                                        End If
                                    Else
                                        cmbInsertLayersR.Items.Add(AllLayers(i).LayerName)
                                    End If
                                Else
                                    If (AllLayers(9).Visible And i = 9) Then
                                        cmbInsertLayersR.Items.Add(AllLayers(i).LayerName)
                                    End If
                                End If
                            End If
                        Next i
                    Case 1 'DESIGN
                        cmbInsertLayersR.Items.Add(AllDesignLayers(0).LayerName)
                        For i = DesTypePointer To 1 Step -1
                            If AllDesignLayers(i).LayerName <> "" Then
                                cmbInsertLayersR.Items.Add(AllDesignLayers(i).LayerName)
                            End If
                        Next i
                    Case 2
                        cmbInsertLayersR.Items.Add(AllStructureLayers(0).LayerName)

                        For i = StructTypePointer To 1 Step -1
                            If Not AllStructureLayers(i).LayerName = "" Then
                                cmbInsertLayersR.Items.Add(AllStructureLayers(i).LayerName)
                            End If
                        Next i
                End Select
                cmbInsertLayersR.SelectedIndex = 0

        End Select

        Exit Sub
' Any runtime error in the method sets i to 0 and resumes at the statement after the one that
' failed, so errors are not passed to the caller.
ErrHandl:
        i = 0
        Resume Next
    End Sub
End Class
